<%@ Page Language="VB" AutoEventWireup="false" Inherits="Zendanex.admin_guestreply" %>
<html>
<head><meta charset="utf-8"><title>回复留言</title></head>
<body>
<form method="post" action="admin_guestbook.aspx?action=saveadminreply&id=<%= Server.UrlEncode(Request.QueryString("id")) %>">
回复内容<br><textarea name="GuestContent" rows="8" cols="60"></textarea><br>
<input type="submit" value="回复">
</form>
