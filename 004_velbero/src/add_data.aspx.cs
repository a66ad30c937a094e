/*
 * A page that writes and reads single named entries in the sysdata settings store. Button1 stores
 * the value text box under the name text box's key and saves the store. Button2 loads that key's
 * value back into the value text box.
 */
using System;
using System.Data.OleDb;
using System.Web;
using System.Web.SessionState;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;

namespace velbero
{
	public class add_data : System.Web.UI.Page
	{
		protected System.Web.UI.WebControls.TextBox txtvalue;
		protected System.Web.UI.WebControls.TextBox txtname;
		protected System.Web.UI.WebControls.Button Button2;
		protected System.Web.UI.WebControls.Button Button1;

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
			this.Button1.Click += new System.EventHandler(this.Button1_Click);
			this.Button2.Click += new System.EventHandler(this.Button2_Click);
			this.Load += new System.EventHandler(this.Page_Load);
		}
		#endregion

		private void Button1_Click(object sender, System.EventArgs e)
		{
			// Assigning through the indexer adds a new key or overwrites an existing one.
			appsettings.sysdata.Items[txtname.Text] = txtvalue.Text;
			appsettings.sysdata.SaveDom ();
		}

		private void Button2_Click(object sender, System.EventArgs e)
		{
			try 
			{
				// A missing key yields null from the Hashtable, and ToString then throws. The
				// empty catch leaves the text box as it was.
				txtvalue.Text = appsettings.sysdata.Items[txtname.Text].ToString();
			}
			catch
			{}
		}

		
	}
}
