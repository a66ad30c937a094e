Option Strict On
Option Explicit On

Partial Public Class imgnewslist

    '''<summary>
    '''nameLiteral 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nameLiteral As Global.System.Web.UI.WebControls.Literal

    '''<summary>
    '''newslist 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents newslist As Global.System.Web.UI.WebControls.DataList
End Class
