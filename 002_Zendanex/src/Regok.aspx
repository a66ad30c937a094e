<%@ Page Language="VB" AutoEventWireup="false" Inherits="Zendanex.Regok" %>
<html>
<head><meta charset="utf-8"><title><%= myConst("sitename") %> - 注册成功</title></head>
<body>
<% toolbar() %>
<div class="tdbg-dark"><img src="<%= style("PicBullet") %>"> 注册成功</div>
<div id="regok">恭喜您注册成功！请 <a href="login.aspx">登录</a>。</div>
