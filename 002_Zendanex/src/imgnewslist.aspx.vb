Imports System.Data.SqlClient
''' <summary>
''' Lists the image-news articles of the category named by the "cid" query value one page at a time,
''' and writes navigation fragments for the page. Page_Load calls bindlist, which sizes the paging
''' from the rows of bl.ImgFyPage, picks a starting article id and binds a TOP query run through the
''' shared DataRead to newslist, leaving the pager HTML from bl.daohang in dh. The other public
''' methods write straight to the response, mostly keyed by the same "cid" value and, for the
''' breadcrumb and class name, by the rows of bl.StepSet.
''' </summary>
Public Class imgnewslist
    Inherits BasicPage
    ''' <summary>
    ''' Pager markup set at the end of bindlist; it stays empty when the requested page is past the
    ''' last row.
    ''' </summary>
    Public dh As String
    Private sset As New DataRead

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
        Call Me.bindlist()
    End Sub

    Public Sub bindlist()
        Dim pagecount As Integer
        Dim rowcount As Integer = bl.ImgFyPage(Request.QueryString("cid"), 1).Tables("article").Rows.Count
        Dim downpagesize As Integer = bl.oSet.Items("downpagesize")
        Dim currentpage As Integer = Request.QueryString("page")
        Dim startidlist As Integer
        ' Rounds the page count up: 25 rows at 10 per page gives 25 \ 10 + 1 = 3 pages, while 20
        ' rows gives exactly 2.
        If rowcount Mod downpagesize = 0 Then
            pagecount = rowcount / downpagesize
        Else
            pagecount = rowcount \ downpagesize + 1
        End If
        Try
            ' Pages count from zero, so page 2 at 10 per page reads the first column of row 20; an
            ' index past the last row throws, and the method ends with nothing bound.
            startidlist = bl.ImgFyPage(Request.QueryString("cid"), 1).Tables("article").Rows(currentpage * downpagesize)(0)
        Catch
            Exit Sub
        End Try
        ' Clearing first keeps tables from earlier queries on the shared DataRead out of the bound
        ' data.
        sset.Getsetset.Clear()
        ' Taking the first downpagesize articles at or below that id, in descending id order,
        ' yields the page that starts at it.
        sset.Sql = "SELECT TOP " & downpagesize & " articleid,title,classid,sireclass,dateandtime,titleimg,aUrl,summary,hits FROM article WHERE articleid<=" & startidlist & " AND imgNews=True AND sireclass=" & CInt(Request.QueryString("cid")) & " ORDER BY articleid DESC"
        sset.TableName = "article"
        sset.Setset()
        newslist.DataSource = sset.Getsetset
        newslist.DataBind()
        dh = bl.daohang(rowcount, currentpage, pagecount, downpagesize, Request.QueryString("cid"))
    End Sub
    ''' <summary>
    ''' Writes a breadcrumb of site link, parent category and current category; only one parent
    ''' level is followed.
    ''' </summary>
    Public Sub StepPath()
        Dim dr As DataRow
        Dim classid As Int16
        Dim dt As DataTable
        classid = Request.QueryString.Get("cid")
        dt = bl.StepSet.Getsetset.Tables(0)
        For Each dr In dt.Rows()
            If dr("classid") = classid Then
                ' A top-level category gets just the site link and its own link, then stops.
                If dr("parentID") = 0 Then
                    Response.Write("<a href=default.aspx>")
                    Response.Write(bl.oSet.Items("sitename"))
                    Response.Write("</a>  >>  <a href=")
                    Response.Write(dr("ccurl"))
                    Response.Write("?cid=")
                    Response.Write(dr("classid"))
                    Response.Write(">")
                    Response.Write(dr("class"))
                    Response.Write("</a>")
                    Exit Sub
                Else
                    ' For a child category the loop keeps the parent id so the next loop writes
                    ' the parent's link; for example, cid 12 under 3 gives site >> 3 >> 12.
                    classid = dr("parentID")
                    Exit For
                End If
            End If
        Next
        For Each dr In dt.Rows
            If dr("classid") = classid Then
                Response.Write("<a href=default.aspx>")
                Response.Write(bl.oSet.Items("sitename"))
                Response.Write("</a>  >>  <a href=")
                Response.Write(dr("ccurl"))
                Response.Write("?cid=")
                Response.Write(dr("classid"))
                Response.Write(">")
                Response.Write(dr("class"))
                Response.Write("</a>")
                Exit For
            End If
        Next
        For Each dr In dt.Rows
            ' Compares against the raw "cid" value because classid now holds the parent id.
            If dr("classid") = Request.QueryString.Get("cid") Then
                Response.Write(" >>  <a href=")
                Response.Write(dr("ccurl"))
                Response.Write("?cid=")
                Response.Write(dr("classid"))
                Response.Write(">")
                Response.Write(dr("class"))
                Response.Write("</a>")
                Exit Sub
            End If
        Next
    End Sub
    Public Sub SearchBar()
        Response.Write(bl.searchbarstr)
    End Sub

    Public Sub gc()
        Response.Write(bl.GetClist(Request.QueryString("cid"), "list.aspx", bl.oSet.Items("break")))
    End Sub

    Public Sub toolbar()
        Response.Write(bl.BarStr)
    End Sub
    ''' <summary>
    ''' Fills the given list from bl.chot with the current "cid".
    ''' </summary>
    Public Sub Bindnews(ByVal dl As DataList)
        dl.DataSource = bl.chot(Request.QueryString("cid"), 1)
        dl.DataBind()
    End Sub
    ''' <summary>
    ''' Writes the name of the "cid" category, or nothing when no row matches.
    ''' </summary>
    Public Sub getclass()
        Dim dr As DataRow
        Dim dt As DataTable = bl.StepSet.Getsetset.Tables(0)
        For Each dr In dt.Rows()
            If dr("classid") = Request.QueryString.Get("cid") Then
                Response.Write(dr("class"))
                Exit Sub
            End If
        Next
    End Sub
End Class
