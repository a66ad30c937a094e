Option Explicit On

Imports System.Data.OleDb
Imports System.Text

Public Class DataRead
    Public ErrorMsg As String
    Private Sqlstr, Table As String
    Private Theset As DataSet
    Private dbreader As OleDbDataReader
    Private dbcomm As OleDbCommand
    Public theAdapter As OleDbDataAdapter
    ''' <summary>
    ''' Setset, ReaderOpen, ReaderClose and RunNow all open and close this one connection object,
    ''' which starts as bl.objConn.
    ''' </summary>
    Private myconn As OleDbConnection = bl.objConn

    Private sb1, sb2 As StringBuilder

    Public Sub New()
        Theset = New DataSet
    End Sub

    ''' <summary>
    ''' The flag is never read, and Theset stays Nothing here, so call NewSet or assign Getsetset
    ''' before Setset.
    ''' </summary>
    Public Sub New(ByVal reader As Boolean)
    End Sub
    Public Property GetReader() As OleDbDataReader
        Get
            Return Me.dbreader
        End Get
        Set(ByVal Value As OleDbDataReader)
            Me.dbreader = Value
        End Set
    End Property

    Public Property ReaderCommand() As OleDbCommand
        Get
            Return Me.dbcomm
        End Get
        Set(ByVal Value As OleDbCommand)
            Me.dbcomm = Value
        End Set
    End Property

    Public Property GetObjconn() As OleDbConnection
        Get
            Return Me.myconn
        End Get
        Set(ByVal Value As OleDbConnection)
            Me.myconn = Value
        End Set
    End Property

    Public Property Sql() As String
        Get
            Return Me.Sqlstr
        End Get
        Set(ByVal sql As String)
            ' Each assignment builds a fresh adapter on the current myconn, so set GetObjconn
            ' before Sql. ReaderSql writes the same field but builds no adapter.
            Me.Sqlstr = sql
            Me.theAdapter = New OleDbDataAdapter(Sqlstr, myconn)
        End Set
    End Property

    Public Property ReaderSql() As String
        Get
            Return Me.Sqlstr
        End Get
        Set(ByVal Value As String)
            Me.Sqlstr = Value
        End Set
    End Property

    Public Property TableName() As String
        Get
            Return Me.Table
        End Get
        Set(ByVal Value As String)
            Me.Table = Value
        End Set
    End Property

    Public Sub Setset()
        Try
            ' AddWithKey makes Fill load primary keys, so filling the same table again merges rows
            ' by key instead of appending duplicates.
            Me.theAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey
            myconn.Open()
        Catch ex As System.SystemException
        End Try
        Try
            ' Rows go into the table named by TableName. Earlier tables stay in the DataSet until
            ' NewSet replaces it, and a failure leaves its message in ErrorMsg.
            Me.theAdapter.Fill(Theset, Table)
            myconn.Close()
        Catch ex As Exception
            myconn.Close()
            Me.ErrorMsg = ex.Message
        End Try
    End Sub

    Public Property Getsetset() As DataSet
        Get
            Return Me.Theset
        End Get
        Set(ByVal Value As DataSet)
            Me.Theset = Value
        End Set
    End Property

    Public Sub NewSet()
        Theset = New DataSet
    End Sub

    ''' <summary>
    ''' On success the connection stays open for the reader until ReaderClose. On failure this
    ''' returns False, closes the connection and sets ErrorMsg.
    ''' </summary>
    Public Function ReaderOpen() As Boolean
        Me.dbcomm = New OleDbCommand(Me.ReaderSql, Me.myconn)
        If Me.dbcomm.Connection.State = ConnectionState.Closed Then Me.dbcomm.Connection.Open()
        Try
            Me.dbreader = Me.dbcomm.ExecuteReader
        Catch ex As Exception
            Me.ErrorMsg = ex.Message
            Me.dbcomm.Connection.Close()
            Return False
        End Try
        Return True
    End Function

    Public Function ReaderClose() As Object
        ' Closes the reader only if it is still open, then closes the shared connection. The
        ' return value is always Nothing.
        If Me.dbreader.IsClosed = False Then Me.dbreader.Close()
        Me.myconn.Close()
        Return Nothing
    End Function

    Public Sub Disponse()
        Theset.Dispose()
        Table = Nothing
        Sqlstr = Nothing
        ErrorMsg = Nothing
    End Sub

    Public Sub Disponse(ByVal Reader As Boolean)
        If Reader Then
            ' dbcomm exists only after ReaderOpen or ReaderCommand has set it.
            dbcomm.Dispose()
            Table = Nothing
            Sqlstr = Nothing
            ErrorMsg = Nothing
        Else
            Table = Nothing
            Sqlstr = Nothing
            ErrorMsg = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Runs one statement on the shared connection. True means it executed, and False leaves the
    ''' exception text in ErrorMsg.
    ''' </summary>
    Public Function RunNow(ByVal Sql As String) As Boolean
        Try
            myconn.Open()
            Dim cmd As New OleDbCommand(Sql, myconn)
            cmd.ExecuteNonQuery()
            myconn.Close()
            cmd.Dispose()
        Catch ex As Exception
            myconn.Close()
            Me.ErrorMsg = ex.Message
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Build an insert by calling SetInsertBegin, then SetInsertStr once per column, then
    ''' SetInsertEnd, then GetInsertStr. For id=5 and qty=2 passed with IsString False, the results
    ''' are "id,qty" and "5,2".
    ''' </summary>
    Public Sub SetInsertBegin()
        sb1 = New StringBuilder
        sb2 = New StringBuilder
    End Sub

    Public Sub SetInsertStr(ByVal Clum As String, ByVal Value As String, ByVal IsString As Boolean)
        sb1.Append(Clum) : sb1.Append(",")
        If IsString Then
            ' String values are passed through bl.Regplace with two single quotes as the
            ' replacement, then wrapped in quotes.
            sb2.Append("'") : sb2.Append(bl.Regplace.Replace(Value, "''")) : sb2.Append("'")
        Else
            sb2.Append(Value)
        End If
        sb2.Append(",")
    End Sub

    Public Sub SetInsertEnd()
        ' Drops the trailing comma each SetInsertStr leaves. If no column was added, Length - 1 is
        ' -1 and Remove throws.
        sb1.Remove(sb1.Length - 1, 1)
        sb2.Remove(sb2.Length - 1, 1)
    End Sub

    Public Function GetInsertStr(ByVal clumORvalue As Boolean) As String
        If clumORvalue Then
            Return sb1.ToString
        Else
            Return sb2.ToString
        End If
    End Function

End Class
