<%@ Page Language="VB" AutoEventWireup="false" Inherits="Zendanex.admin_upimg" %>
<html>
<head><meta charset="utf-8"><title>上传图片</title></head>
<body>
<form id="Form1" runat="server" enctype="multipart/form-data">
<input type="file" id="uplTheFile" runat="server"><br>
<asp:CheckBox id="Chkshow" runat="server" Text="插入到内容" Checked="True" />
<asp:CheckBox id="chkslt" runat="server" Text="生成缩略图作标题图片" />
<asp:CheckBox id="Chkonly" runat="server" Text="只生成缩略图" /><br>
水印文字 <asp:TextBox id="Txt" runat="server" /><br>
<asp:Button id="Btnup" runat="server" Text="上传" /><br>
<asp:Label id="fileinfo" runat="server" Visible="False" Text="上传成功" /><br>
图片地址 <asp:TextBox id="Txtfileadd" runat="server" /><br>
缩略图 <asp:TextBox id="Txtslt" runat="server" />
</form>
