<%@ Page Language="VB" AutoEventWireup="false" Inherits="Zendanex.search" %>
<html>
<head><meta charset="utf-8"><title>搜索 - <%= myConst("sitename") %></title></head>
<body>
<% toolbar() %>
<% SearchBar() %>
<asp:DataList id="Slist" runat="server" Width="98%">
<ItemTemplate><a href="show.aspx?id=<%# Container.DataItem("articleid") %>&cid=<%# Container.DataItem("classid") %>"><%# Container.DataItem("title") %></a> <%# Container.DataItem("dateandtime") %> (<%# Container.DataItem("hits") %>)<br><%# Container.DataItem("summary") %></ItemTemplate>
</asp:DataList>
<%= dh %>
