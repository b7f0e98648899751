<%@ Control AutoEventWireup="false" Inherits="Admin.Aktuality_Upravit" %>
<telerik:RadAjaxPanel ID="ajax" runat="server">
    <div class="breadcrumb"><asp:Label ID="lblBC" runat="server" /></div>
    <h2><asp:Label ID="lblCaption" runat="server" /></h2>
    <div class="row">
        <div class="col-xs-12 col-md-4 col-lg-3 form-caption">Nadpis</div>
        <div class="col-xs-12 col-md-8 col-lg-9 form-field"><telerik:RadTextBox ID="txtNadpis" runat="server" /><asp:Label ID="lblNadpis" runat="server" CssClass="label-localize" /></div>
    </div>
    <div class="row">
        <div class="col-xs-12 col-md-4 col-lg-3 form-caption">Text</div>
        <div class="col-xs-12 col-md-8 col-lg-9 form-field"><CKEditor:CKEditorControl ID="txtPopis" runat="server" /><asp:Label ID="lblText" runat="server" CssClass="label-localize" /></div>
    </div>
    <div class="row">
        <div class="col-xs-12 col-md-4 col-lg-3 form-caption">Datum</div>
        <div class="col-xs-12 col-md-8 col-lg-9 form-field"><telerik:RadDatePicker ID="ddDatum" runat="server" /></div>
    </div>
    <div class="row">
        <div class="col-xs-12 col-md-4 col-lg-3 form-caption">Fotografie</div>
        <div class="col-xs-12 col-md-8 col-lg-9 form-field"><telerik:RadAsyncUpload ID="cmdFoto1" runat="server" /><asp:Label ID="lblFoto1" runat="server" /> <asp:LinkButton ID="cmdFoto1Delete" runat="server" Text="Odstranit fotografii" /></div>
    </div>
    <div class="row">
        <div class="col-xs-12 col-md-4 col-lg-3 form-caption">Umístění fotografie</div>
        <div class="col-xs-12 col-md-8 col-lg-9 form-field"><telerik:RadComboBox ID="ddFoto_umisteni" runat="server" /></div>
    </div>
    <div class="row">
        <div class="col-xs-12 col-md-4 col-lg-3 form-caption">Soubor</div>
        <div class="col-xs-12 col-md-8 col-lg-9 form-field"><telerik:RadAsyncUpload ID="cmdSoubor" runat="server" /><asp:Label ID="lblSoubor" runat="server" /> <asp:LinkButton ID="cmdSouborDelete" runat="server" Text="Odstranit soubor" /></div>
    </div>
    <div class="row">
        <div class="col-xs-12 col-md-4 col-lg-3 form-caption">Popis souboru</div>
        <div class="col-xs-12 col-md-8 col-lg-9 form-field"><telerik:RadTextBox ID="txtSouborPopis" runat="server" /><asp:Label ID="lblSouborpopis" runat="server" CssClass="label-localize" /></div>
    </div>
    <div class="row">
        <div class="col-xs-12 col-md-4 col-lg-3 form-caption">Zobrazit</div>
        <div class="col-xs-12 col-md-8 col-lg-9 form-field"><asp:CheckBox ID="chkZobrazit" runat="server" /></div>
    </div>
    <div class="row">
        <div class="col-xs-12 col-md-4 col-lg-3 form-caption">SEO titulek</div>
        <div class="col-xs-12 col-md-8 col-lg-9 form-field"><telerik:RadTextBox ID="txtTitle" runat="server" /></div>
    </div>
    <div class="row">
        <div class="col-xs-12 col-md-4 col-lg-3 form-caption">SEO odkaz</div>
        <div class="col-xs-12 col-md-8 col-lg-9 form-field"><telerik:RadTextBox ID="txtLink" runat="server" /></div>
    </div>
    <div class="row">
        <div class="col-xs-12 col-md-8 col-lg-9 offset-md-4 offset-lg-3 form-controls"><asp:Button ID="cmdSave" runat="server" Text="Uložit" AccessKey="S" CssClass="btn btn-primary" /> <asp:Button ID="cmdStorno" runat="server" Text="Zpět" AccessKey="B" CssClass="btn btn-secondary" /></div>
    </div>
    <h2 id="fotogalerie">Fotogalerie</h2>
    <div class="row">
        <div class="col-xs-12 form-field"><telerik:RadAsyncUpload ID="cmdFoto" runat="server" /></div>
    </div>
    <asp:PlaceHolder ID="phItems" runat="server" />
    <asp:PlaceHolder ID="phNoItem" runat="server" />
</telerik:RadAjaxPanel>
