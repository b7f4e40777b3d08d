Imports GCA5Engine

''' <summary>
''' The engine set up as the program sets it up, over the shipped data copied beside the tests:
''' the system data folder is the program folder, the default library is libraries\default.gds.
''' </summary>
Module Shipped
    Private pSys As GCASystem

    Public ReadOnly Property Folder As String
        Get
            Return AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c, "\"c) & "\"
        End Get
    End Property

    Public Function Sys() As GCASystem
        If pSys Is Nothing Then
            Dim Config As ConfigEngine = modConstants.EngineConfig
            pSys = New GCASystem(Folder, Folder & "appdata\", Config, True)
            Config.BaseMyDocsFolder = Folder & "mydocs\"
            Config.DefaultLibrary = Folder & "libraries\default.gds"
            IO.Directory.CreateDirectory(Folder & "appdata")
            pSys.InitSecondaryData()
        End If
        Return pSys
    End Function

    ''' <summary>
    ''' A new character on the default library, as File/New makes it.
    ''' </summary>
    Public Function NewChar() As GCACharacter
        Sys().AddCharacter(False)
        Return Sys().CurChar
    End Function

    Public Function Trait(ByVal C As GCACharacter, ByVal Name As String, ByVal Type As TraitTypes) As GCATrait
        Dim i As Integer = C.ItemPositionByNameAndExt(Name, Type, 0)
        If i = 0 Then Return Nothing
        Return C.Items(i)
    End Function

    ''' <summary>
    ''' Adds the library trait of that name and type, as the library pane does.
    ''' </summary>
    Public Function Add(ByVal C As GCACharacter, ByVal Name As String, ByVal Type As TraitTypes) As GCATrait
        Dim L As GCALibrary = C.Library
        Dim i As Integer = L.ItemPositionByNameAndExt(Name, Type, 0)
        Dim Key As Long = C.AddItemFromSystem(L.Items(i).CollectionKey, "", False, False, False)
        Return C.Items("k" & Key)
    End Function
End Module
