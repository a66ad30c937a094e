Imports Microsoft.Win32
Imports System.IO
Imports System
Imports System.Drawing
Imports System.Xml
''' <summary>
''' Keeps name/value settings in an XML file whose root element is "appsettings", with one child
''' element per key, and reads single values from the registry.
''' </summary>
Public Class Settings

    Private m_sfilename As String
    Private m_oitems As Hashtable
    Private m_color As Color

#Region "Constructors"
    Public Sub New()
        ' The path is the base directory plus the domain's friendly name plus ".cfg", e.g.
        ' "C:\App\" & "tool.exe" & ".cfg" gives "C:\App\tool.exe.cfg".
        Me.FileName = System.AppDomain.CurrentDomain.BaseDirectory & System.AppDomain.CurrentDomain.FriendlyName & ".cfg"
    End Sub

    Public Sub New(ByVal filename As String)
        Me.FileName = filename
    End Sub
#End Region

#Region "Properties"


    Public Property FileName() As String
        Get
            Return m_sfilename
        End Get
        Set(ByVal Value As String)
            ' Setting the name always reloads, so any unsaved changes in Items are thrown away.
            m_sfilename = Value

            'When the filename is set, load the file's contents into the oitem Hashtable
            Me.LoadDom()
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

#End Region

#Region "Public Methods"

    ' Purpose: 从注册表中读取设置。
    ' Arguments: value 存储对象名
    'Results: value 对应的对象值

    Public Function GetRegItems(ByVal value As String)
        ' Returns Nothing, after showing a message box, when the key or the value cannot be read.
        Dim regValue As Object
        Dim RegKey As RegistryKey
        Dim path As String = "Software\MyRes\Config"

        Try

            RegKey = Registry.CurrentUser.OpenSubKey(path)

            regValue = RegKey.GetValue(value)
            RegKey.Close()

        Catch
            If Not RegKey Is Nothing Then RegKey.Close()
            MessageBox.Show("设置信息丢失！", "0", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Function

        End Try
        Return regValue

    End Function

    ' Purpose: This method uses the XmlTextReader to retrieve information from the settings file
    Public Sub loadreader()

        ' A repeated element name keeps the value of the last one.
        Me.m_oitems = New Hashtable

        Dim obj_xmltextreader As XmlTextReader
        Dim sKey As String

        Try
            obj_xmltextreader = New XmlTextReader(Me.FileName)
            While obj_xmltextreader.Read()
                Select Case obj_xmltextreader.NodeType
                    Case XmlNodeType.Element
                        If Not (obj_xmltextreader.Name = "appsettings") Then
                            ' An element with no text keeps Nothing as its value, whereas LoadDom
                            ' stores "".
                            Me.m_oitems.Item(obj_xmltextreader.Name) = Nothing
                            sKey = obj_xmltextreader.Name
                        End If

                    Case XmlNodeType.Text
                        Me.m_oitems.Item(sKey) = obj_xmltextreader.Value

                End Select
            End While
        Catch ex As Exception
        Finally
            obj_xmltextreader.Close()
            obj_xmltextreader = Nothing
        End Try
    End Sub

    ' Purpose: Uses the XmlDocument's XmlNode Objects to retrieve Element Values

    Public Sub LoadDom()

        ' Items is replaced first, so a missing or unreadable file leaves it empty rather than
        ' Nothing.
        Me.m_oitems = New Hashtable
        Dim obj_xmldoc As New XmlDocument
        Dim xNode As XmlNode

        Try
            obj_xmldoc.Load(Me.FileName)

            ' Children that are not elements, such as comments, are skipped; a repeated element
            ' name keeps the value of the last one.
            xNode = obj_xmldoc.DocumentElement.FirstChild
            While Not IsNothing(xNode)
                If xNode.NodeType = XmlNodeType.Element Then Me.m_oitems.Item(xNode.Name) = xNode.InnerText
                xNode = xNode.NextSibling
            End While

        Catch ex As Exception

        Finally

            obj_xmldoc = Nothing

        End Try

    End Sub


    ' Purpose: Saves to the XML File using the XmlTextWriter Object
    Public Sub SaveWriter()

        Dim obj_xmltextwriter As New XmlTextWriter(Me.m_sfilename, Nothing)
        With obj_xmltextwriter
            .Formatting = Formatting.Indented  'Tip: Use this property if you want to be able to open the XML in notepad.
        End With
        obj_xmltextwriter.WriteStartElement("appsettings")
        Dim oitem As DictionaryEntry
        For Each oitem In Me.m_oitems
            Try
                ' An XmlException skips only this key and the rest are still written.
                obj_xmltextwriter.WriteElementString(oitem.Key, oitem.Value)
            Catch xmlex As XmlException
                MsgBox(xmlex.Message)
            End Try
        Next 'each key   


        obj_xmltextwriter.WriteEndElement() 'end of appsettings
        obj_xmltextwriter.Flush()
        obj_xmltextwriter.Close()

    End Sub


    ' Purpose: Saves out the Items Hashtable using the XmlDocument Object
    Public Sub SaveDom()

        Dim obj_xmldoc As New XmlDocument
        Dim el_root As XmlElement
        Dim oitem As DictionaryEntry
        Dim el_specificElement As XmlElement

        el_root = obj_xmldoc.CreateElement("appsettings")
        obj_xmldoc.AppendChild(el_root)

        ' Hashtable order is unspecified, so the element order in the file can change on every
        ' save.
        For Each oitem In Me.m_oitems
            el_specificElement = obj_xmldoc.CreateElement(oitem.Key)
            el_specificElement.InnerText = oitem.Value
            el_root.AppendChild(el_specificElement)

        Next

        ' If any key is not a valid element name, CreateElement throws before this line and the
        ' file is left unchanged.
        obj_xmldoc.Save(Me.m_sfilename)

    End Sub

#End Region

End Class
