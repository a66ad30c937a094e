<%@ Page Language="VB" AutoEventWireup="false" Inherits="Zendanex.admin_softedit" %>
<html>
<head><meta charset="utf-8"><title>修改软件</title></head>
<body>
<form id="Form1" runat="server" enctype="multipart/form-data">
软件名称 <asp:TextBox id="Textsname" runat="server" />
<asp:RequiredFieldValidator id="RequiredFieldValidator1" runat="server" ControlToValidate="Textsname" ErrorMessage="请输入软件名称" /><br>
栏目 <asp:DropDownList id="Droclassid" runat="server" /><br>
大小 <asp:TextBox id="Textsbig" runat="server" />
<asp:RequiredFieldValidator id="RequiredFieldValidator2" runat="server" ControlToValidate="Textsbig" ErrorMessage="请输入软件大小" /><br>
类型 <asp:DropDownList id="Drostype" runat="server">
<asp:ListItem>国产软件</asp:ListItem><asp:ListItem>国外软件</asp:ListItem><asp:ListItem>汉化软件</asp:ListItem><asp:ListItem>免费软件</asp:ListItem>
</asp:DropDownList><br>
平台 <asp:TextBox id="Textspt" runat="server" Text="Win2000/XP" /><br>
语言 <asp:TextBox id="Textsyy" runat="server" Text="简体中文" /><br>
图片 <asp:TextBox id="Textsimg" runat="server" /><br>
星级 <asp:DropDownList id="Drosstar" runat="server">
<asp:ListItem>1</asp:ListItem><asp:ListItem>2</asp:ListItem><asp:ListItem Selected="True">3</asp:ListItem><asp:ListItem>4</asp:ListItem><asp:ListItem>5</asp:ListItem>
</asp:DropDownList><br>
来源 <asp:TextBox id="Textsfrom" runat="server" /><br>
开发商 <asp:TextBox id="Textscom" runat="server" /><br>
<asp:CheckBox id="Chksmember" runat="server" Text="只允许会员下载" /><br>
简介 <asp:TextBox id="Textsinfo" runat="server" TextMode="MultiLine" />
<asp:RequiredFieldValidator id="RequiredFieldValidator3" runat="server" ControlToValidate="Textsinfo" ErrorMessage="请输入简介" /><br>
上传文件 <input type="file" id="uplTheFile" runat="server"> <asp:Button id="Btnup" runat="server" Text="上传" CausesValidation="False" /> <asp:Label id="mylab" runat="server" /><br>
下载地址1 <asp:TextBox id="Textsadd1" runat="server" /> <asp:CheckBox id="Chks1" runat="server" Text="本地文件" /><br>
下载地址2 <asp:TextBox id="Textsadd2" runat="server" /> <asp:CheckBox id="Chks2" runat="server" Text="本地文件" /><br>
下载地址3 <asp:TextBox id="Textsadd3" runat="server" /> <asp:CheckBox id="Chks3" runat="server" Text="本地文件" /><br>
下载地址4 <asp:TextBox id="Textsadd4" runat="server" /> <asp:CheckBox id="Chks4" runat="server" Text="本地文件" /><br>
下载地址5 <asp:TextBox id="Textsadd5" runat="server" /> <asp:CheckBox id="Chks5" runat="server" Text="本地文件" /><br>
<asp:Button id="Btnenter" runat="server" Text="提交" />
</form>
