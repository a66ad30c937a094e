' Lets an admin edit one article picked by the "id" query string. On first load, Page_Load fills
' the class dropdown with each top-level article class followed by its direct children, then
' copies the stored article into the form. Upload_Click writes the form back with one
' parameterised UPDATE on mydata's connection and then calls bl.addnewstart(), whether or not the
' update succeeded.
Imports System.Data
Imports System.Data.OleDb
Imports System.Web.UI.WebControls
Public Class admin_articleedit
    Inherits AdminPage
    Dim mydata As New DataRead
    ''' <summary>
    ''' Reused for every child-class query in Page_Load, one parent at a time.
    ''' </summary>
    Dim ClassSet As New DataRead

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '不要删除或移动该行。
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not IsPostBack Then
            '在此处放置初始化页的用户代码
            Dim myDataread As DataRead
            myDataread = New DataRead()
            myDataread.Sql = "SELECT classID,class FROM Aclass WHERE  parentID=0 AND typeid=1 AND depth=0 ORDER BY orderID"
            myDataread.TableName = "Aclass"
            myDataread.Setset()
            Dim classTab As DataTable
            classTab = myDataread.Getsetset.Tables("Aclass")
            Dim myline As DataRow
            For Each myline In classTab.Rows
                Dim newitem As New ListItem(myline("class"), myline("classid"))
                DroClassid.Items.Add(newitem)
                ' Empties the previous parent's result before ClassSet is reloaded, so Tables(0)
                ' holds only this parent's children.
                ClassSet.Getsetset.Clear()
                ClassSet.Sql = "SELECT class,classID FROM Aclass WHERE parentID=" & myline("classid") & " AND typeid=1 ORDER BY orderID"
                ClassSet.TableName = "Aclass"
                ClassSet.Setset()
                Dim ClassTable As DataTable
                ClassTable = ClassSet.Getsetset.Tables(0)
                Dim myclassline As DataRow
                For Each myclassline In ClassTable.Rows
                    ' The "├" prefix marks a child class under the parent item added just before
                    ' it, giving a two-level list.
                    Dim classitem As New ListItem("├" & myclassline("class"), myclassline("classid"))
                    DroClassid.Items.Add(classitem)
                Next
            Next
            '显示文章信息
            Dim articleid As Integer = Request.QueryString("id")
            mydata = New DataRead
            mydata.Sql = "SELECT * FROM article WHERE articleid=" & articleid
            mydata.TableName = "article"
            mydata.Setset()
            ' Rows(0) requires an article with this id to exist.
            Dim row As DataRow = mydata.Getsetset.Tables("article").Rows(0)
            ' FindByValue returns Nothing unless the article's class is a listed top-level class
            ' or a direct child of one.
            DroClassid.Items.FindByValue(row("classid")).Selected = True
            TxtTitle.Text = row("title") '获取标题
            TitleImg.Text = row("titleimg")
            headline.Checked = row("headline")
            topicid.Checked = row("topicid")
            highlight.Checked = row("highlight")
            imgnews.Checked = row("imgnews")
            aUrl.Text = row("aUrl")
            TxtBody.Text = row("content") '获取内容
            TxtSummary.Text = row("summary")
            Nkey.Text = row("Nkey")
            Writer.Text = row("Writer")
            Writefrom.Text = row("Writefrom")
        End If
    End Sub

    Private Sub Upload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Upload.Click
        Dim articleid As Integer = Request.QueryString("id")

        Try
            ' headline and imgnews are joined in as "True"/"False", while topicid and highlight go
            ' through CInt, so a checked box gives -1 and an unchecked one gives 0.
            Dim sqlkey As String = "UPDATE article SET title=?,titleimg=?,headline=" & headline.Checked & ",topicid=" _
            & CInt(topicid.Checked) & ",highlight=" & CInt(highlight.Checked) & ",imgnews=" & imgnews.Checked & ",aUrl=?" _
            & ",content=?,summary=?,Nkey=?" _
            & ",Writer=?,Writefrom=? WHERE articleid=" & articleid
            mydata.GetObjconn.Open()
            Dim cmd As New OleDbCommand(sqlkey, mydata.GetObjconn)
            ' OleDb binds parameters by position, not name, so these Adds must follow the order of
            ' the ? marks in sqlkey.
            cmd.Parameters.Add(New OleDbParameter("@title", TxtTitle.Text))
            cmd.Parameters.Add(New OleDbParameter("@titleimg", TitleImg.Text))
            cmd.Parameters.Add(New OleDbParameter("@aUrl", aUrl.Text))
            cmd.Parameters.Add(New OleDbParameter("@content", TxtBody.Text))
            cmd.Parameters.Add(New OleDbParameter("@summary", TxtSummary.Text))
            cmd.Parameters.Add(New OleDbParameter("@Nkey", Nkey.Text))
            cmd.Parameters.Add(New OleDbParameter("@Writer", Writer.Text))
            cmd.Parameters.Add(New OleDbParameter("@Writefrom", Writefrom.Text))
            cmd.ExecuteNonQuery()
            mydata.GetObjconn.Close()
        Catch ex As Exception
            ' Closes the connection on failure too, then reports the error text on the page
            ' instead of throwing.
            mydata.GetObjconn.Close()
            Response.Write("更新失败!" & ex.Message)
        End Try
        bl.addnewstart()
        '上传完毕
    End Sub

End Class
