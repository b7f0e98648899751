<%@ Page AutoEventWireup="false" Inherits="Admin.Prihlasit" %>
<%@ Register TagPrefix="uc" TagName="Header" Src="~/Header.ascx" %>
<%@ Register TagPrefix="uc" TagName="Footer" Src="~/Footer.ascx" %>
<!DOCTYPE html>
<html>
<head>
    <uc:Header ID="cHeader" runat="server" />
</head>
<body>
    <form id="frmMain" runat="server" defaultbutton="cmdPrihlasit">
        <telerik:RadScriptManager ID="sm" runat="server" />
        <telerik:RadAjaxManager ID="am" runat="server" />
        <div class="container login">
            <h1>Administrace</h1>
            <div class="row">
                <div class="col-xs-12 col-md-4 form-caption">Uživatelské jméno</div>
                <div class="col-xs-12 col-md-8 form-field"><telerik:RadTextBox ID="txtUserName" runat="server" /></div>
            </div>
            <div class="row">
                <div class="col-xs-12 col-md-4 form-caption">Heslo</div>
                <div class="col-xs-12 col-md-8 form-field"><telerik:RadTextBox ID="txtPassword" runat="server" TextMode="Password" /></div>
            </div>
            <telerik:RadCaptcha ID="txtName" runat="server" />
            <div class="row">
                <div class="col-xs-12 form-controls"><asp:Button ID="cmdPrihlasit" runat="server" Text="Přihlásit" CssClass="btn btn-primary" /></div>
            </div>
        </div>
        <telerik:RadAjaxPanel ID="ajax" runat="server">
            <asp:PlaceHolder ID="ph" runat="server" />
        </telerik:RadAjaxPanel>
        <uc:Footer ID="cFooter" runat="server" />
    </form>
</body>
</html>
