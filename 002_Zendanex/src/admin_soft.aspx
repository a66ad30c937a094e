<%@ Page Language="VB" AutoEventWireup="false" Inherits="Zendanex.admin_soft" %>
<html>
<head><meta charset="utf-8"><title>软件管理</title></head>
<body>
<form id="Form1" runat="server">
栏目 <asp:DropDownList id="Droclass" runat="server" AutoPostBack="True" />
<asp:Button id="Button1" runat="server" Text="刷新" /><br>
<asp:DataGrid id="Datashow" runat="server" AutoGenerateColumns="False">
<Columns>
<asp:BoundColumn DataField="sid" HeaderText="ID" />
<asp:BoundColumn DataField="classid" HeaderText="栏目" />
<asp:BoundColumn DataField="sname" HeaderText="软件名称" />
<asp:BoundColumn DataField="sdate" HeaderText="日期" />
<asp:ButtonColumn CommandName="Delete" Text="删除" />
</Columns>
</asp:DataGrid>
</form>
