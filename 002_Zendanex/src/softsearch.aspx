<%@ Page Language="VB" AutoEventWireup="false" Inherits="Zendanex.softsearch" %>
<html>
<head><meta charset="utf-8"><title>软件搜索 - <%= myConst("sitename") %></title></head>
<body>
<% toolbar() %>
<asp:DataList id="Slist" runat="server" Width="98%">
<ItemTemplate><a href="downshow.aspx?id=<%# Container.DataItem("sid") %>"><%# Container.DataItem("sname") %></a> <%# Container.DataItem("sdate") %> 大小：<%# Container.DataItem("sbig") %> 下载：<%# Container.DataItem("shit") %> 星级：<%# Container.DataItem("sstar") %></ItemTemplate>
</asp:DataList>
<%= dh %>
