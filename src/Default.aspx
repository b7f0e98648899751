<%@ Page AutoEventWireup="false" Inherits="Admin._Default" %>
<%@ Register TagPrefix="uc" TagName="Header" Src="~/Header.ascx" %>
<%@ Register TagPrefix="uc" TagName="Title" Src="~/Title.ascx" %>
<%@ Register TagPrefix="uc" TagName="TopMenu" Src="~/TopMenu.ascx" %>
<%@ Register TagPrefix="uc" TagName="Footer" Src="~/Footer.ascx" %>
<!DOCTYPE html>
<html>
<head>
    <uc:Header ID="cHeader" runat="server" />
</head>
<body>
    <form id="frmMain" runat="server">
        <telerik:RadScriptManager ID="sm" runat="server" />
        <telerik:RadAjaxManager ID="am" runat="server" />
        <uc:Title ID="cTitle" runat="server" />
        <uc:TopMenu ID="cTopMenu" runat="server" />
        <div class="container-fluid content">
            <asp:PlaceHolder ID="phContent" runat="server" />
        </div>
        <telerik:RadAjaxPanel ID="ajax" runat="server">
            <asp:PlaceHolder ID="ph" runat="server" />
        </telerik:RadAjaxPanel>
        <uc:Footer ID="cFooter" runat="server" />
    </form>
</body>
</html>
