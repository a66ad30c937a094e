''' <summary>The site's and the tool's XML settings files: load, sections, save.</summary>
Public Class SettingsTests
    ''' <summary>
    ''' Writes the given XML into a new temporary file and returns its path, so each test loads its
    ''' own file.
    ''' </summary>
    Private Shared Function Temp(ByVal xml As String) As String
        Dim f As String = Path.GetTempFileName()
        File.WriteAllText(f, xml)
        Return f
    End Function

    <Fact>
    Public Sub SiteSettingsLoadFlatFileAndSaveItBack()
        Dim f As String = Temp("<appsettings><sitename>站点</sitename><navnum>8</navnum></appsettings>")
        Dim s As New Zendanex.Settings(f)
        Assert.Equal("站点", s.Items("sitename"))
        s.Items("navnum") = "9"
        s.SaveDom()
        ' A second instance reads the file again, so the value shows SaveDom wrote the change to
        ' disk.
        Assert.Equal("9", New Zendanex.Settings(f).Items("navnum"))
    End Sub

    <Fact>
    Public Sub SiteSettingsReadOneSectionOrAllSectionsFirstWins()
        Dim f As String = Temp("<language><base><a>1</a></base><admin><a>2</a><b>3</b></admin></language>")
        Dim one As New Zendanex.Settings(f, "admin")
        Assert.Equal("2", one.Items("a"))
        Assert.Equal(2, one.Items.Count)
        ' Passing True loads every section; a appears in both base and admin, and base's value
        ' wins because base comes first.
        Dim all As New Zendanex.Settings(f, True)
        Assert.Equal("1", all.Items("a"))
        Assert.Equal("3", all.Items("b"))
    End Sub

    <Fact>
    Public Sub ToolSettingsKeepSavedAddresses()
        Dim f As String = Temp("<appsettings><add1>http://a/service/resadd.asmx</add1></appsettings>")
        Dim s As New tools.Settings(f)
        s.Items("add") = "http://b/service/resadd.asmx"
        s.SaveDom()
        Dim again As New tools.Settings(f)
        ' Rereading shows that saving the new add key kept the existing add1 entry.
        Assert.Equal("http://a/service/resadd.asmx", again.Items("add1"))
        Assert.Equal("http://b/service/resadd.asmx", again.Items("add"))
    End Sub
End Class
