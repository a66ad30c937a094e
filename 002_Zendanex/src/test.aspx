<%@ Page Language="VB" AutoEventWireup="false" Inherits="Zendanex.test" %>
<html>
<head><meta charset="utf-8"><title>test</title></head>
<body>
<form runat="server">
<asp:DropDownList id="DropDown1" runat="server" /> <asp:DropDownList id="DropDown2" runat="server" /> <asp:DropDownList id="DropDown3" runat="server" />
<asp:CheckBox id="Check1" runat="server" /> <asp:LinkButton id="Button1" runat="server" Text="Button1" />
</form>
