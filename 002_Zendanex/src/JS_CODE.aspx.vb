''' <summary>
''' Code-behind for a page whose load handler is empty, so the page renders only its markup plus
''' whatever it inherits from BasicPage.
''' </summary>
Public Class js_code
    Inherits BasicPage

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '在此处放置使用 InitializeComponent 方法初始化页的用户代码
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用于设置页面的用户代码

    End Sub

End Class
