Imports System.Data.ADO
Imports System.Data.OleDb
Imports System.Collections
Imports ZendanexDlls.Do

'文章转移,就是文章栏目转移
Public Class admin_move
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
    Protected WithEvents Droyuan As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Dromd As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Labinfo As System.Web.UI.WebControls.Label
    Protected WithEvents Btnzy As System.Web.UI.WebControls.Button
    Dim movedata As New DataRead(True)
    Dim sireid As New Hashtable

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用于初始化页面的用户代码
        If Not IsPostBack Then
            movedata.ReaderSql = "SELECT class,classID,parentID FROM Aclass WHERE typeid=1 AND canAdd=-1 ORDER BY orderid"
            movedata.ReaderOpen()
            While movedata.GetReader.Read
                Droyuan.Items.Add(New ListItem(movedata.GetReader("class"), movedata.GetReader("classID")))
                Dromd.Items.Add(New ListItem(movedata.GetReader("class"), movedata.GetReader("classID")))
            End While
            movedata.ReaderClose()
        End If
    End Sub

    ''' <summary>
    ''' Moves every article of the source class into the target class and sets its parent class too,
    ''' then drops the cached pages of both classes.
    ''' </summary>
    Private Sub Btnzy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btnzy.Click
        movedata.ReaderSql = "SELECT class,classID,parentID FROM Aclass WHERE typeid=1 AND canAdd=-1 ORDER BY orderid"
        movedata.ReaderOpen()
        ' Maps "id" plus classID to parentID for each class; the Hashtable is a page field, so it
        ' starts empty on each request.
        While movedata.GetReader.Read
            sireid.Add("id" & movedata.GetReader("classID"), movedata.GetReader("parentID"))
        End While
        movedata.ReaderClose()
        Dim sireclass As Integer
        sireclass = CInt(sireid("id" & Dromd.SelectedItem.Value))
        Dim yuanclass As Integer = CInt(Droyuan.SelectedItem.Value)
        Dim mdclass As Integer = CInt(Dromd.SelectedItem.Value)
        ' A parent of 0 means the target is a top-level class, which then counts as its own
        ' parent; e.g. target 7 with parent 3 stores 7 and 3, and target 7 with parent 0 stores 7
        ' and 7.
        If sireclass = 0 Then sireclass = mdclass

        Dim Sql As String = "UPDATE article SET classid=" & mdclass & ", sireclass=" & sireclass & " WHERE classid=" & yuanclass
        Try
            movedata.GetObjconn.Open()
            Dim cmd As New OleDbCommand(Sql, movedata.GetObjconn)
            cmd.ExecuteNonQuery()
            movedata.GetObjconn.Close()
        Catch errors As Exception
            ' The connection is closed on failure too, and the timestamp and cache steps below are
            ' skipped.
            movedata.GetObjconn.Close()
            Labinfo.Text = "转移失败!, 出错信息:" & errors.Message
            Exit Sub
        End Try
        addnewstart() '修改时间戳记
        ' Cleared only after the update succeeds, so both classes are rendered again from the
        ' database.
        bl.FPage("page" & yuanclass) = Nothing
        bl.FPage("page" & mdclass) = Nothing
        Labinfo.Text = "转移成功"
    End Sub
End Class
