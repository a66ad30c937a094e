''' <summary>
''' Lists the downloads of the category named by the "cid" query value, one page at a time, with the
''' page chosen by "page". On the first request, Page_Load binds the hot list. On every load,
''' bindlist counts the category's rows from bl.FyPage and derives the page count. It then reads the
''' sid that starts the requested page and queries at most pagesize rows from that sid downward,
''' storing the pager HTML in dh. The public subs toolbar, gc, getclass and StepPath each write HTML
''' straight into the response.
''' </summary>
Public Class downlist1
    Inherits BasicPage
    ''' <summary>
    ''' Pager HTML from bl.daohang; it stays Nothing when bindlist leaves early because the page
    ''' index is past the end.
    ''' </summary>
    Public dh As String

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '在此处放置使用 InitializeComponent 方法初始化页的用户代码
        InitializeComponent()
    End Sub

#End Region
    ''' <summary>
    ''' Reused for the page query; its dataset is cleared before each fill.
    ''' </summary>
    Private sset As New DataRead

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The hot list is bound only on the first request, while bindlist below runs on every
        ' load, postbacks included.
        If Not Me.IsPostBack Then
            '热门软件
            hitlist.DataSource = bl.chot(CInt(Request.QueryString("cid")), 2)
            hitlist.DataBind()
        End If
        bindlist()
    End Sub

    Sub bindlist()
        Dim pagecount As Integer
        Dim rowcount As Integer = bl.FyPage(CType(Request.QueryString("cid"), Integer), 2).Tables("download").Rows.Count
        Dim pagesize As Integer = CType(bl.oSet.Items("downpagesize"), Integer) '获取页大小
        ' Page numbers are zero-based, and a missing "page" value converts to 0, which gives the
        ' first page.
        Dim nowpage As Integer = CType(Request.QueryString("page"), Integer)
        ' This is a ceiling division: 45 rows with a page size of 20 give 45 Mod 20 = 5, so 2 + 1
        ' = 3 pages, and 40 rows give exactly 2. A page size of 0 throws DivideByZeroException
        ' here.
        If (rowcount Mod pagesize) = 0 Then
            pagecount = rowcount \ pagesize
        Else
            pagecount = (rowcount \ pagesize) + 1
        End If '计算总页数
        Dim lastpage As Integer
        ' The row at index nowpage * pagesize of the full category set, first column, is the sid
        ' that starts the page; for example, page 2 at size 20 reads row 40. An index past the
        ' last row throws, and the Catch then leaves with SoftList unbound and dh unset.
        Try
            '获取当前页最后一行的ID
            lastpage = bl.FyPage(CInt(Request.QueryString("cid")), 2).Tables("download").Rows(nowpage * pagesize)(0)
        Catch : Exit Sub
        End Try
        sset.Getsetset.Clear() '清除数据集缓存
        ' TOP pagesize together with sid <= lastpage and a descending sort returns the page that
        ' starts at lastpage. The cid is forced through CInt, so non-numeric text throws before
        ' any SQL runs.
        sset.Sql = "SELECT TOP " & pagesize & " sid,sname,sdate,sbig,shit,sstar FROM download WHERE sid<=" & lastpage & " AND classid=" & CInt(Request.QueryString("cid")) & " ORDER BY sid DESC" '设置查询语句
        sset.TableName = "download"
        sset.Setset()
        SoftList.DataSource = sset.Getsetset
        SoftList.DataBind()
        '生成分页导航
        dh = bl.daohang(rowcount, nowpage, pagecount, pagesize, CType(Request.QueryString("cid"), Integer))
    End Sub

    '网站导航
    Public Sub toolbar()
        Response.Write(bl.BarStr)
    End Sub
    '软件分类
    Public Sub gc()
        ' Passes the site's "break" setting as the third argument, whereas the detail page passes
        ' a single space.
        Response.Write(bl.GetClist(CInt(Request.QueryString("cid")), "downlist.aspx", CStr(bl.oSet.Items("break"))))
    End Sub


    '列出大栏目
    Public Sub getclass()
        ' The lookup key is "cid" joined to the raw query text; for example, cid=5 reads the entry
        ' "cid5".
        Response.Write(bl.Cname.Item("cid" & Request.QueryString.Get("cid")))
    End Sub
    ''' <summary>
    ''' Writes a breadcrumb of at most two levels. If the category's parentID is 0, the site link
    ''' and the category link are written and the sub ends. Otherwise rid becomes the parent, the
    ''' loop after br1 writes the parent link, and the last loop appends the category itself. If cid
    ''' matches no row, nothing is written.
    ''' </summary>
    Public Sub StepPath()
        Dim steprow As DataRow
        ' A missing cid becomes 0, and a value above 32767 throws on the conversion to Short.
        Dim rid As Short = CType(Request.QueryString.Get("cid"), Short) '获取classID
        With bl.StepSet.Getsetset.Tables(0) '选中根节点
            For Each steprow In .Rows
                If steprow("classid") = rid Then
                    If steprow("parentID") = 0 Then
                        Response.Write("<a href=default.aspx>")
                        Response.Write(bl.oSet.Items("sitename"))
                        Response.Write("</a>  >>  <a href=")
                        Response.Write(steprow("ccurl"))
                        Response.Write("?cid=")
                        Response.Write(steprow("classid"))
                        Response.Write(">")
                        Response.Write(steprow("class"))
                        Response.Write("</a>")
                        Exit Sub
                    Else
                        rid = CType(steprow("parentID"), Short)
                        GoTo br1
                    End If
                End If
            Next
br1:
            '选中一级节点
            For Each steprow In .Rows
                If steprow("classid") = rid Then
                    Response.Write("<a href=default.aspx>")
                    Response.Write(bl.oSet.Items("sitename"))
                    Response.Write("</a>  >>  <a href=")
                    Response.Write(steprow("ccurl"))
                    Response.Write("?cid=")
                    Response.Write(steprow("classid"))
                    Response.Write(">")
                    Response.Write(steprow("class"))
                    Response.Write("</a>")
                    Exit For
                End If
            Next
            '选中二级点
            For Each steprow In .Rows
                ' Compares against the raw cid text rather than rid, because rid now holds the
                ' parent's id.
                If steprow("classid") = Request.QueryString.Get("cid") Then
                    Response.Write(" >>  <a href=")
                    Response.Write(steprow("ccurl"))
                    Response.Write("?cid=")
                    Response.Write(steprow("classid"))
                    Response.Write(">")
                    Response.Write(steprow("class"))
                    Response.Write("</a>")
                    Exit Sub
                End If
            Next
        End With

    End Sub
End Class
