<%@ Page Language="VB" AutoEventWireup="false" Inherits="Zendanex.imgindex" %>
<html>
<head><meta charset="utf-8"><title>图片新闻 - <%= myConst("sitename") %></title></head>
<body>
<% toolbar() %>
<asp:Repeater id="RepImg" runat="server">
<ItemTemplate>
<div class="tdbg-dark"><a href="imgnewslist.aspx?cid=<%# Container.DataItem("classID") %>"><%# Container.DataItem("class") %></a></div>
<table><tr><%# bindimg(Container.DataItem("classID")) %></tr></table>
</ItemTemplate>
</asp:Repeater>
