''' <summary>
''' A Windows Forms window that publishes articles through a remote service proxy. The connect
''' dialog offers saved service addresses from a settings store and points a new proxy at the chosen
''' one. It then fills the category list from that proxy. Submitting checks the fields in a fixed
''' order and passes them to the proxy's add call. A post therefore needs a successful connect
''' first, because the proxy and the category list only exist after it.
''' </summary>
Public Class Frmmain

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Windows Forms needs a single-threaded apartment for its dialogs. Application.Run keeps the
    ''' message loop going until this form closes, which also ends the program.
    ''' </summary>
    <STAThread()> _
    Public Shared Sub Main()
        Application.Run(New Frmmain)
    End Sub

    ''' <summary>
    ''' Stays Nothing until the connect dialog is confirmed, and is replaced by a fresh proxy on
    ''' every confirmation.
    ''' </summary>
    Dim myadd As resadd.resadd

    Private Sub Menuexit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Menuexit.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Holds the last used address under the key "add" and an address history under "add1" to
    ''' "add10".
    ''' </summary>
    Public oSet As New tools.Settings
    Private Sub MenuOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuOpen.Click
        Dim ol As New FrmLogin
        Dim i As Int16
        i = 1
        ' Fills the list from "add1" upward, stopping at the first key whose lookup throws or
        ' after "add10"; i is then the next free key for a new address.
        Do
            Try
                ol.Comadds.Items.Add(oSet.Items("add" & CStr(i)))
            Catch ex As Exception
                Exit Do
            End Try
            i = i + 1
        Loop Until i > 10
        ' The last used address becomes the dialog's starting text, so confirming without typing
        ' reconnects to it.
        ol.Comadds.Text = CStr(oSet.Items("add"))
        If ol.ShowDialog = DialogResult.OK Then
            myadd = New resadd.resadd
            Try
                ' The Url is set before the category fetch so the fetch goes to the chosen
                ' address. The settings are written before the fetch, so they keep the new address
                ' even if the fetch throws, and the save below persists it.
                myadd.Url = ol.Comadds.Text
                oSet.Items("add") = ol.Comadds.Text
                ' Worked example: with add1 to add3 stored, the loop leaves i at 4, so a newly
                ' typed address is saved as add4. With all ten keys present, i is 11 and the
                ' history is left as it is. An address already in the list is not stored again.
                If i <= 10 And Not ol.Comadds.Items.Contains(ol.Comadds.Text) Then oSet.Items("add" & CStr(i)) = ol.Comadds.Text
                ' The first returned table supplies both columns. Its "class" text is shown and
                ' its "classID" is later sent as the category.
                Comtype.DataSource = myadd.Getnewstypelist().Tables(0)
                Comtype.DisplayMember = "class"
                Comtype.ValueMember = "classID"
            Catch ex As Exception
                MessageBox.Show(ex.Message, "出错了", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        End If
        ' Runs whether the dialog was confirmed or cancelled.
        oSet.SaveDom()
    End Sub

    Private Sub Btnline_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btnline.Click
        ' The toolbar button reuses the menu's connect logic.
        MenuOpen_Click(sender, e)
    End Sub

    Private Sub Btnsubmit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btnsubmit.Click
        ' Fields are checked top to bottom, and only the first empty one is reported and focused.
        If Textuser.Text = "" Then
            MessageBox.Show("请输入管理员用户名！")
            Textuser.Focus()
            Exit Sub
        ElseIf Textpwd.Text = "" Then
            MessageBox.Show("请输入管理员密码！")
            Textpwd.Focus()
            Exit Sub
        ElseIf Comtype.SelectedValue = 0 Then
            MessageBox.Show("请选择你想要发表文章的分类，如果没有相关分类，请与先与服务器建立好连接！")
            Comtype.Focus()
            Exit Sub
        ElseIf Textnewstitle.Text = "" Then
            MessageBox.Show("请输入文章的标题！")
            Textnewstitle.Focus()
            Exit Sub
        ElseIf Textabout.Text = "" Then
            MessageBox.Show("请输入文章的关键字！")
            Textabout.Focus()
            Exit Sub
        ElseIf Textjj.Text = "" Then
            MessageBox.Show("请输入文章的简介！")
            Textjj.Focus()
            Exit Sub
        ElseIf Textcontent.Text = "" Then
            MessageBox.Show("请输入文章的内容！")
            Textcontent.Focus()
            Exit Sub
        End If
        ' The arguments are positional and must match the service's parameter order; image
        ' address, author and source may be empty.
        ' A service call that throws, such as an unreachable server, counts as a failed post.
        Dim added As Boolean
        Try
            added = myadd.AddNews(Textuser.Text, Textpwd.Text, CStr(Comtype.SelectedValue), Textnewstitle.Text, chktj.Checked, Textimgadd.Text, Textcontent.Text, Textjj.Text, Textabout.Text, Textzz.Text, Textly.Text)
        Catch ex As Exception
        End Try
        ' added starts as False, so a call that threw leads to the failure message.
        If added = True Then
            MessageBox.Show("添加文章成功！")
            ' Only the per-article fields are cleared. Credentials, category, image address,
            ' author and source are kept for the next post.
            Textnewstitle.Text = ""
            Textabout.Text = ""
            Textjj.Text = ""
            Textcontent.Text = ""
        Else
            MessageBox.Show("添加文章失败，请检查系统是否连接到网络或用户名密码是否正确！", "添加失败！", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

    End Sub

    ''' <summary>
    ''' Each double-click handler selects the box's whole text so it can be replaced in one step.
    ''' </summary>
    Private Sub Textabout_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Textabout.DoubleClick
        Textabout.SelectAll()
    End Sub
    Private Sub Textcontent_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Textcontent.DoubleClick
        Textcontent.SelectAll()
    End Sub

    Private Sub Textimgadd_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Textimgadd.DoubleClick
        Textimgadd.SelectAll()
    End Sub
    Private Sub Textjj_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Textjj.DoubleClick
        Textjj.SelectAll()
    End Sub

    Private Sub Textly_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Textly.DoubleClick
        Textly.SelectAll()
    End Sub
    Private Sub Textnewstitle_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Textnewstitle.DoubleClick
        Textnewstitle.SelectAll()
    End Sub
    ''' <summary>
    ''' This box gets the same handling, though its text is not among the values sent by AddNews.
    ''' </summary>
    Private Sub Textoutlink_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Textoutlink.DoubleClick
        Textoutlink.SelectAll()
    End Sub

    Private Sub Textpwd_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Textpwd.DoubleClick
        Textpwd.SelectAll()
    End Sub
    Private Sub Textuser_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Textuser.DoubleClick
        Textuser.SelectAll()
    End Sub
    Private Sub Textzz_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Textzz.DoubleClick
        Textzz.SelectAll()
    End Sub
    '拖动离开时全选
    Private Sub Textabout_DragLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Textabout.DragLeave
        Textabout.SelectAll()
    End Sub
    Private Sub Textcontent_DragLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Textcontent.DragLeave
        Textcontent.SelectAll()
    End Sub

    Private Sub Textimgadd_DragLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Textimgadd.DragLeave
        Textimgadd.SelectAll()
    End Sub
    Private Sub Textjj_DragLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Textjj.DragLeave
        Textjj.SelectAll()
    End Sub

    Private Sub Textly_DragLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Textly.DragLeave
        Textly.SelectAll()
    End Sub
    Private Sub Textnewstitle_DragLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Textnewstitle.DragLeave
        Textnewstitle.SelectAll()
    End Sub
    Private Sub Textoutlink_DragLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Textoutlink.DragLeave
        Textoutlink.SelectAll()
    End Sub

    Private Sub Textpwd_DragLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Textpwd.DragLeave
        Textpwd.SelectAll()
    End Sub
    Private Sub Textuser_DragLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Textuser.DragLeave
        Textuser.SelectAll()
    End Sub
    Private Sub Textzz_DragLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Textzz.DragLeave
        ' The drag-leave handlers mirror the double-click set box for box.
        Textzz.SelectAll()
    End Sub

End Class
