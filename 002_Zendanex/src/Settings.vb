' Loads key/value settings from an XML file into a Hashtable and writes them back. A file is read
' either flat, where each child of the root element becomes one entry, or by language section,
' where one section's children are picked or every section's children are merged. Each constructor
' picks a load mode and runs it at once. Every loader swallows exceptions, so a bad file keeps
' whatever entries were added before the failure. Both save methods write the table under a flat
' appsettings root, which LoadDom can read back.
Imports System.Xml

Public Class Settings
    Dim m_sfilename As String
    Dim m_oitems As New Hashtable
    Dim m_lang As String
    ''' <summary>
    ''' With no file name, settings load from ZendaNex.config in the application's base directory.
    ''' </summary>
    Sub New()
        FileName = AppDomain.CurrentDomain.BaseDirectory & "ZendaNex.config"
    End Sub
    Sub New(ByVal filename As String)
        Me.FileName = filename
    End Sub
    ''' <summary>
    ''' m_lang must be set before FileNameCtrl is assigned, because that property's setter
    ''' immediately loads the section named by m_lang.
    ''' </summary>
    Sub New(ByVal filename As String, ByVal lang As String)
        m_lang = lang
        FileNameCtrl = filename
    End Sub
    ''' <summary>
    ''' Sets the field directly instead of using the FileName setter, so the flat loader does not
    ''' run and only the merge of every section does.
    ''' </summary>
    Sub New(ByVal filename As String, ByVal all As Boolean)
        m_sfilename = filename
        LoadDomCtrl2()
    End Sub
    Public Property FileName() As String
        Get
            Return m_sfilename
        End Get
        Set(ByVal Value As String)
            m_sfilename = Value
            LoadDom()
        End Set
    End Property
    Public Property FileNameCtrl() As String
        Get
            Return m_sfilename
        End Get
        Set(ByVal Value As String)
            m_sfilename = Value
            LoadDomCtrl(m_lang)
        End Set
    End Property

    Public Property Items() As Hashtable
        Get
            Return m_oitems
        End Get
        Set(ByVal Value As Hashtable)
            m_oitems = Value
        End Set
    End Property
    ''' <summary>
    ''' Moves a forward-only reader to the first element named lang, then takes each deeper node
    ''' until the depth returns to that level. Each element name becomes a key and the text after it
    ''' becomes its value, so &lt;en&gt;&lt;title&gt;Hi&lt;/title&gt;&lt;/en&gt; yields title = Hi.
    ''' A repeated name makes Add throw, which ends the read.
    ''' </summary>
    Public Sub loadreader(ByVal lang As String)
        Dim r As XmlTextReader
        Dim n As String
        Try
            r = New XmlTextReader(FileName)
            r.XmlResolver = Nothing
            r.ReadToFollowing(lang)
            Dim depth As Integer = r.Depth
            Do While r.Read() And r.Depth > depth
                Select Case r.NodeType
                    Case XmlNodeType.Element
                        If Not r.Name = "appsettings" Then
                            m_oitems.Add(r.Name, Nothing)
                            n = r.Name
                        End If
                    Case XmlNodeType.Text
                        m_oitems(n) = r.Value
                End Select
            Loop
        Catch ex As Exception
        Finally
            r.Close()
            r = Nothing
        End Try
    End Sub
    Public Sub LoadDom()
        Dim oDoc As New XmlDocument
        Try
            oDoc.XmlResolver = Nothing
            oDoc.Load(FileName)
            Dim oRoot As XmlElement = oDoc.DocumentElement
            Dim oNode As XmlElement = oRoot.FirstChild
            While Not IsNothing(oNode)
                m_oitems.Add(oNode.Name, oNode.InnerText)
                oNode = oNode.NextSibling
            End While
        Catch ex As Exception
        Finally
            oDoc = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Walks the root's children until one is named lang, then loads that section's children as
    ''' entries. The local m_lang holds only the name of the current child.
    ''' </summary>
    Public Sub LoadDomCtrl(ByVal lang As String)
        Dim oDoc As New XmlDocument
        Try
            oDoc.XmlResolver = Nothing
            oDoc.Load(FileName)
            Dim oRoot As XmlElement = oDoc.DocumentElement
            Dim oNode As XmlElement = oRoot.FirstChild
            Dim m_lang As String = oNode.name
            While True
                If m_lang = lang Then
                    oNode = oNode.FirstChild
                    Exit While
                Else
                    oNode = oNode.NextSibling
                    m_lang = oNode.Name
                End If
            End While

            While Not IsNothing(oNode)
                m_oitems.Add(oNode.Name, oNode.InnerText)
                oNode = oNode.NextSibling
            End While
        Catch ex As Exception
        Finally
            oDoc = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Merges the children of every section into one table. When a name repeats, the first value
    ''' read is kept, so
    ''' &lt;en&gt;&lt;a&gt;1&lt;/a&gt;&lt;/en&gt;&lt;fr&gt;&lt;a&gt;2&lt;/a&gt;&lt;/fr&gt; gives a =
    ''' 1.
    ''' </summary>
    Public Sub LoadDomCtrl2()
        Dim oDoc As New XmlDocument
        Try
            oDoc.XmlResolver = Nothing
            oDoc.Load(m_sfilename)
            Dim oRoot As XmlElement = oDoc.DocumentElement
            Dim oNode As XmlElement = oRoot.FirstChild
            While Not IsNothing(oNode)
                Dim cNode As XmlElement = oNode.FirstChild
                While Not IsNothing(cNode)
                    If m_oitems(cNode.Name) Is Nothing Then
                        m_oitems.Add(cNode.Name, cNode.InnerText)
                    End If
                    cNode = cNode.NextSibling
                End While
                oNode = oNode.NextSibling
            End While
        Catch ex As Exception
        Finally
            oDoc = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Hashtable enumeration order is unspecified, so elements may be written in a different order
    ''' than they were loaded.
    ''' </summary>
    Public Sub SaveWriter()
        Dim w As New XmlTextWriter(m_sfilename, Nothing)
        w.Formatting = Formatting.Indented
        w.WriteStartElement("appsettings")
        For Each de As DictionaryEntry In m_oitems
            Try
                w.WriteElementString(de.Key, de.Value)
            Catch ex As XmlException
                MsgBox(ex.Message)
            End Try
        Next
        w.WriteEndElement()
        w.Flush()
        w.Close()
    End Sub
    ''' <summary>
    ''' Builds the same flat appsettings document in memory and saves it over m_sfilename.
    ''' </summary>
    Public Sub SaveDom()
        Dim oDoc As New XmlDocument
        Dim oRoot As XmlElement = oDoc.createElement("appsettings")
        oDoc.AppendChild(oRoot)
        Dim oNode As XmlElement
        Dim de As DictionaryEntry
        For Each de In m_oitems
            oNode = oDoc.CreateElement(de.Key)
            oNode.InnerText = de.Value
            oRoot.AppendChild(oNode)
        Next
        oDoc.save(m_sfilename)
    End Sub

End Class
