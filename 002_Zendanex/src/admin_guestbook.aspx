<%@ Page Language="VB" AutoEventWireup="false" Inherits="Zendanex.admin_guestbook" %>
<html>
<head><meta charset="utf-8"><title>留言管理</title></head>
<body>
<form method="post" action="admin_guestbook.aspx">搜索留言 <input name="keyword"> <input type="submit" value="搜索"></form>
<%= guestinfo %>
<asp:DataList id="dlAll" runat="server" Width="100%">
<ItemTemplate>
<table width="100%" border="1" cellspacing="0">
<tr><td><%# Container.DataItem("GuestName") %> <%# Container.DataItem("GuestSex") %> <%# Container.DataItem("GuestType") %> <%# Container.DataItem("GuestDatetime") %> IP:<%# Container.DataItem("GuestIP") %></td>
<td align="right"><%# bdinfo(Container.ItemIndex) %>
<a href="admin_guestreply.aspx?id=<%# Container.DataItem("GuestId") %>"><img border="0" src="pic/guestbook/edit.gif" alt="回复"></a>
<a href="admin_guestbook.aspx?action=del&id=<%# Container.DataItem("GuestId") %>"><img border="0" src="pic/guestbook/del.gif" alt="删除"></a></td></tr>
<tr><td colspan="2"><b><%# Container.DataItem("GuestTitle") %></b><br><%# Container.DataItem("GuestContent") %></td></tr>
<tr><td colspan="2"><%# Container.DataItem("GuestReplyAdmin") %><br><%# Container.DataItem("GuestReply") %></td></tr>
</table>
</ItemTemplate>
</asp:DataList>
<%= dh %>
