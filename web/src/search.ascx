<%@ Control Language="C#" AutoEventWireup="false" Inherits="web.search" %>
<p><asp:TextBox id="KeywordBox" runat="server" /> <asp:Button id="search1" runat="server" Text="搜索" OnClick="s_click" /></p>
