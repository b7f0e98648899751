<%@ Control AutoEventWireup="false" Inherits="Admin.Title" %>
<div class="title">
    <h1><asp:PlaceHolder ID="phNadpis" runat="server" /><small><asp:PlaceHolder ID="phPodnadpis" runat="server" /></small></h1>
    <asp:PlaceHolder ID="phApps" runat="server" />
</div>
