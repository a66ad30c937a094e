Option Strict Off
Imports System.IO
Imports System.Web
''' <summary>
''' Admin page that adds one download record, built across several postbacks. On first load it fills
''' the category list from the Aclass table. Each press of the upload button saves one file to the
''' configured folder and puts its name into the next empty address slot of five. The enter button
''' then inserts a download row from all the form fields and updates the category counters. After
''' that it clears the address slots so the next record starts empty. The upload and insert handlers
''' share nothing but the form controls, so an uploaded name reaches the database only through the
''' slot text boxes.
''' </summary>
Public Class admin_softAdd
    Inherits AdminPage
    Protected WithEvents RequiredFieldValidator1 As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents RequiredFieldValidator2 As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents RequiredFieldValidator3 As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents Textsname As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Item values are category IDs as strings. Btnenter_Click converts the selected one with CInt
    ''' and CType, so a value outside Int16 range makes the Int16 conversions there throw.
    ''' </summary>
    Protected WithEvents Droclassid As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Textsbig As System.Web.UI.WebControls.TextBox
    Protected WithEvents Drostype As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Textspt As System.Web.UI.WebControls.TextBox
    Protected WithEvents Textsyy As System.Web.UI.WebControls.TextBox
    Protected WithEvents Textsimg As System.Web.UI.WebControls.TextBox
    Protected WithEvents Drosstar As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Textsfrom As System.Web.UI.WebControls.TextBox
    Protected WithEvents Textscom As System.Web.UI.WebControls.TextBox
    Protected WithEvents Chksmember As System.Web.UI.WebControls.CheckBox
    Protected WithEvents Textsinfo As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Slots 1 to 5 each pair with Chks1 to Chks5 and Textaddinfo1 to Textaddinfo5. Btnup_Click
    ''' fills them in that order, and Btnenter_Click stores all three groups.
    ''' </summary>
    Protected WithEvents Textsadd1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents Textsadd2 As System.Web.UI.WebControls.TextBox
    Protected WithEvents Textsadd3 As System.Web.UI.WebControls.TextBox
    Protected WithEvents Textsadd4 As System.Web.UI.WebControls.TextBox
    Protected WithEvents Textsadd5 As System.Web.UI.WebControls.TextBox
    Protected WithEvents Btnenter As System.Web.UI.WebControls.Button
    Protected WithEvents mylab As System.Web.UI.WebControls.Label
    Protected WithEvents uplTheFile As System.Web.UI.HtmlControls.HtmlInputFile
    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents Textskey As System.Web.UI.WebControls.TextBox
    Protected WithEvents Textaddinfo1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents Textaddinfo2 As System.Web.UI.WebControls.TextBox
    Protected WithEvents Textaddinfo3 As System.Web.UI.WebControls.TextBox
    Protected WithEvents Textaddinfo4 As System.Web.UI.WebControls.TextBox
    Protected WithEvents Textaddinfo5 As System.Web.UI.WebControls.TextBox
    Protected WithEvents Chks1 As System.Web.UI.WebControls.CheckBox
    Protected WithEvents Chks2 As System.Web.UI.WebControls.CheckBox
    Protected WithEvents Chks3 As System.Web.UI.WebControls.CheckBox
    Protected WithEvents Chks4 As System.Web.UI.WebControls.CheckBox
    Protected WithEvents Chks5 As System.Web.UI.WebControls.CheckBox
    Protected WithEvents Btnup As System.Web.UI.WebControls.Button

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '不要将任何其它代码放入用户代码编辑器里的 Init 
        'CODEGEN: Web 窗体设计器要求此方法调用
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Only runs on first load, so a selection the user made survives later upload and enter
    ''' postbacks.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not IsPostBack Then
            Dim du As New DataRead
            du.Sql = "SELECT classID,class,typeid FROM Aclass WHERE  parentID=0 AND canAdd=-1 ORDER BY orderID"
            du.TableName = "Aclass"
            du.Setset()
            Dim dt As DataTable = du.Getsetset.Tables("Aclass")
            Dim drItem As System.Web.UI.WebControls.ListItem
            Dim myds As DataRead = New DataRead
            For Each nRow As DataRow In dt.Rows
                ' Only top-level categories with typeid 2 become selectable themselves. Their
                ' typeid-2 children are still queried and added for every top-level row, even when
                ' the parent was skipped.
                If nRow("typeid") = 2 Then
                    drItem = New System.Web.UI.WebControls.ListItem(nRow("class"), nRow("classid"))
                    Droclassid.Items.Add(drItem)
                End If
                ' The same reader is reused for every parent, so its result set is cleared first
                ' and Tables(0) holds only this parent's children.
                myds.Getsetset.Clear()
                myds.Sql = "SELECT class,classID,parentID FROM Aclass WHERE parentID=" & nRow("classid") & " AND typeid=2 ORDER BY orderID"
                myds.TableName = "Aclass"
                myds.Setset()
                Dim dt1 As DataTable = myds.Getsetset.Tables(0)
                For Each nRow1 As DataRow In dt1.Rows
                    ' A child's label is the bl.Cname value for the key "cid" plus its parent ID,
                    ' then "--" and its own name. Its value is the child's own classID.
                    drItem = New System.Web.UI.WebControls.ListItem(bl.Cname("cid" & nRow1("parentID")) & "--" & nRow1("class"), nRow1("classid"))
                    Droclassid.Items.Add(drItem)
                Next
            Next

        End If
    End Sub

    Private Sub Btnup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btnup.Click
        ' PostedFile is Nothing when the form posted no file input, so the handler does nothing.
        If uplTheFile.PostedFile Is Nothing Then    '//未选中要上传的文件
            Exit Sub
        Else
            Dim hpf As HttpPostedFile = uplTheFile.PostedFile
            Dim intLen As Integer = hpf.ContentLength
            If intLen = 0 Then      '//没有文件
                mylab.Text = "没有文件!"
                Exit Sub
            End If
            Dim str As String
            Try                 '//保存文件
                ' VB arrays take an upper bound, so a 100-byte file gets a 101-byte buffer. Only
                ' the first 100 bytes are written back out.
                Dim bytData(intLen) As Byte
                hpf.InputStream.Read(bytData, 0, intLen)
                ' GetFileName drops any client path, so "C:\dl\tool.zip" becomes ClientID followed
                ' by "tool.zip".
                Dim filename As String = Me.ClientID & Path.GetFileName(hpf.FileName)
                ' Types the web server runs as pages or services are not saved into the site.
                If Array.IndexOf(New String() {".aspx", ".asmx", ".ashx", ".asax", ".ascx", ".asa", ".asp", ".axd", ".config", ".rem", ".soap", ".svc"}, LCase(Path.GetExtension(filename))) <> -1 Then Throw New IOException
                str = filename
                ' The file goes in the site-root folder named by myConst("softml").
                ' FileMode.Create replaces any existing file of the same name.
                Dim fs As New FileStream(Server.MapPath("~/" + myConst("softml") + "/" + filename), FileMode.Create)
                fs.Write(bytData, 0, intLen)
                fs.Close()
            Catch
                mylab.Text = "上传失败!"
                Exit Sub
            End Try

            mylab.Text = ""
            ' The first empty slot wins. With slots 1 and 2 filled, the name goes to slot 3, box 3
            ' is ticked and its caption becomes "本地下载3". When all five are full, the file is still
            ' on disk but no slot records it.
            If Textsadd1.Text = "" Then
                Textsadd1.Text = str
                Chks1.Checked = True
                Textaddinfo1.Text = "本地下载1"
            ElseIf Textsadd2.Text = "" Then
                Textsadd2.Text = str
                Chks2.Checked = True
                Textaddinfo2.Text = "本地下载2"
            ElseIf Textsadd3.Text = "" Then
                Textsadd3.Text = str
                Chks3.Checked = True
                Textaddinfo3.Text = "本地下载3"
            ElseIf Textsadd4.Text = "" Then
                Textsadd4.Text = str
                Chks4.Checked = True
                Textaddinfo4.Text = "本地下载4"
            ElseIf Textsadd5.Text = "" Then
                Textsadd5.Text = str
                Chks5.Checked = True
                Textaddinfo5.Text = "本地下载5"
            Else
                mylab.Text = "地址已满!"
            End If


        End If

    End Sub

    ''' <summary>
    ''' Inserts the record, then updates the counters. Failure of the insert stops everything after
    ''' it.
    ''' </summary>
    Private Sub Btnenter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btnenter.Click
        Dim du As New DataRead
        du.Sql = "SELECT parentID FROM Aclass WHERE classID=" & CInt(Droclassid.SelectedItem.Value)
        du.TableName = "Aclass"
        du.Setset()
        ' Row 0 is read without a check, so the selected category must exist in Aclass.
        Dim pid As Integer = CType(du.Getsetset.Tables(0).Rows(0).Item(0), Integer)

        ' ssireclass holds the top-level category. Picking child 12 under parent 3 stores 3.
        ' Picking top-level 3, whose parentID is 0, stores 3 itself.
        If pid = 0 Then
            pid = CType(Droclassid.SelectedItem.Value, Integer)
        End If
        Dim uid As Integer

        ' With no admin_id in the session, the record is attributed to member 1.
        If Session("admin_id") = Nothing Then
            uid = 1
        Else
            uid = Session("admin_id")
        End If

        Dim sqlstr As String
        Try
            ' OleDb binds ? placeholders by position, not by parameter name. The AddWithValue
            ' calls below must keep the exact order of this column list.
            sqlstr = "INSERT INTO download (sname,classid,ssireclass,sbig,stype,spt,syy,simg,sstar,sfrom,scom,smember,sinfo,sadd1,sadd2,sadd3,sadd4,sadd5,s1,s2,s3,s4,s5,memberid,skey,addinfo1,addinfo2,addinfo3,addinfo4,addinfo5) VALUES (?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)"
            Dim cmd As New OleDbCommand(sqlstr, bl.datalist.GetObjconn)
            cmd.Parameters.AddWithValue("@sname", bl.HtmDelFH(Textsname.Text))
            cmd.Parameters.AddWithValue("@classid", CType(Droclassid.SelectedItem.Value, Int16))
            cmd.Parameters.AddWithValue("@ssireclass", pid)
            cmd.Parameters.AddWithValue("@sbig", Textsbig.Text)
            cmd.Parameters.AddWithValue("@stype", Drostype.SelectedItem.Value)
            cmd.Parameters.AddWithValue("@spt", Textspt.Text)
            cmd.Parameters.AddWithValue("@syy", Textsyy.Text)
            cmd.Parameters.AddWithValue("@simg", Textsimg.Text)
            ' The star value is stored with one trailing space appended.
            cmd.Parameters.AddWithValue("@sstar", Drosstar.SelectedItem.Value & " ")
            cmd.Parameters.AddWithValue("@sfrom", Textsfrom.Text)
            cmd.Parameters.AddWithValue("@scom", Textscom.Text)
            cmd.Parameters.AddWithValue("@smember", Chksmember.Checked)
            cmd.Parameters.AddWithValue("@sinfo", bl.HtmDelFH(Textsinfo.Text))
            cmd.Parameters.AddWithValue("@sadd1", Textsadd1.Text)
            cmd.Parameters.AddWithValue("@sadd2", Textsadd2.Text)
            cmd.Parameters.AddWithValue("@sadd3", Textsadd3.Text)
            cmd.Parameters.AddWithValue("@sadd4", Textsadd4.Text)
            cmd.Parameters.AddWithValue("@sadd5", Textsadd5.Text)
            cmd.Parameters.AddWithValue("@s1", Chks1.Checked)
            cmd.Parameters.AddWithValue("@s2", Chks2.Checked)
            cmd.Parameters.AddWithValue("@s3", Chks3.Checked)
            cmd.Parameters.AddWithValue("@s4", Chks4.Checked)
            cmd.Parameters.AddWithValue("@s5", Chks5.Checked)
            cmd.Parameters.AddWithValue("@memberid", uid)
            cmd.Parameters.AddWithValue("@skey", Textskey.Text)
            cmd.Parameters.AddWithValue("@addinfo1", Textaddinfo1.Text)
            cmd.Parameters.AddWithValue("@addinfo2", Textaddinfo2.Text)
            cmd.Parameters.AddWithValue("@addinfo3", Textaddinfo3.Text)
            cmd.Parameters.AddWithValue("@addinfo4", Textaddinfo4.Text)
            cmd.Parameters.AddWithValue("@addinfo5", Textaddinfo5.Text)
            ' The shared connection is opened only around the execute. The Catch closes it again
            ' before writing the error.
            bl.datalist.GetObjconn.Open()
            cmd.ExecuteNonQuery()
            bl.datalist.GetObjconn.Close()
        Catch exp As Exception
            bl.datalist.GetObjconn.Close()
            Response.Write("软件添加失败 错误信息:" & exp.Message)
            ' Leaving here keeps the counters below from counting a row that was never inserted.
            Exit Sub
        End Try

        ' Both counters rise only after a successful insert. The per-category one is keyed "num"
        ' plus the category ID, for example "num12".
        bl.oSet.Items("softnum") += 1
        bl.ClassNum("num" & Droclassid.SelectedItem.Value) += 1

        Try
            Dim sql As String = "UPDATE Aclass SET articleNum=? WHERE classID=?"
            Dim cmd As New OleDbCommand(sql, bl.datalist.GetObjconn)
            ' The in-memory category count is written back as articleNum. The stored number
            ' follows that counter and is not recounted from the download table.
            cmd.Parameters.AddWithValue("@articleNum", bl.ClassNum("num" & Droclassid.SelectedItem.Value))
            cmd.Parameters.AddWithValue("@classID", CInt(Droclassid.SelectedItem.Value))
            bl.datalist.GetObjconn.Open()
            cmd.ExecuteNonQuery()
            bl.datalist.GetObjconn.Close()

        Catch exp As Exception
            bl.datalist.GetObjconn.Close()
            Response.Write("更新数据错误")
        End Try

        bl.addnewstart()
        ' The FPage entry keyed "page" plus the category ID is set to Nothing for the category
        ' just added to.
        bl.FPage("page" & CType(Droclassid.SelectedItem.Value, Int16)) = Nothing

        ' Only the slots, captions, tick boxes and description are reset. Name, type and the other
        ' fields keep their values for the next entry.
        Textsadd1.Text = ""
        Textsadd2.Text = ""
        Textsadd3.Text = ""
        Textsadd4.Text = ""
        Textsadd5.Text = ""

        Textaddinfo1.Text = "下载地址1"
        Textaddinfo2.Text = "下载地址2"
        Textaddinfo3.Text = "下载地址3"
        Textaddinfo4.Text = "下载地址4"
        Textaddinfo5.Text = "下载地址5"

        Chks1.Checked = False
        Chks2.Checked = False
        Chks3.Checked = False
        Chks4.Checked = False
        Chks5.Checked = False

        Textsinfo.Text = ""
    End Sub

End Class
