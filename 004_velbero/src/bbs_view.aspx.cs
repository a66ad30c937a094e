/*
 * Shows one topic's posts a page at a time, with a quick-reply form and a script that polls for
 * new posts. Page_Load reads topic_id and board_id and counts a hit on the first request. It then
 * builds previous/next links, sets up the online list and user panel, and sizes the pager.
 * SetDataView binds a page of posts and registers the polling script, seeded with the last post's
 * AnnounceID. On postbacks Page_Load does not bind. Instead btnOK_Click and lnkGoLast_Click call
 * SetDataView, and they run after Load, so usr, bbsLoc and topic are already set.
 */
using System;
using System.Data;
using System.Web.UI;
using System.Web.UI.WebControls;
using dlls.sys;
using dlls.bbs;


namespace velbero
{
	public class bbs_view : BasicPage
	{
		/// <summary>
		/// Set in every Page_Load and read later by btnOK_Click in the same request.
		/// </summary>
		CUser usr;				//登录会员
		protected string TopicTitle;
		protected string TopicID;	//当前主题ID
		protected string MarginID;	//当前论坛ID
		protected string PreUrl;	//上一个主题
		protected string NexUrl;	//下一个主题
		protected string HitCnt;	//查看数目

		CBBSLocator bbsLoc;
		CTopicLocator topic;
		protected dlls.controls.UserPanel UserPanel1;
		protected dlls.controls.OnlineUserList OUL;
		protected System.Web.UI.WebControls.CheckBox chkUpdate;
		protected System.Web.UI.WebControls.Panel plQuickSay;
		protected System.Web.UI.WebControls.LinkButton lnkGoLast;
		protected dlls.controls.PageCtl PageCtl2;
		protected System.Web.UI.HtmlControls.HtmlForm Form1;
		protected dlls.controls.UserPanel UserPanel2;
		protected System.Web.UI.WebControls.Button btnOK;
		protected System.Web.UI.WebControls.TextBox txtContent;
		protected System.Web.UI.WebControls.RequiredFieldValidator RequiredFieldValidator1;
		protected System.Web.UI.WebControls.TextBox txtTitle;
		protected System.Web.UI.WebControls.Repeater Repeater1;

		private void Page_Load(object sender, System.EventArgs e)
		{
			dlls.sys.CDatabase.OpenConnect();
			string str = Request.QueryString["topic_id"];
			int iTopicID = 0,iMarginID = 0;
			// A missing topic_id gives topic 0.
			if( str != null ) iTopicID = int.Parse(str); 
			TopicID = iTopicID.ToString();
			MarginID = Request.QueryString["board_id"];
			// board_id is required. A missing value makes int.Parse throw ArgumentNullException.
			iMarginID = int.Parse(MarginID);
			topic = new dlls.bbs.CTopicLocator ();
			//增加主题查看次数
			if( ! this.Page.IsPostBack ) 
				topic.IncHit(iTopicID);
			//获得论题的标题
			TopicTitle = topic.GetTopicTitle(iTopicID);
			HitCnt = topic.GetHitCnt(iTopicID).ToString();
			
			// An id of 0 means there is no neighbouring topic, and the link becomes "#".
			int iID = topic.GetNextID(iTopicID);
			if(iID == 0)
				NexUrl = "#";
			else
				NexUrl = string.Format("bbs_view.aspx?board_id={0}&topic_id={1}",MarginID,iID);
			iID = topic.GetPreviousID(iTopicID);
			if(iID == 0)
				PreUrl = "#";
			else
				PreUrl = string.Format("bbs_view.aspx?board_id={0}&topic_id={1}",MarginID,iID);
			
			OUL.Position = iMarginID;
			OUL.StatsDescription = TopicTitle;
			OUL.StatsUrl = Request.ServerVariables["url"] + Request.ServerVariables["QUERY_STRING"];
			usr = CUser.FromCookie(); 
			OUL.UserClassToControl = usr;
			UserPanel2.UserClassToControl = usr;
			// User ID 0 hides the quick-reply panel.
			if( usr.ID == 0 )
				plQuickSay.Visible = false;
			bbsLoc = new dlls.bbs.CBBSLocator ();
			// With 4 replies the pager counts 5 records, because the main post is included.
			PageCtl2.RecordCount = topic.GetChildCount(iTopicID) + 1;	//加一的目的是将主帖也计算在内
			chkUpdate.Attributes.Add("onclick","javascript:SetUpdate();");
            // The box starts checked only on the last page, and the script's SetUpdate call at
            // load then starts polling.
            if(PageCtl2.PageNo == PageCtl2.PageCount)
				chkUpdate.Checked = true;
			else
				chkUpdate.Checked = false;
			// Postbacks skip binding here because the click handlers bind after their own changes.
			if( ! this.IsPostBack ) 
				SetDataView(iMarginID,iTopicID);
		}

