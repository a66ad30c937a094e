<%@ Page Language="C#" AutoEventWireup="false" Inherits="velbero.bbs_view" %>
<%@ Register TagPrefix="dlls" Namespace="dlls.controls" Assembly="dlls" %>
<%@ Import Namespace="System.Data" %>
<html>
<head><meta charset="utf-8"><title><%= Server.HtmlEncode(TopicTitle) %></title>
<script language="javascript">
function playSound(n)
{
}
</script>
</head>
<body>
<form id="Form1" runat="server">
<dlls:UserPanel id="UserPanel1" runat="server" />
<a href="bbs_index.aspx">论坛首页</a> &gt;&gt; <a href="bbs_list.aspx?boardid=<%= MarginID %>">返回主题列表</a> &gt;&gt; <%= Server.HtmlEncode(TopicTitle) %> (查看 <%= HitCnt %> 次)
<dlls:UserPanel id="UserPanel2" runat="server" />
<div><a href="<%= PreUrl %>">上一主题</a> <a href="<%= NexUrl %>">下一主题</a></div>
<dlls:PageCtl id="PageCtl2" runat="server" />
<asp:Repeater id="Repeater1" runat="server">
<HeaderTemplate><table id="contentTable" width="100%" class="tdbg"></HeaderTemplate>
<ItemTemplate>
<tr>
<td valign="top" width="150">
<asp:Repeater runat="server" DataSource='<%# ((DataRowView)Container.DataItem).CreateChildView("postusr") %>'>
<ItemTemplate>
<b><%# Server.HtmlEncode(Eval("name").ToString()) %></b><br>
<img src="<%# GetPicture(Eval("sex").ToString(), Eval("isOnline").ToString()) %>"><br>
<img src="<%# GetLevelImage(Eval("article_cnt").ToString()) %>"><br>
文章：<%# Eval("article_cnt") %>
</ItemTemplate>
</asp:Repeater>
</td>
<td valign="top"><b><%# Server.HtmlEncode(Eval("Topic").ToString()) %></b> <%# Eval("DateAndTime") %><hr><%# ToHTML(Eval("Body").ToString()) %></td>
</tr>
</ItemTemplate>
<FooterTemplate></table></FooterTemplate>
</asp:Repeater>
<span id="lastTime"></span>
<asp:CheckBox id="chkUpdate" runat="server" Text="自动更新" />
<asp:LinkButton id="lnkGoLast" runat="server">最后一页</asp:LinkButton>
<iframe id="newBBSIframe" width="0" height="0" src=""></iframe>
<dlls:OnlineUserList id="OUL" runat="server" KickMinute="5" />
<asp:Panel id="plQuickSay" runat="server">
标题：<asp:TextBox id="txtTitle" runat="server" /><br>
<dlls:UBBColorDivCtl id="UBBColorDivCtl1" runat="server" ControlToEdit="txtContent" />
<asp:TextBox id="txtContent" runat="server" TextMode="MultiLine" Rows="6" Columns="60" />
<asp:RequiredFieldValidator id="RequiredFieldValidator1" runat="server" ControlToValidate="txtContent" ErrorMessage="请输入内容" /><br>
<asp:Button id="btnOK" runat="server" Text="发表回复" />
</asp:Panel>
<dlls:LabelPopup runat="server" />
</form>
