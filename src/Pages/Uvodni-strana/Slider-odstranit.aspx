<%@ Page AutoEventWireup="false" Inherits="Admin.Slider_odstranit1" %>
<!DOCTYPE html>
<html>
<body>
    <form id="form1" runat="server"></form>
</body>
</html>
