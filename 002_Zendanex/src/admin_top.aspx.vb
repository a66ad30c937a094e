''' <summary>
''' No server logic here; anything beyond the markup comes from AdminPage.
''' </summary>
Public Class admin_top
    Inherits AdminPage

    'REVIEW: 这将告诉 Web 窗体设计器调用所需的方法
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: 该调用是 Web 窗体设计器所必需的。
        '不要使用代码编辑器修改它。
        InitializeComponent()
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置页的初始化代码
    End Sub
End Class
