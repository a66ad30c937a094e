<%@ Page Language="C#" %>
<%@ Import Namespace="System.Data" %>
<script language="javascript">
<%
dlls.sys.CDatabase.OpenConnect();
DataSet ds = new dlls.bbs.CBBSLocator().GetBBSFromTopic(int.Parse(Request.QueryString["topic_id"]), 1, int.MaxValue);
foreach (DataRow r in ds.Tables["bbs"].Select("AnnounceID > " + int.Parse(Request.QueryString["min_id"]), "AnnounceID")) { %>
parent.AddNewBBS('<%= HttpUtility.JavaScriptStringEncode("<b>" + HttpUtility.HtmlEncode(r.GetChildRows("postusr")[0]["name"].ToString()) + "</b>") %>','<%= HttpUtility.JavaScriptStringEncode("<b>" + HttpUtility.HtmlEncode(r["Topic"].ToString()) + "</b> " + r["DateAndTime"] + "<hr>" + dlls.sys.UBB.UBB2HTML(dlls.sys.UBB.Text2HTML(r["Body"].ToString()), 3)) %>');
parent.SetMinBBSID(<%= r["AnnounceID"] %>);
<% } %>
parent.SetLastUpdateTime();
</script>
