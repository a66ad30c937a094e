Option Strict On
Option Explicit On


Partial Public Class downlist1

    '''<summary>
    '''hitlist 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents hitlist As Global.System.Web.UI.WebControls.DataList

    '''<summary>
    '''SoftList 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents SoftList As Global.System.Web.UI.WebControls.DataList
End Class
