<%@ Control AutoEventWireup="false" Inherits="Admin.Projekty_seznam" %>
<telerik:RadAjaxPanel ID="ajax" runat="server">
    <asp:PlaceHolder ID="phFormContainer" runat="server">
        <div class="row">
            <div class="col-xs-12 col-md-4 col-lg-3 form-caption">Kategorie</div>
            <div class="col-xs-12 col-md-8 col-lg-9 form-field"><telerik:RadComboBox ID="ddKategorie" runat="server" AutoPostBack="true" EnableViewState="false" /></div>
        </div>
        <div class="row">
            <div class="col-xs-12 form-controls"><asp:Button ID="cmdNovy" runat="server" Text="Nová reference" AccessKey="A" CssClass="btn btn-primary" /></div>
        </div>
        <asp:PlaceHolder ID="phTable" runat="server">
            <table class="table"><tbody><asp:PlaceHolder ID="ph" runat="server" /></tbody></table>
        </asp:PlaceHolder>
        <asp:PlaceHolder ID="phNoItem" runat="server" />
    </asp:PlaceHolder>
    <h2>Stránka</h2>
    <div class="row">
        <div class="col-xs-12 col-md-4 col-lg-3 form-caption">Nadpis</div>
        <div class="col-xs-12 col-md-8 col-lg-9 form-field"><asp:Label ID="lblNadpis" runat="server" CssClass="label-localize" /><telerik:RadTextBox ID="txtNadpis" runat="server" /></div>
    </div>
    <div class="row">
        <div class="col-xs-12 col-md-4 col-lg-3 form-caption">Text</div>
        <div class="col-xs-12 col-md-8 col-lg-9 form-field"><asp:Label ID="lblText" runat="server" CssClass="label-localize" /><CKEditor:CKEditorControl ID="txtText" runat="server" /></div>
    </div>
    <h2>SEO</h2>
    <div class="row">
        <div class="col-xs-12 col-md-4 col-lg-3 form-caption">Text v horním menu</div>
        <div class="col-xs-12 col-md-8 col-lg-9 form-field"><telerik:RadTextBox ID="txtHorniMenuText" runat="server" /></div>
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
        <div class="col-xs-12 col-md-4 col-lg-3 form-caption">SEO popis</div>
        <div class="col-xs-12 col-md-8 col-lg-9 form-field"><telerik:RadTextBox ID="txtDescription" runat="server" TextMode="MultiLine" /></div>
    </div>
    <div class="row">
        <div class="col-xs-12 col-md-8 col-lg-9 offset-md-4 offset-lg-3 form-controls"><asp:Button ID="cmdSave" runat="server" Text="Uložit" AccessKey="S" CssClass="btn btn-primary" /></div>
    </div>
</telerik:RadAjaxPanel>
