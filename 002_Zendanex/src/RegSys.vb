Imports System.Text.RegularExpressions
Imports System.Net
Imports System.Threading
Public Class RegSys
    Private m_str As String
    Private m_patrn As String
    Private m_imgstr As String
    Private m_results As Hashtable
    Private m_snow As Hashtable


    ''' <summary>
    ''' Runs the download pass at once on a worker thread and waits for it, so RegStr already holds
    ''' the rewritten text when the object is returned.
    ''' </summary>
    Public Sub New(ByVal patrn As String, ByVal str As String, ByVal imgStr As String)
        Me.m_str = str
        Me.m_patrn = patrn
        Me.m_imgstr = imgStr
        RegMystr()
    End Sub

    Public Sub New(ByVal str As String)
        Me.m_str = str
        ' Pattern and folder come from the settings items "patrn" and "upload", and this overload
        ' runs DownImg on the calling thread.
        Me.m_patrn = bl.oSet.Items("patrn")
        Me.m_imgstr = bl.oSet.Items("upload")
        DownImg()
    End Sub

    Public Property RegStr() As String
        Get
            Return m_str
        End Get
        Set(ByVal Value As String)
            m_str = Value
        End Set
    End Property

    Public Property Patrn() As String
        Get
            Return m_patrn
        End Get
        Set(ByVal Value As String)
            m_patrn = Value
        End Set
    End Property

    Public Property ImgStr() As String
        Get
            Return m_imgstr
        End Get
        Set(ByVal Value As String)
            m_imgstr = Value
        End Set
    End Property


    Public Sub RegMystr()
        ' 新建一个线程调用 DownImg 方法
        Dim t As New Thread(AddressOf DownImg)
        t.Start()
        ' RegStr is read when the constructor returns, so wait until the thread has rewritten it.
        t.Join()
    End Sub

    Private Sub DownImg()
        Dim results As MatchCollection
        Dim results_cmp As String
        Dim client As System.Net.WebClient = New System.Net.WebClient '新建下载连接
        m_results = New Hashtable(10)
        m_snow = New Hashtable(10)

        Dim regs As Regex = New Regex(m_patrn) 'm_patrn 规则
        Dim regs_1 As Regex = New Regex("[^""']+")
        ' Base for local file names: the current time as a 16-digit number, from two-digit year
        ' down to ten-thousandths of a second, which fits in a Long.
        Dim flag As Long = CLng(System.DateTime.Now.ToString("yyMMddHHmmssffff"))
        Try
            results = regs.Matches(m_str)
            For i As Integer = 0 To results.Count - 1
                ' The first four characters of each match are dropped, so the pattern should start
                ' with a four-character prefix such as src=.
                m_results("t" & i) = results(i).Value.Remove(0, 4)
                ' The number advances only when a match differs from the one before it, so
                ' identical adjacent matches share one file name.
                If results_cmp <> m_results("t" & i) Then
                    flag += 1
                    results_cmp = m_results("t" & i)
                End If
                ' A .gif or .GIF anywhere in the address gives a gif name; anything else is saved
                ' as .jpg.
                If m_results("t" & i).IndexOf(".gif") <> -1 Or m_results("t" & i).IndexOf(".GIF") <> -1 Then
                    m_snow("t" & i) = m_imgstr & "/" & CStr(flag) & ".gif"
                Else
                    m_snow("t" & i) = m_imgstr & "/" & CStr(flag) & ".jpg"
                End If
                '上面部分是给 hash 表赋值，并把下载好的图片名放到 m_snow 中。
                m_results("t" & i) = regs_1.Match(m_results("t" & i)).Value '删除 src=和双引号
                ' Only pictures on web servers outside this machine and its network are fetched.
                If Not IsOutside(m_results("t" & i)) Then Continue For
                Try
                    ' The file goes under the application base directory, so ImgStr is a folder
                    ' relative to it.
                    client.DownloadFile(m_results("t" & i), AppDomain.CurrentDomain.BaseDirectory & m_snow("t" & i))
                Catch err As Exception
                    ' A failed download leaves that match unchanged in the text.
                    Continue For
                End Try
                ' Every occurrence of the matched text becomes sRc= plus the local name, unquoted.
                m_str = m_str.Replace(results(i).Value, "sRc=" & m_snow("t" & i))
            Next
        Catch ex As Exception
        End Try
    End Sub

    Private Shared Function IsOutside(ByVal address As String) As Boolean
        Dim u As Uri
        ' Only absolute http or https addresses can pass.
        If Not Uri.TryCreate(address, UriKind.Absolute, u) OrElse (u.Scheme <> Uri.UriSchemeHttp And u.Scheme <> Uri.UriSchemeHttps) Then Return False
        Try
            ' The host is refused if any resolved address is local, and a DNS failure also refuses
            ' it.
            For Each ip As IPAddress In Dns.GetHostAddresses(u.DnsSafeHost)
                Dim b As Byte() = ip.GetAddressBytes()
                ' The tests read raw leading bytes: 172 with a second byte of 16 to 31 (20 And
                ' &HF0 = 16 is refused, 32 is not), 100 with 64 to 127, and a first byte of FC or
                ' FD.
                If IPAddress.IsLoopback(ip) Or ip.IsIPv6LinkLocal Or ip.IsIPv6SiteLocal Or b(0) = 0 Or b(0) = 10 Or (b(0) = 169 And b(1) = 254) Or (b(0) = 172 And (b(1) And &HF0) = 16) Or (b(0) = 192 And b(1) = 168) Or (b(0) = 100 And (b(1) And &HC0) = 64) Or (b(0) And &HFE) = &HFC Then Return False
            Next
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    Private Sub Disponse()
        m_results.Clear()
        m_snow.Clear()
        m_str = Nothing
        m_patrn = Nothing
        m_imgstr = Nothing
    End Sub

End Class
