''' <summary>
''' Shows one download record selected by the "id" query value. Page_Load calls GetSoft on every
''' request, which copies the record's first row into softinfo and raises its hit count. Every other
''' member reads softinfo, so they all rely on GetSoft having run first. downloadadd enables up to
''' five link buttons from the address columns. Each click handler redirects either into the site's
''' download folder or to the stored address, depending on the matching s-flag column. downkey lists
''' other records with the same skey, while StepPath and getclass write the category breadcrumb and
''' name.
''' </summary>
Public Class downshow1
    Inherits BasicPage
    ''' <summary>
    ''' Maps each column caption to the record's value; values may be DBNull for empty columns.
    ''' </summary>
    Public softinfo As Hashtable

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '在此处放置使用 InitializeComponent 方法初始化页的用户代码
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Runs on postbacks too, and because Page_Load precedes control events, the dz click
        ' handlers always find softinfo filled.
        GetSoft()
    End Sub

    Public Sub toolbar()
        Response.Write(bl.BarStr)
    End Sub
    Public Sub gc()
        Response.Write(bl.GetClist(CType(softinfo("classid"), Integer), "downlist.aspx", " "))
    End Sub

    '获取软件信息函数
    Public Sub GetSoft()
        Dim ri As New DataRead
        ' Val turns a missing or non-numeric id into a number, so "12abc" gives 12 and text gives
        ' 0.
        ri.Sql = "SELECT * FROM download WHERE sid=" & Val(Request.QueryString("id"))
        ri.TableName = "download"
        ri.Setset()
        ' Server.Transfer ends the current request, so no code below runs when the id matches no
        ' row.
        If ri.Getsetset.Tables(0).Rows.Count = 0 Then Server.Transfer("error.htm")
        softinfo = New Hashtable
        With ri.Getsetset.Tables(0)
            Dim dc As DataColumn
            For Each dc In .Columns
                softinfo.Add(dc.Caption, .Rows(0)(dc.Caption))
            Next
        End With

        ''''''''''''''''''''计算软件信息浏览量
        Try
            ' Writes back the hit count read above plus one, so a stored 41 becomes shit=42 for
            ' the same sid.
            Dim hits As String = "UPDATE download SET shit=" & softinfo("shit") + 1 & " WHERE sid=" & softinfo("sid")
            ri.GetObjconn.Open()
            Dim Ocmd As New OleDbCommand(hits, ri.GetObjconn)
            Ocmd.ExecuteNonQuery()
            ri.GetObjconn.Close()
        Catch ex As Exception
            ri.GetObjconn.Close()
            Response.Write("热门更新失败")
        End Try
        ri.Disponse()
    End Sub
    '热门软件函数//////////////////////////////
    Public Sub Bindnews(ByVal dl As DataList)
        ' The hot list uses the record's own category rather than a query value.
        dl.DataSource = bl.chot(CType(softinfo("classid"), Integer), 2)
        dl.DataBind()
    End Sub

    ''' <summary>
    ''' Follows the same two-level walk as the list page's breadcrumb, but every link targets
    ''' downlist.aspx with the cid instead of using a ccurl column.
    ''' </summary>
    Public Sub StepPath()
        Dim steprow As DataRow
        ' The record's classid must fit in a Short, or this conversion throws.
        Dim rid As Short = CType(softinfo("classid"), Short) '获取classID
        With bl.StepSet.Getsetset.Tables(0) '选中根节点
            For Each steprow In .Rows
                If steprow("classid") = rid Then
                    If steprow("parentID") = 0 Then
                        Response.Write("<a href=default.aspx>")
                        Response.Write(bl.oSet.Items("sitename"))
                        Response.Write("</a>  >>  <a href=downlist.aspx?cid=")
                        Response.Write(steprow("classid"))
                        Response.Write(">")
                        Response.Write(steprow("class"))
                        Response.Write("</a>")
                        Exit Sub
                    Else
                        rid = CType(steprow("parentID"), Short)
                        GoTo br1
                    End If
                End If
            Next
