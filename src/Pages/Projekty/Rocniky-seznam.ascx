<%@ Control AutoEventWireup="false" Inherits="Admin.Projekty_kategorie_seznam" %>
<telerik:RadAjaxPanel ID="ajax" runat="server">
    <div class="row">
        <div class="col-xs-12 form-controls"><asp:Button ID="cmdNovy" runat="server" Text="Nová kategorie" AccessKey="A" CssClass="btn btn-primary" /></div>
    </div>
    <asp:PlaceHolder ID="phFormContainer" runat="server">
        <asp:PlaceHolder ID="phTable" runat="server">
            <table class="table"><tbody><asp:PlaceHolder ID="ph" runat="server" /></tbody></table>
        </asp:PlaceHolder>
        <asp:PlaceHolder ID="phNoItem" runat="server" />
    </asp:PlaceHolder>
</telerik:RadAjaxPanel>
