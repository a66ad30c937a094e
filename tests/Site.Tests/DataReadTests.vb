''' <summary>The site's data layer (DataRead over the shared connection) against a fresh database.</summary>
Public Class DataReadTests
    ''' <summary>
    ''' The shared constructor runs once, before the first test in this class.
    ''' </summary>
    Shared Sub New()
        Site.PrepareBaseDirectory()
    End Sub

    Private Shared Function Fill(ByVal sql As String) As DataTable
        ' Fill sets Sql and TableName, fills through Setset, and reads the named table back from
        ' Getsetset.
        Dim d As New Zendanex.DataRead
        d.Sql = sql
        d.TableName = "t"
        d.Setset()
        Return d.Getsetset.Tables("t")
    End Function

    <Fact>
    Public Sub TopPagingTakesRowsAtOrBelowTheStartId()
        ' TOP 3 with <=6 in descending order gives the start id and the two ids below it.
        Dim t As DataTable = Fill("SELECT TOP 3 articleid FROM article WHERE articleid<=6 ORDER BY articleid DESC")
        Assert.Equal(New Integer() {6, 5, 4}, t.Rows.Cast(Of DataRow).Select(Function(r) CInt(r(0))).ToArray())
        Assert.Equal(GetType(Integer), t.Columns(0).DataType)
    End Sub

    <Fact>
    Public Sub YesNoFilterMatchesTrueAsMinusOne()
        ' A True filter and a -1 filter must return the same row count, since True is stored as
        ' -1.
        Dim t As DataTable = Fill("SELECT articleid, headline FROM article WHERE headline = True")
        Assert.Equal(Fill("SELECT articleid FROM article WHERE headline = -1").Rows.Count, t.Rows.Count)
        Assert.True(t.Rows.Count > 0)
        Assert.True(t.Rows.Cast(Of DataRow).All(Function(r) CBool(r("headline"))))
    End Sub

    <Fact>
    Public Sub FailedFillLeavesItsErrorMessage()
        Dim d As New Zendanex.DataRead
        d.Sql = "SELECT nosuchcolumn FROM article"
        d.TableName = "t"
        ' A failing query does not throw here; the message is left in ErrorMsg.
        d.Setset()
        Assert.Contains("nosuchcolumn", d.ErrorMsg)
    End Sub

    <Fact>
    Public Sub ParameterisedInsertIsReadBack()
        Dim d As New Zendanex.DataRead
        d.Sql = "SELECT 1"
        ' OleDb binds ? placeholders by the order in which parameters are added, not by their
        ' names.
        Dim cmd As New OleDbCommand("INSERT INTO remark (articleID, username, body) VALUES (?, ?, ?)", d.GetObjconn)
        cmd.Parameters.Add(New OleDbParameter("@id", 4))
        cmd.Parameters.Add(New OleDbParameter("@user", "读者"))
        cmd.Parameters.Add(New OleDbParameter("@body", "it's fine"))
        ' The connection is opened and closed by hand around the single insert.
        d.GetObjconn.Open()
        cmd.ExecuteNonQuery()
        d.GetObjconn.Close()
        ' The doubled quote matches the stored apostrophe.
        Dim t As DataTable = Fill("SELECT username, dateandtime FROM remark WHERE body = 'it''s fine' AND articleID = 4")
        Assert.Equal("读者", t.Rows(0)("username"))
        ' dateandtime was not inserted but comes back as a DateTime.
        Assert.IsType(Of DateTime)(t.Rows(0)("dateandtime"))
    End Sub
End Class
