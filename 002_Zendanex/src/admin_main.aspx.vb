Imports System.Data.ADO

Public Class admin_main
    Inherits AdminPage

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
    Protected WithEvents myDL As System.Web.UI.WebControls.DataList

    Protected WithEvents SysInfo As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Lists admins by how many articles they added, highest first, then builds a greeting from the
    ''' session values that login copied from the admin row.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用于初始化页面的用户代码
        Dim getdata As New DataRead
        getdata.Sql = "SELECT username,addnum FROM admin ORDER BY addnum DESC"
        getdata.TableName = "admin"
        getdata.Setset()
        myDL.DataSource = getdata.Getsetset
        myDL.DataBind()

        SysInfo.Text = "欢迎你的到来,你发表了" & Session("admin_addnum") & "篇文章"
        ' Flag 1 gives the full-rights message, and any other value gives the news-only message.
        If Session("admin_flag") = 1 Then
            SysInfo.Text &= "你拥有最高的管理权限!"
        Else
            SysInfo.Text &= "你只能添加新闻!"
        End If
    End Sub

End Class
