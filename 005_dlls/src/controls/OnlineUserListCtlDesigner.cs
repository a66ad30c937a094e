/*
 * Design-time preview for the online user list control: it shows rendered HTML for the ListDetial
 * show type and a fixed label for every other show type.
 */
using System.Drawing.Design;
using System.ComponentModel;
using System.Web.UI;
using System.Web.UI.Design;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;

namespace dlls.controls
{
	#region Designer
	public class OnlineUserListCtlDesigner:ControlDesigner 
	{
		public override string GetDesignTimeHtml()
		{
			OnlineUserList oCtl=(OnlineUserList)Component;
			switch(oCtl.ShowType)
			{
				case OnlineShowType.ListDetial :
					return oCtl.GetHtmlText(10,2,"");
				case OnlineShowType.OnlyCheck :
					return "在线控件：只作检查";
				default :
					return "在线控件：未知状态";
			}
		}
	}
	#endregion
}
