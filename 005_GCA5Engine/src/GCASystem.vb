Imports System.Xml

''' <summary>
''' The running system: the loaded libraries (keyed by lowercased file path), the open characters
''' and the current one, the keys handed to new characters and traits, and the character files
''' waiting to be opened. Library events are passed on to the program.
''' </summary>
Partial Public Class GCASystem

    Public Event LibraryFileNotFound As LibraryFileNotFoundEventHandler
    Public Event BookFileNotFound As BookFileNotFoundEventHandler
    Public Event LibraryRequested(ByVal FileNeeded As FileNeededOptions)
    Public Event MismatchedLibrary(ByVal LibraryNeeded As LibraryNeededOptions)
    Public Event CharactersPending()
    Public Event CharactersLoaded(ByVal NewChars As Party, ByVal FromBackup As Boolean, ByVal LoadedFilenames As Collection, ByVal PartyDataIncluded As Boolean)

    Public ReadOnly Property ProgramFolder As String
    Public ReadOnly Property AppDataFolder As String
    Public ReadOnly Property Portable As Boolean

    Public Property Libraries As New Collection
    Public Property Characters As New List(Of GCACharacter)
    Public Property CurChar As GCACharacter
    ''' <summary>
    ''' Party file XML blocks of the characters last opened from a party file, keyed by file name.
    ''' </summary>
    Public Property PartyXMLBlocks As New Collection
    ''' <summary>
    ''' Set to keep routine timing notices out of the log.
    ''' </summary>
    Public Property JustShutUp As Boolean = False

    Private pLastKey As Long = 0
    Private pPending As New Collection

    Public Sub New(ByVal ProgramFolder As String, ByVal AppDataFolder As String, ByVal Config As ConfigEngine, ByVal Portable As Boolean)
        Me.ProgramFolder = ProgramFolder
        Me.AppDataFolder = AppDataFolder
        Me.Portable = Portable
        Config.BaseProgramFolder = ProgramFolder
        Config.BaseAppDataFolder = AppDataFolder
        If Portable Then Config.BaseMyDocsFolder = ProgramFolder
        Config.Sys = Me
    End Sub

    ''' <summary>
    ''' Loads the engine's lookup data: list prefixes, book and launcher codes, unit conversions.
    ''' </summary>
    Public Sub InitSecondaryData()
        InitPrefixLists()
        InitBookCodes()
        InitUnitConversions()
        InitMetricUnits()
    End Sub

    Public Function NextKey() As Long
        pLastKey += 1
        Return pLastKey
    End Function

    ''' <summary>
    ''' The key after LastKey for a new trait of a character.
    ''' </summary>
    Public Function NextTraitKey(ByVal LastKey As Long) As Long
        Return LastKey + 1
    End Function

#Region "Libraries"
    Private Function LibraryKey(ByVal LibraryPath As String) As String
        Return ReturnFileNameWithFullyQualifiedPath(DFTypes.fDataSet, UserOrSysTypes.tUserOnly, LibraryPath).ToLower
    End Function

    ''' <summary>
    ''' The loaded library of that file, loading it first if needed.
    ''' </summary>
    Public Function AddLibrary(ByVal LibraryPath As String) As GCALibrary
        Return AddLibrary(LibraryPath, True)
    End Function

    Public Function AddLibrary_NoFastLoad(ByVal LibraryPath As String) As GCALibrary
        Return AddLibrary(LibraryPath, False)
    End Function

    Private Function AddLibrary(ByVal LibraryPath As String, ByVal UseFastFile As Boolean) As GCALibrary
        Dim Key As String = LibraryKey(LibraryPath)
        If Libraries.Contains(Key) Then Return CType(Libraries(Key), GCALibrary)
        Dim NewLibrary As New GCALibrary
        NewLibrary.UseFastFile = UseFastFile
        AddHandler NewLibrary.LibraryFileNotFound, AddressOf OnLibraryFileNotFound
        AddHandler NewLibrary.BookFileNotFound, AddressOf OnBookFileNotFound
        NewLibrary.LoadLibrary(ReturnFileNameWithFullyQualifiedPath(DFTypes.fDataSet, UserOrSysTypes.tUserOnly, LibraryPath))
        Libraries.Add(NewLibrary, Key)
        Return NewLibrary
    End Function

    Public Sub RemoveLibrary(ByVal LibraryPath As String)
        Dim Key As String = LibraryKey(LibraryPath)
        If Libraries.Contains(Key) Then Libraries.Remove(Key)
    End Sub

    Private Sub OnLibraryFileNotFound(ByVal Sender As GCALibrary, ByVal FileNeeded As FileNeededOptions)
        RaiseEvent LibraryFileNotFound(Sender, FileNeeded)
    End Sub

    Private Sub OnBookFileNotFound(ByVal Sender As GCALibrary, ByVal FileNeeded As FileNeededOptions)
        RaiseEvent BookFileNotFound(Sender, FileNeeded)
    End Sub
