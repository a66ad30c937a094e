Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' Shows one article chosen by the id query value, split into pages at literal [Zendanex_Page]
''' markers, and adds one to its hit count. RelateNews and Remarks write related content when they
''' are called during rendering.
''' </summary>
Public Class show
    Inherits BasicPage

    ''' <summary>
    ''' Created and filled by NewShow during Page_Load. Remarks reuses it for its reader, so it
    ''' relies on that load having run first.
    ''' </summary>
    Public Datashow As DataRead
    ''' <summary>
    ''' The loaded article row, whose Nkey value RelateNews matches on.
    ''' </summary>
    Public newRow As DataRow

    Protected WithEvents myRepeater As System.Web.UI.WebControls.Repeater
    Protected WithEvents BodyLabel As System.Web.UI.WebControls.Label
#Region " Web Form Designer Generated Code "
    Protected WithEvents NextLink As System.Web.UI.WebControls.Literal
    Protected WithEvents Labpage As System.Web.UI.WebControls.Label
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
        NewShow()
    End Sub

    Sub toolbar()
        Response.Write(bl.BarStr)
    End Sub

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
                    Response.Write("</a>  >>  <a href=list.aspx?cid=" & dRow("classid") & ">")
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
                Response.Write("</a> >> <a href=list.aspx?cid=" & dRow("classid") & ">")
                Response.Write(dRow("class"))
                Response.Write("</a>")
                Exit For
            End If
        Next

        For Each dRow In dTable.Rows
            If dRow("classid") = Request.QueryString.Get("cid") Then
                Response.Write(" >>  <a href=list.aspx?cid=" & dRow("classid") & ">")
                Response.Write(dRow("class"))

                Response.Write("</a>")
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes up to 16 other articles with the same Nkey, newest first, as table rows with the
    ''' PicBullet image. Quotes in Nkey are doubled so the value stays one string literal, and Val
    ''' turns a missing or non-numeric id into 0.
    ''' </summary>
    Sub RelateNews(ByVal num As Int16)
        Dim Datarelate As New DataRead(True)
        Datarelate.ReaderSql = "SELECT TOP 16 title,articleid,classid,dateandtime FROM article WHERE Nkey = '" & Replace(newRow("Nkey").ToString(), "'", "''") & "' AND articleid<>" & Val(Request.QueryString("id")) & " ORDER BY articleid DESC"
        Datarelate.ReaderOpen()
        Do While Datarelate.GetReader.Read
            Response.Write("<TR><td height=25>&nbsp;<img src=" & style("PicBullet") & " align=absmiddle> ")
            Response.Write("<a href=show.aspx?id=")
            Response.Write(Datarelate.GetReader("articleid"))
            Response.Write("&cid=")
            Response.Write(Datarelate.GetReader("classid") & ">")
            Response.Write(Datarelate.GetReader("title"))
            Response.Write("</a>  (")

            Response.Write(Datarelate.GetReader("DateAndTime"))

            Response.Write(")</td></TR>")
        Loop
        Datarelate.ReaderClose()

    End Sub

    ''' <summary>
    ''' Binds up to num remarks for the article, newest first. The reader is closed only after
    ''' DataBind because the repeater reads its rows during binding.
    ''' </summary>
    Sub Remarks(ByVal num As Int16)
        Datashow.ReaderSql = "SELECT TOP " & num & " * FROM remark WHERE articleID = " & Val(Request.QueryString("id")) & " ORDER BY dateandtime DESC"
        Datashow.ReaderOpen()
        myRepeater.DataSource = Datashow.GetReader
        myRepeater.DataBind()
        Datashow.ReaderClose()
    End Sub

    ''' <summary>
    ''' Val maps a missing or non-numeric id to 0. When no row matches, Server.Transfer ends the
    ''' request, so Rows(0) below is never reached on an empty result.
    ''' </summary>
    Sub NewShow()
        Datashow = New DataRead
        Datashow.Sql = "SELECT * FROM article WHERE articleid = " & Val(Request.QueryString("id"))
        Datashow.TableName = "article"
        Datashow.Setset()
        If Datashow.Getsetset.Tables(0).Rows.Count = 0 Then Server.Transfer("error.htm")

        newRow = Datashow.Getsetset.Tables(0).Rows(0)

        BodyLabel.Text = Fpage(newRow("content"))

        ' The stored count is replaced by the value read at load time plus one. On failure, a
        ' message with ErrorMsg is written into the page.
        If Datashow.RunNow("UPDATE article SET hits=" & newRow("hits") + 1 & " WHERE articleid=" & newRow("articleid")) = False Then
            Response.Write("热门更新失败 出错信息:" & Datashow.ErrorMsg)
        End If
    End Sub

    ''' <summary>
    ''' 文章分页函数
    ''' </summary>
    ''' <param name="content">待分页的文本</param>
    Function Fpage(ByVal content As String) As String
        ' n markers split the content into n + 1 pages, numbered 0 to n in the page query value
        ' and shown as 1 to n + 1. A missing page value converts to 0, the first page.
        Dim npages As Integer
        Dim page As Integer = Request.QueryString("page")
        Dim patrnNext As Regex = New Regex("(\[)Zendanex_Page(\])")
        Try
            Dim mactNext As MatchCollection = patrnNext.Matches(content)

            If mactNext.Count = 0 Then
                Return content
            End If

            Dim reHREF As New StringBuilder("<p align=center>")

            ' Each pass links page npages, and the last pass also adds page n and the next-page
            ' label. With two markers and page 1, the bar reads link 1, plain 2, link 3, then a
            ' next link to page 2. On page 2, both the 3 and the next label are plain text.
            For npages = 0 To mactNext.Count - 1
                If page = npages Then
                    reHREF.Append(npages + 1 & " ")
                Else
                    reHREF.Append("<a href=show.aspx?id=" & Server.UrlEncode(Request.QueryString("id")) & "&page=" & npages & "&cid=" & Server.UrlEncode(Request.QueryString("cid")) & ">" & npages + 1 & "</a> ")
                End If

                If npages = mactNext.Count - 1 Then
                    If page = mactNext.Count Then
                        reHREF.Append(npages + 2 & " ")
                    Else
                        reHREF.Append("<a href=show.aspx?id=" & Server.UrlEncode(Request.QueryString("id")) & "&page=" & npages + 1 & "&cid=" & Server.UrlEncode(Request.QueryString("cid")) & ">" & npages + 2 & "</a> ")
                    End If
                End If

                If npages = mactNext.Count - 1 Then
                    If page = mactNext.Count Then reHREF.Append("后页>>") Else reHREF.Append("<a href=show.aspx?id=" & Server.UrlEncode(Request.QueryString("id")) & "&page=" & page + 1 & "&cid=" & Server.UrlEncode(Request.QueryString("cid")) & ">后页>></a>")
                End If
            Next

            reHREF.Append("</p>")

            ' Labpage is set only when markers exist, so content without markers leaves it
            ' untouched.
            Labpage.Text = reHREF.ToString()

            ' Page 0 is the text before the first marker, page n is the text after the last, and
            ' any other page is the text between markers page - 1 and page. For
            ' "A[Zendanex_Page]B[Zendanex_Page]C", page 1 returns "B".
            If page = 0 Then
                Return content.Substring(0, mactNext(0).Index)

            Else
                If page = mactNext.Count Then
                    Return content.Substring(mactNext(mactNext.Count - 1).Index + mactNext(mactNext.Count - 1).Length)
                Else
                    Return content.Substring(mactNext(page - 1).Index + mactNext(page - 1).Length, mactNext(page).Index - (mactNext(page - 1).Index + mactNext(page - 1).Length))
                End If
            End If
        Catch ex As Exception
            ' A page below 0 or above n makes the marker index throw, so the whole content is
            ' returned while the page bar stays set.
            Return content
        End Try
    End Function

End Class
