<%@ Control AutoEventWireup="false" Inherits="Admin.Onas_Upravit" %>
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
        <div class="col-xs-12 col-md-4 col-lg-3 form-caption">Fotografie 1</div>
        <div class="col-xs-12 col-md-8 col-lg-9 form-field"><telerik:RadAsyncUpload ID="cmdFoto1" runat="server" /><asp:Label ID="lblFoto1" runat="server" /> <asp:LinkButton ID="cmdFoto1Delete" runat="server" Text="Odstranit fotografii" /></div>
    </div>
    <div class="row">
        <div class="col-xs-12 col-md-4 col-lg-3 form-caption">Umístění fotografie 1</div>
        <div class="col-xs-12 col-md-8 col-lg-9 form-field"><telerik:RadComboBox ID="ddFoto_umisteni1" runat="server" /></div>
    </div>
    <div class="row">
        <div class="col-xs-12 col-md-4 col-lg-3 form-caption">Fotografie 2</div>
        <div class="col-xs-12 col-md-8 col-lg-9 form-field"><telerik:RadAsyncUpload ID="cmdFoto2" runat="server" /><asp:Label ID="lblFoto2" runat="server" /> <asp:LinkButton ID="cmdFoto2Delete" runat="server" Text="Odstranit fotografii" /></div>
    </div>
    <div class="row">
        <div class="col-xs-12 col-md-4 col-lg-3 form-caption">Umístění fotografie 2</div>
        <div class="col-xs-12 col-md-8 col-lg-9 form-field"><telerik:RadComboBox ID="ddFoto_umisteni2" runat="server" /></div>
    </div>
    <div class="row">
        <div class="col-xs-12 col-md-4 col-lg-3 form-caption">Fotografie 3</div>
        <div class="col-xs-12 col-md-8 col-lg-9 form-field"><telerik:RadAsyncUpload ID="cmdFoto3" runat="server" /><asp:Label ID="lblFoto3" runat="server" /> <asp:LinkButton ID="cmdFoto3Delete" runat="server" Text="Odstranit fotografii" /></div>
    </div>
    <div class="row">
        <div class="col-xs-12 col-md-4 col-lg-3 form-caption">Umístění fotografie 3</div>
        <div class="col-xs-12 col-md-8 col-lg-9 form-field"><telerik:RadComboBox ID="ddFoto_umisteni3" runat="server" /></div>
    </div>
    <div class="row">
        <div class="col-xs-12 col-md-4 col-lg-3 form-caption">Zobrazit</div>
        <div class="col-xs-12 col-md-8 col-lg-9 form-field"><asp:CheckBox ID="chkZobrazit" runat="server" /></div>
    </div>
    <div class="row">
        <div class="col-xs-12 col-md-8 col-lg-9 offset-md-4 offset-lg-3 form-controls"><asp:Button ID="cmdSave" runat="server" Text="Uložit" AccessKey="S" CssClass="btn btn-primary" /> <asp:Button ID="cmdStorno" runat="server" Text="Zpět" AccessKey="B" CssClass="btn btn-secondary" /></div>
    </div>
</telerik:RadAjaxPanel>
