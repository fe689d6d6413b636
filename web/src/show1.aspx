<%@ Page Language="C#" AutoEventWireup="false" Inherits="web.show1" %>
<html>
<head><title>brinolin</title></head>
<body>
<p><a href="default.aspx">首页</a></p>
<h2><%= title %></h2>
<p>日期: <%= date1 %> 点击: <%= hints %></p>
<div><%= content %></div>
</body>
</html>
