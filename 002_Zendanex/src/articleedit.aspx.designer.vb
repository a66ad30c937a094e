Partial Public Class admin_articleedit

    '''<summary>
    '''DroClassid 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能会导致错误的结果。
    '''</remarks>
    Protected WithEvents DroClassid As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''TxtTitle 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能会导致错误的结果。
    '''</remarks>
    Protected WithEvents TxtTitle As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''RequiredFieldValidator1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能会导致错误的结果。
    '''</remarks>
    Protected WithEvents RequiredFieldValidator1 As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''TitleImg 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能会导致错误的结果。
    '''</remarks>
    Protected WithEvents TitleImg As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''headline 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能会导致错误的结果。
    '''</remarks>
    Protected WithEvents headline As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''topicid 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能会导致错误的结果。
    '''</remarks>
    Protected WithEvents topicid As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''highlight 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能会导致错误的结果。
    '''</remarks>
    Protected WithEvents highlight As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''imgnews 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能会导致错误的结果。
    '''</remarks>
    Protected WithEvents imgnews As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''aUrl 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能会导致错误的结果。
    '''</remarks>
    Protected WithEvents aUrl As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''TxtBody 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能会导致错误的结果。
    '''</remarks>
    Protected WithEvents TxtBody As Global.FreeTextBoxControls.FreeTextBox

    '''<summary>
    '''TxtSummary 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能会导致错误的结果。
    '''</remarks>
    Protected WithEvents TxtSummary As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''RequiredFieldValidator2 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能会导致错误的结果。
    '''</remarks>
    Protected WithEvents RequiredFieldValidator2 As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''Nkey 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能会导致错误的结果。
    '''</remarks>
    Protected WithEvents Nkey As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''RequiredFieldValidator3 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能会导致错误的结果。
    '''</remarks>
    Protected WithEvents RequiredFieldValidator3 As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''Writer 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能会导致错误的结果。
    '''</remarks>
    Protected WithEvents Writer As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''RequiredFieldValidator4 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能会导致错误的结果。
    '''</remarks>
    Protected WithEvents RequiredFieldValidator4 As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''Writefrom 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能会导致错误的结果。
    '''</remarks>
    Protected WithEvents Writefrom As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''RequiredFieldValidator5 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能会导致错误的结果。
    '''</remarks>
    Protected WithEvents RequiredFieldValidator5 As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''Upload 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能会导致错误的结果。
    '''</remarks>
    Protected WithEvents Upload As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Form1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能会导致错误的结果。
    '''</remarks>
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm
End Class
