Option Strict On
Option Explicit On

Partial Public Class admin_upimg

    '''<summary>
    '''Btnup 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Btnup As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''uplTheFile 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents uplTheFile As Global.System.Web.UI.HtmlControls.HtmlInputFile

    '''<summary>
    '''fileinfo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents fileinfo As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Chkshow 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Chkshow As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkslt 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents chkslt As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Txtslt 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Txtslt As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Txt 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Txt As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Chkonly 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Chkonly As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Txtfileadd 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Txtfileadd As Global.System.Web.UI.WebControls.TextBox
End Class
