<%@ Page Language="VB" AutoEventWireup="false" Inherits="Zendanex.downshow1" %>
<html>
<head><meta charset="utf-8"><title><%= softinfo("sname") %> - <%= myConst("sitename") %></title></head>
<body>
<% toolbar() %>
<div><% StepPath() %></div>
<form id="Form1" runat="server">
<table width="98%" align="center" border="0">
<tr>
<td valign="top" width="200">
<div class="tdbg-dark"><% getclass() %></div>
<% gc() %>
<div class="tdbg-dark">热门软件</div>
<% Bindnews(hotlist) %>
<asp:DataList id="hotlist" runat="server">
<ItemTemplate><a href="downshow.aspx?id=<%# Container.DataItem("sid") %>&cid=<%# Container.DataItem("classid") %>"><%# Container.DataItem("sname") %></a></ItemTemplate>
</asp:DataList>
</td>
<td valign="top">
<h2 id="sname"><%= softinfo("sname") %></h2>
<div>大小：<%= softinfo("sbig") %> 类型：<%= softinfo("stype") %> 语言：<%= softinfo("syy") %> 平台：<%= softinfo("spt") %> 星级：<%= softinfo("sstar") %></div>
<div>来源：<%= softinfo("sfrom") %> 开发：<%= softinfo("scom") %> 日期：<%= softinfo("sdate") %> 下载次数：<span id="shit"><%= softinfo("shit") %></span></div>
<div><%= softinfo("sinfo") %></div>
<div>下载地址：<% downloadadd() %>
<asp:LinkButton id="dz1" runat="server" Enabled="False" />
<asp:LinkButton id="dz2" runat="server" Enabled="False" />
<asp:LinkButton id="dz3" runat="server" Enabled="False" />
<asp:LinkButton id="dz4" runat="server" Enabled="False" />
<asp:LinkButton id="dz5" runat="server" Enabled="False" />
</div>
<div class="tdbg-dark">相关软件</div>
<% downkey() %>
</td>
</tr>
</table>
</form>
