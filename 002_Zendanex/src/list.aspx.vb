Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

''' <summary>
''' Page that lists one class's articles, chosen by the cid query value, one page at a time.
''' Page_Load fills newslist and dh, while the remaining Subs write straight into the response
''' wherever they are called during rendering.
''' </summary>
Public Class list
    Inherits BasicPage

    Protected WithEvents newslist As System.Web.UI.WebControls.DataList
    Protected WithEvents nameLiteral As System.Web.UI.WebControls.Literal

    Public dh As String
    Dim sset As New DataRead
    Dim retitle As String
    Dim recount As String
#Region " Web Form Designer Generated Code "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '所需的设计器初始化代码
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用户代码以初始化页面
        bindlist()

    End Sub


    Sub bindlist()
        Dim pages As Integer
        ' Total article count for the class, taken from the full FyPage result, which also serves
        ' below as an index of article ids by position.
        Dim alldatanum As Integer = bl.FyPage(CInt(Request.QueryString("cid")), 1).Tables("article").Rows.Count
        Dim pagesize As Integer = bl.oSet.Items("downpagesize")

        Dim page As Integer = CInt(Request.QueryString("page"))
        ' Page count by ceiling division: 25 rows at size 10 give 25 \ 10 + 1 = 3 pages, while 20
        ' rows give exactly 2.
        If alldatanum Mod pagesize = 0 Then
            pages = alldatanum / pagesize
        Else
            pages = alldatanum \ pagesize + 1
        End If

        Dim idpage As Integer
        Try
            ' The article id at row page * pagesize becomes the upper bound for the query below,
            ' so page 2 at size 10 reads row 20. Page numbers are zero-based, and a page past the
            ' end throws here, so the Sub exits with newslist unbound and dh empty.
            idpage = bl.FyPage(CInt(Request.QueryString("cid")), 1).Tables("article").Rows(page * pagesize).Item(0)
        Catch
            Exit Sub
        End Try


        ' Emptied first so the dataset holds only this query's rows.
        sset.Getsetset.Clear()
        sset.Sql = "SELECT TOP " & pagesize & " articleid,title,classid,sireclass,dateandtime,imgNews,aUrl,summary,hits FROM article WHERE articleid<=" & idpage & " AND classid=" & CInt(Request.QueryString("cid")) & " ORDER BY articleid DESC"
        sset.TableName = "article"
        sset.Setset()

        newslist.DataSource = sset.Getsetset
        newslist.DataBind()


        dh = bl.daohang(alldatanum, page, pages, pagesize, CInt(Request.QueryString("cid")))

    End Sub

    ''' <summary>
    ''' Writes a breadcrumb of at most two class levels. A top-level cid gives site &gt;&gt; class.
    ''' For a child, say class 5 under parent 2, the first loop switches cid to 2, the second writes
    ''' the site link and class 2, and the third appends class 5. A cid that matches no row writes
    ''' nothing.
    ''' </summary>
    Sub StepPath()
        Dim cid As Int16 = Request.QueryString.Get("cid")
        Dim dRow As DataRow
        Dim dTable As DataTable
        dTable = bl.StepSet.Getsetset.Tables(0)
        For Each dRow In dTable.Rows
            If dRow("classid") = cid Then
                If dRow("parentID") = 0 Then
                    Response.Write("<a href=default.aspx>")
                    Response.Write(bl.oSet.Items("sitename"))
                    Response.Write("</a>  >>  <a href=" & dRow("ccurl") & "?cid=" & dRow("classid") & ">")
                    Response.Write(dRow("class"))
                    Response.Write("</a>")
                    Exit Sub
                Else
                    cid = dRow("parentID")
                    Exit For
                End If
            End If
        Next

        For Each dRow In dTable.Rows
            If dRow("classid") = cid Then
                Response.Write("<a href=default.aspx>")
                Response.Write(bl.oSet.Items("sitename"))
                Response.Write("</a>  >>  <a href=" & dRow("ccurl") & "?cid=" & dRow("classid") & ">")
                Response.Write(dRow("class"))
                Response.Write("</a>")
                Exit For
            End If
        Next

        For Each dRow In dTable.Rows
            If dRow("classid") = Request.QueryString.Get("cid") Then
                Response.Write(" >>  <a href=" & dRow("ccurl") & "?cid=" & dRow("classid") & ">")
                Response.Write(dRow("class"))

                Response.Write("</a>")
                Exit Sub
            End If
        Next
    End Sub

    Sub SearchBar()
        Response.Write(bl.searchbarstr)
    End Sub

    ''' <summary>
    ''' Writes the class list for cid, linking to list.aspx and using the "break" setting.
    ''' </summary>
    Sub gc()
        Response.Write(bl.GetClist(Request.QueryString("cid"), "list.aspx", bl.oSet.Items("break")))
    End Sub

    Sub toolbar()
        Response.Write(bl.BarStr)
    End Sub

    Sub Bindnews(ByVal dl As System.Web.UI.WebControls.DataList)
        dl.DataSource = bl.chot(CInt(Request.QueryString("cid")), 1)
        dl.DataBind()
    End Sub

    ''' <summary>
    ''' Writes the name of the class matching cid, or nothing when no row matches.
    ''' </summary>
    Sub getclass()
        Dim dTable As DataTable
        Dim dRow As DataRow
        dTable = bl.StepSet.Getsetset.Tables(0)

        For Each dRow In dTable.Rows
            If dRow("classid") = Request.QueryString.Get("cid") Then
                Response.Write(dRow("class"))
                Exit Sub
            End If
        Next
    End Sub
End Class
