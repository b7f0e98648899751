<%@ Control AutoEventWireup="false" Inherits="Admin.Lide_podnadpis_upravit" %>
<telerik:RadAjaxPanel ID="ajax" runat="server">
    <div class="row">
        <div class="col-xs-12 form-title"><asp:Label ID="lblCaption" runat="server" /></div>
    </div>
    <div class="row">
        <div class="col-xs-12 form-bc"><asp:Label ID="lblBC" runat="server" /></div>
    </div>
    <div class="row">
        <div class="col-xs-12 col-md-4 col-lg-3 form-caption">Podnadpis</div>
        <div class="col-xs-12 col-md-8 col-lg-9 form-field"><telerik:RadTextBox ID="txtNadpis" runat="server" /><asp:Label ID="lblNadpis" runat="server" CssClass="label-localize" /></div>
    </div>
    <div class="row">
        <div class="col-xs-12 col-md-4 col-lg-3 form-caption">Žlutý</div>
        <div class="col-xs-12 col-md-8 col-lg-9 form-field"><asp:CheckBox ID="chkIszluty" runat="server" /></div>
    </div>
    <div class="row">
        <div class="col-xs-12 col-md-4 col-lg-3 form-caption">Zobrazit</div>
        <div class="col-xs-12 col-md-8 col-lg-9 form-field"><asp:CheckBox ID="chkZobrazit" runat="server" /></div>
    </div>
    <div class="row">
        <div class="col-xs-12 col-md-8 col-lg-9 offset-md-4 offset-lg-3 form-controls"><asp:Button ID="cmdSave" runat="server" Text="Uložit" AccessKey="S" CssClass="btn btn-primary" /> <asp:Button ID="cmdStorno" runat="server" Text="Zpět" AccessKey="B" CssClass="btn btn-secondary" /></div>
    </div>
</telerik:RadAjaxPanel>
