' Test page whose code-behind only declares controls, a LinkButton, three DropDownLists and a
' CheckBox, with empty init and load handlers and no event handlers.
Imports System.Web.UI.WebControls

Public Class test
    Inherits BasicPage
    Protected WithEvents Button1 As LinkButton

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '在此处放置初始化页的用户代码
        'CODEGEN: Web 窗体设计器要求此调用。
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置初始化页的用户代码
    End Sub
    ''' <summary>
    ''' ASP.NET fills these fields from markup controls with matching IDs, wherever they sit in the
    ''' class.
    ''' </summary>
    Protected WithEvents DropDown3 As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Check1 As System.Web.UI.WebControls.CheckBox
    Protected WithEvents DropDown1 As System.Web.UI.WebControls.DropDownList
    Protected WithEvents DropDown2 As System.Web.UI.WebControls.DropDownList
End Class
