<%@ Page Language="VB" AutoEventWireup="false" ValidateRequest="false" Inherits="Zendanex.GuestBook" %>
<html>
<head><meta charset="utf-8"><title><%= myConst("sitename") %> - 留言本</title></head>
<body>
<% toolbar() %>
<div class="tdbg-dark"><img src="<%= style("PicBullet") %>"> 留言本 [<a href="GuestWrite.aspx">签写留言</a>] [<a href="guestbook.aspx">查看留言</a>]<% If LogIning() Then %> [<a href="guestbook.aspx?action=user">我的留言</a>]<% End If %></div>
<div id="ggao"><% ggao() %></div>
<form method="post" action="guestbook.aspx">搜索留言: <input name="keyword"> <input type="submit" value="搜索"></form>
<div id="guestinfo"><%= guestinfo %></div>
<% If Request.QueryString("action") = "edit" Then %>
<form method="post" action="guestbook.aspx?action=saveedit&id=<%= Request.QueryString("guestid") %>">
标题: <input name="GuestTitle" value="<%= edittitle %>"><br>
头像: <input name="Image" value="<%= edittx %>"> 表情: <select name="GuestFace"><option>1</option><option>2</option><option>3</option></select>
<select name="GuestIsPrivate"><option value="False">公开留言</option><option value="True">隐藏留言</option></select><br>
<textarea name="GuestContent" rows="8" cols="60"><%= editcontent %></textarea><br>
<input type="submit" value="修改留言">
</form>
<% End If %>
<asp:DataList id="dlAll" runat="server" Width="100%">
<ItemTemplate>
<table width="100%" border="0">
<tr class="tdbg-dark"><td><img src="images/face/<%# Container.DataItem("GuestImages") %>.gif"> <%# Container.DataItem("GuestName") %> <%# Container.DataItem("GuestType") %> <%# Container.DataItem("GuestSex") %> <%# Container.DataItem("GuestDatetime") %> <% Response.Write(bdinfo(i)) %><% i += 1 %></td></tr>
<tr><td><img src="images/emot/em<%# Container.DataItem("GuestFace") %>.gif"> <b><%# Container.DataItem("GuestTitle") %></b></td></tr>
<tr><td><%# Container.DataItem("GuestContent") %></td></tr>
<tr><td><%# Container.DataItem("GuestReplyAdmin") %> <%# Container.DataItem("GuestReply") %></td></tr>
<tr><td>Email: <%# Container.DataItem("GuestEmail") %> QQ: <%# Container.DataItem("GuestOicq") %> MSN: <%# Container.DataItem("GuestMsn") %> ICQ: <%# Container.DataItem("GuestIcq") %> 主页: <%# Container.DataItem("GuestHomepage") %></td></tr>
</table>
</ItemTemplate>
</asp:DataList>
<%= dh %>
