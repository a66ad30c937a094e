<%@ Page Language="VB" AutoEventWireup="false" Inherits="Zendanex.admin_reset" %>
<html>
<head><meta charset="utf-8"><title>重新统计</title></head>
<body>
<form id="Form1" runat="server">
<asp:Label id="Labxx" runat="server" /><br>
<asp:Button id="Btnjs" runat="server" Text="重新统计" />
</form>
