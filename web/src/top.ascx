<%@ Control Language="C#" AutoEventWireup="false" Inherits="web.top" %>
<h1>brinolin</h1>
