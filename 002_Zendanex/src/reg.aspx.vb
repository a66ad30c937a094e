''' <summary>
''' Lets a visitor create a member account, and only while the site setting "regkf" is not False. On
''' every request Page_Load checks that setting first. When it is False, the "stopreg" text is
''' written and the request moves to error.htm, so the form is never processed. A click on Btnreg
''' runs Btnreg_Click, which uses one DataRead object throughout. It looks for an existing name or
''' email, then collects the column and value lists and runs a single INSERT. Success increments
''' myConst("hy") and redirects to Regok.aspx, while any failure stops with a message in Laberror.
''' </summary>
Public Class reg
    Inherits Zendanex.BasicPage

    Protected WithEvents Txtname As System.Web.UI.WebControls.TextBox
    Protected WithEvents Txtpwd As System.Web.UI.WebControls.TextBox
    Protected WithEvents Txtpwd2 As System.Web.UI.WebControls.TextBox
    Protected WithEvents Txtemail As System.Web.UI.WebControls.TextBox
    Protected WithEvents Txtask As System.Web.UI.WebControls.TextBox
    Protected WithEvents Txthd As System.Web.UI.WebControls.TextBox
    Protected WithEvents Txtqq As System.Web.UI.WebControls.TextBox
    Protected WithEvents Txticq As System.Web.UI.WebControls.TextBox
    Protected WithEvents Txtmsn As System.Web.UI.WebControls.TextBox
    Protected WithEvents Btnreg As System.Web.UI.WebControls.Button
    Protected WithEvents Radm As System.Web.UI.WebControls.RadioButton
    Protected WithEvents Radw As System.Web.UI.WebControls.RadioButton
    Protected WithEvents Textyear As System.Web.UI.WebControls.TextBox
    Protected WithEvents Dromon As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Droday As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Droblood As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Textname As System.Web.UI.WebControls.TextBox
    Protected WithEvents Textcountry As System.Web.UI.WebControls.TextBox
    Protected WithEvents Textsen As System.Web.UI.WebControls.TextBox
    Protected WithEvents Textshi As System.Web.UI.WebControls.TextBox
    Protected WithEvents Texttel As System.Web.UI.WebControls.TextBox
    Protected WithEvents Textadd As System.Web.UI.WebControls.TextBox
    Protected WithEvents Textyb As System.Web.UI.WebControls.TextBox
    Protected WithEvents Droxl As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Textzy As System.Web.UI.WebControls.TextBox
    Protected WithEvents RequiredFieldValidator1 As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents RequiredFieldValidator2 As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents RequiredFieldValidator3 As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents RequiredFieldValidator4 As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents RequiredFieldValidator5 As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents RequiredFieldValidator6 As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents RegularExpressionValidator1 As System.Web.UI.WebControls.RegularExpressionValidator
    Protected WithEvents CompareValidator1 As System.Web.UI.WebControls.CompareValidator
    Protected WithEvents Laberror As System.Web.UI.WebControls.Label
    Protected WithEvents Regularexpressionvalidator2 As System.Web.UI.WebControls.RegularExpressionValidator
    Protected WithEvents RegularExpressionValidator3 As System.Web.UI.WebControls.RegularExpressionValidator
    Protected WithEvents RegularExpressionValidator4 As System.Web.UI.WebControls.RegularExpressionValidator
    Protected WithEvents RegularExpressionValidator5 As System.Web.UI.WebControls.RegularExpressionValidator
    Protected WithEvents Textyx As System.Web.UI.WebControls.TextBox

    'The designer requires
    'this call.  Do not remove it.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: The designer requires
        'this call to do Page initialization.
        InitializeComponent()
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        If oSet.Items("regkf") = False Then
            Response.Write(oSet.Items("stopreg"))
            ' Server.Transfer ends the current page's execution by default, so Btnreg_Click is
            ' never reached after it.
            Server.Transfer("error.htm")
        End If
        If Not IsPostBack Then
        End If
    End Sub

    ''' <summary>
    ''' Writes the inherited BarStr text straight into the response wherever the page markup calls
    ''' this method.
    ''' </summary>
    Public Sub toolbar()
        Response.write(BarStr)
    End Sub

    Private Sub Btnreg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btnreg.Click
        ' Clears the message from an earlier attempt so the label only shows the result of this
        ' click.
        Laberror.Text = ""
        Dim oDataRead As New DataRead(True)
        ' One query covers both checks, so a match on either the name or the email rejects the
        ' registration with the same message.
        oDataRead.ReaderSql = "SELECT id FROM member WHERE [name]=" & SqlStr(Txtname.Text) & " OR email=" & SqlStr(Txtemail.Text)
        oDataRead.ReaderOpen()
        ' Only the first row matters here, and the reader is closed before leaving so the same
        ' DataRead can be reused below.
        If oDataRead.GetReader.Read = True Then
            Laberror.Text = "用户或email已存在,请另换之" & oDataRead.ErrorMsg
            oDataRead.ReaderClose()
            Exit Sub
        End If
        oDataRead.ReaderClose()
        ' Every SetInsertStr call must come between SetInsertBegin and SetInsertEnd. The third
        ' argument is False only for the male flag and the #-delimited date, which are passed in
        ' already formed.
        oDataRead.SetInsertBegin()
        oDataRead.SetInsertStr("name", Txtname.Text, True)
        ' The password and, below, the answer are passed through EncryptPassword with "md5"
        ' instead of being stored as typed.
        oDataRead.SetInsertStr("[password]", EncryptPassword(Txtpwd.Text, "md5"), True)
        oDataRead.SetInsertStr("email", Txtemail.Text, True)
        oDataRead.SetInsertStr("question", Txtask.Text, True)
        oDataRead.SetInsertStr("answer", EncryptPassword(Txthd.Text, "md5"), True)
        If Radm.Checked = True Then
            oDataRead.SetInsertStr("male", "True", False)
        Else
            oDataRead.SetInsertStr("male", "False", False)
        End If
        ' An empty year leaves the birthday column out of the insert entirely. Otherwise Val keeps
        ' only the leading number: year "1980", month 5 and day 7 give #1980-5-7#, while year
        ' "abc" gives #0-5-7#.
        If Textyear.Text = "" Then
        Else
            oDataRead.SetInsertStr("birthday", "#" & Val(Textyear.Text) & "-" & Dromon.SelectedItem.Value & "-" & Droday.SelectedItem.Value & "#", False)
        End If
        oDataRead.SetInsertStr("realname", Textname.Text, True)
        oDataRead.SetInsertStr("country", Textcountry.Text, True)
        oDataRead.SetInsertStr("province", Textsen.Text, True)
        oDataRead.SetInsertStr("city", Textshi.Text, True)
        oDataRead.SetInsertStr("phone", Texttel.Text, True)
        oDataRead.SetInsertStr("address", Textadd.Text, True)
        oDataRead.SetInsertStr("postcode", Textyb.Text, True)
        oDataRead.SetInsertStr("bloodType", Droblood.SelectedItem.Value, True)
        oDataRead.SetInsertStr("job", Textzy.Text, True)
        oDataRead.SetInsertStr("edu", Droxl.SelectedItem.Value, True)
        oDataRead.SetInsertStr("school", Textyx.Text, True)
        oDataRead.SetInsertEnd()
        '数据库插入
        If oDataRead.RunNow("INSERT INTO member (" & oDataRead.GetInsertStr(True) & ") VALUES (" & oDataRead.GetInsertStr(False) & ")") = False Then
            ' The stored error text is appended so the reason for the failure is visible, and the
            ' counter is not touched.
            Laberror.Text = "注册失败," & oDataRead.ErrorMsg
            Exit Sub
        End If

        '操作成功,mycount加1
        myConst("hy") = myConst("hy") + 1
        ' Reached only after a successful insert, once the "hy" counter in myConst has been raised
        ' by one.
        Response.Redirect("Regok.aspx")
    End Sub

End Class
