<%@ Page Language="VB" AutoEventWireup="false" Inherits="Zendanex.admin_move" %>
<html>
<head><meta charset="utf-8"><title>文章转移</title></head>
<body>
<form id="Form1" runat="server">
把栏目 <asp:DropDownList id="Droyuan" runat="server" /> 的所有文章转移到
<asp:DropDownList id="Dromd" runat="server" />
<asp:Button id="Btnzy" runat="server" Text="转移" /><br>
<asp:Label id="Labinfo" runat="server" />
</form>
