<%@ Page Language="C#" AutoEventWireup="false" Inherits="velbero.DataForm1" %>
<%@ Register TagPrefix="dlls" Namespace="dlls.controls" Assembly="dlls" %>
<html>
<head><meta charset="utf-8"><title>DataForm1</title></head>
<body>
<form runat="server">
<asp:Button id="buttonLoad" runat="server" Text="加载" />
<asp:DataGrid id="masterDataGrid" runat="server" DataSource="<%# objonlineuser %>" DataMember="online" AutoGenerateColumns="false">
<Columns>
<asp:BoundColumn DataField="id" HeaderText="id" />
<asp:BoundColumn DataField="userid" HeaderText="userid" />
<asp:BoundColumn DataField="username" HeaderText="username" />
<asp:BoundColumn DataField="userclass" HeaderText="userclass" />
<asp:BoundColumn DataField="usergroupid" HeaderText="usergroupid" />
<asp:BoundColumn DataField="userhidden" HeaderText="userhidden" />
<asp:BoundColumn DataField="boardid" HeaderText="boardid" />
<asp:BoundColumn DataField="stats" HeaderText="stats" />
<asp:BoundColumn DataField="actCome" HeaderText="actCome" />
<asp:BoundColumn DataField="actforip" HeaderText="actforip" />
<asp:BoundColumn DataField="ip" HeaderText="ip" />
<asp:BoundColumn DataField="browser" HeaderText="browser" />
<asp:BoundColumn DataField="startime" HeaderText="startime" />
<asp:BoundColumn DataField="lastimebk" HeaderText="lastimebk" />
</Columns>
</asp:DataGrid>
<dlls:PageCtl id="PageCtl1" runat="server" />
</form>
