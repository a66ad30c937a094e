<%@ Page Language="VB" AutoEventWireup="false" Inherits="Zendanex.admin_classlist" %>
<html>
<head><meta charset="utf-8"><title>栏目管理</title></head>
<body>
<form id="Form1" runat="server">
<asp:DataGrid id="Datashow" runat="server" AutoGenerateColumns="False">
<Columns>
<asp:TemplateColumn HeaderText="ID">
<ItemTemplate> <asp:Label id="LabclassID" runat="server" Text='<%# Container.DataItem("classID") %>' /></ItemTemplate>
<EditItemTemplate> <asp:TextBox id="TxtclassID" runat="server" Text='<%# Container.DataItem("classID") %>' /></EditItemTemplate>
</asp:TemplateColumn>
<asp:TemplateColumn HeaderText="排序">
<ItemTemplate><%# Container.DataItem("orderID") %></ItemTemplate>
<EditItemTemplate> <asp:TextBox id="TxtorderID" runat="server" Text='<%# Container.DataItem("orderID") %>' /></EditItemTemplate>
</asp:TemplateColumn>
<asp:BoundColumn DataField="class" HeaderText="栏目名称" />
<asp:TemplateColumn HeaderText="上级ID">
<ItemTemplate><%# Container.DataItem("parentID") %></ItemTemplate>
<EditItemTemplate> <asp:TextBox id="TxtparentID" runat="server" Text='<%# Container.DataItem("parentID") %>' /></EditItemTemplate>
</asp:TemplateColumn>
<asp:TemplateColumn HeaderText="链接">
<ItemTemplate><%# Container.DataItem("cUrl") %></ItemTemplate>
<EditItemTemplate><asp:TextBox id="TxtcUrl" runat="server" Text='<%# Container.DataItem("cUrl") %>' /></EditItemTemplate>
</asp:TemplateColumn>
<asp:TemplateColumn HeaderText="菜单栏">
<ItemTemplate> <asp:CheckBox id="ChkcInBar" runat="server" Enabled="False" Checked='<%# Container.DataItem("cInBar") %>' /></ItemTemplate>
<EditItemTemplate> <asp:CheckBox id="ChkcInBar" runat="server" Checked='<%# Container.DataItem("cInBar") %>' /></EditItemTemplate>
</asp:TemplateColumn>
<asp:TemplateColumn HeaderText="导航">
<ItemTemplate> <asp:CheckBox id="ChkcInNav" runat="server" Enabled="False" Checked='<%# Container.DataItem("cInNav") %>' /></ItemTemplate>
<EditItemTemplate> <asp:CheckBox id="ChkcInNav" runat="server" Checked='<%# Container.DataItem("cInNav") %>' /></EditItemTemplate>
</asp:TemplateColumn>
<asp:EditCommandColumn EditText="编辑" UpdateText="更新" CancelText="取消" />
<asp:ButtonColumn CommandName="Delete" Text="删除" />
</Columns>
</asp:DataGrid>
<asp:Button id="gx" runat="server" Text="更新缓存" />
</form>
