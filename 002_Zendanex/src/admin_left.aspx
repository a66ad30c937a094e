<%@ Page Language="VB" AutoEventWireup="false" Inherits="Zendanex.admin_left" %>
<html>
<head><meta charset="utf-8"><title>管理菜单</title></head>
<body>
<a href="admin_main.aspx" target="main">管理首页</a><br>
<a href="admin_classadd.aspx" target="main">添加栏目</a><br>
<a href="admin_classlist.aspx" target="main">栏目管理</a><br>
<a href="admin_move.aspx" target="main">文章转移</a><br>
<a href="admin_reset.aspx" target="main">重新统计</a><br>
<a href="admin_softAdd.aspx" target="main">添加软件</a><br>
<a href="admin_soft.aspx" target="main">软件管理</a><br>
<a href="admin_guestbook.aspx" target="main">留言管理</a><br>
