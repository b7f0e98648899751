<%@ Control AutoEventWireup="false" Inherits="Admin.Lide_seznam" %>
<telerik:RadAjaxPanel ID="ajax" runat="server">
    <div class="row">
        <div class="col-xs-12 form-controls"><asp:Button ID="cmdNovy" runat="server" Text="Nový kontakt" AccessKey="A" CssClass="btn btn-primary" /> <asp:Button ID="cmdNovy_nadpis" runat="server" Text="Nový nadpis" CssClass="btn btn-secondary" /> <asp:Button ID="cmdNovy_podnadpis" runat="server" Text="Nový podnadpis" CssClass="btn btn-secondary" /></div>
    </div>
    <asp:PlaceHolder ID="phFormContainer" runat="server">
        <div class="row">
            <div class="col-xs-12">
                <asp:PlaceHolder ID="phTable" runat="server">
                    <table class="table"><thead><tr><th colspan="2"></th><th>Jméno / nadpis</th><th>E-mail</th><th>Telefon</th><th>Mobil</th><th>Typ</th></tr></thead><tbody><asp:PlaceHolder ID="ph" runat="server" /></tbody></table>
                </asp:PlaceHolder>
                <asp:PlaceHolder ID="phNoItem" runat="server" />
            </div>
        </div>
    </asp:PlaceHolder>
</telerik:RadAjaxPanel>