br1:
            '选中一级节点
            For Each steprow In .Rows
                If steprow("classid") = rid Then
                    Response.Write("<a href=default.aspx>")
                    Response.Write(bl.oSet.Items("sitename"))
                    Response.Write("</a> >> <a href=downlist.aspx?cid=")
                    Response.Write(steprow("classid"))
                    Response.Write(">")
                    Response.Write(steprow("class"))
                    Response.Write("</a>")
                    Exit For
                End If
            Next
            '选中二级点
            For Each steprow In .Rows
                ' Matches the record's own classid, because rid may have been replaced by the
                ' parent id.
                If steprow("classid") = softinfo("classid") Then
                    Response.Write(" >>  <a href=downlist.aspx?cid=")
                    Response.Write(steprow("classid"))
                    Response.Write(">")
                    Response.Write(steprow("class"))
                    Response.Write("</a>")
                    Exit Sub
                End If
            Next
        End With

    End Sub

    ''' <summary>
    ''' Writes the name of the first category row matching the record's classid, and writes nothing
    ''' if no row matches.
    ''' </summary>
    Public Sub getclass()
        Dim steprow As DataRow
        With bl.StepSet.Getsetset.Tables(0) '选中根节点
            For Each steprow In .Rows
                If steprow("classid") = softinfo("classid") Then
                    Response.Write(steprow("class"))
                    Exit For
                End If
            Next
        End With
    End Sub


    '-----------------------下载地址函数---------------------------
    Public Sub downloadadd()
        ' Each button is enabled, with its addinfo text as the label, only when its address
        ' differs from Nothing. Only a missing first address writes the no-address message.
        If softinfo("sadd1") <> Nothing Then
            dz1.Enabled = True
            dz1.Text = softinfo("addinfo1")
        Else : Response.Write("无下载地址")
        End If
        If softinfo("sadd2") <> Nothing Then
            dz2.Enabled = True
            dz2.Text = softinfo("addinfo2")
        End If
        If softinfo("sadd3") <> Nothing Then
            dz3.Enabled = True
            dz3.Text = softinfo("addinfo3")
        End If
        If softinfo("sadd4") <> Nothing Then
            dz4.Enabled = True
            dz4.Text = softinfo("addinfo4")
        End If
        If softinfo("sadd5") <> Nothing Then
            dz5.Enabled = True
            dz5.Text = softinfo("addinfo5")
        End If
    End Sub

    '---------------------------------------------------------------------
    '-----------------------点击下载软件-----------------------
    Private Sub dz1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dz1.Click
        ' When the flag is true, the stored address is treated as a file name under the folder
        ' named by myConst("softml") in the application root; for example, "soft" and "a.zip" give
        ' "~/soft/a.zip".
        If softinfo("s1") = True Then '判断是本站
            Response.Redirect("~/" & myConst("softml") & "/" & softinfo("sadd1"))
        Else : Response.Redirect(softinfo("sadd1")) '非本站下载直接连接地址
        End If
    End Sub
    Private Sub dz2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dz2.Click
        If softinfo("s2") = True Then '判断是本站
            Response.Redirect("~/" & myConst("softml") & "/" & softinfo("sadd2"))
        Else : Response.Redirect(softinfo("sadd2")) '非本站下载
        End If
    End Sub
    Private Sub dz3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dz3.Click
        If softinfo("s3") = True Then '---判断是本站
            Response.Redirect("~/" & myConst("softml") & "/" & softinfo("sadd3"))
        Else : Response.Redirect(softinfo("sadd3")) '非本站下载
        End If
    End Sub
    Private Sub dz4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dz4.Click
        If softinfo("s4") = True Then '判断是本站
            Response.Redirect("~/" & myConst("softml") & "/" & softinfo("sadd4"))
        Else : Response.Redirect(softinfo("sadd4")) '非本站下载
        End If
    End Sub
    Private Sub dz5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dz5.Click
        If softinfo("s5") = True Then '判断是本站
            Response.Redirect("~/" & myConst("softml") & "/" & softinfo("sadd5"))
        Else : Response.Redirect(softinfo("sadd5")) '非本站下载
        End If
    End Sub

    Public Sub downkey()
        ' Opens in reader mode, which is why this sub pairs ReaderOpen with ReaderClose and ends
        ' with Disponse(True).
        Dim related As New DataRead(True)
        ' Doubling single quotes keeps the key a single SQL literal, and concatenating with ""
        ' turns a null key into empty text. The sid condition drops the current record, and
        ' results come newest first.
        related.ReaderSql = "SELECT sname,sid FROM download WHERE skey = '" & Replace(softinfo("skey") & "", "'", "''") & "' AND sid<>" & softinfo("sid") & " ORDER BY sid DESC"
        related.ReaderOpen()
        ' Each related record becomes a link to downshow.aspx with its name written unchanged.
        While related.GetReader.Read
            Response.Write("<a href=downshow.aspx?id=")
            Response.Write(related.GetReader("sid"))
            Response.Write(">")
            Response.Write(related.GetReader("sname"))
            Response.Write("</a><br>")
        End While
        related.ReaderClose()
        related.Disponse(True)
    End Sub

End Class
