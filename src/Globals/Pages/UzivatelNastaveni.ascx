<%@ Control AutoEventWireup="false" Inherits="Admin.GlobalPage_UzivatelNastaveni" %>
<div class="row">
    <div class="col-xs-12 col-md-4 col-lg-3 form-caption">Jméno</div>
    <div class="col-xs-12 col-md-8 col-lg-9 form-field"><telerik:RadTextBox ID="txtName" runat="server" /></div>
</div>
<div class="row">
    <div class="col-xs-12 col-md-4 col-lg-3 form-caption">Uživatelské jméno</div>
    <div class="col-xs-12 col-md-8 col-lg-9 form-field"><telerik:RadTextBox ID="txtUserName" runat="server" /></div>
</div>
<div class="row">
    <div class="col-xs-12 col-md-4 col-lg-3 form-caption">Nové heslo</div>
    <div class="col-xs-12 col-md-8 col-lg-9 form-field"><telerik:RadTextBox ID="txtPassword" runat="server" TextMode="Password" /></div>
</div>
<div class="row">
    <div class="col-xs-12 col-md-8 col-lg-9 offset-md-4 offset-lg-3 form-controls"><asp:Button ID="cmdSave" runat="server" Text="Uložit" AccessKey="S" CssClass="btn btn-primary" /></div>
</div>
