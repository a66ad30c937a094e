''' <summary>
''' Makes a random check code of Length digits, stores it in Session("verify"), and answers with
''' XBM-format text whose byte values are looked up in table a by digit. Page_Load fills a, draws
''' each digit from a cryptographic random generator, and then writes the header lines and the value
''' list. The session string and the looked-up values both come from the same digits array, so they
''' always agree.
''' </summary>
Public Class admin_verifyimg
    Inherits System.Web.UI.Page

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        InitializeComponent()
    End Sub

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

#End Region

    ''' <summary>
    ''' Number of digits; the declared width is Length * 8, so 4 digits give a width of 32 and four
    ''' values per row.
    ''' </summary>
    Dim Length As Int16 = 4
    Dim a(10, 10)
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置初始化页的用户代码
        a(0, 0) = "0x3c" : a(0, 1) = "0x66" : a(0, 2) = "0xc3" : a(0, 3) = "0xc3" : a(0, 4) = "0xc3" : a(0, 5) = "0xc3" : a(0, 6) = "0xc3" : a(0, 7) = "0xc3" : a(0, 8) = "0x66" : a(0, 9) = "0x3c"
        a(1, 0) = "0x18" : a(1, 1) = "0x1c" : a(1, 2) = "0x18" : a(1, 3) = "0x18" : a(1, 4) = "0x18" : a(1, 5) = "0x18" : a(1, 6) = "0x18" : a(1, 7) = "0x18" : a(1, 8) = "0x18" : a(1, 9) = "0x7e"
        a(2, 0) = "0x3c" : a(2, 1) = "0x66" : a(2, 2) = "0x60" : a(2, 3) = "0x60" : a(2, 4) = "0x30" : a(2, 5) = "0x18" : a(2, 6) = "0x0c" : a(2, 7) = "0x06" : a(2, 8) = "0x06" : a(2, 9) = "0x7e"
        a(3, 0) = "0x3c" : a(3, 1) = "0x66" : a(3, 2) = "0xc0" : a(3, 3) = "0x60" : a(3, 4) = "0x1c" : a(3, 5) = "0x60" : a(3, 6) = "0xc0" : a(3, 7) = "0xc0" : a(3, 8) = "0x66" : a(3, 9) = "0x38"
        a(4, 0) = "0x38" : a(4, 1) = "0x3c" : a(4, 2) = "0x36" : a(4, 3) = "0x33" : a(4, 4) = "0x33" : a(4, 5) = "0x33" : a(4, 6) = "0xff" : a(4, 7) = "0x30" : a(4, 8) = "0x30" : a(4, 9) = "0xfe"
        a(5, 0) = "0xfe" : a(5, 1) = "0xfe" : a(5, 2) = "0x06" : a(5, 3) = "0x06" : a(5, 4) = "0x3e" : a(5, 5) = "0x60" : a(5, 6) = "0xc0" : a(5, 7) = "0xc3" : a(5, 8) = "0x66" : a(5, 9) = "0x3c"
        a(6, 0) = "0x60" : a(6, 1) = "0x30" : a(6, 2) = "0x18" : a(6, 3) = "0x0c" : a(6, 4) = "0x3e" : a(6, 5) = "0x63" : a(6, 6) = "0xc3" : a(6, 7) = "0xc3" : a(6, 8) = "0x66" : a(6, 9) = "0x3c"
        a(7, 0) = "0xff" : a(7, 1) = "0xc0" : a(7, 2) = "0x60" : a(7, 3) = "0x30" : a(7, 4) = "0x18" : a(7, 5) = "0x18" : a(7, 6) = "0x18" : a(7, 7) = "0x18" : a(7, 8) = "0x18" : a(7, 9) = "0x18"
        a(8, 0) = "0x3c" : a(8, 1) = "0x66" : a(8, 2) = "0xc3" : a(8, 3) = "0x66" : a(8, 4) = "0x3c" : a(8, 5) = "0x66" : a(8, 6) = "0xc3" : a(8, 7) = "0xc3" : a(8, 8) = "0x66" : a(8, 9) = "0x3c"
        a(9, 0) = "0x3c" : a(9, 1) = "0x66" : a(9, 2) = "0xc3" : a(9, 3) = "0xc3" : a(9, 4) = "0x66" : a(9, 5) = "0x3c" : a(9, 6) = "0x18" : a(9, 7) = "0x0c" : a(9, 8) = "0x06" : a(9, 9) = "0x03"
        Dim i As Short
        Dim rng As New System.Security.Cryptography.RNGCryptoServiceProvider
        Dim buf(0) As Byte
        Dim code As String
        Dim digits(Length) As Short
        For i = 0 To Length - 1
            ' Bytes of 250 or more are drawn again: 0 to 249 holds 25 full runs of 0 to 9, so Mod
            ' 10 gives each digit the same chance, whereas 250 to 255 would add extra 0 to 5
            ' results.
            Do
                rng.GetBytes(buf)
            Loop While buf(0) >= 250
            digits(i) = buf(0) Mod 10
            code &= digits(i).ToString
        Next
        Session("verify") = code
        Dim txt As String
        Dim lineStr As String = vbLf, counter_height As Short = 10
        Dim counter_width As Short = Length * 8
        txt = "#define counter_width " & counter_width & lineStr
        txt &= "#define counter_height " & counter_height & lineStr
        txt &= "static unsigned char counter_bits[]={" & lineStr
        ' Row-major order: for each of the 10 rows, the row-i value of every digit in turn, so 4
        ' digits give 40 values, matching width 32 and height 10 at 8 bits per value.
        For i = 0 To 9
            For ii As Integer = 0 To Length - 1
                txt &= (a(digits(ii), i)) & ","
            Next ii
        Next i

        txt &= "};" & lineStr
        Response.Write(txt)
    End Sub

End Class
