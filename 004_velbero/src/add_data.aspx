<%@ Page Language="C#" AutoEventWireup="false" Inherits="velbero.add_data" %>
<html>
<head><meta charset="utf-8"><title>论坛设置</title></head>
<body>
<form runat="server">
名称：<asp:TextBox id="txtname" runat="server" /><br>
内容：<asp:TextBox id="txtvalue" runat="server" TextMode="MultiLine" Rows="6" Columns="60" /><br>
<asp:Button id="Button1" runat="server" Text="保存" />
<asp:Button id="Button2" runat="server" Text="读取" />
</form>
