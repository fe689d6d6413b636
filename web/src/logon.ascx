<%@ Control Language="C#" AutoEventWireup="false" Inherits="web.logon" %>
<p>用户名: <asp:TextBox id="UserNameBox" runat="server" />
密码: <asp:TextBox id="PasswordBox" runat="server" />
<asp:Button id="LoginButton" runat="server" Text="登录" OnClick="logon_click" />
<asp:Button id="Button1" runat="server" Text="注册" OnClick="reg_click" /></p>
