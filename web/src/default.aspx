<%@ Page Language="C#" AutoEventWireup="false" Inherits="web.default1" EnableEventValidation="false" %>
<%@ Register TagPrefix="uc" TagName="top" Src="top.ascx" %>
<%@ Register TagPrefix="uc" TagName="banner" Src="banner.ascx" %>
<%@ Register TagPrefix="uc" TagName="logon" Src="logon.ascx" %>
<%@ Register TagPrefix="uc" TagName="search" Src="search.ascx" %>
<%@ Register TagPrefix="uc" TagName="ballot" Src="toupiao.ascx" %>
<%@ Register TagPrefix="uc" TagName="bottom" Src="bottom.ascx" %>
<html>
<head><title>brinolin</title></head>
<body>
<form runat="server">
<uc:top runat="server" />
<uc:banner runat="server" />
<asp:Label id="lb_welcome" runat="server" />
<uc:logon id="logon1" runat="server" />
<asp:Button id="AddArticleButton" runat="server" Text="添加文章" OnClick="adda_click" />
<uc:search id="search1" runat="server" />
<h3><a href="list1.aspx?sort=a">ASP技术</a></h3>
<asp:DataList id="dlasp1" runat="server"><ItemTemplate><a href='show1.aspx?classname=<%# DataBinder.Eval(Container.DataItem, "id") %>'><%# DataBinder.Eval(Container.DataItem, "title") %></a></ItemTemplate></asp:DataList>
<h3><a href="list1.aspx?sort=h">HTML技术</a></h3>
<asp:DataList id="HtmlList" runat="server"><ItemTemplate><a href='show1.aspx?classname=<%# DataBinder.Eval(Container.DataItem, "id") %>'><%# DataBinder.Eval(Container.DataItem, "title") %></a></ItemTemplate></asp:DataList>
<h3><a href="list1.aspx?sort=n">新闻中心</a></h3>
<asp:DataList id="NewsList" runat="server"><ItemTemplate><a href='show1.aspx?classname=<%# DataBinder.Eval(Container.DataItem, "id") %>'><%# DataBinder.Eval(Container.DataItem, "title") %></a></ItemTemplate></asp:DataList>
<h3><a href="list1.aspx?sort=t">ASP.NET技术</a></h3>
<asp:DataList id="dlnet1" runat="server"><ItemTemplate><a href='show1.aspx?classname=<%# DataBinder.Eval(Container.DataItem, "id") %>'><%# DataBinder.Eval(Container.DataItem, "title") %></a></ItemTemplate></asp:DataList>
<h3><a href="list1.aspx?sort=x">笑话</a></h3>
<asp:DataList id="JokeList" runat="server"><ItemTemplate><a href='show1.aspx?classname=<%# DataBinder.Eval(Container.DataItem, "id") %>'><%# DataBinder.Eval(Container.DataItem, "title") %></a></ItemTemplate></asp:DataList>
<h3><a href="list1.aspx?sort=g">感人故事</a></h3>
<asp:DataList id="StoryList" runat="server"><ItemTemplate><a href='show1.aspx?classname=<%# DataBinder.Eval(Container.DataItem, "id") %>'><%# DataBinder.Eval(Container.DataItem, "title") %></a></ItemTemplate></asp:DataList>
<h3>热门文章</h3>
<asp:DataList id="dlhot1" runat="server"><ItemTemplate><a href='show1.aspx?classname=<%# DataBinder.Eval(Container.DataItem, "id") %>'><%# DataBinder.Eval(Container.DataItem, "title") %></a></ItemTemplate></asp:DataList>
<uc:ballot id="ballot1" runat="server" />
<uc:bottom runat="server" />
</form>
</body>
</html>
