<%@ Page Language="VB" AutoEventWireup="false" Inherits="Zendanex.downlist1" %>
<html>
<head><meta charset="utf-8"><title><% getclass() %> - <%= myConst("sitename") %></title></head>
<body>
<% toolbar() %>
<form action="softsearch.aspx" method="get"><input type="hidden" name="Where" value="sname"><input name="Keyword"> <input type="submit" value="软件搜索"></form>
<div><% StepPath() %></div>
<table width="98%" align="center" border="0">
<tr>
<td valign="top" width="200">
<% gc() %>
<div class="tdbg-dark">热门软件</div>
<asp:DataList id="hitlist" runat="server">
<ItemTemplate><a href="downshow.aspx?id=<%# Container.DataItem("sid") %>&cid=<%# Container.DataItem("classid") %>"><%# Container.DataItem("sname") %></a></ItemTemplate>
</asp:DataList>
</td>
<td valign="top">
<asp:DataList id="SoftList" runat="server" Width="100%">
<ItemTemplate><a href="downshow.aspx?id=<%# Container.DataItem("sid") %>"><%# Container.DataItem("sname") %></a> <%# Container.DataItem("sdate") %> 大小：<%# Container.DataItem("sbig") %> 下载：<%# Container.DataItem("shit") %> 星级：<%# Container.DataItem("sstar") %></ItemTemplate>
</asp:DataList>
<%= dh %>
</td>
</tr>
</table>
