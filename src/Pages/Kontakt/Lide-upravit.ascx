<%@ Control AutoEventWireup="false" Inherits="Admin.Lide_upravit" %>
<telerik:RadAjaxPanel ID="ajax" runat="server">
    <div class="row">
        <div class="col-xs-12 form-title"><asp:Label ID="lblCaption" runat="server" /></div>
    </div>
    <div class="row">
        <div class="col-xs-12 form-bc"><asp:Label ID="lblBC" runat="server" /></div>
    </div>
    <div class="row">
        <div class="col-xs-12 col-md-4 col-lg-3 form-caption">Titul před jménem</div>
        <div class="col-xs-12 col-md-8 col-lg-9 form-field"><telerik:RadTextBox ID="txtTitul1" runat="server" /><asp:Label ID="lblTitul1" runat="server" CssClass="label-localize" /></div>
    </div>
    <div class="row">
        <div class="col-xs-12 col-md-4 col-lg-3 form-caption">Jméno</div>
        <div class="col-xs-12 col-md-8 col-lg-9 form-field"><telerik:RadTextBox ID="txtJmeno" runat="server" /><asp:Label ID="lblJmeno" runat="server" CssClass="label-localize" /></div>
    </div>
    <div class="row">
        <div class="col-xs-12 col-md-4 col-lg-3 form-caption">Titul za jménem</div>
        <div class="col-xs-12 col-md-8 col-lg-9 form-field"><telerik:RadTextBox ID="txtTitul2" runat="server" /><asp:Label ID="lblTitul2" runat="server" CssClass="label-localize" /></div>
    </div>
    <div class="row">
        <div class="col-xs-12 col-md-4 col-lg-3 form-caption">E-mail</div>
        <div class="col-xs-12 col-md-8 col-lg-9 form-field"><telerik:RadTextBox ID="txtEmail" runat="server" /></div>
    </div>
    <div class="row">
        <div class="col-xs-12 col-md-4 col-lg-3 form-caption">Telefon</div>
        <div class="col-xs-12 col-md-8 col-lg-9 form-field"><telerik:RadTextBox ID="txtTelefon" runat="server" /></div>
    </div>
    <div class="row">
        <div class="col-xs-12 col-md-4 col-lg-3 form-caption">Mobil</div>
        <div class="col-xs-12 col-md-8 col-lg-9 form-field"><telerik:RadTextBox ID="txtMobil" runat="server" /></div>
    </div>
    <div class="row">
        <div class="col-xs-12 col-md-4 col-lg-3 form-caption">Poznámka</div>
        <div class="col-xs-12 col-md-8 col-lg-9 form-field"><telerik:RadTextBox ID="txtPoznamka" runat="server" TextMode="MultiLine" /></div>
    </div>
    <div class="row">
        <div class="col-xs-12 col-md-4 col-lg-3 form-caption">Fotografie</div>
        <div class="col-xs-12 col-md-8 col-lg-9 form-field"><telerik:RadAsyncUpload ID="cmdFoto1" runat="server" /><asp:Label ID="lblFoto1" runat="server" /> <asp:LinkButton ID="cmdFoto1Delete" runat="server" Text="Odstranit fotografii" /></div>
    </div>
    <div class="row">
        <div class="col-xs-12 col-md-4 col-lg-3 form-caption">Zobrazit</div>
        <div class="col-xs-12 col-md-8 col-lg-9 form-field"><asp:CheckBox ID="chkZobrazit" runat="server" /></div>
    </div>
    <div class="row">
        <div class="col-xs-12 col-md-8 col-lg-9 offset-md-4 offset-lg-3 form-controls"><asp:Button ID="cmdSave" runat="server" Text="Uložit" AccessKey="S" CssClass="btn btn-primary" /> <asp:Button ID="cmdStorno" runat="server" Text="Zpět" AccessKey="B" CssClass="btn btn-secondary" /></div>
    </div>
</telerik:RadAjaxPanel>
