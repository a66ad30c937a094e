/*
 * Renders the assigned user's HTML-encoded name in a userpanel span, tagged as guest when its ID
 * is 0 and as member otherwise; with no user assigned it renders nothing.
 */
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using dlls.sys;

namespace dlls.controls
{
	/// <summary>
	/// 用户面板：显示当前用户的名称和登录状态。
	/// </summary>
	public class UserPanel : WebControl
	{
		private CUser user;

		public CUser UserClassToControl
		{
			get { return user; }
			set { user = value; }
		}

		protected override void Render(HtmlTextWriter output)
		{
			if (user == null)
				return;
			output.Write("<span class=userpanel>" + HttpUtility.HtmlEncode(user.GetUserName()));
			output.Write(user.ID == 0 ? " [客人]</span>" : " [会员]</span>");
		}
	}
}
