/*
 * Builds the forum position trail in lblPosition for the current request. The last segment of the
 * request URL picks a fixed label for the search, help, register and login pages. Any other page
 * gets a trail of linked margins, walked up from margin_id, followed by the title of topic_id.
 * Both locators are created in Page_Load, and the Get*Position helpers rely on them being there.
 */
using System;
using dlls.bbs;

namespace velbero.Module
{
	public class UserPanel : System.Web.UI.UserControl
	{
		public string MarginID;
		public string TopicID;
		CMarginLocator marginLoc;
		protected System.Web.UI.WebControls.Literal lblPosition;
		CTopicLocator topicLoc;
	
		private void Page_Load(object sender, System.EventArgs e)
		{
			marginLoc = new CMarginLocator();
			topicLoc = new CTopicLocator();
			string strUrl = Request.ServerVariables["url"];
			// GetLastUrl lowercases the segment, so "/Forum/Search.aspx" still matches
			// "search.aspx".
			switch(GetLastUrl(strUrl))
			{
				case "search.aspx":
					lblPosition.Text = " >> 帖子搜索";
					break;
				case "help.aspx":
					lblPosition.Text = " >> 论坛帮助";
					break;
				case "reg.aspx":
					lblPosition.Text = " >> 用户注册";
					break;
				case "login.aspx":
					lblPosition.Text = " >> 用户登陆";
					break;
				default:
					int iID;
					// A missing or non-numeric id leaves the label untouched.
					string strMargin = Request.QueryString["margin_id"];
					if(strMargin != null && Int32.TryParse(strMargin,out iID))
						lblPosition.Text = GetMarginPosition(iID);
					string strTopic = Request.QueryString["topic_id"];
					// The topic is appended with +=, so its title follows the margin trail. With
					// no margin it follows whatever text the label already holds.
					if(strTopic != null && Int32.TryParse(strTopic,out iID))
						lblPosition.Text += GetTopicPosition(iID);
					break;
			}
				
		}

		private string GetLastUrl(string str)
		{
			// Without a slash LastIndexOf gives -1, so Substring(0, Length) returns the whole
			// string.
			int iPos = str.LastIndexOf('/');
			str = str.Substring(iPos + 1,str.Length - iPos -1); 
			return str.ToLower();
		}

		/// <summary>
		/// Recurses through ParentID until it reaches a root with ParentID 0, and prepends each
		/// parent. Margin 5 under 2 under a root therefore renders " &gt;&gt; 2 &gt;&gt; 5", with
		/// both as links. If a margin is not found, that branch yields "" and the trail starts
		/// below it.
		/// </summary>
		private string GetMarginPosition(int iMargin)
		{
			CMargin thisMargin = marginLoc.GetMargin(iMargin);
			if( thisMargin == null ) return "";
			if( thisMargin.ParentID == 0 )
				return string.Format(" >> <a href = margin.aspx?margin_id={0}>{1}</a>",thisMargin.ID,thisMargin.Name);
			else
				return GetMarginPosition(thisMargin.ParentID) + 
					string.Format(" >> <a href = margin.aspx?margin_id={0}>{1}</a>",thisMargin.ID,thisMargin.Name);
		}


		private string GetTopicPosition(int iTopic)
		{
			return string.Format(" >> {0}",Server.HtmlEncode(topicLoc.GetTopicTitle(iTopic)));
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
	}
}
