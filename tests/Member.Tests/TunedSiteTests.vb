''' <summary>The started site, stopped and started again with its copy changed: guestsh True, a style 2, a language en.</summary>
Public Class TunedSite
    Implements IDisposable

    Public ReadOnly Site As New Site()

    Public Sub New()
        Dim run As String = Path.Combine(Path.GetDirectoryName(Site.Folder), "run"), pid As String = File.ReadAllText(Path.Combine(run, "fastcgi.pid")).Trim()
        SiteSh("stop", run)
        While Directory.Exists("/proc/" & pid) ' its Application_End rewrites ZendaNex.config
            Threading.Thread.Sleep(100)
        End While
        Edit("ZendaNex.config", "<guestsh>False</guestsh>", "<guestsh>True</guestsh>")
        Edit("style.xml", "</NewDataSet>", "<style><id>2</id><PicBullet>pic/bullet2.gif</PicBullet></style></NewDataSet>")
        File.WriteAllText(Path.Combine(Site.Folder, "language/en.vb"), "<language><admin><login_fail>Wrong name or password</login_fail></admin></language>")
        SiteSh("start", run)
        Using b As New Browser(Site)
            For i As Integer = 0 To 120
                Try
                    If b.Get("default.aspx").Contains("</html>") Then Exit For
                Catch ex As HttpRequestException
                End Try
                Threading.Thread.Sleep(1000)
            Next
        End Using
    End Sub

    Private Sub Edit(ByVal name As String, ByVal find As String, ByVal replacement As String)
        name = Path.Combine(Site.Folder, name)
        File.WriteAllText(name, File.ReadAllText(name).Replace(find, replacement))
    End Sub

    Private Sub SiteSh(ByVal command As String, ByVal run As String)
        Dim psi As New ProcessStartInfo("bash", "'" & Path.Combine(Site.Root, "site.sh") & "' " & command) With {.UseShellExecute = False}
        Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        l.Start()
        psi.EnvironmentVariables("FCGI_PORT") = CType(l.LocalEndpoint, Net.IPEndPoint).Port.ToString()
        l.Stop()
        psi.EnvironmentVariables("SITE") = Site.Folder
        psi.EnvironmentVariables("PORT") = Site.Port.ToString()
        psi.EnvironmentVariables("RUN") = run
        Process.Start(psi).WaitForExit()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Site.Dispose()
    End Sub
End Class

Public Class TunedSiteTests
    Implements IClassFixture(Of TunedSite)

    Private ReadOnly site As Site

    Public Sub New(ByVal tuned As TunedSite)
        site = tuned.Site
    End Sub

    <Fact>
    Public Sub ModeratedGuestbookHidesANewMessage()
        Using b As New Browser(site)
            Assert.Contains("审核模式", b.Post("guestbook.aspx?action=savewrite", MemberTests.Message("路人乙", "待审核", "审核中的留言")))
            Dim list As String = b.Get("guestbook.aspx")
            Assert.DoesNotContain("审核中的留言", list)
            Assert.Contains("分页: 1/1</div></td><td width=30%><div align=center>共有3个记录", list)
        End Using
    End Sub

    <Fact>
    Public Sub StyleAndLanguageSwitchHoldForTheSession()
        Using b As New Browser(site), h As New HttpClient(New HttpClientHandler With {.CookieContainer = b.Cookies})
            Assert.Contains("<img src=""pic/bullet.gif"">", b.Get("Regok.aspx"))
            Dim request As New HttpRequestMessage(HttpMethod.Get, site.Url("setstyle.aspx?style=2"))
            request.Headers.Referrer = New Uri(site.Url("Regok.aspx"))
            Using r As HttpResponseMessage = h.SendAsync(request).Result
                Assert.Equal(site.Url("Regok.aspx"), r.RequestMessage.RequestUri.ToString())
                Assert.Contains("<img src=""pic/bullet2.gif"">", r.Content.ReadAsStringAsync().Result)
            End Using
            Assert.Contains("<img src=""pic/bullet2.gif"">", b.Get("nowlogin.aspx"))
            Assert.Contains("用户名或密码错误", MemberTests.LogIn(b, "test", "x"))
            b.Get("nowlogin.aspx?lang=en")
            Assert.Contains("Wrong name or password", MemberTests.LogIn(b, "test", "x"))
        End Using
    End Sub
End Class
