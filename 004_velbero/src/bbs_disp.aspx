<%@ Page Language="C#" AutoEventWireup="false" Inherits="velbero.bbs_disp" %>
<html>
<head><meta charset="utf-8"><title><%= myconst["sitename"] %></title></head>
<body>
<a href="bbs_list.aspx?boardid=<%= Request.QueryString["boardid"] %>">返回主题列表</a>
