<%@ Control Language="C#" AutoEventWireup="false" Inherits="web.banner" %>
<p>文章 · 技术 · 故事</p>
