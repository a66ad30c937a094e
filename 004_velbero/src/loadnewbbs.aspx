<%@ Page Language="C#" %>
<%@ Import Namespace="System.Data" %>
<script language="javascript">
<%
dlls.sys.CDatabase.OpenConnect();
DataSet ds = new dlls.bbs.CBBSLocator().GetBBSFromTopic(int.Parse(Request.QueryString["topic_id"]), 1, int.MaxValue);
foreach (DataRow r in ds.Tables["bbs"].Select("AnnounceID > " + int.Parse(Request.QueryString["min_id"]), "AnnounceID")) { %>
parent.AddNewBBS('<%= HttpUtility.JavaScriptStringEncode("<b>" + r.GetChildRows("postusr")[0]["name"] + "</b>") %>','<%= HttpUtility.JavaScriptStringEncode("<b>" + r["Topic"] + "</b> " + r["DateAndTime"] + "<hr>" + dlls.sys.UBB.UBB2HTML(dlls.sys.UBB.Text2HTML(r["Body"].ToString()), 3)) %>');
parent.SetMinBBSID(<%= r["AnnounceID"] %>);
<% } %>
parent.SetLastUpdateTime();
</script>
