Public Class memberreg
    Inherits Zendanex.BasicPage

    Protected WithEvents btnok As System.Web.UI.WebControls.Button
    Protected WithEvents btncancel As System.Web.UI.WebControls.Button

    'The designer requires
    'this call.  Do not remove it.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: The designer requires
        'this call to do Page initialization.
        InitializeComponent()
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        If oSet.Items("regkf") = False Then
            Response.Write(oSet.Items("stopreg"))
            Server.Transfer("error.htm")
        End If
        If Not IsPostBack Then
        End If
    End Sub

    Public Sub toolbar()
        Response.write(BarStr)
    End Sub


    Private Sub btnok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnok.Click
        Server.Transfer("reg.aspx")
    End Sub

    Private Sub btncancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btncancel.Click
        Response.Redirect("default.aspx")
    End Sub
End Class
