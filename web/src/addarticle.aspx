<%@ Page Language="C#" AutoEventWireup="false" Inherits="web.addarticle1" ValidateRequest="false" %>
<%@ Register TagPrefix="uc" TagName="add" Src="add1.ascx" %>
<html>
<head><title>brinolin</title></head>
<body>
<form runat="server">
<p><a href="default.aspx">首页</a></p>
<uc:add id="add1" runat="server" />
</form>
</body>
</html>
