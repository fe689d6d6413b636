<%@ Page Language="C#" AutoEventWireup="false" Inherits="web.list1" %>
<html>
<head><title>brinolin</title></head>
<body>
<form runat="server">
<p><a href="default.aspx">首页</a></p>
<h2><asp:Label id="lb_title1" runat="server" /></h2>
<asp:DataGrid id="MyDataGrid" runat="server" AutoGenerateColumns="false" AllowPaging="true" PageSize="10" OnPageIndexChanged="Grid_Change">
<Columns>
<asp:HyperLinkColumn HeaderText="标题" DataTextField="title" DataNavigateUrlField="id" DataNavigateUrlFormatString="show1.aspx?classname={0}" />
<asp:BoundColumn HeaderText="日期" DataField="adddate" />
</Columns>
</asp:DataGrid>
<asp:Label id="lblcurrentindex" runat="server" /><asp:Label id="lblpagecount" runat="server" />
</form>
</body>
</html>
