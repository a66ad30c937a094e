/*
 * Loads the online table through an OLE DB adapter into the page's typed dataset when the load
 * button is clicked, then rebinds the grid. The click handler calls LoadDataSet, which fills a new
 * dataset through FillDataSet and merges the result into objonlineuser.
 */
namespace velbero
{
	using System;
	using System.Web;
	using System.Web.UI.WebControls;
	using System.Web.UI.HtmlControls;
	using dlls.sys;

	/// <summary>
	///		DataForm1 的摘要说明。
	/// </summary>
	public class DataForm1 : System.Web.UI.Page
	{
		protected OleDbCommand oleDbSelectCommand1;
		protected OleDbConnection oleDbConnection1;
		protected OleDbDataAdapter oleDbDataAdapter1;
		/// <summary>
		/// Typed dataset kept by the page; LoadDataSet replaces its contents, so it holds only the
		/// rows of the latest successful load.
		/// </summary>
		protected onlineuser objonlineuser;
		protected System.Web.UI.WebControls.Button buttonLoad;
		protected System.Web.UI.WebControls.DataGrid masterDataGrid;
		protected dlls.controls.PageCtl PageCtl1;
		protected OleDbCommand oleDbInsertCommand1;
	
		private void Page_Load(object sender, System.EventArgs e)
		{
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
			this.oleDbSelectCommand1 = new OleDbCommand();
			this.oleDbConnection1 = new OleDbConnection();
			this.oleDbInsertCommand1 = new OleDbCommand();
			this.oleDbDataAdapter1 = new OleDbDataAdapter();
			this.objonlineuser = new onlineuser();
			((System.ComponentModel.ISupportInitialize)(this.objonlineuser)).BeginInit();
			this.buttonLoad.Click += new System.EventHandler(this.buttonLoad_Click);
			// 
			// oleDbSelectCommand1
			// 
			this.oleDbSelectCommand1.CommandText = "SELECT actCome, actforip, boardid, browser, id, ip, lastimebk, startime, stats, u" +
				"serclass, usergroupid, userhidden, userid, username FROM online";
			this.oleDbSelectCommand1.Connection = this.oleDbConnection1;
			// 
			// oleDbConnection1
			// 
			this.oleDbConnection1.ConnectionString = SysMemory.SysConnStr;
			// 
			// oleDbInsertCommand1
			// 
			this.oleDbInsertCommand1.CommandText = @"INSERT INTO online(actCome, actforip, boardid, browser, id, ip, lastimebk, startime, stats, userclass, usergroupid, userhidden, userid, username) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)";
			this.oleDbInsertCommand1.Connection = this.oleDbConnection1;
			this.oleDbInsertCommand1.Parameters.Add(new OleDbParameter("actCome", OleDbType.VarWChar, 50, "actCome"));
			this.oleDbInsertCommand1.Parameters.Add(new OleDbParameter("actforip", OleDbType.VarWChar, 40, "actforip"));
			this.oleDbInsertCommand1.Parameters.Add(new OleDbParameter("boardid", OleDbType.Integer, 0, "boardid"));
			this.oleDbInsertCommand1.Parameters.Add(new OleDbParameter("browser", OleDbType.VarWChar, 250, "browser"));
			this.oleDbInsertCommand1.Parameters.Add(new OleDbParameter("id", OleDbType.Double, 0, "id"));
			this.oleDbInsertCommand1.Parameters.Add(new OleDbParameter("ip", OleDbType.VarWChar, 40, "ip"));
			this.oleDbInsertCommand1.Parameters.Add(new OleDbParameter("lastimebk", OleDbType.Date, 0, "lastimebk"));
			this.oleDbInsertCommand1.Parameters.Add(new OleDbParameter("startime", OleDbType.Date, 0, "startime"));
			this.oleDbInsertCommand1.Parameters.Add(new OleDbParameter("stats", OleDbType.VarWChar, 250, "stats"));
			this.oleDbInsertCommand1.Parameters.Add(new OleDbParameter("userclass", OleDbType.VarWChar, 20, "userclass"));
			this.oleDbInsertCommand1.Parameters.Add(new OleDbParameter("usergroupid", OleDbType.Integer, 0, "usergroupid"));
			this.oleDbInsertCommand1.Parameters.Add(new OleDbParameter("userhidden", OleDbType.Integer, 0, "userhidden"));
			this.oleDbInsertCommand1.Parameters.Add(new OleDbParameter("userid", OleDbType.Integer, 0, "userid"));
			this.oleDbInsertCommand1.Parameters.Add(new OleDbParameter("username", OleDbType.VarWChar, 50, "username"));
			// 
			// oleDbDataAdapter1
			// 
			this.oleDbDataAdapter1.InsertCommand = this.oleDbInsertCommand1;
			this.oleDbDataAdapter1.SelectCommand = this.oleDbSelectCommand1;
			this.oleDbDataAdapter1.TableMappings.AddRange(new System.Data.Common.DataTableMapping[] {
																										new System.Data.Common.DataTableMapping("Table", "online", new System.Data.Common.DataColumnMapping[] {
																																																				new System.Data.Common.DataColumnMapping("actCome", "actCome"),
																																																				new System.Data.Common.DataColumnMapping("actforip", "actforip"),
																																																				new System.Data.Common.DataColumnMapping("boardid", "boardid"),
																																																				new System.Data.Common.DataColumnMapping("browser", "browser"),
																																																				new System.Data.Common.DataColumnMapping("id", "id"),
																																																				new System.Data.Common.DataColumnMapping("ip", "ip"),
																																																				new System.Data.Common.DataColumnMapping("lastimebk", "lastimebk"),
																																																				new System.Data.Common.DataColumnMapping("startime", "startime"),
																																																				new System.Data.Common.DataColumnMapping("stats", "stats"),
																																																				new System.Data.Common.DataColumnMapping("userclass", "userclass"),
																																																				new System.Data.Common.DataColumnMapping("usergroupid", "usergroupid"),
																																																				new System.Data.Common.DataColumnMapping("userhidden", "userhidden"),
																																																				new System.Data.Common.DataColumnMapping("userid", "userid"),
																																																				new System.Data.Common.DataColumnMapping("username", "username")})});
			// 
			// objonlineuser
			// 
			this.objonlineuser.DataSetName = "onlineuser";
			this.objonlineuser.Locale = new System.Globalization.CultureInfo("zh-CN");
			this.Load += new System.EventHandler(this.Page_Load);
			((System.ComponentModel.ISupportInitialize)(this.objonlineuser)).EndInit();

		}
		#endregion
	
