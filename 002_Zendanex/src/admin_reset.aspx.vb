Imports System.Data.ADO
Imports ZendanexDlls.Do

Public Class admin_reset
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

    Protected WithEvents Btnjs As System.Web.UI.WebControls.Button
    Protected WithEvents Labxx As System.Web.UI.WebControls.Label

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用于初始化页面的用户代码
        Labxx.Text = "网站信息: 文章总数→" & myConst("news") & " 软件总数→" & myConst("softnum") & " 注册会员→" & myConst("hy")
    End Sub

    ''' <summary>
    ''' Recounts articles, downloads and members by loading the id column of each table and counting
    ''' the rows, then stores the counts back into myConst and shows them.
    ''' </summary>
    Private Sub Btnjs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btnjs.Click
        Dim getdata As New DataRead
        getdata.Sql = "SELECT articleid FROM article"
        getdata.TableName = "article"
        getdata.Setset()
        myConst("news") = getdata.Getsetset.Tables(0).Rows.Count
        ' The dataset is cleared between loads so that each count is taken from a fresh load of
        ' one table.
        getdata.Getsetset.Clear()
        getdata.Sql = "SELECT sid FROM download"
        getdata.TableName = "download"
        getdata.Setset()
        myConst("softnum") = getdata.Getsetset.Tables("download").Rows.Count
        getdata.Getsetset.Clear()
        getdata.Sql = "SELECT ID FROM member"
        getdata.TableName = "member"
        getdata.Setset()
        myConst("hy") = getdata.Getsetset.Tables("member").Rows.Count
        ' Dispose runs only after the last count has been read.
        getdata.Disponse()
        Labxx.Text = "网站信息: 文章总数→" & myConst("news") & " 软件总数→" & myConst("softnum") & " 注册会员→" & myConst("hy")
    End Sub

End Class