#End Region

#Region "Characters"
    ''' <summary>
    ''' Adds a new character on the default library (or on one the user picks), makes it current
    ''' and returns its 1-based position; 0 if no library could be had.
    ''' </summary>
    Public Function AddCharacter(Optional ByVal ChooseLibrary As Boolean = False) As Integer
        Dim LibraryPath As String = EngineConfig.DefaultLibrary
        If ChooseLibrary OrElse LibraryPath = "" Then
            Dim Request As New FileNeededOptions
            RaiseEvent LibraryRequested(Request)
            If Request.FileName = "" Then Return 0
            LibraryPath = Request.FileName
        End If
        Return AddCharacterWithLibrary(LibraryPath)
    End Function

    Public Function AddCharacterWithLibrary(ByVal LibraryPath As String) As Integer
        Dim CharLibrary As GCALibrary = AddLibrary(LibraryPath)
        If CharLibrary Is Nothing Then Return 0
        Return AddNewCharacter(New GCACharacter(Me, CharLibrary))
    End Function

    Private Function AddNewCharacter(ByVal NewChar As GCACharacter) As Integer
        Characters.Add(NewChar)
        CurChar = NewChar
        Return Characters.Count
    End Function

    ''' <summary>
    ''' Makes the character at that 1-based position current.
    ''' </summary>
    Public Function SetCurCharacter(ByVal Index As Integer) As Boolean
        If Index < 1 OrElse Index > Characters.Count Then Return False
        CurChar = Characters(Index - 1)
        Return True
    End Function

    Public Function GetParty() As Party
        Dim Result As New Party
        Result.Characters = New Collection
        For Each c As GCACharacter In Characters
            Result.Characters.Add(c)
        Next
        Result.Current = CurChar
        Return Result
    End Function

    ''' <summary>
    ''' The library a saved character file names (its library/name element), with its full path;
    ''' "" if it names none. A file that isn't XML (a GCA4 text file, a damaged file) gives Nothing.
    ''' </summary>
    Public Function LibraryOfCharacterFile(ByVal FileName As String) As String
        Try
            Using Reader As XmlReader = XmlReader.Create(FileName)
                If Reader.ReadToFollowing("library") AndAlso Reader.ReadToDescendant("name") Then
                    Return ReturnFileNameWithFullyQualifiedPath(DFTypes.fDataSet, UserOrSysTypes.tUserOnly, Reader.ReadElementContentAsString())
                End If
            End Using
        Catch ex As XmlException
            Return Nothing
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Opens character files (each on the library it names) and party files (.gca5party: the
    ''' character files with their console data; .gca4party: a character file a line), then raises
    ''' CharactersLoaded with the new characters. Characters opened AsReadOnly get no file name.
    ''' </summary>
    Public Sub FileOpen(ByVal FilesToLoad As Collection, Optional ByVal FromBackup As Boolean = False, Optional ByVal AsReadOnly As Boolean = False)
        Dim Loaded As New Party
        Dim LoadedNames As New Collection
        Dim PartyData As Boolean = False
        Loaded.Characters = New Collection
        PartyXMLBlocks = New Collection

        For Each FileName As String In FilesToLoad
            If FileName.ToLower.EndsWith(".gca5party") Then
                PartyData = True
                Using Reader As XmlReader = XmlReader.Create(FileName)
                    Do While Reader.ReadToFollowing("member")
                        Dim MemberFile As String = Reader.GetAttribute("file")
                        Dim Block As String = Reader.ReadInnerXml()
                        If MemberFile <> "" AndAlso OpenCharacterFile(MemberFile, FromBackup, AsReadOnly, Loaded) Then
                            If Not LoadedNames.Contains(MemberFile) Then LoadedNames.Add(MemberFile, MemberFile)
                            If Block <> "" AndAlso Not PartyXMLBlocks.Contains(MemberFile) Then PartyXMLBlocks.Add(Block, MemberFile)
                        End If
                    Loop
                End Using
            ElseIf FileName.ToLower.EndsWith(".gca4party") Then
                For Each MemberFile As String In IO.File.ReadAllLines(FileName)
                    MemberFile = MemberFile.Trim
                    If MemberFile <> "" AndAlso OpenCharacterFile(MemberFile, FromBackup, AsReadOnly, Loaded) Then
                        If Not LoadedNames.Contains(MemberFile) Then LoadedNames.Add(MemberFile, MemberFile)
                    End If
                Next
            ElseIf OpenCharacterFile(FileName, FromBackup, AsReadOnly, Loaded) Then
                If Not LoadedNames.Contains(FileName) Then LoadedNames.Add(FileName, FileName)
            End If
        Next
        Loaded.Current = CurChar
        RaiseEvent CharactersLoaded(Loaded, FromBackup, LoadedNames, PartyData)
    End Sub

    Private Function OpenCharacterFile(ByVal FileName As String, ByVal FromBackup As Boolean, ByVal AsReadOnly As Boolean, ByVal Loaded As Party) As Boolean
        If Not FileExists(FileName) Then
            Notify("File not found: " & FileName, Priority.Red)
            Return False
        End If
        Dim LibraryPath As String = LibraryOfCharacterFile(FileName)
        ' A .gca5 file that isn't XML: no library question; its reader reports the failed load and
        ' no character is added.
        Dim Unreadable As Boolean = LibraryPath Is Nothing AndAlso FileName.ToLower.EndsWith(".gca5")
        If Unreadable Then LibraryPath = If(CurChar Is Nothing, EngineConfig.DefaultLibrary, CurChar.Library.LibraryPath & CurChar.Library.LibraryFile)
        If LibraryPath = "" OrElse Not FileExists(LibraryPath) Then
            Dim Needed As New LibraryNeededOptions
            Needed.FileName = LibraryPath
            Needed.Message = "The library of " & FileName & " was not found."
            RaiseEvent MismatchedLibrary(Needed)
            If Needed.Canceled Then Return False
            ' The answer: 1 load with the current library, 2 choose another, 4 don't load.
            Select Case Needed.ResultChosen
                Case 1
                    LibraryPath = If(CurChar Is Nothing, EngineConfig.DefaultLibrary, CurChar.Library.LibraryPath & CurChar.Library.LibraryFile)
                Case 2
                    Dim Request As New FileNeededOptions
                    RaiseEvent LibraryRequested(Request)
                    LibraryPath = Request.FileName
                Case 4
                    Return False
                Case Else
                    LibraryPath = Needed.FileName
            End Select
            If LibraryPath = "" Then Return False
        End If
        Dim NewChar As New GCACharacter(Me, AddLibrary(LibraryPath), FileName, FromBackup)
        If Unreadable Then Return False
        If AsReadOnly Then NewChar.FileName = ""
        AddNewCharacter(NewChar)
        Loaded.Characters.Add(NewChar)
        Return True
    End Function

    ''' <summary>
    ''' Writes a party file: each open character's file, each with its own GM console cards (a
    ''' gmconsole block inside its member element, the block FileOpen keys by that file). A character
    ''' not yet shown in the Party view gets its card first, as the Party view gives it.
    ''' </summary>
    Public Sub WriteGCA5PartyFile(ByVal FileName As String, ByVal Console As GMConsoleManager)
        Dim Settings As New XmlWriterSettings
        Settings.Indent = True
        Using Writer As XmlWriter = XmlWriter.Create(FileName, Settings)
            Writer.WriteStartElement("party")
            For Each c As GCACharacter In Characters
                Writer.WriteStartElement("member")
                Writer.WriteAttributeString("file", c.FileName)
                If Console IsNot Nothing Then
                    Console.AddCharacterCard(c)
                    Dim Own As New GMConsoleManager
                    For Each Card As GMConsoleContainer In Console.Cards
                        If Card.Character Is c Then Own.AddCard(Card)
                    Next
                    Own.XMLWrite(Writer)
                End If
                Writer.WriteEndElement()
            Next
            Writer.WriteEndElement()
        End Using
    End Sub

    ''' <summary>
    ''' Writes a backup copy of every open character.
    ''' </summary>
    Public Sub SaveTempCharBackups()
        For Each c As GCACharacter In Characters
            c.SaveTempBackup()
        Next
    End Sub

    ''' <summary>
    ''' Deletes the backup copies written for the open characters.
    ''' </summary>
    Public Sub CleanUpTempFiles()
        For Each c As GCACharacter In Characters
            If c.TempBackupFileName <> "" AndAlso FileExists(c.TempBackupFileName) Then IO.File.Delete(c.TempBackupFileName)
        Next
    End Sub
#End Region

#Region "Pending character files"
    Public ReadOnly Property PendingCharacters As Collection
        Get
            Dim Result As New Collection
            For Each f As String In pPending
                Result.Add(f)
            Next
            Return Result
        End Get
    End Property

    Public Function HasPendingCharacters() As Boolean
        Return pPending.Count > 0
    End Function

    ''' <summary>
    ''' Queues a character file to open and raises CharactersPending.
    ''' </summary>
    Public Sub AddPendingCharacter(ByVal FileName As String)
        If Not pPending.Contains(FileName.ToLower) Then pPending.Add(FileName, FileName.ToLower)
        RaiseEvent CharactersPending()
    End Sub

    Public Sub RemovePendingCharacters(ByVal Done As Collection)
        For Each f As String In Done
            If pPending.Contains(f.ToLower) Then pPending.Remove(f.ToLower)
        Next
    End Sub
#End Region

End Class
