/*
 * Board index template. bindall binds a DataList to the board-type data set. As each list item
 * renders, its markup calls boarddisplay, which writes every board whose ParentID equals that
 * item's data key. The HTML between fields comes from the sysdata fragments board1 to board10.
 * itemIndex ties each call to its item, so boarddisplay must run once per item in item order.
 */
using System;
using System.Data;
using System.Data.OleDb;
using System.Web;
using System.Web.SessionState;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;

namespace velbero.template
{
	public class bbs_index1 : BasicPage
	{
		protected System.Web.UI.WebControls.DataList dlAll;

		/// <summary>
		/// Each page instance starts at 0, so the count restarts on every request.
		/// </summary>
		private int itemIndex = 0;

		private void Page_Load(object sender, System.EventArgs e)
		{
		}

		public void boarddisplay() 
		{     
			// Every call scans all boards and keeps those whose ParentID string equals the item's
			// key.
			foreach( DataRow row in appsettings.boardlist.objDataSet.Tables[0].Rows)
			{
				// DataKeys is filled only when the list has a DataKeyField. An index past the item
				// count throws.
				if( row["ParentID"].ToString() == dlAll.DataKeys[itemIndex].ToString() )
				{
					//处理最后发表信息
					string[] lastpost = row["LastPost"].ToString().Split('$');
					//处理论坛版主信息
					string[] master = row["BoardMaster"].ToString().Split('|');
					
					// A missing fragment key makes the lookup null, and ToString throws.
					Response.Write(appsettings.sysdata.Items["board1"].ToString());
					Response.Write("<img src=pic/forum_isnews.gif>");
					Response.Write(appsettings.sysdata.Items["board2"].ToString());
					Response.Write("<a href=bbs_list.aspx?boardid=");
					Response.Write(row["boardid"].ToString());
					Response.Write(">");
					Response.Write(row["BoardType"].ToString());
					Response.Write(appsettings.sysdata.Items["board3"].ToString());
					Response.Write("<img src=pic/forum_nonews.gif>");
					Response.Write(appsettings.sysdata.Items["board4"].ToString());
					Response.Write(Server.HtmlEncode(lastpost[3]));
					Response.Write(appsettings.sysdata.Items["board5"].ToString());
					Response.Write(Server.HtmlEncode(lastpost[0]));
					Response.Write(appsettings.sysdata.Items["board6"].ToString());
					Response.Write(lastpost[2]);
					Response.Write(appsettings.sysdata.Items["board7"].ToString());
					Response.Write(row["readme"]);
					Response.Write(appsettings.sysdata.Items["board8"].ToString());
        
					foreach(string t in master)
					{
						Response.Write(t);
						Response.Write(" ");
					}       
					Response.Write(appsettings.sysdata.Items["board9"].ToString());
					Response.Write("Today ");
					Response.Write(row["todayNum"].ToString());
					Response.Write("  Topic ");
					Response.Write(row["TopicNum"].ToString());
					Response.Write("  Post ");
					Response.Write(row["PostNum"].ToString());
					Response.Write(appsettings.sysdata.Items["board10"].ToString());
				}
			}	
			// Advances even when no board matched, so the next call lines up with the next item.
			itemIndex++;
		}
     
		public void bindall(DataList dl) 
		{		
			// With no DataMember set, the DataList binds the data set's first table.
			dl.DataSource = appsettings.boardtype;
			dl.DataBind();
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
