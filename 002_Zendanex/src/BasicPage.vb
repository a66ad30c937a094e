Imports Microsoft.VisualBasic
Imports System.Web
Imports System.Web.UI
Imports System.Data
Imports System.Drawing.Design
Imports System.Web.UI.Design.WebControls
Imports System.Drawing.Drawing2D
Imports dlls.sys
Imports System.Drawing.Imaging

Public Class BasicPage
    Inherits Page
    Public myConst As Hashtable = SysMemory.oSet
    Protected usr As CUser
    Public ReadOnly Property style() As DataRow
        Get
            ' Convert.ToInt32 turns a missing session value into 0.
            Return dlls.sys.[Global].getstyle(Convert.ToInt32(Session("style")))
        End Get
    End Property
    Public ReadOnly Property lang() As Hashtable
        Get
            Return bl.GetLang(Session("language"))
        End Get
    End Property
    ''' <summary>
    ''' Login state is set from the cookie before Load on every request. Any nonzero user ID counts
    ''' as logged in; the member's values are loaded into the session when it does not hold them yet.
    ''' </summary>
    Protected Overrides Sub OnInit(ByVal e As System.EventArgs)
        usr = CUser.FromCookie()
        If usr.ID <> 0 Then
            Me.Session("logined") = True
            If CStr(Session("name")) <> usr.Name Then LoadMember(usr.ID)
        Else
            Me.Session("logined") = False
        End If
        MyBase.OnInit(e)
    End Sub
    ''' <summary>Sets the session values the pages read from the member's row.</summary>
    Protected Sub LoadMember(ByVal id As Integer)
        Dim member As New DataRead
        member.Sql = "SELECT * FROM member WHERE id=?"
        member.theAdapter.SelectCommand.Parameters.AddWithValue("@id", id)
        member.TableName = "member"
        member.Setset()
        If member.Getsetset.Tables(0).Rows.Count = 0 Then Exit Sub
        For Each col As String In New String() {"name", "male", "qq", "msn", "icq", "email", "homepage"}
            Session(col) = member.Getsetset.Tables(0).Rows(0)(col)
        Next
    End Sub
End Class
