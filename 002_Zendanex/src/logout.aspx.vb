Imports System.Web

Public Class logout
    Inherits Zendanex.BasicPage

    'The designer requires
    'this call.  Do not remove it.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: The designer requires this call to do Page 
        'initialization.
        InitializeComponent()
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        Session.Clear()
        Dim cp As New HttpCookie("zendanex")
        cp.Expires = Now()
        Response.Cookies.Add(cp)
        Response.Redirect("default.aspx")
    End Sub

End Class
