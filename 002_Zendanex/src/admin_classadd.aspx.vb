' Adds a new category row to the Aclass table from an admin form. On first load, Page_Load sends
' visitors without an admin_username session value to error.htm. It then fills typeid from the
' type table and fills classid with a top-level choice, two fixed entries and the root rows of the
' Aclass table held in datalist's DataSet. Upload_Click turns those selections and the text boxes
' into one INSERT, runs it on datalist's connection, and then calls appstart.
Imports System.Web.UI.WebControls

Public Class admin_classadd
    Inherits AdminPage

    ''' <summary>
    ''' Filled only on first load, where it reads the type table for the typeid list.
    ''' </summary>
    Public ClassSet As DataRead
    Protected WithEvents Upload As System.Web.UI.WebControls.Button
    Protected WithEvents typeid As System.Web.UI.WebControls.DropDownList
    Protected WithEvents classid As System.Web.UI.WebControls.DropDownList
    Protected WithEvents classname As System.Web.UI.WebControls.TextBox
    Protected WithEvents cUrl As System.Web.UI.WebControls.TextBox
    Protected WithEvents cBindNum As System.Web.UI.WebControls.TextBox
    Protected WithEvents canadd As System.Web.UI.WebControls.CheckBox
    Protected WithEvents cinNav As System.Web.UI.WebControls.CheckBox
    Protected WithEvents cInBar As System.Web.UI.WebControls.CheckBox
    Protected WithEvents cTempid As System.Web.UI.WebControls.CheckBox
    Protected WithEvents logo As System.Web.UI.WebControls.TextBox
    Protected WithEvents NewsAd As System.Web.UI.WebControls.TextBox
    Protected WithEvents HeadAd As System.Web.UI.WebControls.TextBox
    Protected WithEvents RequiredFieldValidator1 As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents CompareValidator1 As System.Web.UI.WebControls.CompareValidator
    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm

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
        'Put user code to initialize the page here
        If Session("admin_username") Is Nothing Then
            Response.Write("管理区域,闲人免进!")
            ' Redirect(url) ends the request, so nothing below runs for a session without the
            ' admin key.
            Response.Redirect("error.htm")
        End If

        ' The lists are built only once; on postback, view state keeps their items and the user's
        ' choice, which Upload_Click reads.
        If Page.IsPostBack = False Then
            ClassSet = New DataRead '再次查询
            ClassSet.Sql = "SELECT * FROM type ORDER BY typeid"
            ClassSet.TableName = "type"
            ClassSet.Setset()
            Dim mydt As DataTable = ClassSet.Getsetset.Tables(0)
            Dim myli As ListItem
            Dim myrow As DataRow
            For Each myrow In mydt.Rows
                myli = New ListItem(myrow("type"), myrow("typeid"))
                typeid.Items.Add(myli)
            Next

            ' Nothing is queried here; the page relies on datalist's DataSet already holding an
            ' Aclass table.
            mydt = datalist.Getsetset.Tables("Aclass")

            myrow = Nothing
            classid.Items.Clear()
            ' Choosing value 0 makes the new class a root, and Upload_Click then stores depth 0
            ' instead of 1.
            myli = New ListItem("作为一级分类", 0)
            classid.Items.Add(myli)

            myli = New ListItem("自选风格", 78)
            classid.Items.Add(myli)

            myli = New ListItem("自选语言", 17)
            classid.Items.Add(myli)


            For Each myrow In mydt.Rows
                ' Only roots (parentID 0) are offered as parents, so a row with parentID 5 is
                ' skipped and new classes sit at most one level deep.
                If myrow("parentID") <> 0 Then
                    Continue For
                Else
                    myli = New ListItem(myrow("class"), myrow("classid"))
                    classid.Items.Add(myli)
                End If

            Next


        End If
    End Sub


    Private Sub Upload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Upload.Click
        Dim depth As Short = 1
        Dim cUrl As String
        ' This local cUrl hides the text box of the same name, which is reached as Me.cUrl. Type 1
        ' maps to list.aspx and type 2 to downlist.aspx, and the result is stored in the ccurl
        ' column.
        If typeid.SelectedItem.Value = "1" Then
            cUrl = "list.aspx"
        ElseIf typeid.SelectedItem.Value = "2" Then
            cUrl = "downlist.aspx"
        End If

        If classid.SelectedItem.Value = 0 Then
            depth = 0
        End If
        Dim ctemp As Short = 0
        ' ctemp goes into the cTempid column: 1 when no custom URL was typed, else 0; the cTempid
        ' checkbox is not read.
        If Me.cUrl.Text = "" Then
            ctemp = 1
        End If

        ' The new class is ordered after the current neworder value, so 41 gives orderID 42.
        Dim myorder As Integer = oSet.Items("neworder") + 1

        Dim mycomm As OleDbCommand
        Try
            ' Text fields use ? placeholders, which OLE DB binds by position, while numbers and
            ' flags are placed in the SQL text. CShort(True) is -1 and CShort(False) is 0, so a
            ' checked canadd stores -1.
            Dim sql = "INSERT INTO Aclass (class,newsAd,headAd,logo,parentID,pPath,canAdd,cTempid,cUrl,ccurl,cInBar,cInNav,cBindNum,typeid,depth,orderID) VALUES ( " & _
            "?,?,?,?," & _
            CShort(classid.SelectedItem.Value) & ",?," & CShort(canadd.Checked) & "," & ctemp & "," & _
            "?,'" & cUrl & "'," & _
            CShort(cInBar.Checked) & "," & CShort(cinNav.Checked) & "," & CShort(cBindNum.Text) & "," & _
            "?," & depth & "," & myorder & ")"

            datalist.GetObjconn.Open()
            mycomm = New OleDbCommand(sql, datalist.GetObjconn)
            ' Parameter names are ignored by OLE DB; the Add calls must keep the order class,
            ' newsAd, headAd, logo, pPath, cUrl, typeid.
            mycomm.Parameters.AddWithValue("@class", classname.Text)
            mycomm.Parameters.AddWithValue("@newsAd", NewsAd.Text)
            mycomm.Parameters.AddWithValue("@headAd", HeadAd.Text)
            mycomm.Parameters.AddWithValue("@logo", logo.Text)
            ' pPath receives the same selected parent id that is written into parentID.
            mycomm.Parameters.AddWithValue("@pPath", classid.SelectedItem.Value)
            mycomm.Parameters.AddWithValue("@cUrl", Me.cUrl.Text)
            mycomm.Parameters.AddWithValue("@typeid", typeid.SelectedItem.Value)
            mycomm.ExecuteNonQuery()
            datalist.GetObjconn.Close()

        Catch ex As Exception
            ' After a failure, only a message is written, and execution still reaches appstart.
            datalist.GetObjconn.Close()
            Response.Write("写入数据错误")
        End Try

        ' Runs whether or not the insert succeeded.
        appstart()

        Dim mydt As DataTable = datalist.Getsetset.Tables("Aclass")
        Dim myrow As DataRow
        myrow = Nothing
    End Sub


End Class
