<%@ Page AutoEventWireup="false" Inherits="Admin.Rocnik_odstranit" %>
<!DOCTYPE html>
<html>
<body>
    <form id="form1" runat="server"></form>
</body>
</html>
