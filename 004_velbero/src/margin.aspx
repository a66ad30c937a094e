<%@ Page Language="C#" %>
<%@ Register TagPrefix="velbero" TagName="UserPanel" Src="Module/UserPanel.ascx" %>
<%@ Register TagPrefix="velbero" TagName="Margin" Src="Module/Margin.ascx" %>
<script runat="server">
void Page_Load(object sender, EventArgs e)
{
	dlls.sys.CDatabase.OpenConnect();
	int id;
	Int32.TryParse(Request.QueryString["margin_id"], out id);
	Margin1.Show(id);
}
</script>
<html>
<head><meta charset="utf-8"><title>论坛</title></head>
<body>
<velbero:UserPanel id="UserPanel1" runat="server" />
<velbero:Margin id="Margin1" runat="server" />
