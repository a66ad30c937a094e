<%@ Page Language="VB" AutoEventWireup="false" Inherits="Zendanex.show" %>
<html>
<head><meta charset="utf-8"><title><%= newRow("title") %> - <%= myConst("sitename") %></title></head>
<body>
<% toolbar() %>
<div><% StepPath() %></div>
<h2 id="title"><%= newRow("title") %></h2>
<div>作者：<%= newRow("writer") %> 来源：<%= newRow("writefrom") %> 时间：<%= newRow("dateandtime") %> 点击：<span id="hits"><%= newRow("hits") %></span></div>
<div id="content"><asp:Label id="BodyLabel" runat="server" /></div>
<asp:Label id="Labpage" runat="server" />
<asp:Literal id="NextLink" runat="server" />
<div class="tdbg-dark">相关文章</div>
<table id="relate"><% RelateNews(16) %></table>
<div class="tdbg-dark">评论</div>
<% Remarks(10) %>
<asp:Repeater id="myRepeater" runat="server">
<ItemTemplate><div class="remark"><%# Container.DataItem("username") %> (<%# Container.DataItem("dateandtime") %>)：<%# Container.DataItem("body") %></div></ItemTemplate>
</asp:Repeater>
<form method="post" action="remark.aspx?id=<%= newRow("articleid") %>">
名字：<input name="username"> <input type="hidden" name="face" value="1"><br>
<textarea name="body" rows="4" cols="50"></textarea><br>
<input type="submit" value="发表评论">
</form>
