Imports System.Data.SqlClient
Imports System.Text
Public Class imgindex
    Inherits BasicPage

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following procedure is required by the Web Form Designer
    'Do not modify it using the code editor.
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '显示首页图片
        RepImg.DataSource = bl.imgset.Getsetset
        RepImg.DataBind()
        bl.imgset.Disponse(False)
    End Sub
    Public Function bindimg(ByVal classID As Integer) As String
        Dim dr As DataRow
        Dim dt As DataTable = bl.GetImgNews(CStr(classID)).Tables(0)
        Dim tb As New StringBuilder
        For Each dr In dt.Rows
            tb.Append("<td><a href=show.aspx?id=")
            tb.Append(dr("articleid"))
            tb.Append("&cid=")
            tb.Append(dr("classid"))
            tb.Append(bl.oSet.Items("blank"))
            tb.Append(">")
            tb.Append("<IMG border=0 src=")
            tb.Append(dr("titleimg"))
            tb.Append("><br>")
            tb.Append(dr("title"))
            tb.Append("</a></td>")
        Next
        Return tb.ToString
    End Function
    Public Sub toolbar()
        Response.Write(bl.BarStr)
    End Sub
End Class
