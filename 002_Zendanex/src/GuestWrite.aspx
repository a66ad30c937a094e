<%@ Page Language="VB" AutoEventWireup="false" Inherits="Zendanex.GuestWrite" %>
<html>
<head><meta charset="utf-8"><title><%= myConst("sitename") %> - 签写留言</title></head>
<body>
<div class="tdbg-dark"><img src="<%= style("PicBullet") %>"> 签写留言 [<a href="guestbook.aspx">查看留言</a>]</div>
<form method="post" action="guestbook.aspx?action=savewrite">
姓名: <input name="GuestName" value="<%= Session("name") %>">
性别: <input type="radio" name="GuestSex" value="1" checked>男 <input type="radio" name="GuestSex" value="0">女<br>
Email: <input name="GuestEmail"> 主页: <input name="GuestHomepage"><br>
QQ: <input name="GuestOicq"> MSN: <input name="GuestMsn"> ICQ: <input name="GuestIcq"><br>
头像: <select name="Image"><option>1</option><option>2</option><option>3</option></select>
表情: <select name="GuestFace"><option>1</option><option>2</option><option>3</option></select>
<select name="GuestIsPrivate"><option value="False">公开留言</option><option value="True">隐藏留言</option></select><br>
标题: <input name="GuestTitle"><br>
<textarea name="GuestContent" rows="8" cols="60"></textarea><br>
<input type="checkbox" name="reg" value="1">同时注册为会员: 密码 <input type="password" name="psw"> 密码提示问题 <input name="question"> 答案 <input name="answer"><br>
<input type="submit" value="提交留言">
</form>
