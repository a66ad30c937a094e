/*
 * Keeps the last ten error messages and their request URLs in two parallel static lists. These
 * lists are shared across requests and guarded by a lock on msg. Setting Errmsg to an exception
 * writes an HTML-encoded detail table into the current response. Setting StrErr records a plain
 * message and shows it as a browser alert. Reading StrErr joins the recorded messages, one per
 * line.
 */
using System;
using System.Web;
using System.Collections;

namespace dlls.sys
{
	/// <summary>
	/// ErrMsg 的摘要说明。
	/// </summary>
	public class ErrMsg
	{
		public ErrMsg()
		{}

		/// <summary>
		/// 系统中出现的错误
		/// </summary>
		static int i=0;
		static ArrayList msg=new ArrayList(10);
		static ArrayList info=new ArrayList(10) ;
		public static System.Exception Errmsg
		{
			set
			{	
				lock(msg)
				{
					i++;

					// At ten entries, the oldest entry is removed from both lists in the same
					// step, so message and URL stay at the same index.
					if(msg.Count==10)
					{
						msg.RemoveAt(0);
						info.RemoveAt(0);
					}

					string s_Source = value.Source;		//取出异常的源
					string s_StackTrace = value.StackTrace;	//取出异常堆栈
					// TargetSite is null for an exception that was never thrown, so value must be
					// an exception that was actually raised.
					string s_MethodName = value.TargetSite.Name ;	//取出异常方法
					string s_HelpLink=value.HelpLink;
					string s_Request=HttpContext.Current.Request.Url.ToString() ;	//取出错误页面

					string strErrorMessage = 
						"<B>异常信息：{0}</B> <br> 异常源：{1} <br> 堆栈：{2} <br> 方法名称：{3} <br> 请求地址：{4} <br> 帮助文件信息：{5}";
					// Every part is HTML-encoded before it goes into the markup that WriteMsg
					// writes out.
					string strInfo=string.Format(strErrorMessage,HttpUtility.HtmlEncode(value.Message),HttpUtility.HtmlEncode(s_Source),HttpUtility.HtmlEncode(s_StackTrace),HttpUtility.HtmlEncode(s_MethodName),HttpUtility.HtmlEncode(s_Request),HttpUtility.HtmlEncode(s_HelpLink));
					msg.Add (value.Message );
					info.Add (s_Request);
					WriteMsg(strInfo);
				}
			}
		}

		public static string StrErr
		{
			get
			{
				string str="";
				// Reads under the same lock as the setters, so a message can't be added in the
				// middle of the join.
				lock(msg)
				foreach(string s in msg)
				{
					str+=s+"\n";
				}
				return str;
			}
			set
			{
				lock(msg)
				{
					i++;
					if(msg.Count==10)
					{
						msg.RemoveAt(0);
						info.RemoveAt(0);
					}
					msg.Add (value);
					string s_Request=HttpContext.Current.Request.Url.ToString() ;	//取出错误页面
					info.Add(s_Request	);
					Global.WindowAlert(string.Format("{0} [{1}]",value,s_Request));	//显示错误
				}
			}
		}
		
		static private void WriteMsg(string info)
		{
			// Writes the already-formatted info into the middle cell of a fixed HTML table.
			HttpContext.Current.Response.Write(@"<TABLE id=Table1 cellSpacing=2 cellPadding=2 width=95% border=0 align=center bgcolor=#ffffcc>
					<TR>
						<TD rowspan=3 width=100></TD>
						<TD><font color=red>系统产生异常，以下是异常信息：</font></TD>
						<TD rowspan=3 width=100></TD>
					</TR>
					<TR>
						<TD>");
			HttpContext.Current.Response.Write(info);
			HttpContext.Current.Response.Write(@"</TD></TR><TR><TD></TD></TR></TABLE><br>");
		}
	}
}
