''' <summary>Guestbook, members and the markup-only pages of the started site, over HTTP.</summary>
Public Class MemberTests
    Implements IClassFixture(Of Site)

    ''' <summary>
    ''' One Site instance is shared by every test in this class.
    ''' </summary>
    Private ReadOnly site As Site

    Public Sub New(ByVal site As Site)
        Me.site = site
    End Sub

    ''' <summary>What GuestWrite.aspx's form posts, its fields left as a browser sends them.</summary>
    Friend Shared Function Message(ByVal name As String, ByVal title As String, ByVal content As String) As Dictionary(Of String, String)
        ' Every form field is included, with empty strings where a browser sends empty boxes. psw,
        ' question and answer stay empty, so nothing is registered.
        Return New Dictionary(Of String, String) From {{"GuestName", name}, {"GuestSex", "1"}, {"GuestEmail", ""}, {"GuestHomepage", ""},
            {"GuestOicq", ""}, {"GuestMsn", ""}, {"GuestIcq", ""}, {"Image", "1"}, {"GuestFace", "1"}, {"GuestIsPrivate", "False"},
            {"GuestTitle", title}, {"GuestContent", content}, {"psw", ""}, {"question", ""}, {"answer", ""}}
    End Function

    Friend Shared Function LogIn(ByVal b As Browser, ByVal name As String, ByVal password As String) As String
        ' keepLogin is posted empty.
        Return b.Post("login.aspx", New Dictionary(Of String, String) From {{"memberName", name}, {"memberPass", password}, {"keepLogin", ""}})
    End Function

    <Fact>
    Public Sub GuestsMessageShowsOnAPagedGuestbook()
        Using b As New Browser(site)
            ' Counts the messages already passed.
            Dim records As Integer = CInt(site.Sql("SELECT COUNT(*) FROM guest WHERE GuestIsPassed"))
            ' The recursive CTE adds filler rows marked passed (-1), topping the count up to 24.
            ' For example, 3 existing records give i<21, so 21 rows are added, and the guest's
            ' message makes 25. The CTE always yields at least one row.
            site.Sql("WITH RECURSIVE n(i) AS (SELECT 1 UNION ALL SELECT i+1 FROM n WHERE i<" & (24 - records) & ") INSERT INTO guest (GuestName, GuestTitle, GuestContent, GuestIsPassed) SELECT 'filler', 'filler', 'filler '||i, -1 FROM n")
            Assert.Contains("action=""guestbook.aspx?action=savewrite""", b.Get("GuestWrite.aspx"))
            ' A message with empty content is not accepted.
            Assert.DoesNotContain("添加留言成功", b.Post("guestbook.aspx?action=savewrite", Message("路人甲", "空的", "")))
            Assert.Contains("添加留言成功", b.Post("guestbook.aspx?action=savewrite", Message("路人甲", "你好", "游客的留言")))
            Dim mine As String = b.Get("guestbook.aspx?action=user")
            Assert.Contains("搜索留言", mine)
            ' A guest's own list does not show the guest's message.
            Assert.DoesNotContain("游客的留言", mine)
            Dim list As String = b.Get("guestbook.aspx")
            Assert.Contains("路人甲 [游客] (酷哥)", list)
            Assert.Contains("游客的留言", list)
            Assert.Contains("分页: 1/3</div></td><td width=30%><div align=center>共有25个记录", list)
            ' The page parameter counts from zero, so page=2 is shown as page 3 of 3.
            Assert.Contains("分页: 3/3", b.Get("guestbook.aspx?page=2"))
        End Using
    End Sub

    <Fact>
    Public Sub MemberKeptByTheCookiePostsFindsEditsAndDeletesOwnMessage()
        Using first As New Browser(site), b As New Browser(site)
            ' Posting reg=1 with a password, question and answer through the guestbook form
            ' registers a member.
            Dim reg As Dictionary(Of String, String) = Message("lisi", "新会员报到", "注册时的留言")
            reg("reg") = "1" : reg("psw") = "lisi01" : reg("question") = "q" : reg("answer") = "a" : reg("GuestEmail") = "lisi@example.com"
            Assert.Contains("会员注册成功", first.Post("guestbook.aspx?action=savewrite", reg))
            Assert.Contains("欢迎 lisi", LogIn(first, "lisi", "lisi01"))
            ' A new session that brings only the login cookie.
            b.Cookies.Add(first.Cookies.GetCookies(New Uri(site.Url("")))("zendanex"))
            Assert.Contains("添加留言成功", b.Post("guestbook.aspx?action=savewrite", Message("lisi", "会员来了", "[b]会员的留言[/b]")))
            Dim list As String = b.Get("guestbook.aspx")
            Assert.Contains("lisi [会员] (酷哥)", list)
            ' The message id comes from the first edit link on the list.
            Dim id As String = Regex.Match(list, "action=edit&guestid=(\d+)").Groups(1).Value
            Dim mine As String = b.Get("guestbook.aspx?action=user")
            Assert.Contains("会员来了", mine)
            Assert.Contains("新会员报到", mine)
            Assert.DoesNotContain("网站不错", mine)
            Dim found As String = b.Post("guestbook.aspx", New Dictionary(Of String, String) From {{"keyword", "会员的"}})
            Assert.Contains("会员来了", found)
            Assert.DoesNotContain("新会员报到", found)
            Dim form As String = b.Get("guestbook.aspx?action=edit&guestid=" & id)
            Assert.Contains("<input name=""GuestTitle"" value=""会员来了"">", form)
            Assert.Contains(">[b]会员的留言[/b]</textarea>", form)
            ' The edit posts only the fields that the edit form carries.
            Dim edit As New Dictionary(Of String, String) From {{"GuestTitle", "改过的标题"}, {"Image", "2"}, {"GuestFace", "1"}, {"GuestIsPrivate", "False"}, {"GuestContent", "改过的内容<BR>第二行"}}
            Assert.Contains("修改留言成功", b.Post("guestbook.aspx?action=saveedit&id=" & id, edit))
            list = b.Get("guestbook.aspx")
            Assert.Contains("改过的内容", list)
            ' The record count is read before the delete, so the count afterwards must be one
            ' less.
            Dim count As Integer = CInt(Regex.Match(list, "共有(\d+)个记录").Groups(1).Value)
            Assert.Contains("留言删除成功", b.Get("guestbook.aspx?action=del&id=" & id))
            Assert.DoesNotContain("改过的内容", b.Get("guestbook.aspx?action=user"))
            Assert.Contains("共有" & (count - 1) & "个记录", b.Get("guestbook.aspx"))
        End Using
    End Sub

    <Fact>
    Public Sub RegisteredMemberLogsInAndOut()
        Using b As New Browser(site)
            ' The 我同意 postback on memberreg returns the registration form, which then supplies the
            ' hidden fields posted to reg.aspx.
            Dim form As String = b.PostBack("memberreg.aspx", b.Get("memberreg.aspx"), New Dictionary(Of String, String) From {{"btnok", "我同意"}})
            b.PostBack("reg.aspx", form, New Dictionary(Of String, String) From {{"Txtname", "wangwu"}, {"Txtpwd", "ww2024"}, {"Txtpwd2", "ww2024"},
                {"Txtemail", "ww@example.com"}, {"Txtask", "q"}, {"Txthd", "a"}, {"sex", "Radm"}, {"Textyear", "1990"}, {"Dromon", "5"}, {"Droday", "3"}, {"Btnreg", "注册"}})
            Assert.Equal("/Regok.aspx", b.LastUrl.AbsolutePath)
            ' Year, month and day boxes 1990, 5 and 3 are stored as the birthday "1990-05-03
            ' 00:00:00".
            Assert.Equal("1990-05-03 00:00:00", site.Sql("SELECT birthday FROM member WHERE name='wangwu'"))
            Dim now As String = b.Get("nowlogin.aspx")
            Assert.Contains("<form method=""post"" action=""login.aspx"">", now)
            Assert.Contains("欢迎 wangwu", LogIn(b, "wangwu", "ww2024"))
            Assert.Contains("我的留言", b.Get("guestbook.aspx"))
            b.Get("logout.aspx")
            ' Logging out ends on default.aspx, and the member's links are gone afterwards.
            Assert.Equal("/default.aspx", b.LastUrl.AbsolutePath)
            Assert.DoesNotContain("我的留言", b.Get("guestbook.aspx"))
            Assert.Contains("name=""memberName""", b.Get("login.aspx"))
        End Using
    End Sub

    ''' <summary>MD5("test123") holds the byte 0x03: login must hash with two hex digits a byte, as registration does.</summary>
    <Fact>
    Public Sub LoginMatchesTheStoredHashOnlyForTheRightPassword()
        Using b As New Browser(site)
            Assert.Contains("用户名或密码错误", LogIn(b, "test", "test12"))
            Assert.Contains("欢迎 test，您已登录", LogIn(b, "test", "test123"))
        End Using
    End Sub

    <Fact>
    Public Sub MarkupOnlyPagesServe()
        Using b As New Browser(site)
            Dim js As String = b.Get("JS_CODE.aspx")
            ' JS_CODE serves a document.write script with no page wrapper. Its online count is at
            ' least 1.
            Assert.StartsWith("document.write('<a href=""default.aspx"">Zendanex</a>", js.Trim())
            Assert.DoesNotContain("</html>", js)
            Assert.Matches("在线: [1-9]\d*'\);", js)
            Using h As New HttpClient
                h.DefaultRequestHeaders.Add("User-Agent", "Mozilla/5.0 (X11; Linux x86_64) AppleWebKit/537.36 (KHTML, like Gecko) Chrome/120.0 Safari/537.36")
                ' The script URL is HTML-decoded before it is fetched, because its query string is
                ' rendered with &amp;.
                Dim script As String = Regex.Match(h.GetStringAsync(site.Url("reg.aspx")).Result, "/(WebResource\.axd[^""]+)").Groups(1).Value
                Assert.NotEqual("", script)
                Assert.DoesNotContain("Copyright (C) Zendanex.net", h.GetStringAsync(site.Url(Net.WebUtility.HtmlDecode(script))).Result)
            End Using
            ' Posting back through Button1 with Check1 ticked renders Check1 still checked.
            Dim back As String = b.PostBack("test.aspx", b.Get("test.aspx"), New Dictionary(Of String, String) From {{"__EVENTTARGET", "Button1"}, {"Check1", "on"}})
            Assert.Contains("id=""Check1"" type=""checkbox"" name=""Check1"" checked=""checked""", back)
        End Using
    End Sub
End Class
