<%@ Page Language="VB" AutoEventWireup="false" Inherits="Zendanex.admin_classadd" %>
<html>
<head><meta charset="utf-8"><title>添加栏目</title></head>
<body>
<form id="Form1" runat="server">
类型 <asp:DropDownList id="typeid" runat="server" /><br>
上级栏目 <asp:DropDownList id="classid" runat="server" /><br>
栏目名称 <asp:TextBox id="classname" runat="server" />
<asp:RequiredFieldValidator id="RequiredFieldValidator1" runat="server" ControlToValidate="classname" ErrorMessage="请输入栏目名称" /><br>
链接地址 <asp:TextBox id="cUrl" runat="server" /><br>
首页条数 <asp:TextBox id="cBindNum" runat="server" Text="0" />
<asp:CompareValidator id="CompareValidator1" runat="server" ControlToValidate="cBindNum" Operator="DataTypeCheck" Type="Integer" ErrorMessage="请输入数字" /><br>
<asp:CheckBox id="canadd" runat="server" Text="可添加文章" />
<asp:CheckBox id="cinNav" runat="server" Text="显示在导航" />
<asp:CheckBox id="cInBar" runat="server" Text="显示在菜单栏" />
<asp:CheckBox id="cTempid" runat="server" Text="使用模板" /><br>
Logo <asp:TextBox id="logo" runat="server" /><br>
新闻广告 <asp:TextBox id="NewsAd" runat="server" TextMode="MultiLine" /><br>
头部广告 <asp:TextBox id="HeadAd" runat="server" TextMode="MultiLine" /><br>
<asp:Button id="Upload" runat="server" Text="添加" />
</form>