		public void FillDataSet(onlineuser dataSet)
		{
			// Constraints are off during Fill so rows load without per-row constraint checks.
			dataSet.EnforceConstraints = false;
			try
			{
				this.oleDbConnection1.Open();
				this.oleDbDataAdapter1.Fill(dataSet);
			}
			catch(Exception e)
			{
				throw e;
			}
			finally
			{
				// Turning constraints back on checks all loaded rows at once and throws if any
				// rule is broken.
				dataSet.EnforceConstraints = true;
				// Runs even when Open or Fill failed, so the connection is not left open.
				this.oleDbConnection1.Close();
			}
		}


		public void LoadDataSet()
		{
			// Filling a fresh dataset first means a failed fill leaves objonlineuser untouched.
			onlineuser dataSet = new onlineuser();
			try
			{
				this.FillDataSet(dataSet);
			}
			catch(Exception e)
			{
				throw e;
			}

			try
			{
				// Clear comes before Merge so rows from an earlier load do not stay beside the new
				// ones.
				this.objonlineuser.Clear();
				this.objonlineuser.Merge(dataSet);
			}
			catch(Exception e)
			{
				throw e;
			}
		}





		private void buttonLoad_Click(object sender, System.EventArgs e)
		{
			try
			{
				this.LoadDataSet();
				// Setting -1 drops any row selection left over from before the reload.
				this.masterDataGrid.SelectedIndex = -1;
				this.masterDataGrid.DataBind();
			}
			catch (Exception err)
			{
				// Load errors are shown as plain message text in the response instead of
				// propagating.
				this.Response.Write(err.Message);
			}
		}
		
	}
}
