<%@ Control Language="C#" AutoEventWireup="false" Inherits="web.BOTTOM" %>
<hr /><p>brinolin</p>
