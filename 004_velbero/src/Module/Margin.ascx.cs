/*
 * A user control that lists the margins for an ID. Show asks a new CMarginLocator for a data set
 * and binds the repeater to its ParentMargin table, or shows the locator's error text in place of
 * the list. Either way it makes the control visible. Hide only turns it off.
 */
using System;
using System.Data;
using System.Web.UI.WebControls;
using dlls.bbs;

namespace velbero.Module
{
	public class Margin : System.Web.UI.UserControl
	{
		protected System.Web.UI.WebControls.Literal lblErr;
		protected System.Web.UI.WebControls.Repeater rParent;

		private void Page_Load(object sender, System.EventArgs e)
		{
		}

		public void Show(int iID)
		{
			CMarginLocator loc = new CMarginLocator();
			DataSet ds = loc.GetMargins(iID);
			// An empty ErrorMessage is the only success signal, and the data set is read only in
			// that case.
			if( loc.ErrorMessage == "" ) 
			{
				rParent.DataSource = ds.Tables["ParentMargin"].DefaultView;
				rParent.DataBind();

				lblErr.Visible = false;
				rParent.Visible = true;
			}
			else
			{
				lblErr.Text = loc.ErrorMessage;
				rParent.Visible = false;
				lblErr.Visible = true;
			}
			this.Visible = true;

		}
		public void Hide()
		{
			this.Visible = false;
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
			this.Load += new System.EventHandler( this.Page_Load );
		}
		#endregion
	}
}
