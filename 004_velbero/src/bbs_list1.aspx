<%@ Page Language="C#" AutoEventWireup="false" Inherits="velbero.bbs_list1" %>
<%@ Register TagPrefix="dlls" Namespace="dlls.controls" Assembly="dlls" %>
<html>
<head><meta charset="utf-8"><title>主题列表</title></head>
<body>
<form runat="server">
<a href="bbs_index.aspx">论坛首页</a> <dlls:UserPanel id="UserPanel2" runat="server" />
<dlls:PageCtl id="PageCtl1" runat="server" />
<table width="100%">
<tr class="tdbg-dark"><td></td><td>主题</td><td>作者</td><td>回复/人气</td><td>最后发表</td></tr>
<asp:Repeater id="Repeater1" runat="server">
<ItemTemplate>
<tr class="tdbg">
<td><img src="<%# GetTopicImage(Eval("istop").ToString(), Eval("isbest").ToString()) %>"></td>
<td><%# GetOpenImgHtml(Eval("Child").ToString(), Eval("TopicID").ToString()) %> <a href="bbs_view.aspx?board_id=<%# Eval("BoardID") %>&topic_id=<%# Eval("TopicID") %>"><%# Server.HtmlEncode(Eval("Title").ToString()) %></a></td>
<td><%# Server.HtmlEncode(Eval("PostUserName").ToString()) %></td>
<td><%# Eval("Child") %>/<%# Eval("hits") %></td>
<td><%# Eval("LastPostTime") %> | <%# Server.HtmlEncode(GetLastPostUser(Eval("LastPost").ToString())) %></td>
</tr>
<tr id="topicTR<%# Eval("TopicID") %>" style="display:none"><td></td><td colspan="4" id="topicTD<%# Eval("TopicID") %>"></td></tr>
</ItemTemplate>
</asp:Repeater>
</table>
<iframe id="childbbsframe" name="childbbsframe" width="0" height="0" src=""></iframe>
<dlls:OnlineUserList id="ONL" runat="server" KickMinute="5" />
<dlls:LabelPopup runat="server" />
</form>
