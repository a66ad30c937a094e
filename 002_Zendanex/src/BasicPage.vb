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
    ''' as logged in.
    ''' </summary>
    Protected Overrides Sub OnInit(ByVal e As System.EventArgs)
        usr = CUser.FromCookie()
        If usr.ID <> 0 Then
            Me.Session("logined") = True
        Else
            Me.Session("logined") = False
        End If
        MyBase.OnInit(e)
    End Sub
End Class
