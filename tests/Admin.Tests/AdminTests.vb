''' <summary>The site's admin area (admin_*.aspx, articleedit.aspx) over HTTP against the started site.</summary>
Public Class AdminTests
    Implements IClassFixture(Of Site)

    ''' <summary>
    ''' One Site instance is shared by every test in this class, so database and file changes made
    ''' by one test stay visible to the others.
    ''' </summary>
    Private ReadOnly site As Site
    ' A 1x1 PNG picture.
    Private Const Png As String = "iVBORw0KGgoAAAANSUhEUgAAAAEAAAABCAYAAAAfFcSJAAAADUlEQVR42mP8z8BQDwAEhQGAhKmMIQAAAABJRU5ErkJggg=="

    ''' <summary>
    ''' xUnit passes in the shared fixture for this class.
    ''' </summary>
    Public Sub New(ByVal site As Site)
        Me.site = site
    End Sub

    ' The captcha's code: each of its 4 digits is one byte per row, matched against the digit
    ' shapes a(digit, row) in admin_verifyimg.vb.
    Private Shared Function ReadCode(ByVal xbm As String) As String
        ' The code is read by finding text in the verify-image source. Each candidate row is
        ' looked up as a literal `a(d, r) = "0x.."` assignment, so the image is never rendered or
        ' decoded.
        Dim src As String = File.ReadAllText(Path.Combine(Site.Root, "002_Zendanex/src/admin_verifyimg.vb"))
        ' Only the hex literals after the first brace are kept. This skips the #define header,
        ' leaving a flat row-by-row list with 4 bytes per 32-pixel row.
        Dim bits As String() = Regex.Matches(xbm.Substring(xbm.IndexOf("{"c)), "0x\w\w").Cast(Of Match)().Select(Function(m) m.Value).ToArray()
        Dim code As String = ""
        For p As Integer = 0 To 3
            Dim pos As Integer = p
            ' For position p, this takes the first digit d from 0 to 9 whose ten rows all match
            ' the byte at index r*4+p. For example, row 3 of the third digit (p=2) is bits(14).
            ' First throws if no digit matches.
            code &= Enumerable.Range(0, 10).First(Function(d) Enumerable.Range(0, 10).All(Function(r) src.Contains("a(" & d & ", " & r & ") = """ & bits(r * 4 + pos) & """")))
        Next
        ' Four characters, one per captcha position, in left-to-right order.
        Return code
    End Function

    ''' <summary>
    ''' The captcha is fetched in the same Browser just before the post, so the yzm posted is the
    ''' code that session was just shown.
    ''' </summary>
    Private Shared Function Login(ByVal b As Browser, Optional ByVal pwd As String = "admin888", Optional ByVal wrongCode As Boolean = False) As String
        Dim code As String = ReadCode(b.Get("admin_verifyimg.aspx"))
        ' Only the first digit changes, by one modulo 10. For example, "9372" becomes "0372", so
        ' the code is always wrong but still four digits long.
        If wrongCode Then code = ((Val(code(0)) + 1) Mod 10) & code.Substring(1)
        Return b.Post("admin_login.aspx", Pairs("adminname", "admin", "adminpwd", pwd, "yzm", code))
    End Function

    ''' <summary>
    ''' Keys sit at even indexes and values at the following odd ones. A repeated key keeps its last
    ''' value, and an odd count throws on the final key.
    ''' </summary>
    Private Shared Function Pairs(ByVal ParamArray kv As String()) As Dictionary(Of String, String)
        Dim d As New Dictionary(Of String, String)
        For i As Integer = 0 To kv.Length - 1 Step 2
            d(kv(i)) = kv(i + 1)
        Next
        Return d
    End Function

    ' What a browser posts back besides the hidden fields: the text boxes and the ticked, enabled
    ' check boxes; then the given fields.
    Private Shared Function Inputs(ByVal html As String, ByVal ParamArray kv As String()) As Dictionary(Of String, String)
        Dim d As New Dictionary(Of String, String)
        ' The regex needs the attribute order type, optional value, then name. A box with no value
        ' attribute gets "" because the unmatched group's Value is empty.
        For Each m As Match In Regex.Matches(html, "<input type=""text""(?: value=""([^""]*)"")? name=""([^""]+)""")
            ' Decoded so that entities are posted as the plain text a browser would send.
            d(m.Groups(2).Value) = WebUtility.HtmlDecode(m.Groups(1).Value)
        Next
        ' Only boxes whose checked attribute comes directly after the name are taken. "on" is what
        ' a browser sends for a check box without a value.
        For Each m As Match In Regex.Matches(html, "type=""checkbox"" name=""([^""]+)"" checked=")
            d(m.Groups(1).Value) = "on"
        Next
        ' The given fields are applied last, so they override any scraped value with the same
        ' name.
        For Each f In Pairs(kv)
            d(f.Key) = f.Value
        Next
        Return d
    End Function

    ' The postback fields of the first link with this text after the marker.
    Private Shared Function Click(ByVal html As String, ByVal marker As String, ByVal text As String) As Dictionary(Of String, String)
        ' The search starts at the marker's first occurrence, so the link in that row wins. A
        ' missing marker makes IndexOf return -1 and Substring throw. The quotes are matched as
        ' the encoded &#39;, and text is used as a regex pattern.
        Dim m As Match = Regex.Match(html.Substring(html.IndexOf(marker)), "__doPostBack\(&#39;([^&]+)&#39;,&#39;&#39;\)"">" & text)
        ' If nothing matched, __EVENTTARGET is posted empty.
        Return Pairs("__EVENTTARGET", m.Groups(1).Value, "__EVENTARGUMENT", "")
    End Function

    ' Posts the page's form back as multipart/form-data with a file in uplTheFile.
    Private Function Upload(ByVal b As Browser, ByVal path As String, ByVal html As String, ByVal fields As Dictionary(Of String, String), ByVal data As Byte(), ByVal fileName As String) As String
        ' The "N" format gives 32 hex digits without dashes, used as the part boundary.
        Dim bd As String = Guid.NewGuid().ToString("N")
        Dim all As New Dictionary(Of String, String)
        ' Hidden fields are matched only in name, id, value order and are decoded before posting.
        For Each m As Match In Regex.Matches(html, "<input type=""hidden"" name=""([^""]*)"" id=""[^""]*"" value=""([^""]*)""")
            all(m.Groups(1).Value) = WebUtility.HtmlDecode(m.Groups(2).Value)
        Next
        Dim head As New Text.StringBuilder
        ' Concat does not merge keys, so a name present in both the hidden fields and fields is
        ' sent twice, hidden value first.
        For Each f In all.Concat(fields)
            head.Append("--" & bd & vbCrLf & "Content-Disposition: form-data; name=""" & f.Key & """" & vbCrLf & vbCrLf & f.Value & vbCrLf)
        Next
        ' The file part comes last and has no Content-Type line of its own.
        head.Append("--" & bd & vbCrLf & "Content-Disposition: form-data; name=""uplTheFile""; filename=""" & fileName & """" & vbCrLf & vbCrLf)
        ' The UTF-8 text head, the raw file bytes and the closing boundary are joined as bytes, so
        ' binary file data is never passed through a text encoding.
        Dim body As New ByteArrayContent(Text.Encoding.UTF8.GetBytes(head.ToString()).Concat(data).Concat(Text.Encoding.UTF8.GetBytes(vbCrLf & "--" & bd & "--" & vbCrLf)).ToArray())
        ' TryAddWithoutValidation sets the header exactly as written, boundary included.
        body.Headers.TryAddWithoutValidation("Content-Type", "multipart/form-data; boundary=" & bd)
        ' This separate client shares b.Cookies, so the post carries the same session, but
        ' b.LastUrl is not updated.
        Using c As New HttpClient(New HttpClientHandler With {.CookieContainer = b.Cookies})
            Return c.PostAsync(site.Url(path), body).Result.Content.ReadAsStringAsync().Result
        End Using
    End Function

    ''' <summary>
    ''' The login runs by hand here so the image's XBM framing can be checked before the code is
    ''' read.
    ''' </summary>
    <Fact>
    Public Sub LoginWithTheCaptchaCodeOpensTheFramesAndMainShowsOwnCountAndRights()
        Using b As New Browser(site)
            Dim xbm As String = b.Get("admin_verifyimg.aspx")
            Assert.StartsWith("#define counter_width 32" & vbLf, xbm)
            Assert.EndsWith("};" & vbLf, xbm)
            Dim frames As String = b.Post("admin_login.aspx", Pairs("adminname", "admin", "adminpwd", "admin888", "yzm", ReadCode(xbm)))
            ' The login post ends on the frameset page, not on admin_login.aspx.
            Assert.Equal("/admin_main.htm", b.LastUrl.AbsolutePath)
            Assert.Contains("<frame name=""main"" src=""admin_main.aspx"">", frames)
            Dim main As String = b.Get("admin_main.aspx")
            Assert.Contains("你发表了0篇文章你拥有最高的管理权限!", main)
            Assert.Contains("admin: 0", main)
            Assert.Contains("href=""admin_classlist.aspx""", b.Get("admin_left.aspx"))
        End Using
    End Sub

    <Fact>
    Public Sub WrongCodeOrWrongPasswordStaysOnTheLoginWithTheLanguageMessage()
        Using b As New Browser(site)
            ' The first message is login_wrong_code and the second is login_fail from
            ' language/zh-cn. The second login has a correct code but the wrong password.
            Assert.Contains("验证码错误！", Login(b, wrongCode:=True))
            Assert.Contains("用户名或密码错误！", Login(b, "admin999"))
            Assert.Equal("/admin_login.aspx", b.LastUrl.AbsolutePath)
            ' Without a successful login, an admin page ends on error.htm.
            b.Get("admin_classadd.aspx")
            Assert.Equal("/error.htm", b.LastUrl.AbsolutePath)
        End Using
    End Sub

    <Fact>
    Public Sub CategoryIsAddedThenRenamedAndReorderedInTheList()
        Using b As New Browser(site)
            Login(b)
            Dim html As String = b.Get("admin_classadd.aspx")
            ' Category type 1 is added under classid 4, with cinNav ticked, through the 添加 button.
            b.PostBack("admin_classadd.aspx", html, Inputs(html, "typeid", "1", "classid", "4", "classname", "地方新闻", "cinNav", "on", "Upload", "添加"))
            html = b.Get("admin_classlist.aspx")
            Assert.Contains("<td>79</td><td>&nbsp;&nbsp;&nbsp;&nbsp;├地方新闻</td><td>4</td>", html)
            ' Opens the new row's edit mode through its 编辑 link.
            html = b.PostBack("admin_classlist.aspx", html, Click(html, "├地方新闻", "编辑"))
            ' The name box holds the list's indent, as the browser posts it back.
            Dim f = Inputs(html)
            ' The order box's name carries the naming-container prefix, so it is found by its
            ' ending.
            f(f.Keys.First(Function(k) k.EndsWith("TxtorderID"))) = "3"
            ' The name box is found by its value, indent included. Appending "2" renames the
            ' category while keeping the indent a browser would post back.
            f(f.Keys.First(Function(k) f(k).EndsWith("├地方新闻"))) &= "2"
            ' The "<body>" marker makes the 更新 link search cover the whole page, and its event
            ' fields are merged into the form.
            For Each p In Click(html, "<body>", "更新")
                f(p.Key) = p.Value
            Next
            html = b.PostBack("admin_classlist.aspx", html, f)
            Assert.Contains("<td>3</td><td>&nbsp;&nbsp;&nbsp;&nbsp;├地方新闻2</td><td>4</td>", html)
            ' Order value 3 puts the renamed category ahead of 国内新闻 in the list.
            Assert.True(html.IndexOf("├地方新闻2") < html.IndexOf("├国内新闻"))
        End Using
    End Sub

    <Fact>
    Public Sub DeletedCategoryStaysInTheCachedMenuUntilGxRebuildsTheCaches()
        Using b As New Browser(site)
            Dim html As String = b.Get("admin_classlist.aspx")
            Assert.Contains("常用工具", html)
            ' The 删除 link is the one in the row that follows category id 8's span.
            Assert.DoesNotContain("常用工具", b.PostBack("admin_classlist.aspx", html, Click(html, ">8</span>", "删除")))
            ' default.aspx still shows the deleted category until the caches are rebuilt.
            Assert.Contains("常用工具", b.Get("default.aspx"))
            html = b.Get("admin_classlist.aspx")
            ' Only the gx button field is posted.
            b.PostBack("admin_classlist.aspx", html, Pairs("gx", "更新缓存"))
            Assert.DoesNotContain("常用工具", b.Get("default.aspx"))
        End Using
    End Sub

    <Fact>
    Public Sub ArticleEditSavesTheRichTextFormAndOffersThePictureWindowHooks()
        Using b As New Browser(site)
            Dim html As String = b.Get("articleedit.aspx?id=8")
            Assert.Contains("function SetBodyImg(", html)
            Assert.Contains("function SetTitleImg(", html)
            ' Title, body and summary are replaced, and the remaining text boxes are posted as
            ' scraped.
            b.PostBack("articleedit.aspx?id=8", html, Inputs(html, "TxtTitle", "用 VB.NET 读写数据库", "TxtBody", "<p>改过的内容</p>", "TxtSummary", "摘要", "Upload", "保存"))
            html = b.Get("articleedit.aspx?id=8")
            Assert.Contains("value=""用 VB.NET 读写数据库""", html)
            ' The saved HTML body comes back HTML-encoded inside the textarea.
            Assert.Contains("&lt;p&gt;改过的内容&lt;/p&gt;</textarea>", html)
        End Using
    End Sub

    <Fact>
    Public Sub PictureUploadSavesPictureAndThumbnailAndHandsThemToTheOpener()
        Using b As New Browser(site)
            ' Both Chkshow and chkslt are ticked, and the PNG bytes are posted under the name
            ' a.png.
            Dim html As String = Upload(b, "admin_upimg.aspx", b.Get("admin_upimg.aspx"), Pairs("Chkshow", "on", "chkslt", "on", "Btnup", "上传"), Convert.FromBase64String(Png), "a.png")
            ' The thumbnail path comes from the script that calls opener.SetTitleImg.
            Dim thumb As String = Regex.Match(html, "opener\.SetTitleImg\(""(upload/slt/\d+t\.jpg)""\)").Groups(1).Value
            Dim picture As String = Regex.Match(html, "opener\.SetBodyImg\(""<IMG sRc=(upload/\d+\.jpg)>""\)").Groups(1).Value
            Assert.NotEqual("", thumb)
            ' The stored picture equals the posted PNG byte for byte, though its name ends in
            ' .jpg.
            Assert.Equal(Convert.FromBase64String(Png), b.GetBytes(picture))
        End Using
    End Sub

    <Fact>
    Public Sub ArticlesOfOneCategoryAreMovedToAnotherAndRecounted()
        Using b As New Browser(site)
            ' Before the move, article 5 is not listed in category 4.
            Assert.DoesNotContain("show.aspx?id=5&", b.Get("list.aspx?cid=4"))
            Dim html As String = b.Get("admin_move.aspx")
            ' Every article of category 6 is moved into category 4.
            Assert.Contains("转移成功", b.PostBack("admin_move.aspx", html, Pairs("Droyuan", "6", "Dromd", "4", "Btnzy", "转移")))
            Dim list As String = b.Get("list.aspx?cid=4")
            ' Articles 3 and 5 are now both listed in category 4, and both edit forms select
            ' category 4.
            For Each id As Integer In {3, 5}
                Assert.Contains("show.aspx?id=" & id & "&", list)
                Assert.Contains("<option selected=""selected"" value=""4"">", b.Get("articleedit.aspx?id=" & id))
            Next
            html = b.Get("admin_reset.aspx")
            ' The stored total reads 0 until 重新统计 recounts it as 8.
            Assert.Contains("文章总数→0 ", html)
            Assert.Matches("文章总数→8 软件总数→\d 注册会员→1<", b.PostBack("admin_reset.aspx", html, Pairs("Btnjs", "重新统计")))
        End Using
    End Sub

    <Fact>
    Public Sub SoftwareIsUploadedAddedListedByCategoryAndDeleted()
        Using b As New Browser(site)
            Login(b)
            Dim html As String = b.Get("admin_softAdd.aspx")
            ' A file named .aspx is refused with 上传失败!.
            Assert.Contains("上传失败!", Upload(b, "admin_softAdd.aspx", html, Inputs(html, "Btnup", "上传"), Text.Encoding.ASCII.GetBytes("PK"), "tool.aspx"))
            ' The upload posts the same first-fetched form again, this time with a .zip name.
            html = Upload(b, "admin_softAdd.aspx", html, Inputs(html, "Btnup", "上传"), Text.Encoding.ASCII.GetBytes("PK"), "tool.zip")
            Dim f = Inputs(html, "Textsname", "测试工具", "Textsbig", "2KB", "Textsinfo", "测试用的工具。", "Btnenter", "提交")
            ' The successful upload fills in the download slot fields of the returned form, and
            ' Inputs collects them.
            Assert.Equal("本地下载1", f("Textaddinfo1"))
            Assert.Equal("on", f("Chks1"))
            ' Textsadd1 names the saved file under softml/, which returns the two uploaded bytes.
            Assert.Equal("PK", Text.Encoding.ASCII.GetString(b.GetBytes("softml/" & f("Textsadd1"))))
            b.PostBack("admin_softAdd.aspx", html, f)
            html = b.Get("admin_soft.aspx")
            Assert.Contains("<td>测试工具</td>", html)
            ' The list URL uses the category id stored in the database for the new entry.
            Dim list As String = "downlist.aspx?cid=" & site.Sql("SELECT classid FROM download WHERE sname='测试工具'")
            Assert.Contains("测试工具", b.Get(list))
            Assert.DoesNotContain("测试工具", b.PostBack("admin_soft.aspx", html, Click(html, "测试工具", "删除")))
            Assert.DoesNotContain("测试工具", b.Get(list))
            ' admin_softedit.aspx still serves its form when no id is given.
            Assert.Contains("name=""Textsname""", b.Get("admin_softedit.aspx"))
        End Using
    End Sub

    <Fact>
    Public Sub GuestbookMessagesArePassedUnpassedSearchedAndDeleted()
        Using b As New Browser(site)
            ' fsh and sh switch message 3 back and forth, and each page links to the opposite
            ' action.
            Assert.Contains("action=sh&id=3", b.Get("admin_guestbook.aspx?action=fsh&id=3"))
            Assert.Contains("action=fsh&id=3", b.Get("admin_guestbook.aspx?action=sh&id=3"))
            Assert.Contains("分页: 1/1", b.Get("admin_guestbook.aspx"))
            ' The keyword search returns only messages containing 下载.
            Dim found As String = b.Post("admin_guestbook.aspx", Pairs("keyword", "下载"))
            Assert.Contains("请问如何下载", found)
            Assert.DoesNotContain("网站不错", found)
            ' Message 2 is gone from the page returned by the delete.
            Assert.DoesNotContain("给站长的话", b.Get("admin_guestbook.aspx?action=del&id=2"))
            Assert.Contains("搜索留言", b.Get("admin_guestbook.aspx?action=user"))
        End Using
    End Sub

    <Fact>
    Public Sub ReplyIsShownWithTheAdminsNameAndTheTimeOfTheReply()
        Using b As New Browser(site)
            Login(b)
            Dim form As String = b.Get("admin_guestreply.aspx?id=1")
            ' The action is decoded because its query string is rendered with &amp;.
            Dim action As String = WebUtility.HtmlDecode(Regex.Match(form, "<form method=""post"" action=""([^""]+)""").Groups(1).Value)
            Assert.Contains("＃ 添加留言成功!", b.Post(action, Pairs("GuestContent", "已经更新了。")))
            Dim shown As Match = Regex.Match(b.Get("admin_guestbook.aspx?guestid=1"), "管理员:\[admin\] 于 ([^<]+)<br>已经更新了。")
            Assert.True(shown.Success)
            ' The shown time is parsed in the current culture and must lie within one hour of
            ' local now.
            Assert.True(Math.Abs((DateTime.Parse(shown.Groups(1).Value) - DateTime.Now).TotalHours) < 1)
        End Using
    End Sub
End Class
