Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Diagnostics
Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols

''' <summary>
''' Exposes AddNews and Getnewstypelist as web methods; userlogin is public but carries no WebMethod
''' attribute.
''' </summary>
<WebService(Namespace:="http://zendanex.example/Zendanex/resadd")> _
Public Class resadd
    Inherits System.Web.Services.WebService

#Region " Web Services Designer Generated Code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Web Services Designer.
        InitializeComponent()

        'Add your own initialization code after the InitializeComponent() call

    End Sub

    'Required by the Web Services Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Web Services Designer
    'It can be modified using the Web Services Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
    End Sub

    ''' <summary>
    ''' Releases the components container created in InitializeComponent before the base class
    ''' disposes.
    ''' </summary>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        'CODEGEN: This procedure is required by the Web Services Designer
        'Do not modify it using the code editor.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

#End Region

    ''' <summary>
    ''' Returns False when the category is unknown or the insert fails. After a failed login the
    ''' empty Else is reached and the function returns the Boolean default, False. On success it
    ''' clears the cached page and hot lists for the category and counts the article against the
    ''' admin.
    ''' </summary>
    <WebMethod()> Public Function AddNews(ByVal adminuser As String, ByVal adminpwd As String, ByVal newslb As String, ByVal newsbt As String, ByVal newstj As Boolean, ByVal newstp As String, ByVal newszw As String, ByVal newsjj As String, ByVal newsxg As String, ByVal newszz As String, ByVal newsly As String) As Boolean
        If userlogin(adminuser, adminpwd) Then
            Dim addRead As New DataRead
            ' Val keeps the SQL numeric even when newslb holds text.
            addRead.Sql = "SELECT parentID FROM Aclass WHERE classID=" & Val(newslb)
            addRead.TableName = "Aclass"
            addRead.Setset()
            If addRead.Getsetset.Tables(0).Rows.Count = 0 Then Return False
            Dim psid As Integer = CInt(addRead.Getsetset.Tables(0).Rows(0)(0))
            ' A top-level category files the article under itself: newslb "7" with parentID 0
            ' gives sireclass 7, while a parentID of 3 gives 3.
            If psid = 0 Then psid = CInt(newslb)
            ' Columns are collected between SetInsertBegin and SetInsertEnd; the calls pass True
            ' for text values and False for numbers and the Boolean.
            addRead.SetInsertBegin()
            addRead.SetInsertStr("title", newsbt, True)
            addRead.SetInsertStr("classid", CStr(Val(newslb)), False)
            addRead.SetInsertStr("sireclass", CStr(psid), False)
            addRead.SetInsertStr("Nkey", newsxg, True)
            addRead.SetInsertStr("writer", newszz, True)
            addRead.SetInsertStr("writefrom", newsly, True)
            ' Comparing with vbNullString treats both Nothing and empty text as equal, so in
            ' either case the titleimg column is left out.
            If newstp <> vbNullString Then addRead.SetInsertStr("titleimg", newstp, True)
            addRead.SetInsertStr("headline", CStr(newstj), False)
            addRead.SetInsertStr("summary", newsjj, True)
            addRead.SetInsertStr("content", newszw, True)
            addRead.SetInsertEnd()
            If addRead.RunNow("INSERT INTO article(" & addRead.GetInsertStr(True) & ") VALUES (" & addRead.GetInsertStr(False) & ")") Then
                bl.addnewstart()
                ' Setting the entries keyed "page" and "hot" plus the category id to Nothing drops
                ' the cached lists for that category.
                bl.FPage("page" & Val(newslb)) = Nothing
                bl.ClassHot("hot" & Val(newslb)) = Nothing
                ' OleDb binds parameters by position to the ? placeholder, so the "@username" name
                ' plays no part in matching.
                Dim addnum As New OleDbCommand("UPDATE admin SET addnum=addnum+1 WHERE username=?", addRead.GetObjconn)
                addnum.Parameters.AddWithValue("@username", adminuser)
                ' Finally closes the connection even if the update throws; the exception then
                ' propagates even though the article row is already inserted.
                Try
                    addRead.GetObjconn.Open()
                    addnum.ExecuteNonQuery()
                Finally
                    addRead.GetObjconn.Close()
                End Try
                Return True
            Else
                Return False
            End If
        Else

        End If
    End Function

    '获取新闻分类
    <WebMethod()> Public Function Getnewstypelist() As DataSet
        Dim Js As New DataRead
        ' Returns only top-level article categories, meaning parentID 0, typeid 1 and depth 0,
        ' sorted by orderID.
        Js.Sql = "SELECT classID,class FROM Aclass WHERE  parentID=0 AND typeid=1 AND depth=0 ORDER BY orderID"
        Js.TableName = "Aclass"
        Js.Setset()
        Return Js.Getsetset
    End Function

    Public Function userlogin(ByVal username As String, ByVal userpwd As String) As Boolean
        ' The password is hashed with "md5" through bl.EncryptPassword before the lookup, and any
        ' non-Nothing result counts as a valid login.
        Return Not bl.yzadmin(username, bl.EncryptPassword(userpwd, "md5")) Is Nothing
    End Function

End Class
