/*
 * Renders an online-user summary for a page and records the visit through an injected
 * IOnlineUserListDataBase object. On each render the control reports its position, description and
 * URL to that object. In ListDetial mode it also clears expired entries, writes a toggle script
 * and a counts table, and lets the browser load the detailed list into a hidden iframe on demand.
 * Static helpers keep a counter in application state and pass enter and leave calls on to the data
 * object.
 */
using System.Data.OleDb;
using System.Web;
using System.Web.UI;
using System.Web.UI.HtmlControls;

using System.ComponentModel;



using System.Web.UI.WebControls;

namespace dlls.controls
{
	/// <summary>
	/// OnlineUserList Control.
	/// </summary>
	[ToolboxData("<{0}:OnlineUserList runat=server></{0}:OnlineUserList>"),
		DefaultProperty("Text"),
		DesignerAttribute(typeof(OnlineUserListCtlDesigner))
	]
	public class OnlineUserList : System.Web.UI.WebControls.WebControl
	{

		#region 成员变量
		private string frameUrl;
		private string text;
		private string statsDescription;
		private string statsUrl;
		/// <summary>
		/// Must be set before rendering, because Render calls into it for every show type.
		/// </summary>
		private IOnlineUserListDataBase data;

		private OnlineShowType showType;

		// 默认在线时间
		private int kickMinute = 0;
		// 在线统计的位置（编号）
		private int position=0; 
		private bool isShowByPosition=true;
		/// <summary>
		/// Only forwarded as the maxcols query value of the detail page URL.
		/// </summary>
		private int maxCols=12;
		#endregion
		#region 数据处理接口

		[ 
		Category("页面设置"),
		Bindable(false),
		DefaultValue(""),
		Description("设置或取得控件的数据库操作类。该类应实现IOnlineUserListDataBase")
		]
		public IOnlineUserListDataBase UserClassToControl
		{
			get{return this.data;}
			set 
			{
				data=value;
				// The timeout is copied only at assignment, so KickMinute has to be set before
				// this property; a later KickMinute change does not reach the data object.
				data.KickMinute=kickMinute;
			}
		}
		[ 
		Category("页面设置"),
		Bindable(false),
		DefaultValue(""),
		Description("设置或取得默认在线时间（分钟），只作为DatabaseControl使用。DatabaseControl应提取该属性执行相关操作")
		]
		public int KickMinute
		{
			get{return kickMinute;}
			set{kickMinute=value;}
		}

		#endregion

		#region 位置标识属性
		[ 
		Category("页面设置"),
		Bindable(false),
		DefaultValue(""),
		Description("设置或取得所在位置的说明")
		]
		public string StatsDescription
		{
			get{return this.statsDescription;}
			set{ this.statsDescription=value; }
		}

		[ 
		Category("页面设置"),
		Bindable(false),
		DefaultValue(true),
		Description("设置或取得是否只显示当前位置的用户")
		]
		public bool IsShowByPosition
		{
			get{return this.isShowByPosition;}
			set{ this.isShowByPosition=value; }
		}

		[ 
		Category("页面设置"),
		Bindable(false),
		DefaultValue(""),
		Description("设置或取得所在位置的URL")
		]
		public string StatsUrl
		{
			get{return this.statsUrl;}
			set{ this.statsUrl=value; }
		}
		/// <summary>
		/// Passed to ComeIn and used to filter counts and the detail page; IsShowByPosition false
		/// sends 0 to the detail page instead.
		/// </summary>
		[ 
		Category("页面设置"),
		Bindable(false),
		DefaultValue(0),
		Description("设置或取得所在位置的标志")
		]
		public int Position
		{
			get{return this.position;}
			set{ this.position=value; }
		}
		#endregion
		#region 属性接口
		/// <summary>
		/// The page name is appended straight after this value, so it needs a trailing slash:
		/// "/forum/" gives "/forum/loadonline.aspx?...".
		/// </summary>
		[ 
		Category("页面设置"),
		Bindable(false),
		DefaultValue(""),
		Description("设置或取得实际获取用户列表的页面")
		]
		public string FrameUrl
		{
			get{return this.frameUrl;}
			set{ this.frameUrl=value; }
		}
		[ 
		Category("页面设置"),
		Bindable(false),
		DefaultValue(""),
		Description("设置或取得显示时最大每行的人数，只作为一个参数传递给 FrameUrl指定的页")
		]
		public int MaxCols
		{
			get{return this.maxCols;}
			set{ this.maxCols=value; }
		}
		/// <summary>
		/// Any value other than ListDetial renders nothing but still records the visit in Render.
		/// </summary>
		[ 
		Category("页面设置"),
		Bindable(false),
		DefaultValue(""),
		Description("设置或取得控件的显示模式。设置为OnlyCheck时，只作在线检查")
		]
		public OnlineShowType ShowType
		{
			get{return this.showType;}
			set{ this.showType=value; }
		}
		[Bindable(true), 
		Category("Appearance"), 
		DefaultValue("")
		]
		public string Text
		{
			get{return this.text;}
			set{ this.text=value; }
		}
		#endregion

		/// <summary>
		/// FrameUrl and Text stay null here.
		/// </summary>
		public OnlineUserList():base()
		{
			position=0;
			isShowByPosition=true;
			statsUrl="";
			statsDescription="";
		}
		

