/*
 * Returns a script fragment that fills an element of the parent window with the bodies of up to
 * ten posts under one topic. Page_Load reads topic_id and td from the query string. GetTableHtml
 * queries the shared CDatabase connection and builds an HTML table. GetScriptStr wraps that HTML
 * in a script that assigns it to parent[td].innerHTML, passing both values through JsEncode.
 */
using System;
using System.Text;
using System.Web;
using System.Web.UI;

using dlls;

namespace velbero
{
	/// <summary>
	/// Summary description for loadchildbbs.
	/// </summary>
	public class loadchildbbs : Page
	{
		private void Page_Load(object sender, EventArgs e)
		{
			string topic_id = Request.QueryString["topic_id"];
			string td = Request.QueryString["td"];
			string html = "";
			// A missing topic_id yields a fixed not-found message; a non-numeric one makes
			// Int32.Parse throw here, before anything is written.
			if(topic_id == null)
				html = "没有你要找的论题";
			else
				html = GetTableHtml(Int32.Parse(topic_id));

			Response.Write(GetScriptStr(td,html));

		}

		protected string GetTableHtml(int topicID)
		{
			string html = "<table border=0 cellPadding=0 cellSpacing=0 align=left class=tdbg width=100%>";
			try
			{
				dlls.sys.CDatabase.OpenConnect();
				// topicID is an int, so only its digits are joined into the SQL text.
				string str = "select Top 10 [Body] from [bbs_bbs1] where RootID="+topicID;
				OleDbCommand cmd = 
					new OleDbCommand(str,dlls.sys.CDatabase.Connect);
				OleDbDataReader dr = cmd.ExecuteReader();
				string t = "";
				if(dr.HasRows)
				{
					while(dr.Read())
					{
						// Post bodies are HTML-encoded so their text shows as text rather than
						// markup.
						t = HttpUtility.HtmlEncode(dr.GetString(0));
						html += string.Format(
							"<tr>"+
								"<td width=50 height=25>&nbsp;</td>"+
								"<td><img src=images/open.gif>{0}</td>"+
							"</tr>",t);
					}
				}

			}
			catch(Exception ex)
			{
				// A query error becomes one more row holding the encoded message, so the caller
				// still gets a closed table.
				html += "<tr><td>" + HttpUtility.HtmlEncode(ex.Message) + "</td></tr>";
			}
			finally
			{
				// Runs whether or not the query succeeded, closing the shared connection after
				// each request.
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
