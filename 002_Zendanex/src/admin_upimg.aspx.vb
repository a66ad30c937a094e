' Handles an image upload on an admin page. When the upload button is clicked, the posted file is
' saved as a JPEG under the configured "upload" folder with a timestamp name. If the thumbnail box
' is checked, a scaled copy is also saved under the "slt" folder. The resulting paths are handed
' back to the opener window through written script calls. Chkonly skips saving the full image, so
' the thumbnail is then decoded straight from the posted stream.
Imports System.Drawing.Imaging
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.IO
Imports System.Web.UI.Page


Public Class admin_upimg
    Inherits AdminPage

    'REVIEW: 这将告诉 Web 窗体设计器调用所需的方法
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: 该调用是 Web 窗体设计器所必需的。
        '不要使用代码编辑器修改它。
        InitializeComponent()
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置页的初始化代码
    End Sub

    Private Sub Btnup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btnup.Click
        ' Both result boxes are cleared first, so each click shows only this upload's paths or
        ' messages.
        Txtfileadd.Text = ""
        Txtslt.Text = ""
        If uplTheFile.PostedFile.ContentLength = 0 Then
            Me.fileinfo.Visible = False
            Txtfileadd.Text = "文件长度不能为0"
        Else
            Me.fileinfo.Visible = True
            Dim filenamehead As String '新文件名称头
            Dim theImg, thesltimg As Object 'System.Drawing.Image 
            ' One timestamp name is shared by the full image and the thumbnail, which only adds a
            ' "t" suffix.
            filenamehead = Now.ToString("yyMMddHHmmssffff")

            If Me.Chkonly.Checked = True Then
            Else
                'uplTheFile为HTML文件上传域的ID
                uplTheFile.PostedFile.SaveAs(Server.MapPath(bl.oSet.Items("upload") + "/" + filenamehead + ".jpg"))
            End If
            Dim longNew, widthNew, w, h As Int32
            If chkslt.Checked = True Then '要成略图
                Try
                    Dim theNewImg As System.Drawing.Image
                    Dim n_arg As System.Drawing.Image.GetThumbnailImageAbort
                    If Me.Chkonly.Checked = True Then
                        theNewImg = System.Drawing.Image.FromStream(uplTheFile.PostedFile.InputStream)
                    Else
                        theNewImg = System.Drawing.Image.FromFile(Server.MapPath(bl.oSet.Items("upload") + "/" + filenamehead + ".jpg"))
                    End If
                    w = theNewImg.Width
                    h = theNewImg.Height
                    ' A landscape 800x600 image gives width 120 and height 600/800*120 = 90. A
                    ' portrait 600x800 image gives height 90 and width 67.5, which rounds to 68. A
                    ' square image takes the portrait branch and becomes 90x90.
                    If w > h Then
                        '横向
                        widthNew = 120
                        longNew = CType(theNewImg.Height / theNewImg.Width * widthNew, Int32)
                    Else
                        '纵向
                        longNew = 90
                        widthNew = CType(theNewImg.Width / theNewImg.Height * longNew, Int32)
                    End If

                    thesltimg = theNewImg.GetThumbnailImage(widthNew, longNew, n_arg, IntPtr.Zero)
                    thesltimg.Save(Server.MapPath(bl.oSet.Items("slt") + "/" + filenamehead + "t" + ".jpg"))
                    thesltimg.Dispose()
                    theNewImg.Dispose()
                    Txtslt.Text = bl.oSet.Items("slt") + "/" + filenamehead + "t" + ".jpg"
                    Response.Write("<script>opener.SetTitleImg(""" & Txtslt.Text & """);</script>")
                Catch
                    Txtslt.Text = "创建说略图失败,可能是你的图片格式不正确"
                End Try
            End If

            '没增加水印之前要先输出Orgimg的值

            If Me.Chkonly.Checked = True Then
            Else
                ' With Chkonly set, no full image exists, so this path and the body-image script
                ' are skipped.
                Txtfileadd.Text = bl.oSet.Items("upload") + "/" + filenamehead + ".jpg"
                If Chkshow.Checked = True Then
                    Response.Write("<script>opener.SetBodyImg(""" + ("<IMG sRc=" + Txtfileadd.Text) + ">"");</script>")
                End If
            End If


        End If


    End Sub

End Class
