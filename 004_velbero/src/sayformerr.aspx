<%@ Page Language="C#" %>
<html>
<head><meta charset="utf-8"><title>发表失败</title></head>
<body>
<p>发表失败，请返回重试。</p>
<a href="javascript:history.back()">返回</a> <a href="bbs_index.aspx">论坛首页</a>
