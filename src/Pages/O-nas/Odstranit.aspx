<%@ Page AutoEventWireup="false" Inherits="Admin.Onas_odstranit" %>
<!DOCTYPE html>
<html>
<body>
    <form id="form1" runat="server"></form>
</body>
</html>
