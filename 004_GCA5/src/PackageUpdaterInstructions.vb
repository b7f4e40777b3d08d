' Holds the settings a package updater needs (a display name, a source project folder, three
' target folders, a caller with its arguments and an optional font size) and moves them to and
' from a small XML file. FileSave writes them through XMLWrite as lowercase child elements of one
' listen element. FileLoad calls ClearData and then refills the fields through XMLRead. The
' element names in XMLWrite and XMLRead must stay matched, because XMLRead picks a field by
' comparing the last element name with the lowercase tag.
Imports System.Xml

Public Class PackageUpdaterInstructions
    ''' <summary>
    ''' ClearData restores this same default name, so the two values must be kept in step.
    ''' </summary>
    Private MyName As String = "Package Updater"
    Private MyTargetInstallFolder As String = ""
    Private MyTargetProgramDataFolder As String = ""
    Private MyTargetMyDocsFolder As String = ""
    Private MySourceProjectFolder As String = ""
    Private MyCaller As String = ""
    Private MyCallerArgs As String = ""
    Property Name() As String
        Get
            Return MyName
        End Get
        Set(ByVal value As String)
            MyName = value
        End Set
    End Property

    Property TargetInstallFolder() As String
        Get
            Return MyTargetInstallFolder
        End Get
        Set(ByVal value As String)
            MyTargetInstallFolder = value
        End Set
    End Property

    Property TargetProgramDataFolder() As String
        Get
            Return MyTargetProgramDataFolder
        End Get
        Set(ByVal value As String)
            MyTargetProgramDataFolder = value
        End Set
    End Property

    Property TargetMyDocsFolder() As String
        Get
            Return MyTargetMyDocsFolder
        End Get
        Set(ByVal value As String)
            MyTargetMyDocsFolder = value
        End Set
    End Property

    Property SourceProjectFolder() As String
        Get
            Return MySourceProjectFolder
        End Get
        Set(ByVal value As String)
            MySourceProjectFolder = value
        End Set
    End Property

    Property Caller() As String
        Get
            Return MyCaller
        End Get
        Set(ByVal value As String)
            MyCaller = value
        End Set
    End Property

    Property CallerArgs() As String
        Get
            Return MyCallerArgs
        End Get
        Set(ByVal value As String)
            MyCallerArgs = value
        End Set
    End Property
    ''' <summary>
    ''' Zero means no font size: XMLWrite then leaves the element out, and XMLRead sets zero for any
    ''' stored size below 8.25.
    ''' </summary>
    Property FontSize As Single = 0

    ''' <summary>
    ''' Puts every field back to its declared default, so a load starts from a known state.
    ''' </summary>
    Public Sub ClearData()
        MyName = "Package Updater"
        MySourceProjectFolder = ""
        MyTargetInstallFolder = ""
        MyTargetProgramDataFolder = ""
        MyTargetMyDocsFolder = ""
        MyCaller = ""
        MyCallerArgs = ""
        FontSize = 0
    End Sub

    Public Function FileLoad(ByVal FileToOpen As String) As Boolean

        ' Clearing first means a missing file returns False with defaults, not the previous
        ' contents; a parse error part way through still leaves the fields read before it.
        ClearData()
        If My.Computer.FileSystem.FileExists(FileToOpen) = False Then
            Return False
        End If

        Dim books As New System.Xml.Schema.XmlSchemaSet
        Dim catalogSchema As New System.Xml.Schema.XmlSchema
        ' This reader opens the file outside the Try, so an error while opening it reaches the
        ' caller rather than becoming False.
        Dim r As System.Xml.XmlReader = System.Xml.XmlReader.Create(FileToOpen)
        r.Close()
        Dim booksSettings = New System.Xml.XmlReaderSettings()
        booksSettings.Schemas = books
        ' With validation off, the empty schema set is never consulted, and only errors from
        ' reading the XML reach the catches.
        booksSettings.ValidationType = Xml.ValidationType.None

        Try
            Using booksReader As System.Xml.XmlReader = System.Xml.XmlReader.Create(FileToOpen, booksSettings)
                XMLRead(booksReader)
            End Using
        Catch e As System.Xml.Schema.XmlSchemaException
            Return False
        Catch ex As XmlException
            Return False
        Catch ex2 As Exception
            Return False
        End Try
        ' True only means the XML was read without an exception; a file with none of the expected
        ' elements still leaves the defaults.
        Return True
    End Function

    Public Function FileSave(ByVal FileNameWithPath As String, Optional ByVal IsARetry As Boolean = False) As Boolean

        'Save data from class into a file
        Dim settings As System.Xml.XmlWriterSettings = New System.Xml.XmlWriterSettings()
        settings.Indent = True

        Try
            Using XMLTextWriter As System.Xml.XmlWriter = XmlWriter.Create(FileNameWithPath, settings)
                XMLWrite(XMLTextWriter)
                XMLTextWriter.Flush()
            End Using
        Catch ex As IO.IOException
            ' An IOException with Err.Number 57 gets one more attempt; the retry passes IsARetry
            ' as True, so a second such failure returns False instead of recursing again.
            If Err.Number = 57 Then
                If IsARetry = True Then
                    Return False
                End If
                Return FileSave(FileNameWithPath, True)
            End If
            Return False
        Catch ex2 As Exception
            Return False
        End Try

        Return True
    End Function

    Public Sub XMLWrite(ByVal Writer As XmlWriter)
        Writer.WriteStartElement("listen")
        Writer.WriteElementString("Name".ToLower, MyName)
        Writer.WriteElementString("SourceProjectFolder".ToLower, MySourceProjectFolder)
        Writer.WriteElementString("TargetInstallFolder".ToLower, MyTargetInstallFolder)
        Writer.WriteElementString("TargetProgramDataFolder".ToLower, MyTargetProgramDataFolder)
        Writer.WriteElementString("TargetMyDocsFolder".ToLower, MyTargetMyDocsFolder)
        Writer.WriteElementString("Caller".ToLower, MyCaller)
        Writer.WriteElementString("CallerArgs".ToLower, MyCallerArgs)
        ' The size is stored times 100 as a whole number, truncated by Int; for example, 9.756 is
        ' written as "975".
        If FontSize > 0 Then Writer.WriteElementString("fontsize".ToLower, Int(FontSize * 100).ToString)
        Writer.WriteEndElement()
    End Sub
    Public Function XMLRead(ByVal reader As XmlReader) As Boolean
        Dim currenttag As String = ""
        Dim E_listen As String = "listen"

        While (reader.Read())
            Select Case reader.NodeType
                Case XmlNodeType.Element
                    ' Text is assigned by the most recent start element name, compared
                    ' case-sensitively, so a tag written as "Name" instead of "name" is ignored.
                    currenttag = reader.Name
                Case XmlNodeType.Text
                    Dim value As String = reader.Value
                    Select Case currenttag
                        Case "Name".ToLower
                            MyName = value
                        Case "SourceProjectFolder".ToLower
                            MySourceProjectFolder = value
                        Case "TargetInstallFolder".ToLower
                            MyTargetInstallFolder = value
                        Case "TargetMyDocsFolder".ToLower
                            MyTargetMyDocsFolder = value
                        Case "TargetProgramDataFolder".ToLower
                            MyTargetProgramDataFolder = value
                        Case "Caller".ToLower
                            MyCaller = value
                        Case "CallerArgs".ToLower
                            MyCallerArgs = value
                        Case "FontSize".ToLower
                            ' For example, "1200" gives 12, "700" gives 7, which falls below 8.25
                            ' and becomes 0, and "3000" gives 30, which is clamped to 24;
                            ' non-numeric text makes CSng throw, and FileLoad's catch turns that
                            ' into False.
                            FontSize = CSng(value) / 100
                            If FontSize < 8.25 Then FontSize = 0
                            If FontSize > 24 Then FontSize = 24

                    End Select
                Case XmlNodeType.EndElement
                    ' Reading stops at the closing listen tag, so nothing after it is read.
                    If reader.Name = E_listen Then
                        Exit While
                    End If
            End Select

        End While

        Return True
    End Function

End Class
