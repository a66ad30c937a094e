Option Strict On
Option Explicit On


Partial Public Class downshow1

    '''<summary>
    '''dz1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents dz1 As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''dz2 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents dz2 As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''dz3 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents dz3 As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''dz4 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents dz4 As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''dz5 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents dz5 As Global.System.Web.UI.WebControls.LinkButton
End Class
