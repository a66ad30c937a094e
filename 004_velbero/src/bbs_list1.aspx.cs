/*
 * Lists the topics of one board. Page_Load writes the expand/collapse script and opens the
 * database connection. It then feeds the pager, the online list and the user panel, and binds one
 * page of topics into Repeater1. The protected helpers are called from the repeater's binding
 * expressions to format each row. topiclist is a separate writer that emits up to 20 topic rows
 * straight into the response through dataread.
 */
using System;
using System.Data;
using System.Data.OleDb;
using System.Web;
using System.Web.SessionState;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;
using dlls.sys;
using dlls.bbs;

namespace velbero
{
	public class bbs_list1 : BasicPage 
	{
		protected System.Web.UI.WebControls.Repeater Repeater1;
		protected dlls.controls.PageCtl PageCtl1;
		protected dlls.controls.OnlineUserList ONL;
		protected dlls.controls.UserPanel UserPanel2;
		
		private void Page_Load(object sender, System.EventArgs e)
		{
			// Output written in Page_Load lands ahead of the page's rendered markup, so the script
			// is in place before the rows that call it.
			Response.Write(GetScriptStr());
			CDatabase.OpenConnect();
			string strBoard = Request.QueryString["boardid"];
			int iBoardID;
			// A missing boardid means board 0. A non-numeric one throws FormatException.
			if( strBoard == null )
				iBoardID = 0;
			else
				iBoardID = int.Parse(strBoard);
			CTopicLocator topicLoc = new CTopicLocator();
			CMarginLocator marginLoc = new CMarginLocator();
			// The same board id drives the topic count, the online-list position and the
			// description taken from the margin's name.
			PageCtl1.RecordCount = topicLoc.GetTopicCntFromMargin(iBoardID);
			ONL.Position = iBoardID;
			ONL.StatsDescription = marginLoc.GetMargin(iBoardID).Name;
			ONL.StatsUrl = "";
			CUser user = CUser.FromCookie();
			ONL.UserClassToControl     = user;
			UserPanel2.UserClassToControl = user;
			DataTable dt = topicLoc.GetTopicFromMargin(iBoardID,PageCtl1.PageNo,PageCtl1.PerPage);
			Repeater1.DataSource = dt.DefaultView;
			// Binding the whole page binds Repeater1 and evaluates every binding expression,
			// including the helper calls below.
			this.DataBind();
		}

		/// <summary>
		/// The returned script toggles a topic's child row. The first expansion loads
		/// loadchildbbs.aspx into the childbbsframe frame, and the loaded flag stops it from
		/// reloading later. It finds elements as topicImg{id} and topicTR{id}, so those ids must
		/// match GetOpenImgHtml and the markup.
		/// </summary>
		private string GetScriptStr(){
			return @"
<script language=javascript>
function loadChildBBS(topic_id){
	var targetImg =eval(""document.all.topicImg"" + topic_id);
	var targetDiv =eval(""document.all.topicTR"" + topic_id);
	
	if (""object""==typeof(targetImg)){
		if (targetDiv.style.display!='block'){
			targetDiv.style.display=""block"";
			targetImg.src=""images/Open.gif"";
			if (targetImg.loaded==""false""){
				targetImg.loaded=""true"";
				document.frames[""childbbsframe""].location.replace(""loadchildbbs.aspx?topic_id="" + topic_id + ""&td=topicTD"" + topic_id);
			}
		}else{
			targetDiv.style.display=""none"";
			targetImg.src=""images/Close.gif"";
		}
	}
}
</script>
";
		}

		// 取出最后发表信息中的发表人
		protected string GetLastPostUser(string str)
		{
			// The poster is the text before the first '$', so "tom$12$time" gives "tom". A string
			// without '$' makes IndexOf return -1, and Substring throws.
			return str.Substring(0,str.IndexOf('$'));
		}

		//根据主题的回复数目取得相应的打开图片
		protected string GetOpenImgHtml(string childCnt, string topicID)
		{
		    
			// Topics with no replies get a plain image with no id or onclick, so they cannot be
			// expanded.
			if (childCnt =="0")
				return "<img src='images/Open.gif'>";
			else
				return "<img id='topicImg" + topicID + "' src='images/Close.gif' onclick='loadChildBBS(" + topicID + ");' style=cursor:hand;' title=展开论题 loaded='false'>";
		}

		//取得贴主题图片
		protected string GetTopicImage(string strIsTop,string strIsBest)
		{
			// A pinned topic wins over a best topic. The comparison ignores case, so "True"
			// matches.
			if (strIsTop.ToLower() == "true")
				return "images/istop.gif";
			if (strIsBest.ToLower() == "true")
				return "images/istest.gif";
			return "images/normal.gif";
		}

		#region Web 窗体设计器生成的代码
		override protected void OnInit(EventArgs e)
		{
			//
			// CODEGEN: 该调用是 ASP.NET Web 窗体设计器所必需的。
			//
			InitializeComponent();
			base.OnInit(e);
		}
		
		/// <summary>
		/// 设计器支持所需的方法 - 不要使用代码编辑器修改
		/// 此方法的内容。
		/// </summary>
		private void InitializeComponent()
		{    
			this.Load += new System.EventHandler(this.Page_Load);
		}
		#endregion

		private void topic_Unload(object sender, System.EventArgs e)
		{
			CDatabase.Connect.Close();
		}

		#region 综合论坛函数
		public void topiclist()
		{
			// The reader constructor skips the DataSet, so this instance is only for ReaderOpen
			// and Reader.
			dataread dr = new dataread(true);
			// boardid goes through int.Parse before it is concatenated, so only a number reaches
			// the SQL. A missing boardid throws ArgumentNullException.
			dr.ReaderSqlString = 
				"SELECT TOP 20 * FROM bbs_topic WHERE BoardID=" + 
				int.Parse(Request.QueryString["boardid"]).ToString() + 
				" ORDER BY istop,LastPostTime DESC";
			dr.SqlTable = "bbs_topic";
			dr.ReaderOpen();
			while(dr.Reader.Read()) 
			{
				// LastPost fields split on '$'. Index 1 goes into the link id, while indexes 2 and
				// 0 show in the last cell. Fewer than three parts throws IndexOutOfRangeException.
				string[] lastpost = dr.Reader["LastPost"].ToString().Split('$');
				Response.Write("<tr class=mframe-m-mid><td align=center>");
				Response.Write("<img src=pic/folder.gif>");
				Response.Write("</td> <td>");
				Response.Write("<a href=bbs_disp.aspx?boardid=" + dr.Reader["boardid"].ToString());
				Response.Write("&id=");
				Response.Write(lastpost[1]);
				Response.Write("&page=1>");
				Response.Write(Server.HtmlEncode(dr.Reader["Title"].ToString()));
				Response.Write("</a>");
				Response.Write("</td><td align=center>");
				Response.Write(Server.HtmlEncode(dr.Reader["PostUserName"].ToString()));
				Response.Write("</td><td align=center>");
				Response.Write(dr.Reader["Child"].ToString());
				Response.Write("</td> <td align=center>");
				Response.Write(dr.Reader["hits"].ToString());
				Response.Write("</td><td>");
				Response.Write(lastpost[2] + " | " + Server.HtmlEncode(lastpost[0]));
				Response.Write("</td></tr>");
			}
			// ReaderClose also closes the shared appsettings connection.
			dr.ReaderClose();
		}
		#endregion

	}
}
