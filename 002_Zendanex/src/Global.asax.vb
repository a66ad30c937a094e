Imports System.Web, System.Web.SessionState
Imports dlls.sys.[Global]

''' <summary>
''' Application events share settings in bl.oSet and an online count in Application("Atline"), and
''' every request is timed from BeginRequest to EndRequest for the footer.
''' </summary>
Public Class [Global]
	Inherits System.Web.HttpApplication


#Region " Web 窗体设计器生成的代码 "

	Public Sub New()
		MyBase.New()

		'该调用是 Web 窗体设计器所必需的。
		InitializeComponent()
	End Sub

	'注意:  以下过程是 Web 窗体设计器所必需的
	'不要使用代码编辑器修改它。
	Private components As System.ComponentModel.IContainer

	'注意:  以下过程是 Web 窗体设计器所必需的
	'不要使用代码编辑器修改它。

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		components = New System.ComponentModel.Container
	End Sub

#End Region

#Region " 应用程序状态管理 "

    Sub Application_Start(ByVal sender As Object, ByVal e As EventArgs)
        bl.oSet.Items = dlls.sys.SysMemory.oset
        bl.appstart()
        bl.addnewstart()
        dlls.sys.[Global].AppStart()
    End Sub

	Sub Session_Start(ByVal sender As Object, ByVal e As EventArgs)
        bl.sStart()
        ' Lock makes both read-add-write updates atomic; without it, two sessions starting
        ' together could read the same count and lose an increment.
        Application.Lock()
        Application("Atline") = CInt(Application("Atline") + 1)
        ' --- 开始计数 ---
        bl.oSet.Items("sitenum") = CInt(bl.oSet.Items("sitenum") + 1)
        ' --- 程序运行了多少次 ---
        Application.UnLock()
        dlls.controls.OnlineUserList.IncIdentity()
    End Sub

    Sub Application_BeginRequest(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

	Sub Application_AuthenticateRequest(ByVal sender As Object, ByVal e As EventArgs)
	End Sub

	Sub Application_Error(ByVal sender As Object, ByVal e As EventArgs)
	End Sub

	Sub Session_End(ByVal sender As Object, ByVal e As EventArgs)
        ' Session_End is raised only for in-process session state, so under other modes Atline is
        ' never decremented.
        Application.Lock()
        '在线人数减1
        Application("Atline") = CInt(Application("Atline") - 1)
        Application.UnLock()
	End Sub

	Sub Application_End(ByVal sender As Object, ByVal e As EventArgs)
        '程序停止运行时,将数据保存到数据库中
        bl.oSet.SaveDom()
	End Sub

#End Region

	Private Sub Global_EndRequest(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.EndRequest
		' Takes the last path segment in lower case, so "/site/GuestBook.aspx" gives
		' "guestbook.aspx"; with no slash, -1 + 1 keeps the whole path. After Server.Transfer,
		' FilePath still names the requested page.
		Dim s As String = Request.FilePath.Substring(Request.FilePath.LastIndexOfAny("/") + 1)
		s = s.ToLower
		' Pages listed in SysMemory.pagelist get no footer; all others get it after their own
		' output, and it closes the body and html tags.
		If dlls.sys.SysMemory.pagelist.IndexOf(s) = -1 Then
			Dim span As TimeSpan = System.DateTime.Now.Subtract(CDate(Context.Items("pagespan")))
			Response.Write("<TABLE class=twidth cellSpacing=0 cellPadding=0  border=0 align=center><TR><TD><br><P align=center>")
			Response.Write(bl.oSet.Items("foot"))
			Response.Write("<br>Copyright (C) Zendanex.net 2003  页面执行时间：")
			Response.Write(span.TotalMilliseconds)
			Response.Write(" 毫秒<br>")
            Response.Write(dlls.sys.[Global].Version)
			Response.Write("</P></TD></TR></TABLE></body></html>")

		End If
	End Sub

	Private Sub Global_BeginRequest(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.BeginRequest
		Context.Items("pagespan") = System.DateTime.Now
	End Sub

    ''' <summary>
    ''' PostAcquireRequestState is the first point where Session is usable; the empty Catch drops
    ''' errors such as requests without session state.
    ''' </summary>
    Private Sub Global_AcquireRequestState(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PostAcquireRequestState
        Try
            If Request.QueryString("style") <> "" Then
                Session("style") = Request.QueryString("style")
            End If
            If CStr(Session("style")) = "" Then
                Session("style") = 0
            End If
            Dim lang As String = Request.QueryString("lang")
            ' Only a bare name passes: "en" gives "language/en.vb", while "../x" or "a/b" fail the
            ' GetFileName test and keep the earlier value.
            If lang <> "" AndAlso lang = System.IO.Path.GetFileName(lang) AndAlso lang.IndexOf("..") = -1 Then
                Session("language") = "language/" & lang & ".vb"
            End If
            If Session("language") = "" Then
                Session("language") = bl.oSet.Items("language")
            End If
        Catch

        End Try
    End Sub
End Class