		private void SetDataView(int iMargin,int iTopic)
		{
			DataSet ds = bbsLoc.GetBBSFromTopic(iTopic,PageCtl2.PageNo,PageCtl2.PerPage);
			this.Repeater1.DataSource = ds.Tables["bbs"].DefaultView;
			// The page's last AnnounceID becomes the polling start. Rows ending at 57 give
			// maxBBSID = 57, so the script requests loadnewbbs.aspx with min_id=57. An empty page
			// starts from 0.
			int rowCnt = ds.Tables["bbs"].Rows.Count;
			if(rowCnt == 0)
				RegistScript(iMargin,iTopic,20,0,PageCtl2.IsLastPage);
			else
				RegistScript(iMargin,iTopic,20,Convert.ToInt32(ds.Tables["bbs"].Rows[rowCnt -1]["AnnounceID"]),PageCtl2.IsLastPage);
			this.DataBind();
		}

		private void RegistScript(int marginID,int topicID,int refreshSecont,int minID,bool isLast)
		{
			// The key check registers the script only once per request. If SetDataView ran twice,
			// the first call's values would stay.
			if( ! this.IsStartupScriptRegistered("GetNewBBS_script")) 
			{
				// On the last page the script reloads the newBBSIframe with loadnewbbs.aspx every
				// interval. On other pages it posts back through lnkGoLast to jump to the last
				// page first. Unchecking the box clears the timer.
				this.RegisterStartupScript("GetNewBBS_script",
					@"
<script language=""javascript"">
<!--
var timerHandle;
var secondUpdate = " + refreshSecont + @"; //更新的间隔时间
var maxBBSID = " + minID + @"; //最后的BBS的ID
var isLastPage = " + isLast.ToString().ToLower() + @";
function SetLastUpdateTime()
{
	var date=new Date(); 
	day=date.getDate();	
	lastTime.innerText=""最后检查时间："" + date.toLocaleString();

}
function SetMinBBSID(maxID)
{
	maxBBSID = maxID;
}
function AddNewBBS(usrTable,bbsTable)
{
	var myRow;
	var myCol;
	
	myRow = document.all.contentTable.insertRow();
	myRow.style.backgroundColor = ""#f5f5f5"";

	
	myCol = myRow.insertCell();
	myCol.style.verticalAlign=""top"";
	myCol.innerHTML=usrTable;
	myCol = myRow.insertCell();
	myCol.innerHTML=bbsTable;
	playSound(0);
	document.body.scrollTop += 200;
}

function GetNewBBS()
{
	
	GetNewBBSNow();
	timerHandle = setTimeout(""GetNewBBS()"",secondUpdate * 1000);
}

function GetNewBBSNow()
{
	if(isLastPage)
		document.all.newBBSIframe.src = ""loadnewbbs.aspx?margin_id=" + marginID + @"&topic_id=" + topicID + @"&min_id=""+maxBBSID;
	else
		__doPostBack('lnkGoLast','');
	
}

function SetUpdate()
{
	if(document.all.chkUpdate.checked)
	{
		if(isLastPage)
			GetNewBBS();
		else
			__doPostBack('lnkGoLast','');
	}
	else
		clearTimeout(timerHandle);
		
}

SetUpdate();

//-->
</script>
");
			} 
		}


		public string ToHTML(string strUBB) 
		{
			// Plain text is converted first, and the UBB tags in the result are expanded after.
			return dlls.sys.UBB.UBB2HTML(dlls.sys.UBB.Text2HTML(strUBB),3);
		}

		//显示图片的等级
		public string GetLevelImage(string eqValue)
		{
			// An empty value counts as 0 and shows level 1. Any non-numeric value makes int.Parse
			// throw.
			if (eqValue.Equals(""))
				eqValue = "0";
			int value = int.Parse(eqValue);
			// Upper bounds are exclusive, so 1500 gives level3 and 499 gives level1. Every value
			// of 8000 or more gives level10.
			if( value < 500 ) return "pic/star/level1.gif";
			if( value < 1000 ) return "pic/star/level2.gif";
			if( value < 2000) return "pic/star/level3.gif";
			if( value < 3000 ) return "pic/star/level4.gif";
			if( value < 4000 ) return "pic/star/level5.gif";
			if( value < 5000 ) return "pic/star/level6.gif";
			if( value < 6000 ) return "pic/star/level7.gif";
			if( value < 7000 ) return "pic/star/level8.gif";
			if( value < 8000 ) return "pic/star/level9.gif";
			if( value > 9999 ) return "pic/star/level10.gif";
			return "pic/star/level10.gif";
		}

		//用户图片的显示
		protected string GetPicture(string strSex,string strBool)
		{
			string str = "";
			// bool.Parse takes only "true" or "false", in any case. "False","False" gives
			// "pic/offFemale.gif", and "True","True" gives "pic/Male.gif".
			if(! bool.Parse(strBool))
				str = "off";

			if(! bool.Parse(strSex))
				str += "Female.gif";
			else
				str += "Male.gif";
			return "pic/" + str;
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
			this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
			this.lnkGoLast.Click += new System.EventHandler(this.lnkGoLast_Click);
			this.Load += new System.EventHandler(this.Page_Load);
		}
		#endregion

		private void bbsAutoView_Unload(object sender, System.EventArgs e)
		{
			dlls.sys.CDatabase.CloseConnect();
		}

		private void btnOK_Click(object sender, System.EventArgs e)
		{
			int iMarginID = int.Parse(Request.QueryString["board_id"]);
			CBBS bbs = new CBBS(0,usr.ID,usr.Name,int.Parse(Request.QueryString["topic_id"]),"1",
				this.txtTitle.Text,this.txtContent.Text,DateTime.Now,false);
			int userid = CUser.FromCookie().ID;
			// Cleared first because success is judged only by the message staying empty after Add.
			bbsLoc.ErrorMessage = "";
			bbsLoc.Add(bbs);
			if( bbsLoc.ErrorMessage == "" ) 
			{
				// The counters are raised only after a successful add: the topic's reply count,
				// the margin's post data, then the user's article count. After that the page is
				// rebound so the new post shows.
				topic.IncChild(bbs.TopicID,usr.Name);
				CMarginLocator mLoc = new CMarginLocator();
				mLoc.IncBBSCnt(iMarginID,bbs.TopicID,bbs.Title,usr.Name);
				mLoc = null;
				//增加用户的帖子的数目
				CUserLocator uLoc = new CUserLocator();
				uLoc.IncArticleCnt(usr.ID);
				uLoc = null;
				SetDataView(iMarginID,bbs.TopicID);
			} 
			else 
			{
				dlls.sys.Global.WindowAlert(bbsLoc.ErrorMessage);
				string path = string.Format("sayformerr.aspx?margin_id={0}&topic_id={1}",Request.QueryString["margin_id"],Request.QueryString["topic_id"]);
				Response.Redirect(path);
			}
		}

		private void lnkGoLast_Click(object sender, System.EventArgs e)
		{
			// Jumps to the last page and rebinds it. Checking the box means the re-registered
			// script starts polling at once.
			PageCtl2.PageNo = PageCtl2.PageCount;
			SetDataView(int.Parse(MarginID),int.Parse(TopicID));
			chkUpdate.Checked = true;
		}
	}
}
