''' <summary>The started site with its copy changed: guestsh True, a style 2, a language en.</summary>
Public Class TunedSite
    Inherits Site

    Public Sub New()
        ' Tune is handed to the Site constructor together with the folder to edit.
        MyBase.New(AddressOf Tune)
    End Sub

    Private Shared Sub Tune(ByVal folder As String)
        ' Switches guestsh from False to True. The tests below show that new messages then wait to
        ' be passed.
        Edit(folder, "ZendaNex.config", "<guestsh>False</guestsh>", "<guestsh>True</guestsh>")
        ' Adds a style row with id 2 just before the closing NewDataSet tag.
        Edit(folder, "style.xml", "</NewDataSet>", "<style><id>2</id><PicBullet>pic/bullet2.gif</PicBullet></style></NewDataSet>")
        ' Writes an en language file whose only text is login_fail.
        File.WriteAllText(Path.Combine(folder, "language/en.vb"), "<language><admin><login_fail>Wrong name or password</login_fail></admin></language>")
    End Sub

    Private Shared Sub Edit(ByVal folder As String, ByVal name As String, ByVal find As String, ByVal replacement As String)
        name = Path.Combine(folder, name)
        ' Replace leaves the file unchanged when the find text is absent.
        File.WriteAllText(name, File.ReadAllText(name).Replace(find, replacement))
    End Sub

End Class

Public Class TunedSiteTests
    Implements IClassFixture(Of TunedSite)

    Private ReadOnly site As Site

    Public Sub New(ByVal tuned As TunedSite)
        ' The tuned fixture is kept in a field typed as its base Site.
        site = tuned
    End Sub

    <Fact>
    Public Sub ModeratedMessageShowsOnlyOnceTheAdminPassesIt()
        Using b As New Browser(site)
            ' With guestsh True, the post answers with 审核模式 and the message stays unlisted.
            Assert.Contains("审核模式", b.Post("guestbook.aspx?action=savewrite", MemberTests.Message("路人乙", "待审核", "审核中的留言")))
            Dim list As String = b.Get("guestbook.aspx")
            Assert.DoesNotContain("审核中的留言", list)
            ' The list still counts only the 3 passed records.
            Assert.Contains("分页: 1/1</div></td><td width=30%><div align=center>共有3个记录", list)
            ' Passing message 4 makes it show on the public list.
            b.Get("admin_guestbook.aspx?action=sh&id=4")
            Assert.Contains("审核中的留言", b.Get("guestbook.aspx"))
        End Using
    End Sub

    <Fact>
    Public Sub StyleAndLanguageSwitchHoldForTheSession()
        Using b As New Browser(site), h As New HttpClient(New HttpClientHandler With {.CookieContainer = b.Cookies})
            ' Before any switch, the default style's bullet is shown.
            Assert.Contains("<img src=""pic/bullet.gif"">", b.Get("Regok.aspx"))
            Assert.Contains("用户名或密码错误", MemberTests.LogIn(b, "test", "x"))
            ' lang=en changes the language for the rest of this session.
            b.Get("nowlogin.aspx?lang=en")
            Assert.Contains("Wrong name or password", MemberTests.LogIn(b, "test", "x"))
            Dim request As New HttpRequestMessage(HttpMethod.Get, site.Url("setstyle.aspx?style=2"))
            request.Headers.Referrer = New Uri(site.Url("Regok.aspx"))
            ' The handler follows the redirect, so RequestUri is the final Referer page, rendered
            ' in style 2.
            Using r As HttpResponseMessage = h.SendAsync(request).Result
                Assert.Equal(site.Url("Regok.aspx"), r.RequestMessage.RequestUri.ToString())
                Assert.Contains("<img src=""pic/bullet2.gif"">", r.Content.ReadAsStringAsync().Result)
            End Using
            Assert.Contains("<img src=""pic/bullet2.gif"">", b.Get("nowlogin.aspx"))
            ' Without a Referer, setstyle ends on default.aspx.
            b.Get("setstyle.aspx?style=2")
            Assert.Equal("/default.aspx", b.LastUrl.AbsolutePath)
        End Using
    End Sub
End Class