		protected override void Render(HtmlTextWriter output)
		{
			// Records presence before the switch, so every mode counts the visitor.
			data.ComeIn(position,statsDescription,statsUrl);
			string myHtml;
			switch (this.showType)
			{
				case OnlineShowType.ListDetial:
					myHtml="";
			
					//Clean Database!
					data.KickByTime();
					
					// With maxCols 12 and position 3, the script requests
					// loadonline.aspx?td=kvOnlineUserDetailTable&maxcols=12&position=3.
					if(isShowByPosition)
						myHtml=GetStringStr(FrameUrl,position);
					else
						myHtml=GetStringStr(FrameUrl,0);

					output.Write(myHtml);
			 
					// The same script is written inline and also registered once per page under
					// this key.
					if(!Page.IsStartupScriptRegistered("kvOnlineUserListScirt"))
						Page.RegisterStartupScript("kvOnlineUserListScirt" , myHtml);
					// Counts use the same position choice as the script, so the summary and the
					// detail list cover the same scope.
					if(isShowByPosition)
					{
						output.Write(GetHtmlText(
							data.GetUserCount(position),
							data.GetGuestCount(position),
							Page.Request.RawUrl
							));
					}
					else
					{
						output.Write(GetHtmlText(
							data.GetUserCount(),
							data.GetGuestCount(),
							Page.Request.RawUrl
							));
					}
					break;
   
				default:
					break;
			}
		}
		
		
		#region 在线统计
		/// <summary>
		/// The element ids here must match the ones the script in GetStringStr reads. The
		/// description is HTML-encoded and the refresh link is attribute-encoded.
		/// </summary>
		public string GetHtmlText(int registCnt,int guestCnt,string strUrl)
		{
			return   @"
<iframe width=0 height=0 src="""" id=""onlineuserlistframe""></iframe>
<table cellspacing=1 cellpadding=0 align=Center border=0 style=""width:100%;"">
	<tr>
	<td height=25>
		目前 " + HttpUtility.HtmlEncode(statsDescription) + @" 上共有<B> " 
				+registCnt+ @"</B> 位会员 <B>"
				+guestCnt+ @"</B> 位客人[ <span loaded=""false"" style=""CURSOR: hand"" " +@"id=""kvOnLineUserListBtn"" onclick=""javascript:kvOnLineUserBtnClick();"">详细列表</span> ]
	</td>
	<td style=""width:30px;"">
		<a href=" + "'" + HttpUtility.HtmlAttributeEncode(strUrl) + @"'><img src='images/Refresh.gif' border='0'></a>
		</td>
	</tr>
	<tr style=""display:none""  id=""kvOnlineUserDetail"">
		
    <td colspan=2 id=""kvOnlineUserDetailTable""><div style=""width:300px;margin-left:18px;border:1px solid black;color:black;padding:2px"">正在读取在线名单，请稍侯……</div>
	</td>
	</tr>
</table>
"
		;
		}
		/// <summary>
		/// The loaded flag makes the iframe fetch the list only on the first click. Later clicks
		/// only switch the detail row between shown and hidden and swap the button label.
		/// </summary>
		private string GetStringStr(string strFrameUrl,int pos)
		{
			return @"
<script language=javascript>
<!--
function kvOnLineUserBtnClick()
{
	if(document.all.kvOnLineUserListBtn.loaded==""false"")
	{
		document.all.kvOnLineUserListBtn.loaded=""true"";
		document.frames[""onlineuserlistframe""].location.replace(""" 
				+strFrameUrl+@"loadonline.aspx?td=kvOnlineUserDetailTable&maxcols="+maxCols+@"&position="+pos+@""" );		
	}
	if(document.all.kvOnlineUserDetail.style.display==""none"")
	{
		document.all.kvOnlineUserDetail.style.display = """";
		document.all.kvOnLineUserListBtn.innerText = ""关闭列表"";
	}
	else
	{
		document.all.kvOnlineUserDetail.style.display = ""none"";	
		document.all.kvOnLineUserListBtn.innerText = ""详细列表"";
	}
}

//-->
</script>
";
		}
		/// <summary>
		/// Resets the shared counter to zero.
		/// </summary>
		public static void InitIdentity()
		{
			// 加载应用程序状态数据

			HttpContext.Current.Application["userid"]=0;
		}
		/// <summary>
		/// Creates the counter at zero if it is absent, then adds one, so the first call stores 1.
		/// </summary>
		public static void IncIdentity()
		{
			//创建标识
			if(HttpContext.Current.Application["userid"] == null)
			{
				HttpContext.Current.Application["userid"] = 0;
			}
			
			//递增当前标识
			HttpContext.Current.Application["userid"] = (int)HttpContext.Current.Application["userid"] + 1;

		}
		/// <summary>
		/// The unboxing cast throws if neither InitIdentity nor IncIdentity has stored a value yet.
		/// </summary>
		public static int GetCurrentIndentity() 
		{ 
			return (int)HttpContext.Current.Application["userid"]; 
		}
		/// <summary>
		/// Passes straight to ComeIn, the overload with no arguments.
		/// </summary>
		public static void In(IOnlineUserListDataBase data)
		{
			data.ComeIn();
		}
		public static void Out(IOnlineUserListDataBase data)
		{
			data.GoOut();
		}
		#endregion
	}
}
