<%@ Page Language="C#" AutoEventWireup="false" Inherits="velbero.template.bbs_index1" %>
<html>
<head><meta charset="utf-8"><title>论坛首页</title></head>
<body>
<% bindall(dlAll); %>
<asp:DataList id="dlAll" runat="server" DataKeyField="boardid" Width="100%">
<ItemTemplate>
<table width="100%">
<tr class="tdbg-dark"><td colspan="4"><b><%# DataBinder.Eval(Container.DataItem, "BoardType") %></b></td></tr>
<% boarddisplay(); %>
</table>
</ItemTemplate>
</asp:DataList>
