' Page base class that exposes a settings Hashtable, fixed when the page is created, plus style
' and language tables looked up from the session values on every read.
Imports Microsoft.VisualBasic

Public Class AdminPage
    Inherits System.Web.UI.Page
    Public myConst As Hashtable = bl.oSet.Items
    Public ReadOnly Property style() As Hashtable
        Get
            Return bl.getstyle(Session("style"))
        End Get
    End Property
    Public ReadOnly Property lang() As Hashtable
        Get
            Return bl.GetLang(Session("language"))
        End Get
    End Property
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub
End Class
