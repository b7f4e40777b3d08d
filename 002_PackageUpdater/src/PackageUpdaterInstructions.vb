Imports System.Xml
Imports System.Xml.Schema
Imports C1.C1Zip

Imports System.IO

''' <summary>
''' Per-project instructions: the source and target folders, the program to start afterwards with
''' its arguments, and the font size. They are stored as one listen element.
''' </summary>
Public Class PackageUpdaterInstructions
    '
    '   Project updater instruction
    '
    '   When it is active, the Package updater can display the project it is working on.
    '   This file contains instructions for what must be done for the package end user not the customer.
    '
    Private MyName As String = "Package Updater"
    Private MyTargetInstallFolder As String = ""
    Private MyTargetProgramDataFolder As String = ""
    Private MyTargetMyDocsFolder As String = ""
    Private MySourceProjectFolder As String = ""
    Private MyCaller As String = ""
    Private MyCallerArgs As String = ""
    Public Property Name As String
        Get
            Return MyName
        End Get
        Set(value As String)
            MyName = value
        End Set
    End Property
    Public Property TargetInstallFolder As String
        Get
            Return MyTargetInstallFolder
        End Get
        Set(value As String)
            MyTargetInstallFolder = value
        End Set
    End Property
    Public Property TargetProgramDataFolder As String
        Get
            Return MyTargetProgramDataFolder
        End Get
        Set(value As String)
            MyTargetProgramDataFolder = value
        End Set
    End Property
    Public Property TargetMyDocsFolder As String
        Get
            Return MyTargetMyDocsFolder
        End Get
        Set(value As String)
            MyTargetMyDocsFolder = value
        End Set
    End Property
    Public Property SourceProjectFolder As String
        Get
            Return MySourceProjectFolder
        End Get
        Set(value As String)
            MySourceProjectFolder = value
        End Set
    End Property
    Public Property Caller As String ' File token to locate the end user program created by this project.
        Get
            Return MyCaller
        End Get
        Set(value As String)
            MyCaller = value
        End Set
    End Property
    Public Property CallerArgs As String ' Command line args to use with the caller when/if started
        Get
            Return MyCallerArgs
        End Get
        Set(value As String)
            MyCallerArgs = value
        End Set
    End Property
    Public Property FontSize As Single = 0 ' 0 = let program code set it. else value.


    Public Sub ClearData()
        ' Resets to the same defaults as the field initialisers. A load therefore starts from
        ' these, and any element absent from the file keeps its default.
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
        ClearData()
        ' A missing file returns False after the reset.
        If Not My.Computer.FileSystem.FileExists(FileToOpen) Then Return False

        ' Create the XmlSchemaSet class.
        Dim sc As New XmlSchemaSet()
        Dim xin As XmlSchema = New XmlSchema

        Dim Reader As XmlReader = XmlReader.Create(FileToOpen)
        Reader.Close()

        ' Create the XmlReaderSettings object.
        Dim settings As New XmlReaderSettings()

        ' Set the validation settings.
        settings.Schemas = sc
        settings.ValidationType = ValidationType.None

        ' Parse the file.
        Try
            ' Any parse or conversion error returns False. Fields read before
            ' the error keep their values, and the rest keep their defaults.
            Using reader2 As XmlReader = XmlReader.Create(FileToOpen, settings)
                XMLRead(reader2)
            End Using
        Catch e As XmlSchemaException
            Return False
        Catch e As XmlException
            Return False
        Catch e As Exception
            Return False
        End Try
        Return True
    End Function

    Public Function FileSave(ByVal FileNameWithPath As String, Optional ByVal IsARetry As Boolean = False) As Boolean

        Dim XWSettings As New XmlWriterSettings
        XWSettings.Indent = True

        Try
            Using Writer As XmlWriter = XmlWriter.Create(FileNameWithPath, XWSettings)
                XMLWrite(Writer)
                Writer.Flush()
            End Using
        Catch e As IO.IOException
            If Err.Number = 57 AndAlso Not IsARetry Then ' Device IO Error: Usually caused by already being open in excel.
                ' On error 57 the save retries once by calling itself, without any message. Other
                ' errors return False.
                Return FileSave(FileNameWithPath, True)
            Else
                Return False
            End If

        Catch e As Exception
            Return False
        End Try

        Return True
    End Function


#Region "XML"
    '
    Public Sub XMLWrite(Writer As XmlWriter)
        Writer.WriteStartElement("listen")
        Writer.WriteElementString("Name".ToLower, MyName)
        Writer.WriteElementString("SourceProjectFolder".ToLower, MySourceProjectFolder)
        Writer.WriteElementString("TargetInstallFolder".ToLower, MyTargetInstallFolder)
        Writer.WriteElementString("TargetProgramDataFolder".ToLower, MyTargetProgramDataFolder)
        Writer.WriteElementString("TargetMyDocsFolder".ToLower, MyTargetMyDocsFolder)
        Writer.WriteElementString("Caller".ToLower, MyCaller)
        Writer.WriteElementString("CallerArgs".ToLower, MyCallerArgs)
        ' Stored as hundredths in an integer, so 9.75 is written as 975. Int truncates: 10.125
        ' becomes 1012 and reloads as 10.12. A size of 0 or less is not written and reloads as 0.
        If FontSize > 0 Then
            Writer.WriteElementString("fontsize".ToLower, Int(FontSize * 100).ToString)
        End If
        Writer.WriteEndElement()
    End Sub
    Public Function XMLRead(reader As XmlReader) As Boolean

        ' Declare local variables to use within the XmlReader.
        Dim Element As String = ""
        Dim ExitTag As String = "listen"

        While reader.Read()
            Select Case reader.NodeType
                Case XmlNodeType.Element
                    ' The node is an element.
                    ' Content located within each Element node is stored within XmlReader.Value.
                    ' Storing this data in a temporary string avoids having XmlReader.Value overwritten by new ReadString calls.
                    Dim n As String = reader.Name
                    ' Remembers the last start tag for the next text node. Text of unrecognised
                    ' elements is ignored.
                    Element = reader.Name
                Case XmlNodeType.Text
                    ' The node is a text node.
                    Dim value As String = reader.Value
                    ' Now that the Value has been extracted, use conditional statements to determine the name of the temporary variable that stores it.
                    Select Case Element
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
                            ' Dividing by 100 undoes the write, so 975 reads back as 9.75. CSng on
                            ' non-numeric text throws and ends the load.
                            FontSize = CSng(value) / 100
                            ' Values under 8.25 become 0, meaning the program chooses the size.
                            ' Values over 24 are held at 24.
                            If FontSize < 8.25 Then FontSize = 0 ' minimum size.
                            If FontSize > 24 Then FontSize = 24
                    End Select
                ' Reading stops at the closing listen tag. The name comparison is case-sensitive.
                Case XmlNodeType.EndElement
                    ' An EndElement node indicates that the end of a closing tag has been reached.
                    If reader.Name = ExitTag Then Exit While
            End Select
        End While
        Return True
    End Function
#End Region


End Class
'
