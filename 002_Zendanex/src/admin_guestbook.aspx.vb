Imports System.Collections
Imports System.Data
Imports System.Data.ADO
Imports ZendanexDlls.Do

Public Class admin_guestbook
    Inherits AdminPage

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Web 窗体设计器要求该方法调用。
        '不要使用代码编辑器修改它。
        InitializeComponent()
    End Sub

#End Region
    ''' <summary>
    ''' DataList that shows one page of guestbook rows; dlAll_ItemCreated rewrites each row just
    ''' before it is shown.
    ''' </summary>
    Protected WithEvents dlAll As System.Web.UI.WebControls.DataList
    ''' <summary>
    ''' Pager HTML built by daohang; it is set to an empty string for keyword searches and
    ''' "action=user" listings, because those are not paged.
    ''' </summary>
    Public dh As String
    Dim sset As New DataRead
    Public guestinfo As String
    Public reginfo As String
    ''' <summary>
    ''' Holds only the GuestId of every guest row, newest first, and is loaded once on the first
    ''' request; bindlist uses it for the record count and to find the first id of the requested
    ''' page.
    ''' </summary>
    Dim lytemp2 As DataRead

    ''' <summary>
    ''' Collects one approve or revoke link per created item, in item order; 15 is only the starting
    ''' capacity.
    ''' </summary>
    Public bdinfo As New ArrayList(15)

    ''' <summary>
    ''' Approve, revoke and delete run before the id list and the listing are loaded, so the page
    ''' shown already reflects the change.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用于初始化页面的用户代码
        If Request.QueryString("action") = "sh" Then shly()
        If Request.QueryString("action") = "fsh" Then fshly()
        If Request.QueryString("action") = "del" Then delly()
        If Not (IsPostBack) Then
            lytemp2 = New DataRead
            lytemp2.Sql = "SELECT GuestId FROM guest ORDER BY GuestId DESC"
            lytemp2.TableName = "guest"
            lytemp2.Setset()
        End If
        If Request.QueryString("action") = "saveadminreply" Then savewrite()
        ' The list is not bound when writing a reply, after saving one, or when GuestContent was
        ' posted.
        If Not (Request.QueryString("action") = "write") And Not (Request.QueryString("action") = "saveadminreply") And Request.Form("GuestContent") = vbNullString Then
            bindlist()
        End If
    End Sub

    ''' <summary>
    ''' Turns anything that is not a whole number into "0", so "12abc" gives "0" and matches no row
    ''' unless a guest row has id 0; the result is pasted into SQL.
    ''' </summary>
    Private Function SafeId(ByVal value As String) As String
        Dim id As Integer
        If Integer.TryParse(value, id) Then Return id.ToString()
        Return "0"
    End Function

    ''' <summary>
    ''' Pages by id rather than by offset: the id at the start of the requested page becomes an
    ''' upper bound, and TOP 10 with a descending order then returns exactly that page.
    ''' </summary>
    Sub bindlist()
        Dim pagecount As Integer
        Dim recordcount As Integer = lytemp2.Getsetset.Tables("guest").Rows.Count
        Dim pagesize As Integer = 10
        ' A missing "page" value converts to 0, so pages count from zero.
        Dim pagenow As Integer = CInt(Request.QueryString("page"))
        ' Rounds the page count up, e.g. 25 records gives 25 \ 10 + 1 = 3 pages.
        If recordcount Mod pagesize = 0 Then
            pagecount = recordcount \ pagesize
        Else
            pagecount = recordcount \ pagesize + 1
        End If
        Dim last As Integer
        Try
            ' For page 2 this reads row 20 of the id list, the newest id on that page.
            last = CInt(lytemp2.Getsetset.Tables("guest").Rows(pagenow * pagesize).Item(0))
        Catch
            ' A page past the end, or an empty guest table, throws here, so nothing is bound and
            ' dh keeps its old value.
            Exit Sub
        End Try
        sset.Getsetset.Clear()
        ' The branches are tried in order, so a guestid in the query string wins over action and
        ' keyword; any other action, such as "sh", falls to the final Else.
        If Request.QueryString("guestid") = vbNullString And Request.QueryString("action") = vbNullString And Request.Form("keyword") = "" Then
            sset.Sql = "SELECT TOP " & pagesize & " * FROM guest WHERE GuestId<=" & last & "  ORDER BY GuestId DESC"
        ElseIf Not (Request.QueryString("guestid") = vbNullString) Then
            sset.Sql = "SELECT TOP " & pagesize & " * FROM guest WHERE GuestId=" & SafeId(Request.QueryString("guestid")) & " ORDER BY GuestId DESC"
        ElseIf Request.QueryString("action") = "user" Then
            sset.Sql = "SELECT * FROM guest WHERE GuestName=" & SqlStr(Session("name") & "") & " ORDER BY GuestId DESC"
        ElseIf Not (Request.Form("keyword") = "") Then
            ' Matches the keyword anywhere in the title or the content, with no TOP limit.
            sset.Sql = "SELECT * FROM guest WHERE GuestTitle LIKE" & SqlStr("%" & Request.Form("keyword") & "%") & "OR GuestContent LIKE " & SqlStr("%" & Request.Form("keyword") & "%") & " ORDER BY GuestId DESC"
        Else
            sset.Sql = "SELECT TOP " & pagesize & " * FROM guest WHERE GuestId<=" & last & " ORDER BY GuestId DESC"
        End If
        sset.TableName = "guest"
        sset.Setset()
        dlAll.DataSource = sset.Getsetset
        dlAll.DataBind()
        If Not (Request.Form("keyword") = "") Or Request.QueryString("action") = "user" Then
            dh = ""
        Else
            dh = daohang(recordcount, pagenow, pagecount, pagesize, 1)
        End If
    End Sub

    ''' <summary>
    ''' On failure the error is written out and the reload of lytemp is skipped.
    ''' </summary>
    Sub shly()
        If Not sset.RunNow("UPDATE guest SET GuestIsPassed=True WHERE GuestId=" & SafeId(Request.QueryString("id"))) Then
            Response.Write("留言审核失败！" & sset.ErrorMsg)
            Exit Sub
        End If
        ' Clears lytemp and fills it again so it matches the updated table.
        lytemp.Getsetset.Clear()
        lytemp.Setset()
    End Sub

    Sub fshly()
        If Not sset.RunNow("UPDATE guest SET GuestIsPassed=False WHERE GuestId=" & SafeId(Request.QueryString("id"))) Then
            Response.Write("留言取消失败！" & sset.ErrorMsg)
            Exit Sub
        End If
        lytemp.Getsetset.Clear()
        lytemp.Setset()
    End Sub

    Sub delly()
        If Not sset.RunNow("DELETE FROM guest WHERE GuestId=" & SafeId(Request.QueryString("id"))) Then
            Response.Write("留言删除失败！" & sset.ErrorMsg)
            Exit Sub
        End If
        lytemp.Getsetset.Clear()
        lytemp.Setset()
    End Sub


    ''' <summary>
    ''' Stores the posted text as the admin reply to the guest row named by "id", then builds the
    ''' result message shown on the page.
    ''' </summary>
    Sub savewrite()
        Dim gname As String
        ' The reply author falls back to "Admin" when no admin_username was put in the session at
        ' login.
        If Session("admin_username") = vbNullString Then
            gname = "Admin"
        Else
            gname = Session("admin_username")
        End If
        ' Now() here is evaluated by the database, not by .NET.
        If Not sset.RunNow("UPDATE guest SET GuestReply=" & SqlStr(Request.Form("GuestContent")) & ", GuestReplyAdmin=" & SqlStr(gname) & ", GuestReplyDatetime=Now() WHERE GuestId=" & SafeId(Request.QueryString("id"))) Then
            guestinfo = "＃ 留言失败: " & sset.ErrorMsg
        Else
            guestinfo = "＃ 添加留言成功!<br>"
        End If
        guestinfo &= reginfo
        guestinfo &= "<p align=center>[<a href=admin_guestbook.aspx>查看留言</a>]</p>"
    End Sub

    ''' <summary>
    ''' The row is looked up by the item's index in the first table of sset, and its values are
    ''' rewritten for display before they are bound.
    ''' </summary>
    Private Sub dlAll_ItemCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataListItemEventArgs) Handles dlAll.ItemCreated
        Dim currentRow As DataRow = sset.Getsetset.Tables(0).Rows(e.Item.ItemIndex)


        If currentRow("GuestReply").ToString <> "" Then
            currentRow("GuestReplyAdmin") = "管理员:[" & currentRow("GuestReplyAdmin").ToString & "] 于 " & currentRow("GuestReplyDatetime").ToString
        End If
        ' Values other than "1" and "0" are left as they are, while for GuestType any value other
        ' than "1" is shown as a guest.
        If currentRow("GuestSex").ToString = "1" Then
            currentRow("GuestSex") = "(酷哥)"
        ElseIf currentRow("GuestSex").ToString = "0" Then
            currentRow("GuestSex") = "(靓妹)"
        End If
        If currentRow("GuestType").ToString = "1" Then
            currentRow("GuestType") = "[会员]"
        Else
            currentRow("GuestType") = "[游客]"
        End If
        ' A passed row gets a link to "fsh" to revoke it, and a row not yet passed gets a link to
        ' "sh" to approve it.
        If currentRow("GuestIsPassed") = True Then
            bdinfo.Add("<a href=admin_guestbook.aspx?action=fsh&id=" & currentRow("GuestId") & "><img border=0 src=pic/guestbook/nopass.gif></a>")
        Else
            bdinfo.Add("<a href=admin_guestbook.aspx?action=sh&id=" & currentRow("GuestId") & "><img border=0 src=pic/guestbook/pass.gif></a>")
        End If
        ' The content is HTML-encoded first, and only then turned from UBB markup into HTML.
        currentRow("GuestContent") = ubbcode.UBBCode(ubbcode.dvHTMLEncode(currentRow("GuestContent")))
        ' A private entry not written by the session's "name" still shows its content, only with a
        ' hidden-message marker in front.
        If currentRow("GuestIsPrivate") = True And currentRow("GuestName") <> Session("name") Then
            currentRow("GuestContent") = "[××隐藏留言××]<br> " & currentRow("GuestContent")
        End If

    End Sub

    Public i As Integer = 0

End Class
