// Stand-in for the third-party FreeTextBox rich-text editor control (no registry serves it):
// a plain multi-line text box with the one member the site calls, Text.
using System.Web.UI;
using System.Web.UI.WebControls;

namespace FreeTextBoxControls
{
	public class FreeTextBox : TextBox
	{
		public FreeTextBox()
		{
			TextMode = TextBoxMode.MultiLine;
			Rows = 15;
			Columns = 80;
		}
	}
}
