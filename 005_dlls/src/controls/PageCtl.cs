/*
 * Renders a paging bar for ASP.NET pages that turns a record count and page size into a page
 * count, takes the current page from the kvpage query-string value, and writes links that reload
 * the current URL with a new kvpage value. RecordCount computes the page count from PerPage at the
 * moment it is set, and PageNo is clamped to that count. A page should therefore set PerPage, then
 * RecordCount, then PageNo. At Init the current page is read from the query string unless already
 * set; at Render a jump-box script is registered and the HTML for ShowStyle is written.
 */
using System;
using System.Drawing.Design;
using System.ComponentModel;
using System.Web;
using System.Web.UI;
using System.Web.UI.Design;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;
using System.Text.RegularExpressions;

namespace dlls.controls
{
	#region maincode
	[DefaultProperty("Text")]
	[ToolboxData("<{0}:PageCtl runat=server></{0}:PageCtl>")]
	public class PageCtl : System.Web.UI.WebControls.WebControl, INamingContainer
	{
		const string pageQueryString="kvpage";
		int pageCnt;
		int pageNo;
		int recordCnt;
		int perPage;
		string url;
		OpenUrlTarget target=OpenUrlTarget.Self;
		bool ignoreOnePage=false;
		PageStyle style=PageStyle.Descript;

		#region 基本属性=======================================
		[Description("当为true时，对于只有一页的内容，不显示任何内容"),
		DefaultValue( false ),
		Bindable( false ),
		Category("分页设置")]
		public bool IgnoreOnePage
		{
			get{ return ignoreOnePage;}
			set{ ignoreOnePage=value;}
		}

		[Bindable(true)]
		[DefaultValue(10)]
		[Category("分页设置")]
		[Description("指定每页的记录数")]
		public int PerPage
		{
			get{return perPage;} 
			set{perPage=value;}
		} 

		public int PageCount
		{
			get{ return pageCnt;}
		}

		[Bindable(true)]
		[Category("分页设置")]
		[Description("可指定总记录数，分的页数主要由总记录数与每页记录数决定")]
		[DefaultValue(20)]
		public int RecordCount
		{
			get{ return recordCnt;}
			set
			{
				recordCnt=value;
				// Rounds up: 25 records at 10 per page leave a remainder of 5, so pageCnt is
				// 25/10+1 = 3.
				if(recordCnt%perPage==0)
					pageCnt=recordCnt / perPage;
				else
					pageCnt=recordCnt / perPage + 1;
			}
		}
		public bool IsLastPage
		{
			get
			{
				if (pageCnt == PageNo) return true;
				return false;
			}
		}

		[Bindable(true)]
		[Category("分页设置")]
		[Description("可指定打开该页的Url，不填则分析当前页面自动生成")]
		[DefaultValue("")]
		public string Url
		{
			get
			{
				if (url=="")
				{
					string currentUrl="";
					if (HttpContext.Current!=null)
						currentUrl=HttpContext.Current.Request.RawUrl;
					// Removes any existing kvpage=<digits> pair, in either the ?kvpage= or
					// &kvpage= form, so pageUrl can append a fresh one without duplicating it.
					// A leading ?kvpage= pair leaves its '?' to the parameters that follow it.
					string sReg="\\?kvpage=[\\d]+&?";
					Regex r=new Regex(sReg, RegexOptions.IgnoreCase);
					// When kvpage was the only parameter, "/a.aspx?kvpage=3" becomes "/a.aspx?",
					// and the trim leaves "/a.aspx".
					currentUrl=r.Replace(currentUrl, "?").TrimEnd('?');
					sReg="&kvpage=[\\d]+";
					r=new Regex(sReg, RegexOptions.IgnoreCase);
					currentUrl=r.Replace(currentUrl, "");
					return currentUrl;
				}
				return url;
			} 
			set{url=value;}
		}

		[Bindable(false)]
		[DefaultValue(OpenUrlTarget.Self)]
		[Category("分页设置")]
		[Description("可指定打开该页的Target")]
		public OpenUrlTarget UrlTarget
		{
			get{ return target;}
			set{target=value;}
		}

		string pageUrl
		{
			get
			{
				// Ends with "kvpage=" so callers only append a number, e.g. "/list.aspx" gives
				// "/list.aspx?kvpage=" and "/list.aspx?id=4" gives "/list.aspx?id=4&kvpage=".
				string sUrl=Url;
				if (sUrl.IndexOf("?")==-1)
					return sUrl+"?"+pageQueryString+"=";
				return sUrl+"&"+pageQueryString+"=";
			}
		}

		[Bindable(false)]
		[DefaultValue(1)]
		[Category("分页设置")]
		[Description("取现在页的号码")]
		public int PageNo
		{
			get{ return pageNo;} 
			set
			{
				// Keeps the page within 0..pageCnt, so with 3 pages a value of 5 is stored as 3;
				// RecordCount has to be set first or every positive value becomes 0.
				if (value<0)
					pageNo=0;
				else if(value>pageCnt)
					pageNo=pageCnt;
				else
					pageNo=value;
			}
		}

		[Bindable(false)]
		[DefaultValue(PageStyle.Descript)]
		[Category("分页设置")]
		[Description("分页的风格")]
		public PageStyle ShowStyle
		{
			get{ return style;}
			set{ style=value;}
		}

		string descriptText
		{
			get
			{
				return GetDescriptText(PageNo,url);
			}
		}

		string numberText
		{
			get
			{
				return @"
<TABLE cellSpacing=1 cellPadding=4 width=95% align=center class=""tdbg-dark"">
  <TBODY>
  <TR>
    <TD>页次：1/2 每页10个主题</TD>
    <TD>
      <FONT color=red>[1]</FONT> <A href=View.aspx?fbId=17&Id=255084&Page=2>[2]</A> 
    </TD>
  </TR>
  </TBODY>
</TABLE>
";
			}
		}

