<%@ Page Language="VB" AutoEventWireup="false" Inherits="Zendanex.js_code" ContentType="application/x-javascript" %>
document.write('<a href="default.aspx"><%= myConst("sitename") %></a> 会员: <%= myConst("hy") %> 访问: <%= myConst("sitenum") %> 在线: <%= Application("Atline") %>');
