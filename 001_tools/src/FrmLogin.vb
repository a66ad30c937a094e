''' <summary>
''' Login form whose load handler does nothing when the form opens.
''' </summary>
Public Class FrmLogin

    Private Sub FrmLogin_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