		string Target
		{
			get
			{
				switch (target)
				{ 
					case OpenUrlTarget.Blank :
						return "_blank";
					case OpenUrlTarget.Self :
						return "_self";
					// Any other target value gives an empty target attribute.
					default:
						return "";
				}
			}
		}

		string scriptStr
		{
			get
			{
				return @"
<script language='javascript'>
function kvCtlLibPageScriptGoFunction()
{
	var url='"+HttpUtility.JavaScriptStringEncode(pageUrl)+@"' + document.all.kvCtlLibPageJumpTo.value;
	window.location=url;
}
function kvCtlLibPageScriptKeyEnter(cnEvent)
{
	if(cnEvent.keyCode==13)
		kvCtlLibPageScriptGoFunction();
}
</script>
";
			}
		}
		#endregion

		#region 初始化
		public PageCtl()
		{
			// With no HTTP context, as in the designer, sample values give a two-page preview; at
			// run time zeros let PageCtl_Init pick the page from the query string.
			if (HttpContext.Current==null)
			{
				pageCnt=2;
				pageNo=1;
				recordCnt=20;
				perPage=10;
				url="";
				ignoreOnePage=false;
			}
			else
			{
				pageCnt=0;
				pageNo=0;
				recordCnt=0;
				perPage=10;
				url="";
				ignoreOnePage=false;
			}
			//由页面指定
			this.Init+=new EventHandler(PageCtl_Init);
		}
		#endregion

		#region 函数
		public string GetHtmlText(int iPage,string myUrl)
		{
			switch (style)
			{
				case PageStyle.LimitNumber :
					return GetLimitNumberText(iPage,myUrl);
				case PageStyle.Number :
					// The Number style returns fixed sample markup and ignores both arguments.
					return numberText;
				case PageStyle.Descript :
					return GetDescriptText(iPage,myUrl);
				default:
					return "空";
			}
		}
		#endregion

		protected override void Render(HtmlTextWriter output)
		{
			// Registered under one key, so several paging bars on a page share one copy of the
			// script.
			if(!Page.IsStartupScriptRegistered("PageCtl_Javascript"))
				Page.RegisterStartupScript("PageCtl_Javascript",scriptStr);
			output.Write(GetHtmlText(PageNo,pageUrl));
		}

		#region private function

		#region 显示格式
		//显示：[1][2]...
		string GetLimitNumberText(int iNo,string myUrl)
		{
			// iNo is not used here; every page from 1 to pageCnt gets a link, e.g. 3 pages give "[
			// 1 2 3 ]".
			if(ignoreOnePage && pageCnt<2)
				return "";  
			myUrl=HttpUtility.HtmlAttributeEncode(myUrl);
			string tmpStr="[&nbsp;";
			for (int i=1;i<=pageCnt;i++)
				tmpStr+=string.Format(@"<a href=""{0}{1}"" target='{2}'><b><font color=red>{1}</font></b></a>&nbsp;",myUrl,i,Target);
			tmpStr+="]";
			return tmpStr;
		}

		//描述型
		string GetDescriptText(int iNo,string myUrl)
		{
			myUrl=HttpUtility.HtmlAttributeEncode(myUrl);
			//判断首页与上一页
			string firstPage,beforePage;
			// Page 1 gets plain-text first and previous labels; on page 2 of 3 all four labels are
			// links, previous to 1 and next to 3.
			if (iNo>1)
			{
				firstPage=string.Format("[<a href=\"{0}1\">首页</a>]",myUrl);
				beforePage=string.Format("[<a href=\"{0}{1}\">上一页</a>]",myUrl,iNo-1);
			}
			else
			{
				firstPage="[首页]";
				beforePage="[上一页]";
			}
			//判断连接
			string nextPage,lastPage;
			if (iNo<pageCnt)
			{
				nextPage=string.Format("[<a href=\"{0}{1}\">下一页</A>]",myUrl,iNo+1);
				lastPage=string.Format("[<a href=\"{0}{1}\">尾页</A>]",myUrl,pageCnt);
			}
			else
			{
				nextPage="[下一页]";
				lastPage="[尾页]";
			}
			string myStr=@"
<TABLE id=Table2 cellSpacing=0 cellPadding=0 width=100% align=center class=""tdbg-dark"">
  <TBODY>
  <TR>
    <TD>页次：{0}/{1} 每页{2}个主题 </TD>
    <TD align=right>
      {3}{4}{5}{6} 
      &nbsp;跳转到第 <INPUT id=kvCtlLibPageJumpTo size=2 value={0}> 页 <INPUT id=ToPage type=button value=GO onClick='javascript:kvCtlLibPageScriptGoFunction();'> 
	</TD>
  </TR>
  </TBODY>
</TABLE>
";
			// Fills {0} current page, {1} page count, {2} records per page and {3} to {6} the
			// navigation labels; the jump box starts at the current page.
			return string.Format(myStr,
				iNo,pageCnt,perPage,firstPage,beforePage,nextPage,lastPage);
		}
		#endregion

		void PageCtl_Init(object sender, EventArgs e)
		{
			// Only runs when no page was set before Init. The parsed number is written to the
			// field, so it is not clamped to pageCnt.
			if (PageNo==0)
				if (HttpContext.Current==null)
					pageNo=1;
				else
				{
					//就地取pageNo
					//query字符串推测
					string kvPage=HttpContext.Current.Request.QueryString[pageQueryString];
					// With no kvpage in the query string, or one that is not a number, the control
					// starts on page 1.
					if (kvPage==null || !Int32.TryParse(kvPage,out pageNo))
						pageNo=1;
				}
		}
		#endregion
	}
	#endregion
}
