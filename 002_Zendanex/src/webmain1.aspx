<%@ Page Language="VB" AutoEventWireup="false" Inherits="Zendanex.WebMain1" %>
<html>
<head><meta charset="utf-8"><title><%= myConst("sitename") %></title></head>
<body>
<% toolbar() %>
<% SearchBar() %>
<table width="98%" align="center" border="0">
<tr>
<td valign="top" width="200">
<% NavList() %>
<div class="tdbg-dark">公告</div>
<div id="gonggao"><%= ggao() %></div>
<% If LogIning() Then %><div>已登录</div><% Else %><div><a href="login.aspx">会员登录</a> <a href="memberreg.aspx">注册</a></div><% End If %>
</td>
<td valign="top">
<div id="tuijian"><% tj() %></div>
<div id="headline"><% tjimgnews() %><% tjnews() %></div>
<% BindAllNew(dlAll) %>
<asp:DataList id="dlAll" runat="server" RepeatColumns="2" Width="100%">
<ItemTemplate>
<div class="tdbg-dark"><a href="list.aspx?cid=<%# Container.DataItem("classid") %>"><%# Container.DataItem("class") %></a></div>
<% itemlist() %>
</ItemTemplate>
</asp:DataList>
</td>
<td valign="top" width="200">
<div class="tdbg-dark">热门文章</div>
<% Bindnews(dlNews) %>
<asp:DataList id="dlNews" runat="server">
<ItemTemplate><a href="show.aspx?id=<%# Container.DataItem("articleid") %>&cid=<%# Container.DataItem("classid") %>"><%# Container.DataItem("title") %></a> (<%# Container.DataItem("hits") %>)</ItemTemplate>
</asp:DataList>
<div class="tdbg-dark">热门下载</div>
<% Binddown(dlDown) %>
<asp:DataList id="dlDown" runat="server">
<ItemTemplate><a href="downshow.aspx?id=<%# Container.DataItem("sid") %>&cid=<%# Container.DataItem("classid") %>"><%# Container.DataItem("sname") %></a></ItemTemplate>
</asp:DataList>
<asp:HyperLink id="HyperLink1" runat="server" NavigateUrl="default.aspx" />
</td>
</tr>
</table>
