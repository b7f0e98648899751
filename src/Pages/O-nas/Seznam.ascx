<%@ Control AutoEventWireup="false" Inherits="Admin.Onas_Seznam" %>
<telerik:RadAjaxPanel ID="ajax" runat="server">
    <div class="row">
        <div class="col-xs-12 form-controls"><asp:Button ID="cmdNovy" runat="server" Text="Nový článek" AccessKey="A" CssClass="btn btn-primary" /></div>
    </div>
    <asp:PlaceHolder ID="phFormContainer" runat="server">
        <asp:PlaceHolder ID="phTable" runat="server">
            <table class="table"><tbody><asp:PlaceHolder ID="ph" runat="server" /></tbody></table>
        </asp:PlaceHolder>
        <asp:PlaceHolder ID="phNoItem" runat="server" />
    </asp:PlaceHolder>
    <div class="row">
        <div class="col-xs-12 col-md-4 col-lg-3 form-caption">Nadpis</div>
        <div class="col-xs-12 col-md-8 col-lg-9 form-field"><telerik:RadTextBox ID="txtNadpis" runat="server" /><asp:Label ID="lblNadpis" runat="server" CssClass="label-localize" /></div>
    </div>
    <div class="row">
        <div class="col-xs-12 col-md-4 col-lg-3 form-caption">Text</div>
        <div class="col-xs-12 col-md-8 col-lg-9 form-field"><telerik:RadTextBox ID="txtText" runat="server" TextMode="MultiLine" /><asp:Label ID="lblText" runat="server" CssClass="label-localize" /></div>
    </div>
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
