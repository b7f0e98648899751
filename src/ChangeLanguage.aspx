<%@ Page AutoEventWireup="false" Inherits="Admin.ChangeLanguage" %>
<!DOCTYPE html>
<html>
<body>
    <form id="form1" runat="server"></form>
</body>
</html>
