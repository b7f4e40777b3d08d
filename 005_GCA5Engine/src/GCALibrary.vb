Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Imports System.IO

<Serializable()> Partial Public Class GCALibrary
    'used for fast file to identify the version and if the file is a fast file

    'conditions for writing echo files
    Const EchoLogShort As Integer = 1
    Const EchoLogAll As Integer = 2

    Const InAds As Integer = 1
    Const InDisads As Integer = 2
    Const InQuirks As Integer = 3
    Const InPerks As Integer = 4
    Const InSkills As Integer = 5
    Const InSpells As Integer = 6
    Const InGroups As Integer = 7
    Const InBonus As Integer = 8
    Const InAuthor As Integer = 9
    Const InNewPackages As Integer = 18
    ''' <summary>
    ''' This shares the value 18 with InNewPackages, so the two cannot be told apart by value.
    ''' </summary>
    Const InTemplates As Integer = 18

    Public Event LibraryFileNotFound As LibraryFileNotFoundEventHandler
    Public Event BookFileNotFound As BookFileNotFoundEventHandler

    Private pLastKey As Long = 0

    Public ItemsByType As SystemTraitsByTypeCollection
    Public Items As SortedSystemTraitCollection
    Public Cats As SortedCatCollection

    Public Mods As SortedModCollection 'this collection defines active modifiers in the library; a system trait with the same name as a mod is still in the engine if the FF changes but a mod has to be authored in the library

    Public Groups As GroupsManager
    Public Lists As GroupedListManager

    Public Wizards As SortedSystemTraitCollection

    Public HitTables As Collection
    Public BonusClasses As Collection

    Public Bodies As Collection
    Public BodyImageReferences As Collection

    Public SkillTypes As List(Of SkillCosts)

    Public BasicDamageList As List(Of BasicDamage)
    Public DamageBreaks As List(Of DamageBreak)

    Public AllTraitTags As SortedTagRefCollection
    Public AllModifierTags As SortedTagRefCollection

    Public TriggerTags As Collection
    Public ResyncPreservedTags As Collection

    Public AllTargetTags As SortedTargetTagCollection

    Public StoredStrings As Dictionary(Of String, String)

    Public Symbols As Collection
    Public ViewportDefinitions As Collection

    Public Property Settings As LibrarySettings
    Public Property UseFastFile As Boolean = True
    Public Property FastFile As String = ""
    Public Property FastFileCRC As String = ""
    Public Property FastFileIndex As String = ""
    Public Property Name As String = "<Unnamed>"
    Public Property ReferenceLibrary As String = ""

    Private CustomTraitTabNames As Collection


    'Paths to data files are stored relative to the app or base install
    '  directory.  Their full path names are computed as necessary, and should
    '  not be stored.
    'Paths to library files are stored relative to the data file containing
    '  them.
    'When creating a path to anything other than a data file, the path of the
    '  preceding element is added to the beginning of the path as needed.
    Private MyDataFileCRC(0) As String
    Private MyDataFileSize(0) As Integer 'obsolete, required for backwards compatibility

    Private MyIndexCRC As String = ""
    Private MyIndexSize As Integer = 0
    Private MyFastCRC As String = ""
    Private MyFastSize As Integer = 0

    Private FilesCurrentlyLoaded As Collection

    'Paths to data files are stored relative to the app or base install
    '  directory.  Their full path names are computed as necessary, and should
    '  not be stored.
    'Paths to library files are stored relative to the data file containing
    '  them.
    'When creating a path to anything other than a data file, the path of the
    '  preceding element is added to the beginning of the path as needed.
    Private MyDataFiles(0) As String
    Private MyDataPaths(0) As String
    Private MyLibraryFile As String = ""
    Private MyLibraryPath As String = ""

    Private MyErrorState As Integer = 0

    Public ReadOnly Property DataFileCount() As Integer
        Get
            ' The arrays are 1-based and slot 0 is unused, so ReDim(0) means no data files and
            ' UBound is the count. For example, with three files UBound is 3.
            Return UBound(MyDataFiles, 1)
        End Get
    End Property

    Default Public ReadOnly Property DataFile(ByVal index As Integer) As String
        Get
            ' An index outside 1 to DataFileCount returns an empty string instead of throwing, and
            ' slot 0 is never returned.
            If index < 1 Or index > UBound(MyDataFiles, 1) Then
                Return ""
            End If
            Return MyDataFiles(index)
        End Get
    End Property

    Public ReadOnly Property DataPath(ByVal index As Integer) As String
        Get
            ' This uses the same 1-based rule as DataFile. It checks MyDataPaths on its own, so it
            ' relies on that array being sized to match MyDataFiles.
            If index < 1 Or index > UBound(MyDataPaths, 1) Then
                Return ""
            End If
            Return MyDataPaths(index)
        End Get
    End Property

    Public ReadOnly Property LibraryFile() As String
        Get
            Return MyLibraryFile
        End Get
    End Property

    Public ReadOnly Property LibraryPath() As String
        Get
            Return MyLibraryPath
        End Get
    End Property

    Public ReadOnly Property ShortName() As String
        Get
            Dim FileName As String = ""
            Dim PathName As String = ""
            ' Only the file part of Name is returned. The path part is discarded.
            ReturnFileNameAndPath(Name, FileName, PathName)
            Return FileName
        End Get
    End Property

    Public ReadOnly Property ErrorState() As Integer
        Get
            Return MyErrorState
        End Get
    End Property

    Public Function NewKey() As Long
        ' Keys start at 1 because the counter begins at 0. Clear and InitializeData never reset
        ' it, so keys stay unique for the life of this object.
        pLastKey = pLastKey + 1
        Return pLastKey
    End Function

    Private Sub InitializeData()
        Dim i As Integer

        ItemsByType = New SystemTraitsByTypeCollection
        ' This makes one bucket per type from InAds (1) to InStats (12), keyed "k" plus the
        ' number, so skills go under "k5". Types above InStats get no bucket.
        For i = 1 To InStats
            Dim newItems As New SortedSystemTraitCollection
            ItemsByType.Add(newItems, "k" & i)
        Next

        ' Settings is rebuilt from EngineConfig each time, so Clear discards any loaded library
        ' settings.
        Settings = New LibrarySettings(EngineConfig)

        InitDefaultViewportDefinitions()

        ' Each Init call below comes after the collection it is paired with is created.
        CustomTraitTabNames = New Collection
        InitDefaultTabNames()

        Items = New SortedSystemTraitCollection
        Cats = New SortedCatCollection
        Mods = New SortedModCollection
        Groups = New GroupsManager
        Lists = New GroupedListManager
        BonusClasses = New Collection
        Wizards = New SortedSystemTraitCollection
        HitTables = New Collection
        Bodies = New Collection
        BodyImageReferences = New Collection
        SkillTypes = New List(Of SkillCosts)
        BasicDamageList = New List(Of BasicDamage)
        DamageBreaks = New List(Of DamageBreak)
        StoredStrings = New Dictionary(Of String, String)
        Symbols = New Collection

        AllTraitTags = New SortedTagRefCollection
        AllModifierTags = New SortedTagRefCollection
        InitDefaultTagDefinitions()

        TriggerTags = New Collection
        InitTriggerTagNames()

        ResyncPreservedTags = New Collection
        InitResyncPreservedTags()

        ' Only the name, library and fast file fields are reset here. UseFastFile,
        ' ReferenceLibrary, MyErrorState, the CRC and size fields and pLastKey keep their values
        ' across Clear.
        MyLibraryFile = ""
        MyLibraryPath = ""
        Name = "<Unnamed>"
        FastFile = ""
        FastFileCRC = ""
        FastFileIndex = ""

        ReDim MyDataFiles(0)
        ReDim MyDataPaths(0)
    End Sub

    Public Sub Clear()
        InitializeData()
    End Sub

    Public Sub New()
        InitializeData()
    End Sub

    Public Sub New(ByVal LibraryWithPath As String)
        ' Initializing first means LoadLibrary fills freshly created collections.
        InitializeData()
        LoadLibrary(LibraryWithPath)
    End Sub

    Public Sub ChangeNameInfo(ByVal NewNameWithPath As String)
        ' Name holds the fully qualified path. The library file and path are then split from it,
        ' so all three stay consistent.
        Name = ReturnFileNameWithFullyQualifiedPath(DFTypes.fDataSet, UserOrSysTypes.tUserOnly, NewNameWithPath)
        ReturnFileNameAndPath(Name, MyLibraryFile, MyLibraryPath)
    End Sub

End Class
