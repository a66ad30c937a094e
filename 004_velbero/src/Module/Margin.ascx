<%@ Control Language="C#" AutoEventWireup="false" Inherits="velbero.Module.Margin" %>
<asp:Literal id="lblErr" runat="server" />
<asp:Repeater id="rParent" runat="server">
<HeaderTemplate><table width="100%" class="tdbg"></HeaderTemplate>
<ItemTemplate>
<tr class="tdbg-dark">
<td><a href="bbs_list.aspx?boardid=<%# Eval("boardid") %>"><%# Eval("BoardType") %></a><br><%# Eval("readme") %></td>
<td>主题 <%# Eval("TopicNum") %> 帖子 <%# Eval("PostNum") %></td>
<td>最后发表：<%# Server.HtmlEncode(Eval("LastPost").ToString().Split('$')[3]) %> 作者：<%# Server.HtmlEncode(Eval("LastPost").ToString().Split('$')[0]) %> 时间：<%# Eval("LastPost").ToString().Split('$')[2] %></td>
</tr>
<asp:Repeater runat="server" DataSource='<%# ((System.Data.DataRowView)Container.DataItem).CreateChildView("Children") %>'>
<ItemTemplate>
<tr>
<td>&nbsp;&nbsp;<a href="bbs_list.aspx?boardid=<%# Eval("boardid") %>"><%# Eval("BoardType") %></a><br>&nbsp;&nbsp;<%# Eval("readme") %></td>
<td>主题 <%# Eval("TopicNum") %> 帖子 <%# Eval("PostNum") %></td>
<td>最后发表：<%# Server.HtmlEncode(Eval("LastPost").ToString().Split('$')[3]) %> 作者：<%# Server.HtmlEncode(Eval("LastPost").ToString().Split('$')[0]) %> 时间：<%# Eval("LastPost").ToString().Split('$')[2] %></td>
</tr>
</ItemTemplate>
</asp:Repeater>
</ItemTemplate>
<FooterTemplate></table></FooterTemplate>
</asp:Repeater>
