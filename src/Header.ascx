<%@ Control AutoEventWireup="false" Inherits="Admin.Header" %>
<meta charset="utf-8" />
<meta name="viewport" content="width=device-width, initial-scale=1" />
<title><asp:PlaceHolder ID="phTitle" runat="server" /></title>
<asp:PlaceHolder ID="phMeta" runat="server" />
<asp:PlaceHolder ID="phSkripty" runat="server" />
