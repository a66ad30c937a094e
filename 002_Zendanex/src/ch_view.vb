' Code-behind for several ASP.NET pages that share BasicPage and its bl helper. The two search
' pages page their results the same way: bl.FyPageC returns every matching row, the id at the
' requested page's offset becomes an upper bound, and a TOP query fetches that page into the Slist
' DataList while bl.daohangC builds the navigation text into dh. The other pages forward the
' request to a configured page, send the visitor back where they came from, store and list
' comments on an article through a DataRead, or write bl strings straight into the response. Each
' page does its work in Page_Load or in those writing subs.
Imports System.Web.UI.WebControls
Imports System.Text.RegularExpressions

''' <summary>
''' Article search results page; each request rebuilds the list from the query string alone, with no
''' postback state.
''' </summary>
Public Class search
    Inherits BasicPage
    Protected WithEvents Slist As System.Web.UI.WebControls.DataList
    Private sset As New DataRead()
    Public dh As String

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '在此处放置初始化页的用户代码
        'CODEGEN: Web 窗体设计器要求此调用。
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置初始化页的用户代码
        If Not IsPostBack Then
            '该页第一次打开，可以处理数据
        End If
        ' bindlist runs on postbacks too, so the list always reflects the current query string.
        bindlist()
    End Sub

    Sub bindlist()
        ' FyPageC gets 1 here and 2 in softsearch; its first table supplies the total match count
        ' and, in column 0, the ids used as page boundaries.
        Dim fypagec As DataSet = bl.FyPageC(1, Request.QueryString("where"), Request.QueryString("keyword"))
        Dim nowpage, pagesize, itemcounts As Integer
        itemcounts = fypagec.Tables(0).Rows.Count()
        ' Rows per page are twice the downpagesize setting; a setting of 0 makes the Mod below
        ' throw.
        pagesize = bl.oSet.Items("downpagesize") * 2
        ' Val of a missing or non-numeric page parameter gives 0, which is the first page.
        nowpage = Val(Request.QueryString("page"))
        Dim pagecount As Integer
        ' Ceiling division: 25 items at 10 per page gives 25 Mod 10 = 5, so 25 \ 10 + 1 = 3 pages,
        ' while 20 items divide evenly into 20 / 10 = 2.
        If itemcounts Mod pagesize = 0 Then
            pagecount = itemcounts / pagesize
        Else
            pagecount = itemcounts \ pagesize + 1
        End If
        Dim id As Integer
        Try
            ' Page n starts at row n * pagesize, so page 2 at 10 per page reads row 20's id. A
            ' page past the end, a negative page or an empty result throws, and the sub exits with
            ' the list unbound and dh left Nothing.
            id = fypagec.Tables(0).Rows(nowpage * pagesize).Item(0)
        Catch
            Exit Sub
        End Try
        sset.Getsetset.Clear()
        ' QueryString keys ignore case, so "Where" reads the same value as "where". Appending ""
        ' turns a missing value into an empty string, which fails the pattern, so only a name made
        ' of letters, digits and underscores goes into the SQL as the column.
        If Not Regex.IsMatch(Request.QueryString("Where") & "", "^\w+$") Then Exit Sub
        ' The page is the pagesize highest ids at or below the boundary id whose column contains
        ' the keyword; doubled single quotes keep the keyword inside its string literal. This
        ' matches the FyPageC slice only while FyPageC lists ids in the same descending order.
        sset.Sql = "SELECT TOP " & pagesize & " articleid,title,classid,sireclass,dateandtime,imgNews,aUrl,summary,hits FROM article WHERE articleid<=" & id & " AND " & Request.QueryString("Where") & " LIKE '%" & Replace(Request.QueryString("Keyword"), "'", "''") & "%' ORDER BY articleid DESC"
        sset.TableName = "article"
        sset.Setset()
        Slist.DataSource = sset.Getsetset
        Slist.DataBind()
        ' dh holds the navigation text built from the total, current page, page count and page
        ' size, with the original search terms passed through.
        dh = bl.daohangC(itemcounts, nowpage, pagecount, pagesize, Request.QueryString("where"), Request.QueryString("keyword"))
    End Sub
    Sub SearchBar()
        Response.Write(bl.searchbarstr)
    End Sub

    Sub toolbar()
        Response.Write(bl.BarStr)
    End Sub
End Class

