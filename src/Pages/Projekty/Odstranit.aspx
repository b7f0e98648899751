<%@ Page AutoEventWireup="false" Inherits="Admin.Projekt_odstranit" %>
<!DOCTYPE html>
<html>
<body>
    <form id="form1" runat="server"></form>
</body>
</html>
