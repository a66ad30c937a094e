Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' Single shared module holding site-wide state and helpers. The appstart, addnewstart and sStart
''' subs fill the public fields with data and prebuilt HTML, and page code reads those fields.
''' Request-time helpers such as chot, FyPage and GetLang fill their caches lazily on first use.
''' </summary>
Module bl
    ''' <summary>
    ''' Settings read from ZendaNex.config in the application base directory. Almost every routine
    ''' below reads keys from its Items table, and getdataaddress, readstyle and appstart also write
    ''' back into that table.
    ''' </summary>
    Public oSet As New Settings(AppDomain.CurrentDomain.BaseDirectory & "ZendaNex.config")    '配制信息


    ''' <summary>
    ''' Built while the module initialises, from getdataaddress. Fields initialise in textual order,
    ''' so oSet above must already exist when this runs.
    ''' </summary>
    Public objConn As New OleDbConnection(getdataaddress)
  
    ''' <summary>
    ''' Replaced with a fresh DataRead on every readstyle call and disposed once the style rows have
    ''' been copied into stylecount.
    ''' </summary>
    Public mydata As DataRead    '信息样式

    ''' <summary>
    ''' Top-level navigation classes that are either news or download types. appstart fills this,
    ''' and addnewstart walks its rows, so appstart must run first.
    ''' </summary>
    Public datalist As DataRead 'left list obj
    ''' <summary>
    ''' HTML table of top classes with their sub-class links, built once in appstart.
    ''' </summary>
    Public strNavList As String ' top list str
    ''' <summary>
    ''' Complete HTML search form, including the column and category drop-downs, built in appstart.
    ''' </summary>
    Public searchbarstr As String '只适用于access
    ''' <summary>
    ''' Site-wide most-hit articles, loaded by sStart, with titles cut to 13 characters in place.
    ''' </summary>
    Public hitnews As New DataRead 'newest top
    ''' <summary>
    ''' Site-wide most-hit downloads, loaded by sStart.
    ''' </summary>
    Public hitdown As New DataRead 'download top

    ''' <summary>
    ''' Maps "num" &amp; classID to that class's articleNum value; cleared and refilled on each
    ''' appstart.
    ''' </summary>
    Public ClassNum As New Hashtable '所有大类
    ''' <summary>
    ''' Maps "cid" &amp; classID to the class's parentID. GetClist uses it to decide between listing
    ''' a class's children and listing its siblings.
    ''' </summary>
    Public Cparent As New Hashtable

    ''' <summary>
    ''' Lazily filled by chot under the key "hot" &amp; cid. The key carries only cid, so whichever
    ''' type is requested first for a cid is what later calls get back. The synchronized wrapper
    ''' makes single reads and writes atomic across concurrent requests.
    ''' </summary>
    Public ClassHot As Hashtable = Hashtable.Synchronized(New Hashtable(20))  '各栏最热信息(条数)
    ''' <summary>
    ''' Lazily filled by FyPage with the ID lists used for paging, under the key "page" &amp; cid.
    ''' </summary>
    Public FPage As Hashtable = Hashtable.Synchronized(New Hashtable(20))  '各栏总页数

    ''' <summary>
    ''' Lazily filled by ImgFyPage with image-article ID lists, under the key "page" &amp; cid.
    ''' </summary>
    Public ImgFPage As Hashtable = Hashtable.Synchronized(New Hashtable(10))
    ''' <summary>
    ''' Maps "cid" &amp; classID to the class display name; used to label headline entries in
    ''' addnewstart.
    ''' </summary>
    Public Cname As New Hashtable(20)

    ''' <summary>
    ''' Maps "id" &amp; styleid to a Hashtable of style column caption and value. The "id0" entry is
    ''' the configured default that getstyle falls back to.
    ''' </summary>
    Public stylecount As New Hashtable(10)  '不同类级别的样式

    ''' <summary>
    ''' Every Aclass row ordered by depth and then orderID, loaded in appstart. GetClist reads it,
    ''' so it is Nothing until appstart has run.
    ''' </summary>
    Public StepSet As DataRead '各级别菜单(互动)
    ''' <summary>
    ''' Popup-menu script followed by the top bar links, assembled at the end of the menu section of
    ''' appstart.
    ''' </summary>
    Public BarStr As String '各级别菜单(字符) 
    '-----------------------------------------------
    Public ItemListnum(20) As String   'Array'首页各排列条数

    ''' <summary>
    ''' Caches each language file's Items table by file name; see GetLang.
    ''' </summary>
    Public LangMain As Hashtable = Hashtable.Synchronized(New Hashtable(2)) '语言的存放点

    ''' <summary>
    ''' Matches a single quote character. DelFH, SqlStr and HtmDelFH use it to double every quote.
    ''' </summary>
    Public Regplace As New Regex("'") '要过滤的字符/先定义，线程安全


    ''' <summary>
    ''' Raw class list that appstart loads to fill ClassNum, Cparent and Cname.
    ''' </summary>
    Public mlxws As New DataRead
    ''' <summary>
    ''' Top-level news classes open for adding, loaded at the end of addnewstart.
    ''' </summary>
    Public imgset As New DataRead


    'chache
    Public pagespan As DateTime '缓存时间差
    ''' <summary>
    ''' GetImgNews looks up cached image-news sets here under the key "id" &amp; id.
    ''' </summary>
    Public imgnews As New Hashtable(15) '缓存图片新闻
    Public yzm As String '缓存 验证码
    ''' <summary>
    ''' IDs of approved guestbook entries, newest first, loaded at the end of appstart.
    ''' </summary>
    Public lytemp As New DataRead '缓存 缓存表
    ''' <summary>
    ''' Notice HTML: the content of recent class-2 articles joined with &lt;br&gt;, built in
    ''' addnewstart.
    ''' </summary>
    Public gonggao As String '缓存公告

    '模板
    Public tuijian As String 'tuijian
    ''' <summary>
    ''' Up to two headline image articles as an HTML table, built in addnewstart.
    ''' </summary>
    Public topimgnews As String
    ''' <summary>
    ''' Remaining headline articles as a bulleted HTML list, built in addnewstart.
    ''' </summary>
    Public topnews As String


    ''' <summary>
    ''' Builds the Jet OLE DB connection string from the datapath setting, resolved against the base
    ''' directory. If the setting is missing or empty, "db/global.asa" is written back into
    ''' oSet.Items first. Example: base directory C:\site\ gives Data Source=C:\site\db/global.asa.
    ''' </summary>
    Public Function getdataaddress() As String
        If oSet.Items("datapath") = Nothing Then
            oSet.Items("datapath") = "db/global.asa"
        End If
        Dim datapath As String = AppDomain.CurrentDomain.BaseDirectory & oSet.Items("datapath")
        Return "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & datapath & ";Persist Security Info=False"
    End Function
    '------------------------------function----------------------------------------------
    Public Function DelFH(ByVal str As String) As String
        ' Doubles each single quote so the value can sit inside an already quoted SQL literal.
        ' Example: O'Neil becomes O''Neil.
        Return Regplace.Replace(str, "''")
    End Function
    Public Function SqlStr(ByVal str As String) As String
        ' Same doubling, plus the surrounding quotes. Example: O'Neil becomes 'O''Neil', ready to
        ' drop straight after an = in a WHERE clause.
        Return "'" & Regplace.Replace(str, "''") & "'"
    End Function
    Public Function HtmDelFH(ByVal str As String) As String
        ' Does exactly what DelFH does; the name makes no difference to the output.
        Return Regplace.Replace(str, "''")
    End Function

    Public Function GetFileName(ByVal str As String) As String
        ' InStrRev returns 0 when there is no slash, so Mid then starts at position 1 and keeps
        ' the whole string.
        Dim idx As Integer = InStrRev(str, "/")
        ' Text after the last slash, trimmed and lower-cased. Example: "/news/List.aspx " gives
        ' "list.aspx".
        Return LCase(Trim(Mid(str, idx + 1)))
    End Function
    ''' <summary>
    ''' Hashes with FormsAuthentication only for the exact lowercase names "sha1" and "md5". Any
    ''' other format name returns an empty string rather than the password.
    ''' </summary>
    Public Function EncryptPassword(ByVal password As String, ByVal passwordformate As String)
        If passwordformate = "sha1" Then
            Return System.Web.Security.FormsAuthentication.HashPasswordForStoringInConfigFile(password, "sha1")
        ElseIf passwordformate = "md5" Then
            Return System.Web.Security.FormsAuthentication.HashPasswordForStoringInConfigFile(password, "md5")

        End If
        Return ""
    End Function
    ''' <summary>
    ''' Looks for a member row whose name and password both equal the given strings exactly. Returns
    ''' the loaded DataSet on a match, otherwise Nothing.
    ''' </summary>
    Public Function yzUser(ByVal username As String, ByVal userpwd As String) As DataSet

        Dim mydataset As New DataRead
        ' Both values go through SqlStr, so quotes inside them are doubled before being embedded.
        mydataset.Sql = "SELECT * FROM member WHERE name = " & SqlStr(username) & " AND password = " & SqlStr(userpwd)
        mydataset.TableName = "member"
        mydataset.Setset()

        ' Zero rows means no match, so callers must test the result for Nothing rather than for an
        ' empty table.
        If mydataset.Getsetset.Tables(0).Rows.Count = 0 Then '找到了
            Return Nothing
        End If

        Return mydataset.Getsetset()

    End Function
    ''' <summary>
    ''' Admin counterpart of yzUser, run against the admin table and its username column. It has the
    ''' same Nothing-on-no-match contract.
    ''' </summary>
    Public Function yzadmin(ByVal username As String, ByVal userpwd As String) As DataSet
        Dim mydataset As New DataRead
        ' The inline Replace calls double quotes the same way SqlStr does.
        mydataset.Sql = "SELECT * FROM admin WHERE username = '" & Replace(username, "'", "''") & "' AND password = '" & Replace(userpwd, "'", "''") & "'"
        mydataset.TableName = "admin"
        mydataset.Setset()

        If mydataset.Getsetset.Tables(0).Rows.Count = 0 Then '找到了
            Return Nothing
        End If
        Return mydataset.Getsetset()
    End Function
    ''' <summary>
    ''' Returns up to five image-flagged articles whose sireclass equals id. A set already held in
    ''' imgnews under "id" &amp; id is returned first.
    ''' </summary>
    Public Function GetImgNews(ByVal id As String) As DataSet
        If imgnews("id" & id) <> Nothing Then

            Return imgnews("id" & id)
        End If

        Dim Dataset As New DataRead
        ' Val reads leading digits and yields 0 for non-numeric text. Example: "12abc" becomes 12,
        ' and "abc" queries sireclass=0.
        Dataset.Sql = "SELECT TOP 5 articleid,title,classid,hits,summary,titleimg FROM article WHERE imgNews=True AND sireclass=" & Val(id)
        Dataset.TableName = "article"
        Dataset.Setset()
        Dataset.Disponse(False)
        Return Dataset.Getsetset()
   
    End Function

    ''' <summary>
    ''' Cuts text longer than num characters and adds "...". Example: "Hello World" with num 5 gives
    ''' "Hello...", while text of exactly num characters is returned unchanged.
    ''' </summary>
    Public Function SetShowNum(ByVal content As String, ByVal num As Integer) As String
        If content.Length > num Then
            Return content.Substring(0, num) + "..."
        End If
        Return content
    End Function

    ''' <summary>
    ''' Falls back to the "id0" default style when the requested id has no entry. Before readstyle
    ''' has run, both lookups yield Nothing.
    ''' </summary>
    Public Function getstyle(ByVal styleid As Integer) As Hashtable
        If stylecount("id" & styleid) Is Nothing Then
            Return stylecount("id0")
        Else

            Return stylecount("id" & styleid)
        End If
    End Function
    '样式排列只检查第一第二级分类
    Public Sub readstyle()
        ' Reloads every style row, newest id first, and copies each row into stylecount as a
        ' caption-to-value Hashtable. The row whose id matches the styleid setting is stored
        ' twice: once as "id0" and once under its own id.
        mydata = New DataRead
        mydata.Sql = "SELECT * FROM style ORDER BY id DESC"
        mydata.TableName = "style"
        mydata.Setset()
        Dim col As DataColumn = Nothing

      
        For Each row As DataRow In mydata.Getsetset.Tables("style").Rows
            ' Late-bound comparison against the configured styleid. If no row matches, "id0" is
            ' left as a previous call set it, or absent on the first run.
            If row("id") = oSet.Items("styleid") Then
                '默认模式 第一级
                col = Nothing
                ' A new Hashtable per style row keeps Add from failing on duplicate keys when
                ' readstyle runs again.
                stylecount("id0") = New Hashtable
                For Each col In mydata.Getsetset.Tables("style").Columns
                    stylecount("id0").Add(col.Caption, row(col.Caption))
                Next
                col = Nothing
                '默认模式 第二级
                stylecount("id" & row("id")) = New Hashtable
                For Each col In mydata.Getsetset.Tables("style").Columns
                    stylecount("id" & row("id")).Add(col.Caption, row(col.Caption))
                Next
               
            Else


                col = Nothing
                stylecount("id" & row("id")) = New Hashtable
                For Each col In mydata.Getsetset.Tables("style").Columns
                    stylecount("id" & row("id")).Add(col.Caption, row(col.Caption))
                Next
            End If
        Next
        ' Disposed only after every row has been copied, because later lookups go through
        ' stylecount and not through mydata.
        mydata.Disponse()
    End Sub
    '获取类
    Public Function GetClist(ByVal cid As Integer, ByVal list As String, ByVal break As String) As String
        ' Lists classes as an HTML table of links. For a top-level cid (parent 0) it lists that
        ' class's children; otherwise it lists every class sharing the cid's parent, the cid
        ' itself included. Example: if class 9 has parent 4, cid 9 lists all rows whose parentID
        ' is 4.
        Dim str As New StringBuilder("<table>")
        ' A cid missing from Cparent yields Nothing, which compares equal to 0, so unknown ids are
        ' treated as top-level.
        If Cparent("cid" & cid) = 0 Then
            ' Depends on StepSet having been loaded by appstart.
            For Each row As DataRow In StepSet.Getsetset.Tables("Aclass").Rows
                If row("parentID") = cid Then
                    str.Append("<tr><td>")
                    str.Append("<img align=absmiddle src=")
                    str.Append(getstyle(0).Item("PicBullet"))
                    str.Append("> <a href=")

                    str.Append(row("ccurl"))

                    str.Append("?cid=")
                    str.Append(row("classid"))
                    ' break is written straight after the class id, inside the unquoted href, so
                    ' it can carry extra query text. Example: "&p=1" yields list.aspx?cid=9&p=1.
                    str.Append(break)
                    str.Append(">")
                    str.Append(row("class"))
                    str.Append("</a></td></tr>")
                End If
            Next
            
        Else
            Dim parent As Integer = CInt(Cparent("cid" & cid))
            For Each row As DataRow In StepSet.Getsetset.Tables("Aclass").Rows
                If row("parentID") = parent Then
                    str.Append("<tr><td>")
                    str.Append("<img align=absmiddle src=")
                    str.Append(getstyle(0).Item("PicBullet"))
                    str.Append("> <a href=")

                    str.Append(row("ccurl"))

                    str.Append("?cid=")
                    str.Append(row("classid"))
                    str.Append(break)
                    str.Append(">")
                    str.Append(row("class"))
                    str.Append("</a></td></tr>")
                End If
            Next
            
        End If
  
        str.Append("</table>")
        Return str.ToString
    End Function

    ''' <summary>
    ''' Returns a class's most-hit items, cached in ClassHot. Type 1 reads articles ordered by hits,
    ''' and type 2 reads downloads ordered by shit. With no count configured, 5 rows are taken.
    ''' </summary>
    Public Function chot(ByVal cid As Integer, ByVal type As Int16) As DataSet
        If ClassHot("hot" & cid) Is Nothing Then
            Dim myhot As New DataRead
            Dim num As Int16
            Select Case type
                Case 1
                    If oSet.Items("newstopnum") = Nothing Then
                        num = 5
                    Else
                        ' CShort throws if the setting is not numeric or exceeds the Int16 range.
                        num = CShort(oSet.Items("newstopnum"))
                    End If
                    myhot.Getsetset.Clear()
                    myhot.Sql = "SELECT TOP " & num & " title,classid,sireclass,articleid,hits FROM article WHERE classid=" & cid & " ORDER BY hits DESC,articleid DESC"
                    myhot.TableName = "article"
                    myhot.Setset()
                    ' Once stored, this set is returned for the same cid until ClassHot is
                    ' cleared, whatever type is passed later.
                    ClassHot("hot" & cid) = myhot.Getsetset()
                Case 2
                    If oSet.Items("downtopnum") = Nothing Then
                        num = 5
                    Else
                        num = CShort(oSet.Items("downtopnum"))
                    End If
                    myhot.Getsetset.Clear()
                    myhot.Sql = "SELECT TOP " & num & " sid,classid,ssireclass,sname FROM download WHERE classid=" & cid & " ORDER BY shit DESC,sid DESC"
                    myhot.TableName = "download"
                    myhot.Setset()
                    ClassHot("hot" & cid) = myhot.Getsetset()
            End Select

            ' A type other than 1 or 2 stores nothing, so the lookup returns Nothing.
            Return ClassHot("hot" & cid)
        Else
            Return ClassHot("hot" & cid)
        End If

    End Function

    ''' <summary>
    ''' Returns the ID list of a class's articles (type 1) or downloads (type 2), newest first,
    ''' cached per cid. Callers take its row count as the total when paging.
    ''' </summary>
    Public Function FyPage(ByVal cid As Integer, ByVal type As Int16) As DataSet

        If FPage("page" & cid) Is Nothing Then

            Dim mypage As New DataRead
            Select Case type
                Case 1
                    mypage.Getsetset.Clear()
                    mypage.Sql = "SELECT articleid FROM article WHERE classid=" & cid & " ORDER BY articleid DESC"
                    mypage.TableName = "article"
                    mypage.Setset()
                    FPage("page" & cid) = mypage.Getsetset()
                Case 2
                    mypage.Getsetset.Clear()
                    mypage.Sql = "SELECT sid FROM download WHERE classid=" & cid & " ORDER BY sid DESC"
                    mypage.TableName = "download"
                    mypage.Setset()
                    FPage("page" & cid) = mypage.Getsetset()

            End Select

            Return FPage("page" & cid)
        Else
            Return FPage("page" & cid)
        End If


    End Function

    ''' <summary>
    ''' Image-article counterpart of FyPage, keyed by sireclass. Only type 1 queries; type 2 just
    ''' returns the lookup, which is Nothing on this branch.
    ''' </summary>
    Public Function ImgFyPage(ByVal cid As Integer, ByVal type As Int16) As DataSet

        If ImgFPage("page" & cid) Is Nothing Then
            Dim mypage As New DataRead
            Select Case type
                Case 1
                    mypage.Getsetset.Clear()
                    mypage.Sql = "SELECT articleid FROM article WHERE sireclass=" & cid & " AND imgNews=True ORDER BY articleid DESC"
                    mypage.TableName = "article"
                    mypage.Setset()
                    ImgFPage("page" & cid) = mypage.Getsetset()
                Case 2
                    Return ImgFPage("page" & cid)
            End Select

            Return ImgFPage("page" & cid)
        Else
            Return ImgFPage("page" & cid)
        End If

    End Function


    ''' <summary>
    ''' Uncached search returning matching article or download IDs, newest first. where names the
    ''' column to search, and keyword is matched anywhere inside it.
    ''' </summary>
    Public Function FyPageC(ByVal type As Int16, ByVal where As String, ByVal keyword As String) As DataSet


        Dim mypage As New DataRead
        Select Case type
            Case 1
                mypage.Getsetset.Clear()
                ' Appending "" turns a Nothing where into an empty string. The \W removal leaves
                ' only letters, digits and underscores, so "title;--" becomes "title". The keyword
                ' has its quotes doubled for the LIKE literal.
                mypage.Sql = "SELECT articleid FROM article WHERE " & Regex.Replace(where & "", "\W", "") & " LIKE '%" & Replace(keyword, "'", "''") & "%' ORDER BY articleid DESC"
                mypage.TableName = "article"
                mypage.Setset()

            Case 2
                mypage.Getsetset.Clear()
                mypage.Sql = "SELECT sid FROM download WHERE " & Regex.Replace(where & "", "\W", "") & " LIKE '%" & Replace(keyword, "'", "''") & "%' ORDER BY sid DESC"
                mypage.TableName = "download"
                mypage.Setset()


        End Select
        Return mypage.Getsetset


    End Function

    ''' <summary>
    ''' Builds the pager bar for search results. nowpage is zero-based and shown plus one. where and
    ''' keyword are URL-encoded into every link so the same search is repeated. Example: nowpage 0
    ''' with allpage 3 shows "1/3", plain-text first and previous, next linking page=1 and last
    ''' linking page=2.
    ''' </summary>
    Public Function daohangC(ByVal alls As Integer, ByVal nowpage As Integer, ByVal allpage As Integer, ByVal pagesize As Integer, ByVal where As String, ByVal keyword As String) As String
        Dim daohang As New StringBuilder("<table width=100% border=0 align=center cellpadding=5 cellspacing=0><tr class=tdbg-dark><td width=20%><div align=left>分页: ")

        Dim dao1 As New StringBuilder
        where = System.Web.HttpUtility.UrlEncode(where)
        keyword = System.Web.HttpUtility.UrlEncode(keyword)
        daohang.Append(nowpage + 1)
        daohang.Append("/")
        daohang.Append(allpage)
        daohang.Append("</div></td><td width=30%><div align=center>共有")
        daohang.Append(alls)
        daohang.Append("个记录</div></td><td width=50%><div align=right>")

        ' On the first page the first and previous labels are plain text, not links.
        If nowpage = 0 Then
            daohang.Append("首页 ")
            daohang.Append("上一页")
        Else
            daohang.Append("<a href=?where=")
            daohang.Append(where)
            daohang.Append("&keyword=")
            daohang.Append(keyword)
            daohang.Append("&page=0>首页</a> ")
            daohang.Append("<a href=?where=")
            daohang.Append(where)
            daohang.Append("&keyword=")
            daohang.Append(keyword)
            daohang.Append("&page=")
            daohang.Append(nowpage - 1)
            daohang.Append(">上一页</a>")
        End If
        ' With no results (allpage 0, nowpage 0), 0 >= -1 holds, so next and last also stay plain
        ' text.
        If nowpage >= allpage - 1 Then
            dao1.Append(" 下一页")
            dao1.Append(" 末页")
        Else
            dao1.Append(" <a href=?where=")
            dao1.Append(where)
            dao1.Append("&keyword=")
            dao1.Append(keyword)
            dao1.Append("&page=")
            dao1.Append(nowpage + 1)
            dao1.Append(">下一页</a>")
            dao1.Append(" <a href=?where=")
            dao1.Append(where)
            dao1.Append("&keyword=")
            dao1.Append(keyword)
            dao1.Append("&page=")
            dao1.Append(allpage - 1)
            dao1.Append(">末页</a>")
        End If
        daohang.Append(dao1.ToString)
        daohang.Append("</div></td></tr><tr><td colspan=3 class=hr></td></tr></table>")

        Return daohang.ToString
    End Function

    ''' <summary>
    ''' Same pager as daohangC, except each link carries only the class id. Example: cid 7 on page
    ''' index 2 links its previous entry to ?cid=7&amp;page=1.
    ''' </summary>
    Public Function daohang(ByVal alls As Integer, ByVal nowpage As Integer, ByVal allpage As Integer, ByVal pagesize As Integer, ByVal cid As Integer) As String
        Dim daohangstr As New StringBuilder("<table width=100% border=0 align=center cellpadding=5 cellspacing=0><tr class=tdbg-dark><td width=20%><div align=left>分页: ")

        Dim dao1 As New StringBuilder
        daohangstr.Append(nowpage + 1)
        daohangstr.Append("/")
        daohangstr.Append(allpage)
        daohangstr.Append("</div></td><td width=30%><div align=center>共有")
        daohangstr.Append(alls)
        daohangstr.Append("个记录</div></td><td width=50%><div align=right>")

        If nowpage = 0 Then
            daohangstr.Append("首页 ")
            daohangstr.Append("上一页")
        Else
            daohangstr.Append("<a href=?cid=")
            daohangstr.Append(cid)
            daohangstr.Append("&page=0>首页</a> ")
            daohangstr.Append("<a href=?cid=")
            daohangstr.Append(cid)
            daohangstr.Append("&page=")
            daohangstr.Append(nowpage - 1)
            daohangstr.Append(">上一页</a>")
        End If
        ' Also true on the last page and when allpage is 0, which prevents links past the end.
        If nowpage >= allpage - 1 Then
            dao1.Append(" 下一页")
            dao1.Append(" 末页")
        Else
            dao1.Append(" <a href=?cid=")
            dao1.Append(cid)
            dao1.Append("&page=")
            dao1.Append(nowpage + 1)
            dao1.Append(">下一页</a>")
            dao1.Append(" <a href=?cid=")
            dao1.Append(cid)
            dao1.Append("&page=")
            dao1.Append(allpage - 1)
            dao1.Append(">末页</a>")
        End If
        daohangstr.Append(dao1.ToString)
        daohangstr.Append("</div></td></tr><tr><td colspan=3 class=hr></td></tr></table>")

        Return daohangstr.ToString
    End Function


    ''' <summary>
    ''' Loads a language file relative to the base directory on first request and caches its Items
    ''' table. Two requests arriving at once may both load the file, and the last write wins.
    ''' </summary>
    Public Function GetLang(ByVal FileName As String) As Hashtable
        If LangMain(FileName) Is Nothing Then
            LangMain(FileName) = (New Settings(AppDomain.CurrentDomain.BaseDirectory & FileName, True)).Items
        End If
        Return LangMain(FileName)
    End Function
    ''' <summary>
    ''' Startup sequence, run in order: class maps, styles, navigation table and search form, popup
    ''' menu bar, then the guestbook ID list. Later steps call getstyle(0), so readstyle must come
    ''' before them. addnewstart and GetClist need the fields filled here.
    ''' </summary>
    Public Sub appstart() '读取启动配制
        'language
        Dim baseset As New Settings(AppDomain.CurrentDomain.BaseDirectory & oSet.Items("language"), "base") '读取语言
        'following can read this. and can not be change..
        'classList
        mlxws.Sql = "SELECT classID,articleNum,parentID,class,typeid FROM Aclass"
        ' Hashtable.Add throws on a duplicate key, so the three maps are cleared first to let
        ' appstart run more than once.
        mlxws.TableName = "Aclass"
        mlxws.Setset()
        ClassNum.Clear()
        Cname.Clear()
        Cparent.Clear()
        '
        Dim row As DataRow = Nothing
        For Each row In mlxws.Getsetset.Tables(0).Rows
            ClassNum.Add("num" & row("classID"), row("articleNum"))
            Cparent.Add("cid" & row("classID"), row("parentID"))
            '文章集大类的缓存
            Cname.Add("cid" & row("classID"), row("class"))

        Next

        '查询是否 有模板版本
        readstyle() '读取风格  
        '头条/推荐
        datalist = New DataRead
        ' Jet stores True as -1, so cInNav = -1 selects classes flagged for navigation. Only news
        ' (1) and download (2) types are taken, in orderID order.
        datalist.Sql = "SELECT * FROM Aclass WHERE cInNav = -1 AND parentID=0 AND (typeid=1 OR typeid=2) ORDER BY orderID"
        datalist.TableName = "Aclass"
        datalist.Setset()
        '顶部菜单
        Dim subs As New DataRead
        '------------------------------------------
        Dim col As DataColumn = Nothing
        Dim tablec As DataTable

        ' Opens the search form with a column drop-down whose option labels come from the language
        ' file loaded into baseset.
        Dim strs As String = "<TABLE height=30 align=center><TBODY><TR><FORM name=myform action=search.aspx method=get><TD align=middle>" & baseset.Items("news_search") & "<SELECT size=1 name=Where>" & _
            "<OPTION value=title selected>" & baseset.Items("search_title") & "</OPTION>" & _
            "<OPTION value=content>" & baseset.Items("news_search_content") & "</OPTION>" & _
            "<OPTION value=writer>" & baseset.Items("news_search_author") & "</OPTION></SELECT>"
        Dim navstr As New StringBuilder("<table width=98% cellpadding=2 align=center cellpadding=0 cellspacing=0 border=0>")


        ' Category drop-down. Value 0 is the "all classes" choice, and classes are appended as the
        ' loop runs.
        Dim selects As New StringBuilder(strs & "<SELECT size=1 name=cid>" & _
            "<OPTION value=0 selected>" & CStr(baseset.Items("news_search_class")) & "</OPTION>")

        ' Handles up to 21 top classes. Reading a row past the end throws, and the Catch turns
        ' that into the loop's exit.
        For i As Int16 = 0 To 20
            With datalist.Getsetset.Tables(0)
                Try
                    row = .Rows(i)
                    '顶部

                    navstr.Append("<tr class=tdbg-dark><td colspan=6><IMG src=")
                    navstr.Append(getstyle(0).Item("PicNavBullet"))
                    navstr.Append(" align=absMiddle> <B><a href=list.aspx?cid=")
                    navstr.Append(row("classid"))
                    navstr.Append(">")
                    navstr.Append(row("class"))
                    navstr.Append("</a></B></td></tr>")

                    '搜索
                    selects.Append("<OPTION value=")
                    selects.Append(row("classid"))
                    selects.Append(">├")
                    selects.Append(row("class"))
                    selects.Append("</OPTION>")

                Catch
                    Exit For
                End Try
            End With
            subs.Getsetset.Clear()
            ' Loads the navigation sub-classes of the current top class. row still holds the row
            ' read in the Try above.
            subs.Sql = "SELECT class,classID,parentID,ccurl FROM Aclass WHERE cInNav = -1 AND parentID = " & row("classid")
            subs.TableName = "Aclass"
            subs.Setset()
            Try
                If Not subs.Getsetset() Is Nothing Then
                Else
                    ' When the sub-class query yields nothing or throws, the jump skips this
                    ' class's sub-link row.
                    GoTo endhere
                End If
                tablec = subs.Getsetset.Tables(0)
            Catch
                GoTo endhere
            End Try
            navstr.Append("<tr><td>")

            For Each subrow As DataRow In tablec.Rows
              
                navstr.Append(" <a href=")
                navstr.Append(subrow("ccurl"))
                navstr.Append("?cid=")
                navstr.Append(subrow("classid"))
                navstr.Append(">")
                navstr.Append(subrow("class"))
                navstr.Append("</a> | ")

                ' Each sub-class is also added to the category drop-down, marked with "│├" beneath
                ' its parent's "├" entry.
                selects.Append("<OPTION value=" & subrow("classid") & ">│├" & subrow("class") & "</OPTION>")


            Next
            navstr.Append("</td></tr>")
' Placed at the end of the loop body, so the GoTo jumps above continue with the next top class.
endhere:
        Next
        navstr.Append("</table>")
        selects.Append("</SELECT><INPUT class=inputbg maxLength=50 size=10 name=Keyword> <SCRIPT>function proLoadimg(){var i=new Image;i.src='pic/search_over.gif';}proLoadimg();</SCRIPT> <INPUT onmouseover=""this.src='pic/search_over.gif'"" onmouseout=""this.src='pic/search.gif'"" type=image alt=搜索 src = pic/search.gif align=absMiddle></TD></FORM></TR></TBODY></TABLE>")

        searchbarstr = selects.ToString
        strNavList = navstr.ToString

        '菜单模式
        Dim subset As New DataRead
        StepSet = New DataRead
        StepSet.Sql = "SELECT * FROM Aclass ORDER BY depth,orderID"
        StepSet.TableName = "Aclass"
        StepSet.Setset()

        ' navstr is reused for the menu script. Clearing it is harmless because the navigation
        ' table was already copied into strNavList.
        navstr.Remove(0, navstr.Length)
        navstr.Append("<script Language=Javascript1.2 src='inc/popmenu.js'></script>")
        navstr.Append(Chr(10))
        navstr.Append("<DIV class=menuskin id=popmenu onmouseover=")
        navstr.Append(Chr(34))
        navstr.Append("clearhidemenu();highlightmenu(event,'on')")
        navstr.Append(Chr(34))
        navstr.Append(" onmouseout=")
        navstr.Append(Chr(34))
        navstr.Append("highlightmenu(event,'off');dynamichide(event)")
        navstr.Append(Chr(34))
        navstr.Append(" style=")
        navstr.Append(Chr(34))
        navstr.Append("Z-index:100")
        navstr.Append(Chr(34))
        navstr.Append("></DIV>")
        navstr.Append(Chr(10))

        navstr.Append("<script language=javascript1.2>")
        navstr.Append(Chr(10))

        ' linknum indexes the script's linkset arrays, and menuindex is the number passed to
        ' showmenu. Both advance once per top bar entry with children, which keeps each entry
        ' paired with its own linkset.
        Dim linknum As Int16 = 0
        Dim alltable As DataTable = StepSet.Getsetset.Tables(0)
        Dim Rows As DataRow
        Dim rowclass As DataRow

        ' Declared as Object, so the += below is late-bound addition.
        Dim menuindex As Object = 0
        Dim haschild As Boolean = False

        Dim child As New Text.StringBuilder

        For Each Rows In alltable.Rows
            ' Only top-level classes flagged for the bar (cInBar = -1) produce bar links and
            ' menus.
            If Rows("parentID") = 0 And Rows("cInBar") = -1 Then
                ' cTempid 0 links to the class's own cUrl. Any other value links to ccurl?cid=
                ' followed by the class id.
                If Rows("cTempid") = 0 Then
                    rowclass = Nothing
                    ' Scans every loaded class for one whose parent is this row. haschild is reset
                    ' after each entry so the next one starts false.
                    For Each rowclass In alltable.Rows
                        If rowclass("parentID") = Rows("classID") Then
                            haschild = True
                            Exit For
                        End If
                    Next
                    If haschild = True Then
                        child.Append("<a href=")
                        child.Append(Rows("cUrl"))
                        child.Append(" class='navlink'  onmouseover=showmenu(event,")
                        child.Append(menuindex)
                        child.Append(",1,false) onmouseout=delayhidemenu() >")
                        child.Append(Rows("class"))
                        child.Append("</a> <img src=style/news/navbar_Separator.gif align=absmiddle> ")
                        menuindex += 1
                    Else
                        child.Append("<a href=")
                        child.Append(Rows("cUrl"))
                        child.Append(" class='navlink' >")
                        child.Append(Rows("class"))
                        child.Append("</a> <img src=style/news/navbar_Separator.gif align=absmiddle> ")
                    End If
                    haschild = False
                Else
                    rowclass = Nothing
                    For Each rowclass In alltable.Rows
                        If rowclass("parentID") = Rows("classID") Then
                            haschild = True
                            Exit For
                        End If
                    Next
                    If haschild = True Then
                        child.Append("<a href=")
                        child.Append(Rows("ccurl"))
                        child.Append("?cid=")
                        child.Append(Rows("classid"))
                        child.Append(" class='navlink'  onmouseover=showmenu(event,")
                        child.Append(menuindex)
                        child.Append(",1,false) onmouseout=delayhidemenu() >")
                        child.Append(Rows("class"))
                        child.Append("</a> <img src=style/news/navbar_Separator.gif align=absmiddle> ")
                        menuindex += 1
                    Else
                        child.Append("<a href=")
                        child.Append(Rows("ccurl"))
                        child.Append("?cid=")
                        child.Append(Rows("classid"))
                        child.Append(" class='navlink'>")
                        child.Append(Rows("class"))
                        child.Append("</a> <img src=style/news/navbar_Separator.gif align=absmiddle> ")
                    End If
                    haschild = False

                End If
           
              
                Dim menurow As DataRow = Nothing
                subset.Getsetset.Clear()
                ' Reloads this class's children into subset, to be written out as popup menu
                ' items.
                subset.Sql = "SELECT * FROM Aclass WHERE parentID =" & Rows("classid")
                subset.TableName = "Aclass"
                subset.Setset()

                Dim table As DataTable = subset.Getsetset.Tables("Aclass")
                Dim menuorder As Int16 = 0
                Dim cid As Integer
                For Each menurow In table.Rows
                    ' Depth 5 marks a row as already written, in the loaded table only. The first
                    ' unmarked child opens a new linkset and the inner loop writes and marks every
                    ' remaining unmarked child. Example: children A, B and C become
                    ' linkset[0][0..2], and the outer loop then skips B and C.
                    If menurow("depth") <> 5 Then
                        navstr.Append("linkset[")
                        navstr.Append(linknum)
                        navstr.Append("]=new Array()")
                        navstr.Append(Chr(10))
                        navstr.Append("linkset[")
                        navstr.Append(linknum)
                        navstr.Append("][")
                        navstr.Append(menuorder)
                        navstr.Append("]='<div class=")
                        navstr.Append(Chr(34))
                        navstr.Append("menuitems")
                        navstr.Append(Chr(34))
                        navstr.Append("><a href=")
                        ' In menu items cTempid 1 selects the ccurl?cid= form; other values use
                        ' cUrl alone.
                        If menurow("cTempid") = 1 Then
                            navstr.Append(menurow("ccurl"))
                            navstr.Append("?cid=")
                            navstr.Append(menurow("classID"))
                            navstr.Append(">")
                        Else
                            navstr.Append(menurow("cUrl"))
                            navstr.Append(">")
                        End If

                        navstr.Append(menurow("class"))
                        navstr.Append("</a></div>'")
                        navstr.Append(Chr(10))

                        cid = menurow("classid")

                        menurow.BeginEdit()
                        menurow("depth") = 5
                        menurow.EndEdit()
                        menuorder += 1
                        For Each rowt As DataRow In table.Rows
                            If rowt("depth") <> 5 Then
                                navstr.Append("linkset[")
                                navstr.Append(linknum)
                                navstr.Append("][")
                                navstr.Append(menuorder)
                                navstr.Append("]='<div class=")
                                navstr.Append(Chr(34))
                                navstr.Append("menuitems")
                                navstr.Append(Chr(34))
                                navstr.Append("><a href=")
                                If rowt("cTempid") = 1 Then
                                    navstr.Append(rowt("ccurl"))
                                    navstr.Append("?cid=")
                                    navstr.Append(rowt("classID"))
                                    navstr.Append(">")
                                Else
                                    navstr.Append(rowt("cUrl"))
                                    navstr.Append(">")
                                End If
                                navstr.Append(rowt("class"))
                                navstr.Append("</a></div>'")
                                navstr.Append(Chr(10))

                                rowt.BeginEdit()
                                rowt("depth") = 5
                                rowt.EndEdit()

                                menuorder += 1
                            End If

                            ' Keeps the neworder setting at the largest classID seen so far.
                            If oSet.Items("neworder") < rowt("classID") Then
                                oSet.Items("neworder") = rowt("classID")
                            End If
                        Next
                     
                        linknum += 1
                        menuorder = 0
                    End If

                Next
               

            End If

            ' Runs for every row of alltable, so neworder ends at least as large as the largest
            ' classID in Aclass.
            If oSet.Items("neworder") < Rows("classID") Then
                oSet.Items("neworder") = Rows("classID")
            End If
        Next

        ' Closes the script block before appending the bar links, so the menu arrays exist before
        ' any showmenu call uses them.
        navstr.Append("</script>")
        navstr.Append(child.ToString)
        BarStr = navstr.ToString

        '缓存表
        lytemp.Sql = "SELECT GuestId FROM guest WHERE GuestIsPassed=True ORDER BY GuestId DESC"
        lytemp.TableName = "guest"
        lytemp.Setset()

    End Sub
    ''' <summary>
    ''' Builds the front-page HTML blocks. It needs datalist, stylecount and Cname from appstart.
    ''' Each datalist row becomes one list in ItemListnum, in row order. The notice, recommended
    ''' pictures and headline blocks follow, then the image-class list.
    ''' </summary>
    Public Sub addnewstart()
        '列表显示
        Dim sectionnum As Int16 = 0
        Dim Subset As New DataRead
        ' ItemListnum has slots 0 to 20, so sectionnum can take at most 21 news or download
        ' classes.
        For Each row As DataRow In datalist.Getsetset.Tables(0).Rows
            Subset.Getsetset.Clear()
            Select Case row("typeid")
                Case 1 '新闻集
                    ' Takes the newest navnum articles whose sireclass is this top class.
                    Subset.Sql = "SELECT TOP " & oSet.Items("navnum") & " title,dateandtime,articleid,classid,imgNews FROM article WHERE sireclass = " & row("classid") & " ORDER BY articleid DESC"
                    Subset.TableName = "article"
                    Subset.Setset()

                    Dim tableread As DataTable = Subset.Getsetset.Tables("article")
                    Dim liststr As New StringBuilder("<table width=100% cellpadding=0 cellspacing=0 border=0>")
                    Dim i As Integer = 0
                    ' Always emits navnum rows and pads missing items with blank rows. Example:
                    ' navnum 8 with 5 articles gives 5 links and 3 &nbsp; rows, which keeps the
                    ' front-page boxes the same height.
                    For i = 0 To oSet.Items("navnum") - 1
                        If tableread.Rows.Count > i Then
                            With tableread.Rows(i)
                                liststr.Append("<tr><td><IMG src=")
                                liststr.Append(getstyle(0).Item("PicBullet"))
                                liststr.Append(" align=absMiddle> <a href=show.aspx?id=")
                                liststr.Append(.item("articleid"))
                                liststr.Append("&cid=")
                                liststr.Append(.item("classid"))
                                liststr.Append(" ")
                                ' The blank setting is written inside the a tag, so it is expected
                                ' to be attribute text.
                                liststr.Append(oSet.Items("blank"))
                                liststr.Append(">")

                                liststr.Append(SetShowNum(.item("title"), 16))
                                If .item("imgnews") = True Then
                                    liststr.Append(" [图]")
                                End If
                                liststr.Append("</a>")
                                ' The new icon appears when the item is less than one whole day
                                ' old. TimeSpan.Days truncates, so 23 hours counts as 0 days.
                                If oSet.Items("shownew") = True Then
                                    Dim Dtime As TimeSpan = System.DateTime.Now.Subtract(.item("dateandtime"))
                                    If Dtime.Days < 1 Then
                                        liststr.Append("<img src=")
                                        liststr.Append(getstyle(0).Item("Picnew1"))
                                        liststr.Append(">")
                                    End If
                                End If
                                liststr.Append("</td><td width=35 align=center>")
                                ' Dates show as month-day only. Example: 5 March shows as 03-05.
                                liststr.Append(String.Format("{0:MM-dd}", .item("dateandtime")))
                                liststr.Append("</td></tr>")
                            End With

                        Else
                            liststr.Append("<tr><td>&nbsp;</td></tr>")
                        End If
                    Next
                    liststr.Append("</table>")
                    ItemListnum(sectionnum) = liststr.ToString
                    sectionnum += 1
                Case 2
                    ' Download counterpart: the newest navnum downloads whose ssireclass is this
                    ' top class, linking to downshow.aspx.
                    Subset.Sql = "SELECT TOP " & oSet.Items("navnum") & " sname,sid,sdate,classid FROM download WHERE ssireclass = " & row("classid") & " ORDER BY sid DESC"
                    Subset.TableName = "download"
                    Subset.Setset()

                    Dim tableread As DataTable = Subset.Getsetset.Tables("download")
                    Dim liststr As New StringBuilder("<table width=100% cellpadding=0 cellspacing=0 border=0>")
                    Dim i As Integer = 0
                    For i = 0 To oSet.Items("navnum") - 1
                        If tableread.Rows.Count > i Then
                            With tableread.Rows(i)
                                liststr.Append("<tr><td><IMG src=")
                                liststr.Append(getstyle(0).Item("PicBullet"))
                                liststr.Append(" align=absMiddle> <a")
                                liststr.Append(oSet.Items("blank"))
                                liststr.Append(" href=downshow.aspx?id=")
                                liststr.Append(.item("sid"))
                                liststr.Append("&cid=")
                                liststr.Append(.item("classid"))
                                liststr.Append(">")

                                liststr.Append(SetShowNum(.item("sname"), 16))
                                liststr.Append("</a>")
                                If oSet.Items("shownew") = True Then
                                    Dim Dtime As TimeSpan = System.DateTime.Now.Subtract(.item("sdate"))
                                    If Dtime.Days < 1 Then
                                        liststr.Append("<img src=")
                                        liststr.Append(getstyle(0).Item("Picnew1"))
                                        liststr.Append(">")
                                    End If
                                End If
                                liststr.Append("</td><td width=35 align=center>")
                                liststr.Append(String.Format("{0:MM-dd}", .item("sdate")))
                                liststr.Append("</td></tr>")
                            End With

                        Else
                            liststr.Append("<tr><td>&nbsp;</td></tr>")
                        End If
                    Next
                    liststr.Append("</table>")
                    ItemListnum(sectionnum) = liststr.ToString
                    sectionnum += 1
            End Select
        Next

        '公告
        Dim num As Integer
        ' Number of notices to show, taken from the gonggaotop setting.
        num = oSet.Items("gonggaotop")

        Subset.Getsetset.Clear()
        ' Notices are class 2 articles. Their content is joined with <br> into gonggao, newest
        ' first.
        Subset.Sql = "SELECT TOP " & num & " content,title FROM article WHERE classid = 2 ORDER BY articleid DESC"
        Subset.TableName = "article"
        Subset.Setset()
        Dim tbc As DataTable = Subset.Getsetset.Tables("article")
        Dim row1 As DataRow
        Dim str As New StringBuilder
        For Each row1 In tbc.Rows
            str.Append(row1("content"))
            str.Append("<br>")
        Next
        gonggao = str.ToString


        '荐图
        Dim row2 As DataRow
        num = oSet.Items("tuijiantop")

        Subset.Getsetset.Clear()
        '图片分别适用宽120 长90
        Subset.Sql = "SELECT TOP " & num & " articleid,title,titleimg,aUrl FROM article WHERE classid = 3 ORDER BY articleid DESC"
        Subset.TableName = "article"
        Subset.Setset()
        tbc = Subset.Getsetset.Tables("article")
        row2 = Nothing
        str = New StringBuilder("<table align=center width=100% ><tr>")
        For Each row2 In tbc.Rows
            ' An empty aUrl links to the site's own show page; otherwise the cell links to aUrl.
            If row2("aUrl") = "" Then
                str.Append("<td align=center valign=bottom><a ")
                str.Append(oSet.Items("blank"))
                str.Append(" href=show.aspx?cid=3&id=")
                str.Append(row2("articleid"))
                str.Append(">")
                str.Append("<img width=120 height=90 border=0 src=")
                str.Append(row2("titleimg"))
                str.Append("><br>")
                str.Append(SetShowNum(row2("title"), 16))
                str.Append("</a></td>")
            Else
                str.Append("<td align=center valign=bottom><a")
                str.Append(oSet.Items("blank"))
                str.Append(" href=")
                str.Append(row2("aUrl"))
                str.Append(">")
                str.Append("<img width=120 height=90 border=0 src=")
                str.Append(row2("titleimg"))
                str.Append("><br>")
                str.Append(SetShowNum(row2("title"), 16))
                str.Append("</a></td>")
            End If
        Next
        str.Append("</tr></table>")

        tuijian = str.ToString
        '首页推荐

        num = oSet.Items("newstuijian")
        Subset.Getsetset.Clear()
        ' Headline articles, newest first, limited by the newstuijian setting.
        Subset.Sql = "SELECT TOP " & num & " articleid,title,classid,titleimg,imgNews,summary FROM article WHERE headline = True ORDER BY articleid DESC"
        Subset.TableName = "article"
        Subset.Setset()
        Dim nows As Int16 = 0
        tbc = Subset.Getsetset.Tables("article")
        row2 = Nothing
        str = New StringBuilder("<table align=center width=100% border=0 cellpadding=0 cellspacing=0>")
        Dim imgstr As New StringBuilder("<table align=center width=100% >")
        For Each row2 In tbc.Rows
            ' At most the first two image-flagged headlines go to topimgnews. Every other
            ' headline, including later image ones, goes to the text list.
            If row2("imgNews") = True And nows < 2 Then '图片
                nows += 1
                imgstr.Append("<tr><td valign=top><a")
                imgstr.Append(oSet.Items("blank"))
                imgstr.Append(" href=show.aspx?cid=")
                imgstr.Append(row2("classid"))
                imgstr.Append("&id=")
                imgstr.Append(row2("articleid"))
                imgstr.Append("><img border=0 src=")
                imgstr.Append(row2("titleimg"))
                imgstr.Append("  align=left>")
                imgstr.Append(SetShowNum(row2("title"), 16))
                imgstr.Append("<br>")
                imgstr.Append(SetShowNum(row2("summary"), 30))
                imgstr.Append("</a></td></tr>")
            Else
                str.Append("<tr><td height=10><img align=middle src=")
                str.Append(getstyle(0).Item("PicBullet"))
                str.Append(">")
                str.Append(" [<a href=list.aspx?cid=")
                str.Append(row2("classid"))
                str.Append(">")
                ' The bracketed label is the class name from Cname, so appstart must have filled
                ' it.
                str.Append(Cname("cid" & row2("classid")))
                str.Append("</a>]")
                str.Append(" <a")
                str.Append(oSet.Items("blank"))
                str.Append(" href=show.aspx?cid=")
                str.Append(row2("classid"))
                str.Append("&id=")
                str.Append(row2("articleid"))
                str.Append(">")
                str.Append(SetShowNum(row2("title"), 16))
                str.Append("</a></td></tr>")
            End If
        Next
        imgstr.Append("</table>")
        str.Append("</table>")
        topimgnews = imgstr.ToString
        topnews = str.ToString

        '图片系列集大类表
        imgset.Sql = "SELECT classID,class FROM Aclass WHERE parentID=0 AND typeid=1 AND canAdd=-1 ORDER BY orderID"
        imgset.TableName = "Aclass"
        imgset.Setset()

    End Sub

    ''' <summary>
    ''' Refreshes the site-wide most-hit article and download lists. Each count defaults to 5 when
    ''' its setting is missing.
    ''' </summary>
    Public Sub sStart()

        ' 列出最热
        Dim num As Int16
        If oSet.Items("newstopnum") = Nothing Then
            num = 5
        Else
            num = CShort(oSet.Items("newstopnum"))
        End If
        ' Any exception while loading or trimming the article list is caught and discarded,
        ' leaving hitnews as it stands; the download part below is not guarded.
        Try
            hitnews.Getsetset.Clear()
            hitnews.Sql = "SELECT TOP " & num & " title,classid,sireclass,articleid,hits FROM article ORDER BY hits DESC,articleid DESC"
            hitnews.TableName = "article"
            hitnews.Setset()
            For Each row As DataRow In hitnews.Getsetset.Tables(0).Rows
                ' Titles are shortened in the loaded table itself, so readers of hitnews see at
                ' most 13 characters plus "...".
                row("title") = SetShowNum(row("title"), 13)
            Next
        Catch ex As Exception
        End Try

        If oSet.Items("downtopnum") = Nothing Then
            num = 5
        Else
            num = CShort(oSet.Items("downtopnum"))
        End If
        ' Downloads are ordered by shit, with the newer sid breaking ties.
        hitdown.Getsetset.Clear()
        hitdown.Sql = "SELECT TOP " & num & " sid,classid,ssireclass,sname FROM download ORDER BY shit DESC,sid DESC"
        hitdown.TableName = "download"
        hitdown.Setset()
    End Sub
   
End Module
