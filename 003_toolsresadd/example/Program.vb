''' <summary>
''' Example of the client library: lists the site's article categories and adds an article to the
''' first one through tools.resadd.resadd.
''' Usage: example.exe http://127.0.0.1:8080/service/resadd.asmx admin admin888
''' </summary>
Module Program
    Function Main(ByVal args() As String) As Integer
        Dim service As New tools.resadd.resadd
        service.Url = args(0)
        Dim types As DataTable = service.Getnewstypelist().Tables(0)
        For Each row As DataRow In types.Rows
            Console.WriteLine(row("classID") & " " & row("class"))
        Next
        Dim classid As String = CStr(types.Rows(0)("classID"))
        If service.AddNews(args(1), args(2), classid, "Example article", False, "", "Posted by the client library's example.", "An example.", "example", "example", "example") Then
            Console.WriteLine("Added ""Example article"" to category " & classid)
            Return 0
        End If
        Console.WriteLine("Adding the article failed: check the admin name and password.")
        Return 1
    End Function
End Module