''' <summary>
''' Download search page, paged exactly like search but over the download table keyed by sid.
''' </summary>
Public Class softsearch
    Inherits BasicPage
    Protected WithEvents Slist As System.Web.UI.WebControls.DataList
    Private sset As New DataRead()
    Public dh As String

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '在此处放置初始化页的用户代码
        'CODEGEN: Web 窗体设计器要求此调用。
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置初始化页的用户代码
        If Not IsPostBack Then
            '该页第一次打开，可以处理数据
        End If
        bindlist()
    End Sub

    Sub bindlist()
        ' Without a where parameter nothing is queried and the list stays empty.
        If Request.QueryString("where") Is Nothing Then Exit Sub
        Dim fypagec As DataSet = bl.FyPageC(2, Request.QueryString("where"), Request.QueryString("keyword"))
        Dim nowpage, pagesize, itemcounts As Integer
        itemcounts = fypagec.Tables(0).Rows.Count()
        pagesize = bl.oSet.Items("downpagesize") * 2
        nowpage = Val(Request.QueryString("page"))
        Dim pagecount As Integer
        If itemcounts Mod pagesize = 0 Then
            pagecount = itemcounts / pagesize
        Else
            pagecount = itemcounts \ pagesize + 1
        End If
        Dim id As Integer
        Try
            id = fypagec.Tables(0).Rows(nowpage * pagesize).Item(0)
        Catch
            Exit Sub
        End Try
        sset.Getsetset.Clear()
        If Not Regex.IsMatch(Request.QueryString("Where") & "", "^\w+$") Then Exit Sub
        sset.Sql = "SELECT TOP " & pagesize & " sid,sname,sdate,sbig,shit,sstar FROM download WHERE sid<=" & id & " AND " & Request.QueryString("Where") & " LIKE '%" & Replace(Request.QueryString("Keyword"), "'", "''") & "%' ORDER BY sid DESC"
        sset.TableName = "download"
        sset.Setset()
        Slist.DataSource = sset.Getsetset
        Slist.DataBind()
        dh = bl.daohangC(itemcounts, nowpage, pagecount, pagesize, Request.QueryString("where"), Request.QueryString("keyword"))
    End Sub

    Sub toolbar()
        Response.Write(bl.BarStr)
    End Sub
End Class

Public Class show3
    Inherits BasicPage

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '在此处放置初始化页的用户代码
        'CODEGEN: Web 窗体设计器要求此调用。
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Server.Transfer runs the page named by the showaspx setting inside this request, so the
        ' browser's address stays on this page.
        Server.Transfer(bl.oSet.Items.Item("showaspx"))
    End Sub
End Class

Public Class setstyle
    Inherits BasicPage

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '在此处放置初始化页的用户代码
        'CODEGEN: Web 窗体设计器要求此调用。
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Without a Referer header the home page is shown.
        If Request.UrlReferrer Is Nothing Then Response.Redirect("default.aspx")
        ' Response.Redirect ends the response by default, so this line runs only when a Referer
        ' exists and sends the visitor back to that exact URL.
        Response.Redirect(Request.UrlReferrer.AbsoluteUri)
    End Sub
End Class

Public Class remark
    Inherits BasicPage
    Public DataRemarks As New DataRead(True)
    Protected WithEvents myRepeater As System.Web.UI.WebControls.Repeater

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '在此处放置初始化页的用户代码
        'CODEGEN: Web 窗体设计器要求此调用。
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Comparing a string to Nothing with = treats Nothing as an empty string, so a missing or
        ' empty body skips the insert.
        If Request.Form("body") = Nothing Then Exit Sub
        Dim articleID As Integer
        Dim body, username, ipaddress As String
        Dim face As Short
        body = Request.Form("body")
        username = Request.Form("username")
        ipaddress = Request.UserHostAddress
        ' id and face are converted implicitly, so non-numeric values throw instead of defaulting
        ' to 0.
        articleID = Request.QueryString("id")
        face = Request.Form("face")
        ' Text values pass through bl.SqlStr while articleID and face are concatenated as numbers;
        ' a False result from RunNow prints DataRemarks.ErrorMsg into the page.
        If Not DataRemarks.RunNow("INSERT INTO remark (articleID,username,body,face,ip) VALUES (" & articleID & "," & bl.SqlStr(username) & "," & bl.SqlStr(body) & "," & face & "," & bl.SqlStr(Request.UserHostAddress) & ")") Then
            Response.Write("写入数据错误:" & DataRemarks.ErrorMsg)
        End If
    End Sub
    ''' <summary>
    ''' Lists the newest num comments for the query-string id; a missing or non-numeric id leaves
    ''' TryParse's 0, so only comments stored with articleID 0 appear.
    ''' </summary>
    Sub Remarks(ByVal num As Short)
        Dim articleID As Integer
        Integer.TryParse(Request.QueryString("id"), articleID)
        DataRemarks.ReaderSql = "SELECT TOP " & num & " * FROM remark WHERE articleID = " & articleID & " ORDER BY dateandtime DESC"
        DataRemarks.ReaderOpen()
        myRepeater.DataSource = DataRemarks.GetReader
        ' DataBind reads the open reader to the end, so it must run between ReaderOpen and
        ' ReaderClose.
        myRepeater.DataBind()
        DataRemarks.ReaderClose()

    End Sub
End Class

''' <summary>
''' Page with no load logic; it only writes the shared toolbar.
''' </summary>
Public Class Regok
    Inherits BasicPage

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '在此处放置初始化页的用户代码
        'CODEGEN: Web 窗体设计器要求此调用。
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置初始化页的用户代码
    End Sub
    Sub toolbar()
        Response.Write(bl.BarStr)
    End Sub
End Class
