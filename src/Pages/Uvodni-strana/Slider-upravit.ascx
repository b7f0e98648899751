<%@ Control AutoEventWireup="false" Inherits="Admin.UvodniStrana_Slider_Upravit" %>
<telerik:RadAjaxPanel ID="ajax" runat="server">
    <h2><asp:Label ID="lblCaption" runat="server" /></h2>
    <div class="row">
        <div class="col-xs-12 col-md-4 col-lg-3 form-caption">Fotografie</div>
        <div class="col-xs-12 col-md-8 col-lg-9 form-field"><telerik:RadAsyncUpload ID="cmdFoto" runat="server" /><asp:Label ID="lblFoto" runat="server" /> <asp:LinkButton ID="cmdFotoDelete" runat="server" Text="Odstranit fotografii" /></div>
    </div>
    <div class="row">
        <div class="col-xs-12 col-md-4 col-lg-3 form-caption">Nadpis</div>
        <div class="col-xs-12 col-md-8 col-lg-9 form-field"><telerik:RadTextBox ID="txtNadpis" runat="server" /><asp:Label ID="lblNadpis" runat="server" CssClass="label-localize" /></div>
    </div>
    <div class="row">
        <div class="col-xs-12 col-md-4 col-lg-3 form-caption">Umístění textu</div>
        <div class="col-xs-12 col-md-8 col-lg-9 form-field"><telerik:RadComboBox ID="ddIstexttop" runat="server" /></div>
    </div>
    <div class="row">
        <div class="col-xs-12 col-md-4 col-lg-3 form-caption">Zobrazit</div>
        <div class="col-xs-12 col-md-8 col-lg-9 form-field"><asp:CheckBox ID="chkZobrazit" runat="server" /></div>
    </div>
    <div class="row">
        <div class="col-xs-12 col-md-8 col-lg-9 offset-md-4 offset-lg-3 form-controls"><asp:Button ID="cmdSave" runat="server" Text="Uložit" AccessKey="S" CssClass="btn btn-primary" /> <asp:Button ID="cmdStorno" runat="server" Text="Zpět" AccessKey="B" CssClass="btn btn-secondary" /></div>
    </div>
</telerik:RadAjaxPanel>
