<%@ Page Language="C#" AutoEventWireup="false" Inherits="web.reg" %>
<html>
<head><title>brinolin</title></head>
<body>
<form id="form1" runat="server">
<p>用户名: <asp:TextBox id="usern" runat="server" /></p>
<p>密码: <asp:TextBox id="PasswordBox" runat="server" /></p>
<p>确认密码: <asp:TextBox id="ConfirmPasswordBox" runat="server" /></p>
<p>QQ: <asp:TextBox id="QqBox" runat="server" /></p>
<p>网站: <asp:TextBox id="WebsiteBox" runat="server" /></p>
<p>邮箱: <asp:TextBox id="MailBox" runat="server" /></p>
<asp:Button id="SubmitButton" runat="server" Text="注册" OnClick="sbt_click" />
<asp:Button id="Button1" runat="server" Text="清除" OnClick="cc_click" />
<asp:Label id="MessageLabel" runat="server" />
</form>
</body>
</html>
