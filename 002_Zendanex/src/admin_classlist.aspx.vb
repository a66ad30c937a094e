' Shows every Aclass category in the Datashow grid as a two-level tree and lets an admin edit,
' update or delete rows. Page_Load queries the table ordered by parentID and orderID, then builds
' a copy in which each root row is followed by its direct children, whose names get an indent
' prefix. The grid's DataSource is set on every request but bound only on first load or by the
' command handlers. The Update handler strips the prefix, writes the row, and reruns Page_Load to
' rebuild the tree. gx calls appstart and then addnewstart.
Option Explicit On 

Imports System.Web.UI.WebControls
Imports System.Data.OleDb


Public Class admin_classlist
    Inherits AdminPage


    Protected WithEvents Datashow As DataGrid
    Protected WithEvents gx As Button
#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    '注意: 以下占位符声明是 Web 窗体设计器所必需的。 
    '请勿删除或移动它。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '在此处放置用户代码以初始化页面
        InitializeComponent()
    End Sub

#End Region


    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用户代码以初始化页面
        '在此处放置用户代码以初始化页面
        Dim mydata As New Zendanex.DataRead
        mydata.Sql = "SELECT classID,class,orderID,parentID,cInBar,cInNav,cUrl FROM Aclass ORDER BY parentID,orderID"
        mydata.TableName = "Aclass"
        mydata.Setset() '填充DataSet

        Dim myds As New DataSet
        ' Copy brings the schema and the rows; Clear then drops the rows but keeps the columns, so
        ' rows can be re-added in tree order.
        myds = mydata.Getsetset.Copy
        Dim myrow, mychildrow As DataRow
        myds.Clear()

        Dim mydatarow As DataRow

        For Each mydatarow In mydata.Getsetset.Tables(0).Rows

            ' Only roots start a group, and the inner loop scans the whole table for their
            ' children, so a row whose parent is itself a child never appears.
            If mydatarow("parentID") = 0 Then
                myds.Tables(0).Rows.Add(mydatarow.ItemArray)
                For Each mychildrow In mydata.Getsetset.Tables(0).Rows

                    ' The second test skips a row that names itself as its own parent.
                    If mychildrow("parentID") = mydatarow("classID") And mychildrow("parentID") <> mychildrow("classID") Then
                        ' Example: a child named "News" is shown as
                        ' "&nbsp;&nbsp;&nbsp;&nbsp;├News".
                        mychildrow("class") = "&nbsp;&nbsp;&nbsp;&nbsp;├" & mychildrow("class")
                        ' Values are added through ItemArray because a DataRow cannot belong to
                        ' two tables.
                        myds.Tables(0).Rows.Add(mychildrow.ItemArray)
                    End If

                Next

            End If

        Next
        ' Setting the source on every request lets the command handlers rebind to the tree without
        ' querying again.
        Datashow.DataSource = myds

        ' On postback the grid is rebuilt from view state, which keeps the clicked row for the
        ' Edit, Delete and Update events.
        If Not IsPostBack Then

            Try
                Datashow.DataBind() '绑定到DataGrid

            Catch err As Exception
                Response.Write(err.Message)
            End Try

        End If
    End Sub

    Private Sub Datashow_EditCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles Datashow.EditCommand
        ' Rebinding against the source set in Page_Load renders the chosen row in edit mode.
        Datashow.EditItemIndex = e.Item.ItemIndex '设定编辑行
        Datashow.DataBind()
    End Sub

    Private Sub Datashow_CancelCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles Datashow.CancelCommand
        Datashow.EditItemIndex = -1
        Datashow.DataBind()
    End Sub

    Private Sub Datashow_DeleteCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles Datashow.DeleteCommand
        ' The classID is read from a Label at Controls(1) of the first cell, so this index must
        ' match the grid's template layout.
        Dim myLabel As System.Web.UI.WebControls.Label = CType(e.Item.Cells(0).Controls(1), System.Web.UI.WebControls.Label) 'Label型
        Dim classID As String = myLabel.Text
        Response.Write(classID)

        Dim sql = "DELETE FROM Aclass WHERE classID=?" '删除一行班级

        Try
            mydata.GetObjconn.Open()

            Dim mydelcmd As New OleDbCommand(sql, mydata.GetObjconn)  '声明一个Command
            mydelcmd.Parameters.AddWithValue("@classID", classID)
            mydelcmd.ExecuteNonQuery()
            mydata.GetObjconn.Close()

        Catch ex As Exception
            mydata.GetObjconn.Close()
            Response.Write("删除失败!")
            ' On failure, the handler leaves without re-querying, and the grid keeps its previous
            ' state.
            Exit Sub
        End Try

        mydata = New DataRead '数据库重新写入完毕,重新获取数据.
        ' This re-query sorts only by orderID and skips the tree rebuild, so after a delete the
        ' grid shows a flat list without indent prefixes.
        mydata.Sql = "SELECT classID,class,orderID,parentID,cInBar,cInNav,cUrl FROM Aclass ORDER BY orderID"
        mydata.TableName = "Aclass"
        mydata.Setset() '填充DataSet


        Datashow.DataSource = mydata.Getsetset '重新设定控件值
        Datashow.EditItemIndex = -1
        Datashow.DataBind()

    End Sub

    Private Sub Datashow_UpdateCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles Datashow.UpdateCommand
        ' Cells 0, 1 and 3 hold template TextBoxes at Controls(1), and cells 2 and 4 hold
        ' bound-column TextBoxes at Controls(0); these indices must follow the grid's column
        ' order.
        Dim myTextBox As System.Web.UI.WebControls.TextBox = CType(e.Item.Cells(0).Controls(1), System.Web.UI.WebControls.TextBox) 'TextBox
        Dim classID As String = myTextBox.Text
        myTextBox = CType(e.Item.Cells(1).Controls(1), System.Web.UI.WebControls.TextBox) 'TextBox
        Dim orderID As String = myTextBox.Text
        myTextBox = CType(e.Item.Cells(2).Controls(0), System.Web.UI.WebControls.TextBox) 'TextBox
        ' Removes the indent added in Page_Load, so "&nbsp;&nbsp;&nbsp;&nbsp;├News" is saved as
        ' "News".
        Dim className As String = myTextBox.Text.Replace("&nbsp;&nbsp;&nbsp;&nbsp;├", "")
        myTextBox = CType(e.Item.Cells(4).Controls(0), System.Web.UI.WebControls.TextBox) 'TextBox
        Dim cUrl As String = myTextBox.Text
        myTextBox = CType(e.Item.Cells(3).Controls(1), System.Web.UI.WebControls.TextBox) 'TextBox
        Dim parentID As String = myTextBox.Text

        Dim myCheckbox As CheckBox = CType(e.Item.Cells(5).Controls(1), System.Web.UI.WebControls.CheckBox)
        Dim cinbar = myCheckbox.Checked
        myCheckbox = CType(e.Item.Cells(6).Controls(1), System.Web.UI.WebControls.CheckBox)
        Dim cInNav = myCheckbox.Checked
        '将表更新写入数据库
        Try
            Dim Mymydata As New Zendanex.DataRead(True)
            ' CInt(True) is -1 and CInt(False) is 0, so these flags go into the SQL text as -1 or
            ' 0, while the five ? marks are bound by position.
            Dim sql = "UPDATE Aclass SET " & _
            "orderID=?,class=?" & _
                ",parentID=?,cInBar=" & CInt(cinbar) & ",cInNav=" & CInt(cInNav) & ",cUrl=? " & _
            "WHERE classID=?"

            Mymydata.GetObjconn.Open()
            Dim mycmd As New OleDbCommand(sql, Mymydata.GetObjconn)  '声明一个Command
            mycmd.Parameters.AddWithValue("@orderID", orderID)
            mycmd.Parameters.AddWithValue("@class", className)
            mycmd.Parameters.AddWithValue("@parentID", parentID)
            mycmd.Parameters.AddWithValue("@cUrl", cUrl)
            mycmd.Parameters.AddWithValue("@classID", classID)
            mycmd.ExecuteNonQuery()
            Mymydata.GetObjconn.Close()

        Catch Ex As Exception
            mydata.GetObjconn.Close()
            Response.Write("更新失败!  " & Ex.Message)
        End Try


        ' On this postback, Page_Load rebuilds the tree with the saved changes but does not bind,
        ' so the next two lines leave edit mode and bind.
        Page_Load("", e)
        Datashow.EditItemIndex = -1
        Datashow.DataBind()
    End Sub

    Private Sub gx_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gx.Click

        ' Called in this order on each click of gx.
        appstart()
        addnewstart()

    End Sub

    Private Sub Datashow_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles Datashow.ItemDataBound

    End Sub
End Class
