/*
 * Static helpers shared by the web pages. Version reports the assembly version. The Window methods
 * write short JavaScript snippets into the current response. AppStart loads the style XML and the
 * board lists into the SysMemory caches. getstyle finds a style row and falls back to the site
 * default. getlang loads each language file once and caches it by file name.
 */
using System;
using System.Collections;
using System.Reflection;
using System.Web;
using System.Data;
using dlls.controls;
namespace dlls.sys
{
	/// <summary>
	/// Global 的摘要说明。
	/// </summary>
	public class Global
	{
		public Global()
		{
		}

		public static string Version
		{
			get
			{
				Version vs=Assembly.GetExecutingAssembly().GetName().Version ;
				return string.Format("Version: {0}",vs.ToString());
			}
		}

		public static void WindowAlert(string strAlert)
		{
			HttpContext cx=HttpContext.Current ;
			// JavaScriptStringEncode escapes quotes, backslashes and control characters, so the
			// message stays inside the single-quoted string literal.
			cx.Response.Write ("<script language=javascript>window.alert('"+HttpUtility.JavaScriptStringEncode(strAlert)+"')</script>");
		}

		public static void WindowHistory(bool IsGoBack)
		{
			// true goes back one page in the browser history, and false goes forward one page.
			if(IsGoBack)
			{
				HttpContext cx=HttpContext.Current ;
				cx.Response.Write ("<script language=javascript>history.go(-1)</script>");
			}
			else
			{
				HttpContext cx=HttpContext.Current ;
				cx.Response.Write ("<script language=javascript>history.go(1)</script>");
			}
		}

		public static void WindowClose()
		{
			HttpContext cx=HttpContext.Current ;
			cx.Response.Write (@"<script language=javascript>
	if(parent.canResize || document.layers) location.href = 'about:blank' 
	else window.close() 
</script>");
		}

		public static void WindowStatus(string status)
		{
			HttpContext cx=HttpContext.Current ;
			cx.Response.Write("<script language=javascript>");
			cx.Response.Write("	window.status='"+status+"'");
			cx.Response.Write("</script>");
		}
		/// <summary>
		/// 初始化程序
		/// </summary>
		public static void AppStart()
		{
			SysMemory.SysStyle.ReadXml(AppDomain.CurrentDomain.BaseDirectory+"style.xml");
			DataColumn[] PrimaryKey=new DataColumn[1] ;
			// Sets id as the primary key, which getstyle's Rows.Find needs. Without a key, Find
			// throws, so AppStart must run before any getstyle call.
			PrimaryKey[0]=SysMemory.SysStyle.Tables[0].Columns["id"] ;
			SysMemory.SysStyle.Tables[0].PrimaryKey =PrimaryKey ;

			OnlineUserList.InitIdentity (); //初始化用户编号

			dataread dr=new dataread ();
			// Top-level boards, those with ParentID 0, in RootID order. They are merged into
			// BbsBoardtype.
			dr.SqlString="SELECT boardid,BoardType,ParentID,Depth,Child FROM bbs_board WHERE ParentID=0 ORDER BY RootID";
			dr.SqlTable ="bbs_board";
			dr.FillDataSet ();
			SysMemory.BbsBoardtype.Merge(dr.objDataSet.Tables[0]);

			dr.SqlString="SELECT * FROM bbs_board ORDER BY boardid";
			// The dataset is cleared so the full board list replaces the top-level rows. Setting
			// SqlString has already made a new adapter for the query.
			dr.objDataSet.Clear ();
			dr.FillDataSet();
			
			SysMemory.BbsBoardlist =dr;
		}
		/// <summary>
		/// 获取风格以及参数集合
		/// </summary>
		/// <param name="styleid">风格表的编号</param>
		/// <returns>风格表的一行数据集合</returns>
		public static DataRow getstyle(int styleid)
		{
			// An unknown styleid falls back to the site's default "styleid" from SysMemory.oset.
			// The result is null if that default is missing too.
			if(SysMemory.SysStyle.Tables[0].Rows.Find(styleid)==null)
				return SysMemory.SysStyle.Tables[0].Rows.Find(int.Parse(SysMemory.oset["styleid"].ToString()));
			return SysMemory.SysStyle.Tables[0].Rows.Find(styleid);
		}
		public static Hashtable LangMain=new Hashtable (5);
		/// <summary>
		/// 获取语言哈希表
		/// </summary>
		/// <param name="FileName">语言文件名</param>
		/// <returns>语言表的哈希表</returns>
		public static Hashtable getlang(string FileName)
		{
			// The first call for a file name reads it from the application directory. Later calls
			// return the cached Hashtable.
			if(LangMain[FileName]==null)LangMain[FileName]=new settings(AppDomain.CurrentDomain.BaseDirectory+FileName,true).Items;
			return (Hashtable)LangMain[FileName];
		}
	}
}
