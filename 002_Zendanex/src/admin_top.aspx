<%@ Page Language="VB" AutoEventWireup="false" Inherits="Zendanex.admin_top" %>
<html>
<head><meta charset="utf-8"><title>管理</title></head>
<body>
<b>Zendanex 管理中心</b> <a href="default.aspx" target="_top">网站首页</a>
