<%@ Control Language="C#" AutoEventWireup="false" Inherits="web.ArticleFormControl" %>
<p>标题: <asp:TextBox id="title" runat="server" />
<asp:RequiredFieldValidator id="Requiredfieldvalidator1" runat="server" ControlToValidate="title" ErrorMessage="*" /></p>
<p>分类: <asp:DropDownList id="dsort" runat="server">
<asp:ListItem>ASP技术</asp:ListItem>
<asp:ListItem>HTML技术</asp:ListItem>
<asp:ListItem>ASP.NET技术</asp:ListItem>
<asp:ListItem>新闻中心</asp:ListItem>
<asp:ListItem>笑话</asp:ListItem>
<asp:ListItem>感人故事</asp:ListItem>
</asp:DropDownList></p>
<p><asp:TextBox id="content" runat="server" TextMode="MultiLine" Rows="15" Columns="60" /></p>
<asp:Button id="SubmitButton" runat="server" Text="提交" OnClick="sbt1_click" />
<asp:Button id="Button2" runat="server" Text="清除" OnClick="cc_click" CausesValidation="false" />
<asp:Label id="MessageLabel" runat="server" />
