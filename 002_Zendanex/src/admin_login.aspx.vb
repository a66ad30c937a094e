Imports System.Data.ADO
Imports ZendanexDlls.Do

Public Class admin_login
    Inherits BasicPage
    ''' <summary>
    ''' Error text for the login form: a wrong verification code, a failed login, or nothing.
    ''' </summary>
    Public strerror As String

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Web 窗体设计器要求该方法调用。
        '不要使用代码编辑器修改它。
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用于初始化页面的用户代码
        If Not (Request.Form("adminname") = vbNullString) And Not (Session("verify") = vbNullString) Then
            If Not (Request.Form("yzm") = Session("verify")) Then
                strerror = lang("login_wrong_code")
            Else
                strerror = vbNullString
                If LogIning() Then
                    ' The code is cleared after a successful login so the same code cannot be used
                    ' again.
                    Session("verify") = vbNullString
                    Response.Redirect("admin_main.htm")
                Else
                    strerror = lang("login_fail")
                End If
            End If
        End If


    End Sub

    Sub toolbar()
        Response.Write(BarStr)
    End Sub

    ''' <summary>
    ''' Returns True at once for a logged-in session when nothing is posted; otherwise it checks the
    ''' posted name against the MD5 of the posted password through yzadmin.
    ''' </summary>
    Function LogIning() As Boolean
        '管理员登陆函数
        Dim dsrs As DataSet
        If Session("adminlogined") = True And Request.Form("adminname") = vbNullString Then
            Return True
            '已登陆用户
        End If

        If Request.Form("adminname") = vbNullString Then
            Session("adminlogined") = False
            Return False
            '非Post数据
        Else
            Dim strname As String = Request.Form("adminname")
            Dim strpass As String = Request.Form("adminpwd")
            strpass = EncryptPassword(strpass, "md5")

            dsrs = yzadmin(strname, strpass)
            If dsrs Is Nothing Then
                Session("adminlogined") = False
                Return False
            Else
                Session("adminlogined") = True
                Dim dt As DataTable
                Dim row As DataRow
                dt = dsrs.Tables(0)
                row = dt.Rows(0)
                Dim dc As DataColumn
                ' Copies every column of the first matching row into the session with an "admin_"
                ' prefix, e.g. column username becomes Session("admin_username"), which the
                ' guestbook reply and the main page read later.
                For Each dc In dt.Columns
                    Session("admin_" & dc.Caption) = row(dc.Caption)
                Next
                Return True
            End If

        End If

    End Function

End Class
