''' <summary>The started site's home page, through webmain1.aspx and bl's caches.</summary>
Public Class HomePageTests
    Implements IClassFixture(Of Site)

    Private ReadOnly site As Site

    Public Sub New(ByVal site As Site)
        Me.site = site
    End Sub

    <Fact>
    Public Sub HomePageListsSeededArticlesUnderTheirSectionsAndTheHeadlines()
        Using b As New Browser(site)
            Dim html As String = b.Get("default.aspx")
            ' Finding the section link first lets the title search start at its index, so the
            ' title must appear after its section heading, not anywhere on the page.
            Dim section As Integer = html.IndexOf("<a href=""list.aspx?cid=5"">技术文章</a>")
            Assert.True(section > 0)
            Assert.True(html.IndexOf("用 VB.NET 访问数据库", section) > section)
            ' Cuts from the headline div to the next closing div, so the checks see only the
            ' headlines.
            Dim headline As String = html.Substring(html.IndexOf("<div id=""headline"">"))
            headline = headline.Substring(0, headline.IndexOf("</div>"))
            Assert.Contains("ASP.NET 入门", headline)
            Assert.Contains("城市新建公园对市民开放", headline)
            Assert.DoesNotContain("地铁新线路年底通车", headline)
        End Using
    End Sub
End Class
