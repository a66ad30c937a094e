<%@ Page Language="VB" AutoEventWireup="false" Inherits="Zendanex.login" %>
<html>
<head><meta charset="utf-8"><title><%= myConst("sitename") %> - 会员登录</title></head>
<body>
<% toolbar() %>
<div class="tdbg-dark"><img src="<%= style("PicBullet") %>"> 会员登录</div>
<% If LogIning() Then %>
<div id="logined">欢迎 <%= Session("name") %>，您已登录。<% If formuri <> "" Then %><a href="<%= formuri %>">返回</a> <% End If %><a href="guestbook.aspx">留言本</a> <a href="logout.aspx">退出登录</a></div>
<% Else %>
<% If Request.Form("memberName") <> "" Then %><div id="loginerror"><%= lang("login_fail") %></div><% End If %>
<form method="post" action="login.aspx?url=<%= Server.UrlEncode(formuri) %>">
用户名: <input name="memberName"> 密码: <input type="password" name="memberPass">
<select name="keepLogin"><option value="">不保存</option><option value="day">一天</option><option value="week">一周</option><option value="month">一月</option><option value="year">一年</option></select>
<input type="submit" value="登录"> <a href="memberreg.aspx">注册</a>
</form>
<% End If %>
