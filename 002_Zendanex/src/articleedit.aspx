<%@ Page Language="VB" AutoEventWireup="false" ValidateRequest="false" Inherits="Zendanex.admin_articleedit" %>
<%@ Register TagPrefix="FTB" Namespace="FreeTextBoxControls" Assembly="FreeTextBox" %>
<html>
<head><meta charset="utf-8"><title>修改文章</title>
<script>
function SetBodyImg(img) { document.getElementById("TxtBody").value += img; }
function SetTitleImg(img) { document.getElementById("TitleImg").value = img; }
</script>
</head>
<body>
<form id="Form1" runat="server">
栏目 <asp:DropDownList id="DroClassid" runat="server" /><br>
标题 <asp:TextBox id="TxtTitle" runat="server" />
<asp:RequiredFieldValidator id="RequiredFieldValidator1" runat="server" ControlToValidate="TxtTitle" ErrorMessage="请输入标题" /><br>
标题图片 <asp:TextBox id="TitleImg" runat="server" />
<a href="admin_upimg.aspx" onclick="window.open(this.href, 'upimg', 'width=450,height=300'); return false;">上传图片</a><br>
<asp:CheckBox id="headline" runat="server" Text="头条" />
<asp:CheckBox id="topicid" runat="server" Text="推荐" />
<asp:CheckBox id="highlight" runat="server" Text="醒目" />
<asp:CheckBox id="imgnews" runat="server" Text="图片新闻" /><br>
转向链接 <asp:TextBox id="aUrl" runat="server" /><br>
内容<br><FTB:FreeTextBox id="TxtBody" runat="server" /><br>
摘要 <asp:TextBox id="TxtSummary" runat="server" TextMode="MultiLine" />
<asp:RequiredFieldValidator id="RequiredFieldValidator2" runat="server" ControlToValidate="TxtSummary" ErrorMessage="请输入摘要" /><br>
关键字 <asp:TextBox id="Nkey" runat="server" />
<asp:RequiredFieldValidator id="RequiredFieldValidator3" runat="server" ControlToValidate="Nkey" ErrorMessage="请输入关键字" /><br>
作者 <asp:TextBox id="Writer" runat="server" />
<asp:RequiredFieldValidator id="RequiredFieldValidator4" runat="server" ControlToValidate="Writer" ErrorMessage="请输入作者" /><br>
来源 <asp:TextBox id="Writefrom" runat="server" />
<asp:RequiredFieldValidator id="RequiredFieldValidator5" runat="server" ControlToValidate="Writefrom" ErrorMessage="请输入来源" /><br>
<asp:Button id="Upload" runat="server" Text="保存" />
</form>
