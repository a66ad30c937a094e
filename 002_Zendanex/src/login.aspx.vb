Option Strict Off
Public Class login
    Inherits BasicPage
    Public formuri As String

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following procedure is required by the Web Form Designer
    'Do not modify it using the code editor.
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用户代码以初始化页面
        If Not IsPostBack Then
            formuri = Request("url")
        End If
    End Sub

    Public Sub toolbar()
        Response.Write(bl.BarStr)
    End Sub
    Public Function LogIning() As Boolean
        If dlls.sys.CUser.Logined And Request.Form("memberName") = Nothing Then
            Return True
        Else
            If Request.Form("memberName") <> Nothing Then
                Dim PassPort As String = Request.Form("memberName")
                Dim PassWord As String = Request.Form("memberPass")
                Dim KeepLogin As String = Request.Form("keepLogin")
                Dim Keep As Integer
                Select Case KeepLogin
                    Case "day"
                        Keep = 1
                    Case "week"
                        Keep = 7
                    Case "month"
                        Keep = 30
                    Case "year"
                        Keep = 365
                    Case Else
                        Keep = 0
                End Select
                If Not dlls.sys.CUser.login(PassPort, PassWord, Keep) Then Return False
                LoadMember(CInt(Response.Cookies("zendanex")("userid")))
                Return True

            Else
                Return dlls.sys.CUser.Logined
            End If
        End If
    End Function

End Class
