''' <summary>The site's public pages over HTTP: lists, articles and comments, search, picture news, downloads.</summary>
Public Class PublicPagesTests
    Implements IClassFixture(Of Site)

    ''' <summary>
    ''' One Site instance is shared by every test in this class.
    ''' </summary>
    Private ReadOnly site As Site

    Public Sub New(ByVal site As Site)
        Me.site = site
    End Sub

    ''' <summary>The rendered DataList, Repeater block or table with the given id.</summary>
    Private Shared Function Part(ByVal html As String, ByVal id As String) As String
        ' Singleline lets . cross lines, and the lazy match stops at the first </table> after the
        ' id.
        Return Regex.Match(html, "<table id=""" & id & """.*?</table>", RegexOptions.Singleline).Value
    End Function

    Private Shared Function Ids(ByVal html As String, ByVal link As String) As String
        ' Returns comma-joined ids in page order, or "" when no link matches.
        Return String.Join(",", Regex.Matches(html, link & "\?id=(\d+)").Cast(Of Match).Select(Function(m) m.Groups(1).Value))
    End Function

    Private Shared Function Num(ByVal html As String, ByVal id As String) As Integer
        ' CInt throws when the element or its number is missing.
        Return CInt(Regex.Match(html, "id=""" & id & """>(\d+)<").Groups(1).Value)
    End Function

    <Fact>
    Public Sub CategoryListPagesAndShowsTheCategorysHotList()
        ' Inserts 11 articles into class 7 under parent 5.
        site.Sql("WITH RECURSIVE n(i) AS (SELECT 1 UNION ALL SELECT i+1 FROM n WHERE i<11) INSERT INTO article (title, classid, sireclass) SELECT 'paged '||i, 7, 5 FROM n")
        Using b As New Browser(site)
            Dim first As String = b.Get("list.aspx?cid=7")
            Assert.Contains("分页: 1/2", first)
            Assert.Equal(10, Ids(Part(first, "newslist"), "show.aspx").Split(","c).Length)
            ' The next-page link uses page=1, because pages count from zero.
            Assert.Contains("<a href=?cid=7&page=1>下一页</a>", first)
            ' The hot list starts with article 6.
            Assert.StartsWith("6,", Ids(Part(first, "hotlist"), "show.aspx"))
            Dim last As String = b.Get("list3.aspx?cid=7&page=1")
            Assert.Contains("分页: 2/2", last)
            ' 11 added plus the 2 existing articles make 13, so 10 fit on page one and the last 3,
            ' ending 8 and 6, on page two.
            Assert.EndsWith(",8,6", Ids(Part(last, "newslist"), "show.aspx"))
            Assert.Equal(3, Ids(Part(last, "newslist"), "show.aspx").Split(","c).Length)
            Assert.Contains(">>  <a href=list.aspx?cid=4>新闻中心</a></div>", b.Get("list.aspx?cid=4"))
        End Using
    End Sub

    <Fact>
    Public Sub ArticleCountsHitsListsRelatedAndTakesAPostedComment()
        Using b As New Browser(site)
            Dim page As String = b.Get("show.aspx?id=8&cid=7")
            Assert.Equal("7,6", Ids(Part(page, "relate"), "show.aspx"))
            Dim action As String = Regex.Match(page, "<form method=""post"" action=""([^""]+)""").Groups(1).Value
            Assert.Equal("remark.aspx?id=8", action)
            b.Post(action, New Dictionary(Of String, String) From {{"username", "读者甲"}, {"face", "1"}, {"body", "很有用，谢谢"}})
            Dim again As String = b.Get("show3.aspx?id=8&cid=7")
            ' Two views of article 8 differ by exactly one hit.
            Assert.Equal(Num(page, "hits") + 1, Num(again, "hits"))
            Assert.Matches("<div class=""remark"">读者甲 \([^)]+\)：很有用，谢谢</div>", again)
        End Using
    End Sub

    <Fact>
    Public Sub PageBreakMarkerSplitsTheContentIntoWholePages()
        Dim parts As String() = {"<p>第一页：地铁新线路预计年底通车，全线共设十二座车站。</p>", "<p>第二页：新线路将连接城东和城西两个城区。</p>", "<p>第三页：通车后，两城区之间的路程将缩短到二十分钟。</p>"}
        Using b As New Browser(site)
            For i As Integer = 0 To 2
                ' Page indexes 0, 1 and 2 each show exactly one whole part.
                Dim html As String = b.Get("show.aspx?id=5&cid=6&page=" & i)
                Assert.Equal(parts(i), Regex.Match(html, "<span id=""BodyLabel"">(.*?)</span>").Groups(1).Value)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub SearchBarQueryFindsArticlesAndSoftsearchFindsDownloads()
        Using b As New Browser(site)
            Dim form As Match = Regex.Match(b.Get("list.aspx?cid=6"), "<FORM name=myform action=(\S+) method=get>.*?</FORM>", RegexOptions.Singleline)
            Assert.Equal("search.aspx", form.Groups(1).Value)
            Assert.Contains("name=Where>", form.Value)
            Assert.Contains("<OPTION value=content>", form.Value)
            Assert.Contains("name=Keyword>", form.Value)
            Dim found As String = b.Get("search.aspx?Where=content&Keyword=" & Uri.EscapeDataString("城东") & "&cid=0")
            ' The content search for 城东 finds only article 5.
            Assert.Equal("5", Ids(Part(found, "Slist"), "show.aspx"))
            ' The hidden Where value of the download search form is reused in the query.
            Dim softForm As Match = Regex.Match(b.Get("downlist.aspx?cid=1"), "<form action=""(softsearch.aspx)"" method=""get""><input type=""hidden"" name=""Where"" value=""(\w+)""><input name=""Keyword"">")
            Dim soft As String = b.Get(softForm.Groups(1).Value & "?Where=" & softForm.Groups(2).Value & "&Keyword=" & Uri.EscapeDataString("编辑器"))
            Assert.Equal("3", Ids(Part(soft, "Slist"), "downshow.aspx"))
        End Using
    End Sub

    <Fact>
    Public Sub PictureNewsIndexAndCategoryListShowOnlyPictureArticles()
        Using b As New Browser(site)
            Dim index As String = b.Get("imgindex.aspx")
            Assert.Contains("<a href=show.aspx?id=3&cid=6 target=_blank><IMG border=0 src=upload/park.jpg>", index)
            Assert.Contains("<a href=show.aspx?id=7&cid=5 target=_blank><IMG border=0 src=upload/ide.jpg>", index)
            Assert.Equal("7", Ids(Part(b.Get("imgnewslist.aspx?cid=5"), "newslist"), "show.aspx"))
        End Using
    End Sub

    <Fact>
    Public Sub DownloadListAndDetailWhoseLinkCountsAndRedirects()
        Using b As New Browser(site)
            Dim list As String = b.Get("downlist.aspx?cid=1")
            ' The newest list and the hit list give the same two downloads in opposite orders.
            Assert.Equal("2,1", Ids(Part(list, "SoftList"), "downshow.aspx"))
            Assert.Equal("1,2", Ids(Part(list, "hitlist"), "downshow.aspx"))
            Dim page As String = b.Get("downshow.aspx?id=3")
            Assert.Contains("<h2 id=""sname"">简易文本编辑器</h2>", page)
            ' Posting back the dz1 link ends on the file itself.
            b.PostBack("downshow1.aspx?id=3", page, New Dictionary(Of String, String) From {{"__EVENTTARGET", "dz1"}, {"__EVENTARGUMENT", ""}})
            Assert.Equal("/softml/editor.zip", b.LastUrl.AbsolutePath)
            ' Between the first detail view and this one, the download count rises by 2.
            Assert.Equal(Num(page, "shit") + 2, Num(b.Get("downshow1.aspx?id=3"), "shit"))
        End Using
    End Sub

    <Fact>
    Public Sub ShortListsCountOnePage()
        Using b As New Browser(site)
            Assert.Contains("分页: 1/1", b.Get("list.aspx?cid=6"))
            Assert.Contains("分页: 1/1", b.Get("imgnewslist.aspx?cid=4"))
            Assert.Contains("分页: 1/1", b.Get("search.aspx?Where=title&Keyword=" & Uri.EscapeDataString("公园")))
            Assert.Contains("分页: 1/1", b.Get("softsearch.aspx?Where=sname&Keyword=Velbero"))
        End Using
    End Sub
End Class
