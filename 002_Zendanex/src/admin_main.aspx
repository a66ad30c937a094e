<%@ Page Language="VB" AutoEventWireup="false" Inherits="Zendanex.admin_main" %>
<html>
<head><meta charset="utf-8"><title>管理首页</title></head>
<body>
<asp:Label id="SysInfo" runat="server" />
<asp:DataList id="myDL" runat="server">
<ItemTemplate><%# Container.DataItem("username") %>: <%# Container.DataItem("addnum") %></ItemTemplate>
</asp:DataList>
