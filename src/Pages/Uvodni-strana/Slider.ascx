<%@ Control AutoEventWireup="false" Inherits="Admin.UvodniStrana_Slider_Seznam" %>
<telerik:RadAjaxPanel ID="ajax" runat="server">
    <asp:PlaceHolder ID="phFormContainer" runat="server">
        <div class="row">
            <div class="col-xs-12 form-controls"><asp:Button ID="cmdNovy" runat="server" Text="Nový snímek" AccessKey="A" CssClass="btn btn-primary" /></div>
        </div>
        <asp:PlaceHolder ID="phTable" runat="server">
            <table class="table"><tbody><asp:PlaceHolder ID="ph" runat="server" /></tbody></table>
        </asp:PlaceHolder>
        <asp:PlaceHolder ID="phNoItem" runat="server" />
        <asp:PlaceHolder ID="phTip" runat="server"><div class="tip">Pořadí snímků změníte přetažením řádku myší.</div></asp:PlaceHolder>
        <asp:PlaceHolder ID="phSort" runat="server" />
    </asp:PlaceHolder>
</telerik:RadAjaxPanel>
