<%@ Control Language="C#" AutoEventWireup="false" Inherits="velbero.Module.UserPanel" %>
<div><a href="bbs_index.aspx">论坛首页</a><asp:Literal id="lblPosition" runat="server" /></div>
