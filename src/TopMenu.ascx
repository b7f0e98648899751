<%@ Control AutoEventWireup="false" Inherits="Admin.TopMenu" %>
<ul class="topmenu"><asp:PlaceHolder ID="phMenu" runat="server" /></ul>
<asp:PlaceHolder ID="phSubmenuContainer" runat="server"><ul class="submenu"><asp:PlaceHolder ID="phSubmenu" runat="server" /></ul></asp:PlaceHolder>
