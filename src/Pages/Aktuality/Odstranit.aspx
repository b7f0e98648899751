<%@ Page AutoEventWireup="false" Inherits="Admin.Odstranit" %>
<!DOCTYPE html>
<html>
<body>
    <form id="form1" runat="server"></form>
</body>
</html>
