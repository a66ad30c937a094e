''' <summary>
''' Hands the request, through Server.Transfer, to the page path stored in the "DefaultASPX"
''' setting, so the browser's address stays unchanged.
''' </summary>
Public Class _Default
    Inherits BasicPage

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        InitializeComponent()
    End Sub

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Server.Transfer(bl.oSet.Items("DefaultASPX"))
    End Sub

End Class
