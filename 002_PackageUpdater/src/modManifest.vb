''' <summary>
''' Holds one update package that is read from and written to a "package" XML element. That element
''' carries descriptive text, option flags, an optional single zip or setup file with its hash and
''' size, target folder strings and ActionItem entries. FileLoad clears every field and then streams
''' the file through XMLRead, while FileSave writes through XMLWrite and retries once when the
''' IOException has Err.Number 57. Folder strings that begin with one of the bracketed target tokens
''' set the flags exposed by the HasFilesFor properties. ClearProcessingData resets per-run state
''' before each pass, and the Priority values travel with each message sent to Notify.
''' </summary>
Public Enum Priority
    None
    Red
    Green
    Blue
    Orange
End Enum
''' <summary>
''' Stored in the "flag" element by member name and read back with Enum.Parse, so the text must
''' match a member name exactly or the parse throws an ArgumentException, which FileLoad's general
''' handler reports.
''' </summary>
Public Enum PackageFlag
    None
    Core
    Books
    Images
    Plugins
End Enum
Public Class UpdateManifest
    ''' <summary>
    ''' Prefixes tested with a case-sensitive StartsWith in XMLRead; for example "[Install
    ''' Folder]\Data" sets FilesForInstallFolder, while "[install folder]\Data" sets nothing.
    ''' </summary>
    Private Const MyDocsFolderTarget As String = "[MyDocs Folder]"
    Private Const InstallFolderTarget As String = "[Install Folder]"
    Private Const ProgramDataFolderTarget As String = "[ProgramData Folder]"
    ' the config file
    Private _Name As String = ""
    Private _Description As String = ""
    Private _UpdateNotes As String = ""
    Private _MoreInfoURL As String = ""
    Private _Flag As PackageFlag
    Private _IsOptional As Boolean = False
    Private _SingleZip As Boolean = False
    Private _IsMessageOnly As Boolean = False
    Private _RequiredVersion As String = ""
    Private _VersionIsNewer As Boolean = False
    Private _UseSetup As Boolean = False
    Private _SetupFile As String = ""
    Private _SetupFileArgs As String = ""
    ''' <summary>
    ''' Folder strings keyed by their lower-cased text, so two folders that differ only in case make
    ''' Collection.Add throw during a load.
    ''' </summary>
    Public FolderList As Collection
    ''' <summary>
    ''' ActionItem objects keyed by lower-cased LocalFile, so a duplicate local file name throws
    ''' during the load and FileLoad returns False.
    ''' </summary>
    Public ActionList As Collection
    Private _Credential As String
    Private _AlternateURL As String
    Private _ZipFile As String = ""
    ''' <summary>
    ''' Stays Nothing until ClearData creates it, so XMLRead's "hash" and "size" cases depend on
    ''' ClearData having run first, as FileLoad ensures.
    ''' </summary>
    Private _ZipHash As clsHashAndSize
    ''' <summary>
    ''' These three flags are only ever set to True in XMLRead and only reset in ClearData, so a
    ''' second XMLRead without a clear keeps the earlier True values.
    ''' </summary>
    Private FilesForProgramData As Boolean = False
    Private FilesForInstallFolder As Boolean = False
    Private FilesForMyDocsFolder As Boolean = False
    Private _RequiresCopyBot As Boolean = False
    Private _DownloadFilesError As Boolean

    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal Value As String)
            _Name = Value
        End Set
    End Property

    Public Property Description() As String
        Get
            Return _Description
        End Get
        Set(ByVal Value As String)
            _Description = Value
        End Set
    End Property

    Public Property UpdateNotes() As String
        Get
            Return _UpdateNotes
        End Get
        Set(ByVal Value As String)
            _UpdateNotes = Value
        End Set
    End Property

    Public Property MoreInfoURL() As String
        Get
            Return _MoreInfoURL
        End Get
        Set(ByVal Value As String)
            _MoreInfoURL = Value
        End Set
    End Property

    Public Property Flag() As PackageFlag
        Get
            Return _Flag
        End Get
        Set(ByVal Value As PackageFlag)
            _Flag = Value
        End Set
    End Property

    Public Property IsOptional() As Boolean
        Get
            Return _IsOptional
        End Get
        Set(ByVal Value As Boolean)
            _IsOptional = Value
        End Set
    End Property

    Public Property SingleZip() As Boolean
        Get
            Return _SingleZip
        End Get
        Set(ByVal Value As Boolean)
            _SingleZip = Value
        End Set
    End Property

    Public Property IsMessageOnly() As Boolean
        Get
            Return _IsMessageOnly
        End Get
        Set(ByVal Value As Boolean)
            _IsMessageOnly = Value
        End Set
    End Property

    Public Property RequiredVersion() As String
        Get
            Return _RequiredVersion
        End Get
        Set(ByVal Value As String)
            _RequiredVersion = Value
        End Set
    End Property

    Public Property VersionIsNewer() As Boolean
        Get
            Return _VersionIsNewer
        End Get
        Set(ByVal Value As Boolean)
            _VersionIsNewer = Value
        End Set
    End Property
    Public Property UseSetup() As Boolean
        Get
            Return _UseSetup
        End Get
        Set(ByVal Value As Boolean)
            _UseSetup = Value
        End Set
    End Property

    Public Property SetupFile() As String
        Get
            Return _SetupFile
        End Get
        Set(ByVal Value As String)
            _SetupFile = Value
        End Set
    End Property

    Public Property SetupFileArgs() As String
        Get
            Return _SetupFileArgs
        End Get
        Set(ByVal Value As String)
            _SetupFileArgs = Value
        End Set
    End Property

    Public Property Credential() As String
        Get
            Return _Credential
        End Get
        Set(ByVal Value As String)
            _Credential = Value
        End Set
    End Property

    Public Property AlternateURL() As String
        Get
            Return _AlternateURL
        End Get
        Set(ByVal Value As String)
            _AlternateURL = Value
        End Set
    End Property

    Public Property ZipFile() As String
        Get
            Return _ZipFile
        End Get
        Set(ByVal Value As String)
            _ZipFile = Value
        End Set
    End Property

    Public Property ZipHash() As clsHashAndSize
        Get
            Return _ZipHash
        End Get
        Set(ByVal Value As clsHashAndSize)
            _ZipHash = Value
        End Set
    End Property

    ''' <summary>
    ''' Lower-cases the name so that keys built from it match regardless of case; for example "Core
    ''' Files" gives "core files".
    ''' </summary>
    Public Function CollectionKey() As String
        Return Name.ToLower
    End Function

    ''' <summary>
    ''' Declared without an As clause, so this property returns an Object holding the Boolean.
    ''' </summary>
    Public ReadOnly Property HasFilesForProgramData()
        Get
            Return FilesForProgramData
        End Get
    End Property

    Public ReadOnly Property HasFilesForInstallFolder()
        Get
            Return FilesForInstallFolder
        End Get
    End Property
    Public ReadOnly Property HasFilesForMyDocsFolder()
        Get
            Return FilesForMyDocsFolder
        End Get
    End Property
    Public Property RequiresCopyBot() As Boolean
        Get
            Return _RequiresCopyBot
        End Get
        Set(ByVal Value As Boolean)
            _RequiresCopyBot = Value
        End Set
    End Property
    Public Property DownloadFilesError() As Boolean
        Get
            Return _DownloadFilesError
        End Get
        Set(value As Boolean)
            _DownloadFilesError = value
        End Set
    End Property
    ''' <summary>
    ''' Gives every field a known default and creates fresh collections and a fresh ZipHash;
    ''' RequiresCopyBot is the one field left as it was.
    ''' </summary>
    Public Sub ClearData()
        Name = ""
        Description = ""
        UpdateNotes = ""
        MoreInfoURL = ""
        Flag = PackageFlag.None
        Credential = ""
        AlternateURL = ""
        IsOptional = False
        SingleZip = False
        IsMessageOnly = False
        UseSetup = False
        SetupFile = ""
        SetupFileArgs = ""
        RequiredVersion = ""
        VersionIsNewer = False
        FolderList = New Collection
        ActionList = New Collection
        ZipFile = ""
        ZipHash = New clsHashAndSize
        FilesForProgramData = False
        FilesForInstallFolder = False
        FilesForMyDocsFolder = False
        DownloadFilesError = False
    End Sub
    ''' <summary>
    ''' Needs ActionList and AlternateURL to be set, which ClearData or a load guarantees, because
    ''' it enumerates the list and calls ToLower.
    ''' </summary>
    Public Sub ClearProcessingData()
        Dim item As ActionItem
        For Each item In ActionList
            item.ClearProcessingData()
        Next
        VersionIsNewer = False
        IsMessageOnly = False
        ' The comparison is on lower-cased text, so "Message Only" or "MESSAGE" both set
        ' IsMessageOnly, and any other value leaves it False after the reset above.
        If AlternateURL.ToLower = "message only" OrElse AlternateURL.ToLower = "message" Then IsMessageOnly = True
    End Sub
    ''' <summary>
    ''' Returns False instead of throwing; every failure is shown in a message box and also sent to
    ''' Notify.
    ''' </summary>
    Public Function FileLoad(ByVal FileToOpen As String) As Boolean
        ' Clearing happens before the existence check and the parse, so a failed load still leaves
        ' defaults plus whatever was read before the error.
        ClearData()

        Dim schema1 As System.Xml.Schema.XmlSchemaSet
        Dim settings As System.Xml.XmlReaderSettings

        schema1 = New System.Xml.Schema.XmlSchemaSet
        Dim schemaChanged As System.Xml.Schema.XmlSchema = New System.Xml.Schema.XmlSchema()

        settings = New System.Xml.XmlReaderSettings
        settings.Schemas = schema1
        ' With validation off, the empty schema set is never applied and the XML is only checked
        ' for being well formed.
        settings.ValidationType = Xml.ValidationType.None

        If Not My.Computer.FileSystem.FileExists(FileToOpen) Then
            Notify("The file '" & FileToOpen & "' was not found.", Priority.None, True)
            Return False
        End If
        Try
            ' The Using block closes the file even when XMLRead throws partway through.
            Using sreader As System.Xml.XmlReader = System.Xml.XmlReader.Create(FileToOpen, settings)
                XMLRead(sreader)
            End Using
        Catch Exp As System.Xml.Schema.XmlSchemaException
            MsgBox("FileLoad: XMLSchemaException: " & Err.Number & ": " & Exp.Message & vbCrLf & " Line: " & Exp.LineNumber & vbCrLf & "Stack Trace: " & vbCrLf & Exp.StackTrace)
            Notify("FileLoad: XMLSchemaException: " & Err.Number & ": " & Exp.Message & vbCrLf & " Line: " & Exp.LineNumber & vbCrLf & "Stack Trace: " & vbCrLf & Exp.StackTrace, Priority.None, True)
            Return False
        Catch Exp As System.Xml.XmlException
            MsgBox("FileLoad: XML.Exception: " & Err.Number & ": " & Exp.Message & vbCrLf & " Line: " & Exp.LineNumber & vbCrLf & "Stack Trace: " & vbCrLf & Exp.StackTrace)
            Notify("FileLoad: XML.Exception: " & Err.Number & ": " & Exp.Message & vbCrLf & " Line: " & Exp.LineNumber & vbCrLf & "Stack Trace: " & vbCrLf & Exp.StackTrace, Priority.None, True)
            Return False
        Catch Exp As Exception
            MsgBox("FileLoad: " & Err.Number & ": " & Exp.Message & vbCrLf & "Stack Trace: " & vbCrLf & Exp.StackTrace)
            Notify("FileLoad: " & Err.Number & ": " & Exp.Message & vbCrLf & "Stack Trace: " & vbCrLf & Exp.StackTrace, Priority.None, True)
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' IsARetry is set only by the recursive call below, which limits the retry to one extra
    ''' attempt.
    ''' </summary>
    Public Function FileSave(ByVal FileNameWithPath As String, Optional IsARetry As Boolean = False) As Boolean
        Dim settings As System.Xml.XmlWriterSettings
        settings = New System.Xml.XmlWriterSettings
        settings.Indent = True
        ' On the retry the "Saving file" header is not repeated, so the progress dots continue the
        ' same output line.
        If Not IsARetry Then
            Notify("Saving file: ", Priority.Blue, False)
            Notify(FileNameWithPath, Priority.None, True)
        End If
        Try
            Using xmlWrtr As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(FileNameWithPath, settings)
                XMLWrite(xmlWrtr)
                xmlWrtr.Flush()
            End Using
        Catch ioExp As System.IO.IOException
            ' Only error 57 is retried, once. Any other IOException is reported and returns False.
            If Err.Number = 57 Then
                ' a network error occured, usually the network hasn't loaded all the way yet
                ' so try again
                If IsARetry Then
                    ' Worked case: the first call fails with 57 and prints "Please wait...", then
                    ' the retry runs; if it fails with 57 again it prints "." and drops to the
                    ' error report, returning False.
                    Notify(".", Priority.Orange, False)
                Else
                    Notify("Please wait...", Priority.Orange, False)
                End If
                ' Refreshes the display so the wait text shows before the retry begins.
                NotifyRefresh()
                ' The retry's result is returned directly, so its success message or error report
                ' is the only one produced.
                If Not IsARetry Then Return FileSave(FileNameWithPath, True)
            End If
            Notify("Error saving: " & Err.Number & ": " & ioExp.Message & vbCrLf & "Stack Trace: " & vbCrLf & ioExp.StackTrace, Priority.Red, True)
            Return False
        Catch Exp As Exception
            Notify("Error saving: " & Err.Number & ": " & Exp.Message & vbCrLf & "Stack Trace: " & vbCrLf & Exp.StackTrace, Priority.Red, True)
            Return False
        End Try
        ' Reached only after the writer has been flushed and disposed without an exception.
        Notify("Saved.", Priority.Green, True)
        Return True
    End Function

    ''' <summary>
    ''' Element names are written in lower case to match the Select Case labels in XMLRead;
    ''' VersionIsNewer, RequiresCopyBot and DownloadFilesError are not written, so they do not
    ''' survive a save and load.
    ''' </summary>
    Public Sub XMLWrite(ByVal Writer As System.Xml.XmlWriter)
        Dim AI As ActionItem
        Dim InsertKey As String

        Writer.WriteStartElement("package")
        Writer.WriteElementString("name", Name)
        Writer.WriteElementString("description", Description)
        Writer.WriteElementString("updatenotes", UpdateNotes)
        Writer.WriteElementString("moreinfourl", MoreInfoURL)
        Writer.WriteElementString("flag", Flag.ToString)
        Writer.WriteElementString("credential", Credential)
        Writer.WriteElementString("alternateurl", AlternateURL)
        Writer.WriteElementString("optional", IsOptional.ToString)
        Writer.WriteElementString("singlezip", SingleZip.ToString)
        Writer.WriteElementString("ismessageonly", IsMessageOnly.ToString)
        Writer.WriteElementString("UseSetup".ToLower, UseSetup.ToString)
        Writer.WriteElementString("SetupFile".ToLower, SetupFile)
        Writer.WriteElementString("SetupFileArgs".ToLower, SetupFileArgs)
        Writer.WriteElementString("RequiredVersion".ToLower, RequiredVersion)
        ' The file, hash and size elements are written only for single-zip or setup packages;
        ' other packages keep their per-file data in their action items.
        If SingleZip = True OrElse UseSetup = True Then
            Writer.WriteElementString("file", ZipFile)
            Writer.WriteElementString("hash", ZipHash.Hash)
            Writer.WriteElementString("size", ZipHash.Size)
        End If

        For Each InsertKey In FolderList
            Writer.WriteElementString("folder", InsertKey)
        Next

        For Each AI In ActionList
            AI.XMLWrite(Writer)
        Next
        Writer.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Works as a streaming state machine: each Element node records its name, and the next Text
    ''' node is assigned to the field for that name. Elements with no text produce no Text node, so
    ''' for example "&lt;setupfile/&gt;" leaves SetupFile at its cleared value of "".
    ''' </summary>
    Public Function XMLRead(ByVal reader As System.Xml.XmlReader) As Boolean
        Dim elementname As String = ""
        Dim MainElement As String = "package"
        Dim InCharacters As String

        Dim NewAI As ActionItem
        FolderList = New Collection
        ActionList = New Collection

        While (reader.Read())
            Select Case reader.NodeType
                Case System.Xml.XmlNodeType.Element
                    Select Case reader.Name
                        Case "actionitem"
                            NewAI = New ActionItem
                            ' ActionItem.XMLRead advances this same reader through the action
                            ' item's own elements before control comes back here.
                            NewAI.XMLRead(reader)
                            ActionList.Add(NewAI, NewAI.LocalFile.ToLower)
                        Case Else
                            elementname = reader.Name
                    End Select
                Case System.Xml.XmlNodeType.Text
                    InCharacters = reader.Value

                    Select Case elementname
                        Case "name"
                            Name = InCharacters
                        Case "description"
                            Description = InCharacters
                        Case "updatenotes"
                            UpdateNotes = InCharacters
                        Case "moreinfourl"
                            MoreInfoURL = InCharacters
                        Case "flag"
                            Flag = System.Enum.Parse(GetType(PackageFlag), InCharacters)
                        Case "credential"
                            Credential = InCharacters
                        Case "alternateurl"
                            AlternateURL = InCharacters
                        Case "UseSetup".ToLower
                            ' CBool accepts the "True" and "False" text that Boolean.ToString
                            ' writes; any other text throws an InvalidCastException, which ends
                            ' the load.
                            UseSetup = CBool(InCharacters)
                        Case "SetupFile".ToLower
                            SetupFile = InCharacters
                        Case "SetupFileArgs".ToLower
                            SetupFileArgs = InCharacters
                        Case "RequiredVersion".ToLower
                            RequiredVersion = InCharacters
                        Case "optional"
                            IsOptional = CBool(InCharacters)
                        Case "singlezip"
                            SingleZip = CBool(InCharacters)
                        Case "ismessageonly"
                            IsMessageOnly = CBool(InCharacters)
                        Case "file"
                            ZipFile = InCharacters
                        Case "hash"
                            ZipHash.Hash = InCharacters
                        Case "size"
                            ZipHash.Size = InCharacters
                        Case "folder"
                            ' The three checks below are independent, so one folder string can
                            ' only match one prefix, while several folders can set several flags.
                            FolderList.Add(InCharacters, InCharacters.ToLower)
                            If InCharacters.StartsWith(ProgramDataFolderTarget) Then FilesForProgramData = True
                            If InCharacters.StartsWith(InstallFolderTarget) Then FilesForInstallFolder = True
                            If InCharacters.StartsWith(MyDocsFolderTarget) Then FilesForMyDocsFolder = True
                    End Select
                Case System.Xml.XmlNodeType.EndElement
                    ' The loop ends only at the closing package tag, so end tags of inner elements
                    ' are passed over and reading stops before any following package.
                    If reader.Name = MainElement Then Exit While
            End Select
        End While
        Return True
    End Function

    ''' <summary>
    ''' Applies the same UpdateThisItem value to every action item, for example to select all or
    ''' none.
    ''' </summary>
    Public Sub ChangeUpdateStatusForAllActionItems(ByVal NewStatus As Boolean)
        Dim AI As ActionItem
        For Each AI In ActionList
            AI.UpdateThisItem = NewStatus
        Next
    End Sub

    ''' <summary>
    ''' Counts the action items marked for update; an empty ActionList gives 0.
    ''' </summary>
    Public Function FilesToUpdateCount() As Integer
        Dim AI As ActionItem
        Dim Count As Integer = 0
        For Each AI In ActionList
            If AI.UpdateThisItem Then Count += 1
        Next
        Return Count
    End Function
End Class
