<%@ Page Language="VB" AutoEventWireup="false" Inherits="Zendanex.admin_login" %>
<html>
<head><meta charset="utf-8"><title>管理登录</title></head>
<body>
<% toolbar() %>
<form method="post" action="admin_login.aspx">
<table align="center">
<tr><td>用户名</td><td><input name="adminname"></td></tr>
<tr><td>密码</td><td><input type="password" name="adminpwd"></td></tr>
<tr><td>验证码</td><td><input name="yzm" size="4"> <img src="admin_verifyimg.aspx"></td></tr>
<tr><td colspan="2"><%= strerror %> <input type="submit" value="登录"></td></tr>
</table>
</form>
