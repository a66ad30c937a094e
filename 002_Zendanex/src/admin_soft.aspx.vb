' Fills a dropdown with the classes of type 2 from Aclass and shows that class's download rows in
' a grid, newest sid first. The first load binds the first class. Picking another class or
' clicking Button1 runs the same query again for the selected class. Deleting a grid row removes
' it by sid, clears two keyed entries for its class and then rebinds the grid.
Imports System.Web.UI.WebControls

Public Class admin_soft
    Inherits AdminPage


#Region " Web Form 设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents Droclass As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Button1 As System.Web.UI.WebControls.Button
    Protected WithEvents Datashow As System.Web.UI.WebControls.DataGrid

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: 该方法调用是 Web 窗体设计器所必需的
        '不要使用代码编辑器修改它。
        InitializeComponent()
    End Sub

#End Region
    ''' <summary>
    ''' A new instance is built with each page object, so every request, postbacks included, queries
    ''' through its own one.
    ''' </summary>
    Dim mydata As New DataRead(True)
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置初始化页的用户代码
        If Not IsPostBack Then
            mydata.ReaderSql = "SELECT classID,class FROM Aclass WHERE typeid=2 ORDER BY orderID"
            mydata.ReaderOpen()
            While mydata.GetReader.Read
                ' The class name is the visible text and classID is the item value, which the grid
                ' queries later read back.
                Me.Droclass.Items.Add(New ListItem(CType(mydata.GetReader("class"), String), CType(mydata.GetReader("classID"), String)))
            End While
            mydata.ReaderClose()
            mydata.NewSet()
            ' On first load this lists the class the dropdown shows first.
            mydata.Sql = "SELECT sid,classid,sname,sdate FROM download WHERE classid=" & CStr(Val(Droclass.SelectedValue)) & " ORDER BY sid DESC"
            mydata.TableName = "download"
            mydata.Setset()
            Me.Datashow.DataSource = mydata.Getsetset
            Try
                Me.Datashow.DataBind()
            Catch ex As Exception
                ' Bind errors are written into the response instead of being raised.
                Response.Write(ex.Message)
            End Try
        End If
    End Sub

    Private Sub Droclass_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Droclass.SelectedIndexChanged
        mydata.NewSet()
        ' Val turns the value into a number, so an empty value gives classid=0 and "7x" gives 7.
        mydata.Sql = "SELECT sid,classid,sname,sdate FROM download WHERE classid=" & CStr(Val(Droclass.SelectedItem.Value)) & " ORDER BY sid DESC"
        mydata.TableName = "download"
        mydata.Setset()
        Me.Datashow.DataSource = mydata.Getsetset
        Try
            Me.Datashow.DataBind()
        Catch ex As Exception
            Response.Write(ex.Message)
        End Try
    End Sub

    Private Sub Datashow_DeleteCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles Datashow.DeleteCommand
        Dim delcell As TableCell
        Dim ddmid As String
        ' The first cell's text is the sid to delete, and the second cell's text is used as the
        ' class number.
        delcell = e.Item.Cells(0)
        ddmid = delcell.Text
        Dim Cmd As OleDbCommand
        Try
            Dim strSQL As String = "DELETE FROM download WHERE sid=" & CStr(Val(ddmid))
            mydata.GetObjconn.Open()
            Cmd = New OleDbCommand(strSQL, mydata.GetObjconn)
            Cmd.ExecuteNonQuery()
            mydata.GetObjconn.Close()
            ' For class 7 this sets the entries keyed "page7" and "hot7" to Nothing.
            bl.FPage("page" & Val(e.Item.Cells(1).Text)) = Nothing
            bl.ClassHot("hot" & Val(e.Item.Cells(1).Text)) = Nothing
        Catch ex As Exception
            ' The connection is closed before the failure message, and the grid reload below still
            ' runs.
            mydata.GetObjconn.Close()
            Response.Write("删除失败!")
        End Try
        mydata.NewSet()
        mydata.Sql = "SELECT sid,classid,sname,sdate FROM download WHERE classid=" & CStr(Val(Droclass.SelectedItem.Value)) & " ORDER BY sid DESC"
        mydata.TableName = "download"
        mydata.Setset()
        Me.Datashow.DataSource = mydata.Getsetset
        Try
            Me.Datashow.DataBind()
        Catch ex As Exception
            Response.Write(ex.Message)
        End Try
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' The button only reruns the selection handler to refresh the grid.
        Droclass_SelectedIndexChanged(sender, e)
    End Sub
End Class
