/*
 * Returns a script fragment that fills an element of the parent window with a grid of online users
 * whose row matches one board. Page_Load reads td, maxcols and position from the query string, and
 * decides from the cookie user whether to show IP addresses. GetTableHtml reads the shared
 * COnlineLocator.OnUser table under a lock and lays the users out maxCols per row. GetScriptStr
 * wraps the HTML in a script that sets parent[td].innerHTML. The script is written to the response
 * and also registered as a client script block.
 */
using System;
using System.Data;
using System.Text;
using System.Web.UI;

using dlls;

namespace velbero
{
	/// <summary>
	/// Summary description for loadonline.
	/// </summary>
	public class loadonline : Page
	{

		private void Page_Load(object sender, EventArgs e)
		{
			string td = Request.QueryString["td"];
			bool isShowIP;
			dlls.sys.CUser u = dlls.sys.CUser.FromCookie();
			// Only admins see real IP addresses; everyone else gets a fixed placeholder text.
			if(u.IsAdmin)
				isShowIP = true;
			else
				isShowIP = false;
			// Convert.ToInt32 turns a missing maxcols or position into 0, and a maxcols of 0 makes
			// GetTableHtml return an empty string; non-numeric text throws.
			string html = GetTableHtml(Convert.ToInt32(Request.QueryString["maxcols"]),
										isShowIP,
										Convert.ToInt32(Request.QueryString["position"]));
			Response.Write(GetScriptStr(td,html));
			
			// The key check keeps the block from being registered twice under the same name.
			if (!IsClientScriptBlockRegistered("loadOnlineUserScript"))
				RegisterClientScriptBlock("loadOnlineUserScript", GetScriptStr(td,html));
		}


		/// <summary>
		/// 得到所显示的table的html
		/// </summary>
		/// <param name="maxCols">每行显示多少列</param>
		/// <param name="isShowIP">是否显示IP</param>
		/// <param name="pos">所要显示的的board位置</param>
		protected string GetTableHtml(int maxCols,bool isShowIP,int pos)
		{
			if(maxCols <= 0)
				return "";
			string html = "<table border=0 cellPadding=0 cellSpacing=0  align=left>";
			try
			{
				int cols = 0;
				html += "<tr>";
				// Locking the shared table keeps other code that locks the same object from
				// changing rows during the loop.
				lock(dlls.sys.COnlineLocator.OnUser)
				foreach(DataRow r in dlls.sys.COnlineLocator.OnUser.Rows)
				{
					// Board ids are compared as text, so boardid must equal the decimal form of
					// pos.
					if(r["boardid"].ToString() != pos.ToString())
						continue;
					// With maxCols 3 and four matching users, cols reaches 3 after the third user
					// and "</tr>" closes the row; the fourth user opens a new "<tr>" and sets cols
					// from 0 to 1, and the "</tr>" after the loop closes that row.
					if(cols >= maxCols)
					{
						html += "<tr>";
						cols = 0;
					}

					//得到用户
					string u = r["username"].ToString();
					string ip;
					if(isShowIP)
						ip = r["ip"].ToString();
					else
						ip = "已保密";
					string browser = r["browser"].ToString();

					string browser1 = "";
					string browser2 = "";
					string os = "";

					string stats = r["stats"].ToString();

					// IP, browser, location and name come from the table, so each is HTML-encoded
					// before it goes into the tooltip or the cell.
					html += string.Format(
						"<td>&nbsp;<img src=images/open.gif>"+
						"<span title=\"IP地址：{0}<br>流览器：{1} {2}.{3}<br>操作系统：{4}<br>目前位置：{5}\">{6}</span></td>",
						Server.HtmlEncode(ip),Server.HtmlEncode(browser),browser1,browser2,os,Server.HtmlEncode(stats),Server.HtmlEncode(u));

					cols ++;
					if(cols >= maxCols)
						html += "</tr>";
				}
				
				html +="</tr>";
			}
			catch{}
			finally
			{
				dlls.sys.CDatabase.Connect.Close();
			}
			html += "</table>";
			return html;
		}
		

		private string GetScriptStr(string clientObj,string html)
		{
			return
				"\r\n<script language=javascript>\r\n" +
				"\tparent['" + JsEncode(clientObj) + "'].innerHTML='" + JsEncode(html) + "';\r\n"+
				"</script>\r\n";
		}

		private static string JsEncode(string s)
		{
			if(s == null)
				return "";
			StringBuilder sb = new StringBuilder(s.Length);
			foreach(char c in s)
			{
				if(c < 0x20 || c == '\\' || c == '\'' || c == '"' || c == '<' || c == '>' || c == '&' || c == '\u2028' || c == '\u2029')
					sb.Append(String.Format("\\u{0:x4}", (int)c));
				else
					sb.Append(c);
			}
			return sb.ToString();
		}

		#region Web Form Designer generated code
		override protected void OnInit(EventArgs e)
		{
			//
			// CODEGEN: This call is required by the ASP.NET Web Form Designer.
			//
			InitializeComponent();
			base.OnInit(e);
		}
		
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{    
			this.Load += new System.EventHandler(this.Page_Load);
		}
		#endregion
	}
}
