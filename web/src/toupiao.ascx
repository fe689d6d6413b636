<%@ Control Language="C#" AutoEventWireup="false" Inherits="web.ballot" %>
<h3>投票</h3>
<p><asp:RadioButton id="Option1" runat="server" GroupName="vote" Text="选项1" /> <asp:Label id="VoteLabel1" runat="server" /></p>
<p><asp:RadioButton id="Option2" runat="server" GroupName="vote" Text="选项2" /> <asp:Label id="VoteLabel2" runat="server" /></p>
<p><asp:RadioButton id="Option3" runat="server" GroupName="vote" Text="选项3" /> <asp:Label id="VoteLabel3" runat="server" /></p>
<p><asp:RadioButton id="Option4" runat="server" GroupName="vote" Text="选项4" /> <asp:Label id="VoteLabel4" runat="server" /></p>
<p><asp:RadioButton id="Option5" runat="server" GroupName="vote" Text="选项5" /> <asp:Label id="VoteLabel5" runat="server" /></p>
<p><asp:RadioButton id="Option6" runat="server" GroupName="vote" Text="选项6" /> <asp:Label id="VoteLabel6" runat="server" /></p>
<p><asp:RadioButton id="Option7" runat="server" GroupName="vote" Text="选项7" /> <asp:Label id="VoteLabel7" runat="server" /></p>
<asp:Button id="VoteButton" runat="server" Text="投票" OnClick="bt_click" />
