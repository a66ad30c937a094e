<%@ Page Language="VB" AutoEventWireup="false" Inherits="Zendanex.list" %>
<html>
<head><meta charset="utf-8"><title><% getclass() %> - <%= myConst("sitename") %></title></head>
<body>
<% toolbar() %>
<% SearchBar() %>
<div><% StepPath() %></div>
<table width="98%" align="center" border="0">
<tr>
<td valign="top" width="200">
<% gc() %>
<div class="tdbg-dark">热门文章</div>
<% Bindnews(hotlist) %>
<asp:DataList id="hotlist" runat="server">
<ItemTemplate><a href="show.aspx?id=<%# Container.DataItem("articleid") %>&cid=<%# Container.DataItem("classid") %>"><%# Container.DataItem("title") %></a> (<%# Container.DataItem("hits") %>)</ItemTemplate>
</asp:DataList>
</td>
<td valign="top">
<asp:Literal id="nameLiteral" runat="server" />
<asp:DataList id="newslist" runat="server" Width="100%">
<ItemTemplate><a href="show.aspx?id=<%# Container.DataItem("articleid") %>&cid=<%# Container.DataItem("classid") %>"><%# Container.DataItem("title") %></a> <%# Container.DataItem("dateandtime") %> (<%# Container.DataItem("hits") %>)<br><%# Container.DataItem("summary") %></ItemTemplate>
</asp:DataList>
<%= dh %>
</td>
</tr>
</table>
