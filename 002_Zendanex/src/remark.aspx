<%@ Page Language="VB" AutoEventWireup="false" Inherits="Zendanex.remark" %>
<html>
<head><meta charset="utf-8"><title>评论</title></head>
<body>
<a href="show.aspx?id=<%= Server.UrlEncode(Request.QueryString("id")) %>">返回文章</a>
<% Remarks(50) %>
<asp:Repeater id="myRepeater" runat="server">
<ItemTemplate><div class="remark"><%# Container.DataItem("username") %> (<%# Container.DataItem("dateandtime") %>)：<%# Container.DataItem("body") %></div></ItemTemplate>
</asp:Repeater>
<form method="post">
名字：<input name="username"> <input type="hidden" name="face" value="1"><br>
<textarea name="body" rows="4" cols="50"></textarea><br>
<input type="submit" value="发表评论">
</form>
