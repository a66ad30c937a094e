<%@ Page Language="VB" AutoEventWireup="false" Inherits="Zendanex.memberreg" %>
<html>
<head><meta charset="utf-8"><title><%= myConst("sitename") %> - 会员注册</title></head>
<body>
<% toolbar() %>
<div class="tdbg-dark"><img src="<%= style("PicBullet") %>"> 会员注册条款</div>
<form runat="server">
<p>请遵守国家法律法规，文明发言。本站有权删除违反条款的内容。</p>
<asp:Button id="btnok" runat="server" Text="我同意" /> <asp:Button id="btncancel" runat="server" Text="不同意" />
</form>
