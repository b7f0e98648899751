<%@ Control AutoEventWireup="false" Inherits="Admin.Projekt_upravit" %>
<telerik:RadAjaxPanel ID="ajax" runat="server">
    <div class="breadcrumb"><asp:Label ID="lblBC" runat="server" /></div>
    <div class="row">
        <div class="col-xs-12 col-md-4 col-lg-3 form-caption">Nadpis</div>
        <div class="col-xs-12 col-md-8 col-lg-9 form-field"><asp:Label ID="lblNazev" runat="server" CssClass="label-localize" /><telerik:RadTextBox ID="txtNadpis" runat="server" /></div>
    </div>
    <div class="row">
        <div class="col-xs-12 col-md-4 col-lg-3 form-caption">Krátký text</div>
        <div class="col-xs-12 col-md-8 col-lg-9 form-field"><asp:Label ID="lblKratkytext" runat="server" CssClass="label-localize" /><telerik:RadTextBox ID="txtKratkytext" runat="server" TextMode="MultiLine" /></div>
    </div>
    <div class="row">
        <div class="col-xs-12 col-md-4 col-lg-3 form-caption">Text</div>
        <div class="col-xs-12 col-md-8 col-lg-9 form-field"><asp:Label ID="lblText" runat="server" CssClass="label-localize" /><CKEditor:CKEditorControl ID="txtText" runat="server" /></div>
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
        <div class="col-xs-12 col-md-4 col-lg-3 form-caption">Zobrazit</div>
        <div class="col-xs-12 col-md-8 col-lg-9 form-field"><asp:CheckBox ID="chkZobrazit" runat="server" /></div>
    </div>
    <div class="row">
        <div class="col-xs-12 col-md-8 col-lg-9 offset-md-4 offset-lg-3 form-controls"><asp:Button ID="cmdSave" runat="server" Text="Uložit" AccessKey="S" CssClass="btn btn-primary" /> <asp:Button ID="cmdStorno" runat="server" Text="Zpět" AccessKey="B" CssClass="btn btn-secondary" /></div>
    </div>
    <h2 id="fotogalerie">Fotogalerie</h2>
    <div class="row">
        <div class="col-xs-12 col-md-4 col-lg-3 form-caption">Přidat fotografie</div>
        <div class="col-xs-12 col-md-8 col-lg-9 form-field"><telerik:RadAsyncUpload ID="cmdFoto" runat="server" /></div>
    </div>
    <asp:PlaceHolder ID="phItems" runat="server" />
    <asp:PlaceHolder ID="phNoItem" runat="server" />
    <h2>SEO</h2>
    <div class="row">
        <div class="col-xs-12 col-md-4 col-lg-3 form-caption">SEO titulek</div>
        <div class="col-xs-12 col-md-8 col-lg-9 form-field"><telerik:RadTextBox ID="txtTitle" runat="server" /></div>
    </div>
    <div class="row">
        <div class="col-xs-12 col-md-4 col-lg-3 form-caption">SEO odkaz</div>
        <div class="col-xs-12 col-md-8 col-lg-9 form-field"><telerik:RadTextBox ID="txtLink" runat="server" /></div>
    </div>
    <div class="row">
        <div class="col-xs-12 col-md-4 col-lg-3 form-caption">SEO popis</div>
        <div class="col-xs-12 col-md-8 col-lg-9 form-field"><telerik:RadTextBox ID="txtDescription" runat="server" TextMode="MultiLine" /></div>
    </div>
    <div class="row">
        <div class="col-xs-12 col-md-8 col-lg-9 offset-md-4 offset-lg-3 form-controls"><asp:Button ID="cmdSave2" runat="server" Text="Uložit" CssClass="btn btn-primary" /> <asp:Button ID="cmdStorno2" runat="server" Text="Zpět" CssClass="btn btn-secondary" /></div>
    </div>
</telerik:RadAjaxPanel>
