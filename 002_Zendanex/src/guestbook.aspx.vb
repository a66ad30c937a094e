Imports System.Data.SqlClient
Imports System.drawing


''' <summary>
''' Lists, searches, adds, edits and deletes guestbook entries. Page_Load picks the work from the
''' action query value and leaves messages and navigation in the public string fields instead of
''' writing them out.
''' </summary>
Public Class GuestBook
    Inherits BasicPage

    Protected WithEvents dlAll As System.Web.UI.WebControls.DataList
    ''' <summary>
    ''' Holds the current page's rows: bindlist fills its first table, and dlAll_ItemCreated and
    ''' editly then read those same rows.
    ''' </summary>
    Dim sset As DataRead = New DataRead

    Public dh As String
    Public guestinfo As String
    Public reginfo As String
    ''' <summary>
    ''' One HTML cell per list item, added in item order by dlAll_ItemCreated: edit and delete links
    ''' for the viewer's own entries, a space otherwise.
    ''' </summary>
    Public bdinfo As New ArrayList(15)
    Public i As Integer = 0

    ' ----
    Public edittx As String ' 修改留言时头象的资料
    Public edittitle As String ' 留言标题
    Public editcontent As String ' 留言内容


    Private Sub Page_Init(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Init
        InitializeComponent()
    End Sub

#Region " Web Form 设计器生成的代码 "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
#End Region

    Private Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load


        ' The three save and delete branches exclude each other and also skip the listing below,
        ' so such a request shows only the result messages.
        If Request.QueryString("action") = "del" Then
            delly()
        End If

        If Request.QueryString("action") = "saveedit" Then
            saveeditly()
        End If

        If Request.QueryString("action") = "savewrite" Then
            savewrite()
        End If

        ' --- 显示所要的留言信息 ---
        If Request.QueryString("action") <> "write" And Request.QueryString("action") <> "savewrite" And Request.QueryString("action") <> "saveedit" And Request.QueryString("action") <> "del" Then
            bindlist()
        End If

        ' --- 如果是修改显示出留言信息 ---
        If Request.QueryString("action") = "edit" Then
            ' edit is not excluded from the listing above, so bindlist has already loaded the
            ' entry named by guestid before editly reads its first row.
            editly()
        End If
    End Sub


    Sub toolbar()
        Response.Write(bl.BarStr)
    End Sub

    Sub ggao()
        Response.Write(bl.oSet.Items("guestggao"))
    End Sub

    Function LogIning() As Boolean
        ' --- 判断是否登录了 ---
        If Session("logined") = True Then
            Return True
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' The name condition limits deletion to the session user's own entries. The id goes through
    ''' Val, so "12abc" becomes 12 and a non-numeric id becomes 0. On success, the cache in
    ''' bl.lytemp is emptied and refilled, so the count bindlist pages by drops too.
    ''' </summary>
    Sub delly()
        '删除留言
        If sset.RunNow("DELETE FROM guest WHERE GuestId=" & Val(Request.QueryString("id")) & " AND GuestName=" & bl.SqlStr(Session("name"))) = False Then
            guestinfo = "＃ 留言删除失败!<br>"
        Else
            guestinfo = "＃ 留言删除成功!<br>"
            bl.lytemp.Getsetset.Clear()
            bl.lytemp.Setset()
        End If
    End Sub

    Sub editly()
        ' --- 开始编辑留言 ---
        edittx = sset.Getsetset.Tables(0).Rows(0).Item("GuestImages")
        edittitle = sset.Getsetset.Tables(0).Rows(0).Item("GuestTitle")
        ' The list's ItemCreated has already turned the row's content into HTML; the form gets the stored text.
        editcontent = sset.Getsetset.Tables(0).Rows(0).Item("GuestContent", DataRowVersion.Original)
    End Sub

    ''' <summary>
    ''' Same owner restriction as delly. Text fields are quoted by bl.SqlStr, and the privacy flag
    ''' becomes a bare True/False literal through SqlBool.
    ''' </summary>
    Sub saveeditly()
        ' --- 保存编辑留言 ---
        If sset.RunNow("UPDATE guest SET GuestContent=" & bl.SqlStr(Request.Form("GuestContent")) & ", GuestTitle=" & bl.SqlStr(Request.Form("GuestTitle")) & ", GuestImages=" & bl.SqlStr(Request.Form("Image")) & ", GuestFace=" & bl.SqlStr(Request.Form("GuestFace")) & ", GuestIsPrivate=" & SqlBool(Request.Form("GuestIsPrivate").ToString) & " WHERE GuestId=" & Val(Request.QueryString("id")) & " AND GuestName=" & bl.SqlStr(Session("name"))) = False Then
            guestinfo = "＃ 留言修改失败: " & sset.ErrorMsg
        Else
            guestinfo = "＃ 修改留言成功!<br>"
        End If
    End Sub

    ''' <summary>
    ''' Turns a posted checkbox or yes/no value into an unquoted SQL Boolean literal: " On " trims
    ''' and lowers to "on" and gives "True", while "", "off" or "0" give "False", so only these two
    ''' strings reach the statement.
    ''' </summary>
    Private Function SqlBool(ByVal value As String) As String
        Select Case LCase(Trim(value))
            Case "true", "yes", "1", "-1", "on"
                Return "True"
            Case Else
                Return "False"
        End Select
    End Function

    Public Sub bindlist()
        Dim pagecount As Integer
        Dim nowpage As Integer
        ' --- 总页面 ---
        Dim lycount As Integer = bl.lytemp.Getsetset.Tables("guest").Rows.Count '总数
        ' The count comes from the cached table in bl.lytemp, not from sset, so it covers every
        ' cached entry whatever filter this request uses.
        Dim pageSize As Integer = 10 ' 每页显示多少
        ' A missing page value converts to 0, the first page; page numbers count from 0.
        nowpage = Request.QueryString("page")
        ' Ceiling division: 25 entries at 10 per page give 25 \ 10 + 1 = 3 pages, and 30 give
        ' exactly 3.
        If (lycount Mod pageSize) = 0 Then
            pagecount = lycount \ pageSize
        Else
            pagecount = lycount \ pageSize + 1
        End If

        '取得查询起点
        Dim startid As Integer
        Try
            ' Column 0 of row nowpage * pageSize in the cache is the top id for the page, so page
            ' 1 reads row 10. A page past the end, or an empty guestbook, throws here, and the
            ' method returns with dlAll unbound and dh unset.
            startid = bl.lytemp.Getsetset.Tables("guest").Rows(nowpage * pageSize)(0)
        Catch
            Exit Sub
        End Try

        '取得页数
        sset.Getsetset.Clear()
        ' Four cases: the default page of passed entries at or below startid; one passed entry by
        ' guestid; all of the session user's entries, passed or not; or a keyword match in title
        ' or content. Only the first two use TOP, so the last two return every match.
        If Request.QueryString("guestid") = Nothing And Request.QueryString("action") = Nothing And Request.Form("keyword") = "" Then
            sset.Sql = "SELECT TOP " & pageSize & " * FROM guest WHERE GuestId<=" & startid & " AND GuestIsPassed=True ORDER BY GuestId DESC"
        ElseIf Request.QueryString("guestid") <> Nothing Then
            sset.Sql = "SELECT TOP " & pageSize & " * FROM guest WHERE GuestId=" & Val(Request.QueryString("guestid")) & " AND GuestIsPassed=True ORDER BY GuestId DESC"
        ElseIf Request.QueryString("action") = "user" Then
            sset.Sql = "SELECT * FROM guest WHERE GuestName=" & bl.SqlStr(Session("name") & "") & " ORDER BY GuestId DESC"
        ElseIf Request.Form("keyword") <> "" Then
            sset.Sql = "SELECT * FROM guest WHERE (GuestTitle LIKE " & bl.SqlStr("%" & Request.Form("keyword") & "%") & " OR GuestContent LIKE " & bl.SqlStr("%" & Request.Form("keyword") & "%") & ") AND GuestIsPassed=True ORDER BY GuestId DESC"
        End If

        sset.TableName = "guest"
        sset.Setset()

        dlAll.DataSource = sset.Getsetset
        dlAll.DataBind()

        ' --- 显示导航 ---
        If Request.Form("keyword") = "" And Request.QueryString("action") <> "user" Then
            ' Navigation is built only for lists paged by startid; the user and keyword lists are
            ' not paged.
            dh = bl.daohang(lycount, nowpage, pagecount, pageSize, 1)
        Else
            dh = ""
        End If
    End Sub

    ''' <summary>
    ''' Two independent parts: an optional member registration when reg is 1 and a name is posted,
    ''' then the entry itself when both name and content are filled. reginfo is copied into
    ''' guestinfo only when an entry is added.
    ''' </summary>
    Public Sub savewrite()
        If Request.Form("reg") = 1 And Request.Form("GuestName") <> Nothing Then
            ' --- 判断会员是否已经注册 ---
            Dim userSet As New DataRead(True)
            userSet.ReaderSql = "SELECT id FROM member WHERE [name]=" & bl.SqlStr(Request.Form("GuestName")) & " OR email=" & bl.SqlStr(Request.Form("GuestEmail"))
            userSet.ReaderOpen()
            ' An existing row with the same name or email stops registration; the reader is closed
            ' on both paths before userSet is reused for the insert.
            If userSet.GetReader.Read Then
                reginfo = "＃ 会员注册失败,用户或email已存在,请另换之" & userSet.ErrorMsg & "<br>"
                userSet.ReaderClose()
            Else
                userSet.ReaderClose()
                userSet.SetInsertBegin()

                userSet.SetInsertStr("[name]", Request.Form("GuestName"), True)
                ' The password and the security answer are stored as the output of
                ' bl.EncryptPassword with "md5", not as posted.
                userSet.SetInsertStr("[password]", bl.EncryptPassword(Request.Form("psw"), "md5"), True)
                userSet.SetInsertStr("email", Request.Form("GuestEmail"), True)
                userSet.SetInsertStr("qq", Request.Form("GuestOicq"), True)
                userSet.SetInsertStr("icq", Request.Form("GuestIcq"), True)
                userSet.SetInsertStr("msn", Request.Form("GuestMsn"), True)
                userSet.SetInsertStr("question", Request.Form("question"), True)
                userSet.SetInsertStr("answer", bl.EncryptPassword(Request.Form("answer"), "md5"), True)
                If Request.Form("GuestSex") = 1 Then
                    userSet.SetInsertStr("male", "True", False)
                Else
                    userSet.SetInsertStr("male", "False", False)
                End If
                userSet.SetInsertStr("homepage", Request.Form("GuestHomepage"), True)
                userSet.SetInsertEnd()

                If userSet.RunNow("INSERT INTO member (" & userSet.GetInsertStr(True) & ") VALUES (" & userSet.GetInsertStr(False) & ")") = False Then
                    reginfo = "＃ 会员注册失败," & userSet.ErrorMsg & "<br>"
                Else
                    myConst("hy") += 1
                    reginfo = "＃ 会员注册成功!<br>"
                End If
            End If
        End If

        If Request.Form("GuestName") <> "" And Request.Form("GuestContent") <> "" Then

            ' Members' identity fields come from the session with GuestType 1. Visitors' fields
            ' come from the form with GuestType 0, GuestSex through Val (non-numeric gives 0), and
            ' GuestIsPrivate fixed at no. The third SetInsertStr argument is True for text values
            ' and False for literals.
            If Session("logined") = True Then
                bl.datalist.SetInsertBegin()
                bl.datalist.SetInsertStr("GuestType", "1", False)
                bl.datalist.SetInsertStr("GuestName", Session("name").ToString, True)
                ' ---- 取得会员的性别 ----
                If Session("male") = True Then
                    bl.datalist.SetInsertStr("GuestSex", "1", False)
                Else
                    bl.datalist.SetInsertStr("GuestSex", "0", False)
                End If
                bl.datalist.SetInsertStr("GuestOicq", Session("qq").ToString, True)
                bl.datalist.SetInsertStr("GuestMsn", Session("msn").ToString, True)
                bl.datalist.SetInsertStr("GuestIcq", Session("icq").ToString, True)
                bl.datalist.SetInsertStr("GuestEmail", Session("email").ToString, True)
                bl.datalist.SetInsertStr("GuestHomepage", Session("homepage").ToString, True)
                bl.datalist.SetInsertStr("GuestImages", Request.Form("Image").ToString, True)
                bl.datalist.SetInsertStr("GuestFace", Request.Form("GuestFace").ToString, True)
                bl.datalist.SetInsertStr("GuestIP", Request.UserHostAddress.ToString, True)
                bl.datalist.SetInsertStr("GuestTitle", Request.Form("GuestTitle").ToString, True)
                bl.datalist.SetInsertStr("GuestContent", Request.Form("GuestContent"), True)
                bl.datalist.SetInsertStr("GuestIsPrivate", SqlBool(Request.Form("GuestIsPrivate").ToString), False)
                ' With moderation off, the entry is marked passed; with it on, the column is left
                ' out and takes the table's default.
                If bl.oSet.Items("guestsh") = False Then
                    bl.datalist.SetInsertStr("GuestIsPassed", "yes", False)
                End If
                bl.datalist.SetInsertEnd()
            Else
                bl.datalist.SetInsertBegin()
                bl.datalist.SetInsertStr("GuestType", "0", False)
                bl.datalist.SetInsertStr("GuestName", Request.Form("GuestName").ToString, True)
                bl.datalist.SetInsertStr("GuestSex", CStr(Val(Request.Form("GuestSex").ToString)), False)
                bl.datalist.SetInsertStr("GuestOicq", Request.Form("GuestOicq").ToString, True)
                bl.datalist.SetInsertStr("GuestMsn", Request.Form("GuestMsn").ToString, True)
                bl.datalist.SetInsertStr("GuestIcq", Request.Form("GuestIcq").ToString, True)
                bl.datalist.SetInsertStr("GuestEmail", Request.Form("GuestEmail").ToString, True)
                bl.datalist.SetInsertStr("GuestHomepage", Request.Form("GuestHomepage").ToString, True)
                bl.datalist.SetInsertStr("GuestImages", Request.Form("Image").ToString, True)
                bl.datalist.SetInsertStr("GuestFace", Request.Form("GuestFace").ToString, True)
                bl.datalist.SetInsertStr("GuestIP", Request.UserHostAddress.ToString, True)
                bl.datalist.SetInsertStr("GuestTitle", Request.Form("GuestTitle").ToString, True)
                bl.datalist.SetInsertStr("GuestContent", Request.Form("GuestContent"), True)
                bl.datalist.SetInsertStr("GuestIsPrivate", "no", False)
                If bl.oSet.Items("guestsh") = False Then
                    bl.datalist.SetInsertStr("GuestIsPassed", "yes", False)
                End If
                bl.datalist.SetInsertEnd()
            End If

            If bl.datalist.RunNow("INSERT INTO guest (" & bl.datalist.GetInsertStr(True) & ") VALUES (" & bl.datalist.GetInsertStr(False) & ")") = True Then
                guestinfo = "＃ 添加留言成功!<br>"
                ' Under moderation bl.lytemp is left as it is; otherwise it is refilled, so the
                ' new entry counts toward paging at once.
                If bl.oSet.Items("guestsh") = True Then
                    guestinfo &= "＃ 审核模式,只有通过审核后方能查看留言!<br>"
                Else
                    bl.lytemp.Getsetset.Clear()
                    bl.lytemp.Setset()
                End If
            Else
                guestinfo = "留言失败: " & bl.datalist.ErrorMsg
            End If
            guestinfo &= reginfo
            guestinfo &= "<p align=center>[<a href=guestbook.aspx>查看留言</a>][<a href=guestbook.aspx?action=user>我的留言</a>]</p>"
        End If
    End Sub

    ''' <summary>
    ''' Runs for each list item as it is created, before its template binds, and rewrites the
    ''' matching DataRow of sset in place, so the template shows display text: the reply header, the
    ''' sex and type labels and the converted content.
    ''' </summary>
    Private Sub dlAll_ItemCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataListItemEventArgs) Handles dlAll.ItemCreated
        Dim row As DataRow
        row = sset.Getsetset.Tables(0).Rows(e.Item.ItemIndex)


        If row.Item("GuestReply").ToString <> "" Then
            row.Item("GuestReplyAdmin") = "管理员:[" & row.Item("GuestReplyAdmin").ToString & "] 于 " & row.Item("GuestReplyDatetime").ToString
        End If


        If row.Item("GuestSex").ToString = "1" Then
            row.Item("GuestSex") = "(酷哥)"
        ElseIf row.Item("GuestSex").ToString = "0" Then
            row.Item("GuestSex") = "(靓妹)"
        End If

        If row.Item("GuestType").ToString = "1" Then
            row.Item("GuestType") = "[会员]"
        Else
            row.Item("GuestType") = "[游客]"
        End If

        ' Owner check by name; the links lead to the delete and save-edit actions, which delly and
        ' saveeditly also restrict by name.
        If row.Item("GuestName") = Session("name") Then
            bdinfo.Add("<a href=guestbook.aspx?action=edit&guestid=" & row.Item("GuestId") & "><img border=0 src=pic/guestbook/edit.gif></a> <a href=guestbook.aspx?action=del&id=" & row.Item("GuestId") & "><img border=0 src=pic/guestbook/del.gif></a>")
        Else
            bdinfo.Add(" ")
        End If

        ' Content goes through ubbcode.dvHTMLEncode and then ubbcode.UBBCode; the private notice
        ' set below is plain HTML written after that step.
        row.Item("GuestContent") = ubbcode.UBBCode(ubbcode.dvHTMLEncode(row.Item("GuestContent")))
        ' Private entries are masked for anyone but the author: the content becomes a notice and
        ' the reply and title are blanked, while the author sees the content with a marker in
        ' front.
        If (row.Item("GuestIsPrivate") = True) And (row.Item("GuestName") <> Session("name")) Then
            row.Item("GuestContent") = "<br>*****************************************<br>* 隐藏留言,只有管理员和留言会员可以看到 *<br>*****************************************"
            row.Item("GuestReply") = ""
            row.Item("GuestTitle") = ""
        Else
            If row.Item("GuestIsPrivate") = True Then row.Item("GuestContent") = "[××隐藏留言××]<br>" & row.Item("GuestContent")
        End If

    End Sub

End Class
