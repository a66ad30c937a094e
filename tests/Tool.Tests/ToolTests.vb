''' <summary>
''' The desktop tool's SOAP proxy and the client library's example against the started site's
''' service/resadd.asmx.
''' </summary>
Public Class ToolTests
    Implements IClassFixture(Of Site)

    Private ReadOnly site As Site

    Public Sub New(ByVal site As Site)
        Me.site = site
    End Sub

    ''' <summary>
    ''' Builds a fresh SOAP proxy aimed at the started site's service endpoint, so every call goes
    ''' to the fixture's address.
    ''' </summary>
    Private Function Proxy() As tools.resadd.resadd
        Dim p As New tools.resadd.resadd
        p.Url = site.Url("service/resadd.asmx")
        Return p
    End Function

    ''' <summary>
    ''' Returns the home page's headline block, from its div up to the first closing div after it.
    ''' </summary>
    Private Function Headlines(ByVal b As Browser) As String
        Dim html As String = b.Get("default.aspx")
        html = html.Substring(html.IndexOf("<div id=""headline"">"))
        Return html.Substring(0, html.IndexOf("</div>"))
    End Function

    <Fact>
    Public Sub ProxyListsTopCategoriesAndPostsARecommendedArticleThatListAndHeadlinesShow()
        Dim ids As New List(Of Integer)
        ' Collects category ids in the order the service returns them; the expected 4, 5, 2, 3
        ' checks order as well as membership.
        For Each row As DataRow In Proxy().Getnewstypelist().Tables(0).Rows
            ids.Add(row("classID"))
        Next
        Assert.Equal(New Integer() {4, 5, 2, 3}, ids.ToArray())
        Using b As New Browser(site)
            Assert.DoesNotContain("Tool article", b.Get("list.aspx?cid=5"))
            ' The admin's addnum counter is read before the post, so the next assertion can show
            ' AddNews raises it by exactly one.
            Dim count As Integer = CInt(site.Sql("SELECT addnum FROM admin WHERE username='admin'"))
            ' The boolean passed as True here is the one the headline assertion below depends on
            ' to find the article.
            Assert.True(Proxy().AddNews("admin", "admin888", "5", "Tool article", True, "", "Tool body", "Tool summary", "tool", "Tool writer", "Tool source"))
            Assert.Equal(count + 1, CInt(site.Sql("SELECT addnum FROM admin WHERE username='admin'")))
            Assert.Contains("Tool article", b.Get("list.aspx?cid=5"))
            Assert.Contains("Tool article", Headlines(b))
        End Using
    End Sub

    ''' <summary>File > 打开服务器 on the tool's main form, under an Xvfb of its own where no display is set.</summary>
    <Fact>
    Public Sub ConfirmedNewAddressIsSavedUnderTheNextKeyAndOfferedNextTime()
        Dim xvfb As Diagnostics.Process = Nothing
        ' Xvfb is started only when no display is set; -displayfd 1 makes it print its chosen
        ' display number as the first output line, which becomes DISPLAY.
        If Environment.GetEnvironmentVariable("DISPLAY") = "" Then
            xvfb = Diagnostics.Process.Start(New Diagnostics.ProcessStartInfo("Xvfb", "-displayfd 1 -nolisten tcp") With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Environment.SetEnvironmentVariable("DISPLAY", ":" & xvfb.StandardOutput.ReadLine())
        End If
        Dim file As String = Path.GetTempFileName()
        Try
            ' The form's settings are replaced by a temp file holding only add1, so the test
            ' controls which addresses are offered.
            Using form As New tools.Frmmain, timer As New Timer With {.Interval = 200}
                form.oSet = New tools.Settings(file)
                form.oSet.Items("add1") = "http://a.example/service/resadd.asmx"
                Dim offered As String() = {}
                Dim caption As String = Nothing
                ' Answers the address dialog: notes what it offers, types the site's address, confirms;
                ' notes a message box's caption and closes it.
                AddHandler timer.Tick, Sub()
                                           ' Message boxes are checked first, so an open box is
                                           ' closed before the dialog is sought; its caption is
                                           ' kept for the final assertion.
                                           Dim box As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = "MessageBoxForm")
                                           If box IsNot Nothing Then caption = box.Text : box.Close() : Return
                                           Dim dialog As Form = Application.OpenForms.OfType(Of tools.FrmLogin)().FirstOrDefault()
                                           If dialog Is Nothing Then Return
                                           Dim adds As ComboBox = dialog.Controls("Comadds")
                                           ' The combo box's items are recorded on every answer,
                                           ' so offered ends up holding the list from the second
                                           ' opening.
                                           offered = adds.Items.Cast(Of String)().ToArray()
                                           adds.Text = site.Url("service/resadd.asmx")
                                           CType(dialog.Controls("BtnEnter"), Button).PerformClick()
                                       End Sub
                timer.Start()
                ' MenuOpen_Click is private, so it is invoked through reflection; the timer's
                ' ticks answer the dialog while this call runs.
                Dim open As Reflection.MethodInfo = GetType(tools.Frmmain).GetMethod("MenuOpen_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                open.Invoke(form, {Nothing, EventArgs.Empty})
                ' After the first confirmation the new address is stored under add2, the key after
                ' the existing add1.
                Assert.Equal(site.Url("service/resadd.asmx"), New tools.Settings(file).Items("add2"))
                open.Invoke(form, {Nothing, EventArgs.Empty})
                ' The second opening must offer both saved addresses, in key order.
                Assert.Equal({"http://a.example/service/resadd.asmx", site.Url("service/resadd.asmx")}, offered)
                ' Confirming an address that is already saved adds no add3.
                Assert.Null(New tools.Settings(file).Items("add3"))
                ' A post that cannot reach the server shows the failure message.
                For Each box As String In {"Textuser", "Textpwd", "Textnewstitle", "Textabout", "Textjj", "Textcontent"}
                    form.Controls.Find(box, True)(0).Text = "admin"
                Next
                ' The form's private myadd proxy is fetched by reflection and pointed at port 1 on
                ' loopback, so the submit's service call fails.
                Dim service As tools.resadd.resadd = GetType(tools.Frmmain).GetField("myadd", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(form)
                service.Url = "http://127.0.0.1:1/service/resadd.asmx"
                GetType(tools.Frmmain).GetMethod("Btnsubmit_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(form, {Nothing, EventArgs.Empty})
                Assert.Equal("添加失败！", caption)
            End Using
        Finally
            IO.File.Delete(file)
            ' Xvfb is killed only when this test started it.
            If xvfb IsNot Nothing Then xvfb.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub WrongPasswordPostsNothing()
        Assert.False(Proxy().AddNews("admin", "admin889", "5", "Refused article", False, "", "x", "x", "x", "x", "x"))
        Using b As New Browser(site)
            Assert.DoesNotContain("Refused article", b.Get("list.aspx?cid=5"))
        End Using
    End Sub

    <Fact>
    Public Sub ExampleListsCategoriesAndAddsItsArticle()
        ' The build configuration name is the parent directory of the test output folder, so the
        ' example is looked up under the matching configuration.
        Dim config As String = New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory).Parent.Name
        Dim exe As String = Path.Combine(Site.Root, "003_toolsresadd/example/bin", config, "net48/example.exe")
        ' The example runs under mono with the service address and the credentials as command-line
        ' arguments.
        Dim psi As New Diagnostics.ProcessStartInfo("mono", """" & exe & """ " & site.Url("service/resadd.asmx") & " admin admin888")
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        Using p As Diagnostics.Process = Diagnostics.Process.Start(psi)
            ' Output is read to the end before WaitForExit, so a full output pipe cannot stall the
            ' child process.
            Dim output As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Assert.Equal(0, p.ExitCode)
            Assert.Contains("Added ""Example article"" to category 4", output)
        End Using
        Using b As New Browser(site)
            Assert.Contains("Example article", b.Get("list.aspx?cid=4"))
        End Using
    End Sub
End Class

''' <summary>The tool's Settings file, where File > Open server keeps the server addresses.</summary>
Public Class ToolSettingsTests
    <Fact>
    Public Sub SavedAddressesAreReadBackFromTheFile()
        Dim file As String = Path.GetTempFileName()
        Try
            Dim saved As New tools.Settings(file)
            saved.Items("add1") = "http://a.example/service/resadd.asmx"
            saved.Items("add") = "http://127.0.0.1:8140/service/resadd.asmx"
            ' The file is written here and reread by a second instance, then deleted in Finally
            ' whatever the assertions do.
            saved.SaveDom()
            Dim read As New tools.Settings(file)
            Assert.Equal("http://a.example/service/resadd.asmx", read.Items("add1"))
            Assert.Equal("http://127.0.0.1:8140/service/resadd.asmx", read.Items("add"))
        Finally
            IO.File.Delete(file)
        End Try
    End Sub
End Class
