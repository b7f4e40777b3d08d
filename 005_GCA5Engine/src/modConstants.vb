' Holds engine-wide shared state and the routines that fill it. This covers a running temporary
' key counter, version lookup from the loaded assemblies, numeric codes for trait lists, flags and
' formats, the trait prefix tables, book and launcher code dictionaries read from XML, and unit
' conversion tables. Each table is filled by its own Init routine, and the lookups that read a
' table assume that routine has already run. Book and launcher codes come from the system data
' folder into the System dictionaries. They are then copied into working dictionaries and overlaid
' by the user's files, and the working copies are what the XML writers save.
Option Strict On
Option Explicit On
Imports System.IO
Imports System.Xml

Public Module modConstants
    ''' <summary>
    ''' Shared configuration object. ReadBookCodes and both XML readers take the system data folder,
    ''' the user book folder and the verbose flag from it, so its paths must be set before
    ''' InitBookCodes runs.
    ''' </summary>
    Public WithEvents EngineConfig As New ConfigEngine

    ''' <summary>
    ''' Hands out increasing keys for the whole process. The Static counter keeps its value between
    ''' calls, so the first call returns 1, the next 2, and so on.
    ''' </summary>
    Public Function NewTempKey() As Long
        Static TempKey As Long = 0

        TempKey += 1
        Return TempKey
    End Function

    '#######################################################################################################
    '#######################################################################################################

#Region "Engine Version Routines"
    Public Function VersionLong() As String
        Dim i As Integer
        Dim VersionString As String = LongFormEngineVersion()

        i = InStr(VersionString, "=")
        If i > 0 Then
            VersionString = Mid(VersionString, i + 1)
        Else
            Return "5.0.0"
        End If

        Return VersionString
    End Function
    Public Function EngineVersion() As System.Version
        Dim VersionString As String = VersionLong()
        Dim VersionInfo As New Version

        Try
            VersionInfo = Version.Parse(VersionString)
        Catch ex As Exception
            VersionInfo = Version.Parse("5.0.0.0")
        End Try

        EngineVersion = VersionInfo
    End Function
    Public Function VersionIsNewerThanMe(ByVal TestVersionString As String) As Boolean
        Dim MyVersionInfo As Version = EngineVersion()
        Dim TestVersionInfo As System.Version

        Try
            TestVersionInfo = Version.Parse(TestVersionString)

        Catch ex As Exception
            Return False
        End Try

        ' Each level decides as soon as the two parts differ; only a tie moves on to the next,
        ' less significant part.
        If MyVersionInfo.Major > TestVersionInfo.Major Then Return False
        If MyVersionInfo.Major < TestVersionInfo.Major Then Return True
        If MyVersionInfo.Minor > TestVersionInfo.Minor Then Return False
        If MyVersionInfo.Minor < TestVersionInfo.Minor Then Return True
        ' At Build, equality also counts as not newer, so only a strictly higher test Build
        ' reaches the True below.
        If MyVersionInfo.Build >= TestVersionInfo.Build Then Return False

        VersionIsNewerThanMe = True
    End Function

    ''' <summary>
    ''' Builds a summary of each loaded engine assembly as "Name, Version=x.y.z.w", joining several
    ''' matches with "; ". VersionLong and EngineVersion both start from this text.
    ''' </summary>
    Public Function LongFormEngineVersion() As String
        Dim ReturnString As String = ""
        Dim Asm As System.Reflection.Assembly
        Dim AllAssemblies() As System.Reflection.Assembly
        Dim Appdom = AppDomain.CurrentDomain

        ' Loading by name puts the engine assembly into the domain's list before the scan below; a
        ' failed load throws out of this function.
        Appdom.Load("GCA5Engine")
        AllAssemblies = Appdom.GetAssemblies

        Dim ss As New ArrayList
        Dim r() As String

        For Each Asm In AllAssemblies
            ' Matches on the first ten characters of the full name, so any loaded assembly whose
            ' full name starts with that text is included.
            If Asm.FullName.Substring(0, 10) = "GCA5Engine" Then
                ReDim r(0)
                r = Asm.FullName.Split(","c)
                ss.Add(r(0) + "," + r(1))
            End If
        Next

        Dim i As Integer
        For i = 0 To ss.Count - 1
            ' The separator is added before every entry except the first. With no matches the
            ' result stays an empty string.
            If i > 0 Then ReturnString += "; "
            ReturnString += ss(i).ToString
        Next

        LongFormEngineVersion = ReturnString
    End Function
#End Region

    '#######################################################################################################
    '#######################################################################################################

#Region "Prefix List and Routines for Parsing the Prefixes"

    Public Const ProgramName = "GURPS Character Assistant"
    Public Const Copyright As String = "Program code is copyright © 1995-2022 by Dana Whitfield. " & _
                        "All data files, graphics, and other GURPS-specific content is copyright " & _
                        "© 2005 and other years by Contoso Publishing Corp. GURPS and the all-seeing " & _
                        "pyramid are registered trademarks of Contoso Publishing Corp. All rights reserved."

    Public Const CompanyFolderName = "Contoso Publishing"
    Public Const AppFolderName = "GURPS Character Assistant 5"
    Public Const IniFile = "gca.ini"
    Public Const LinksFile = "gcalinks.ini"
    Public Const CRCFile = "gcacheck.crc"
    Public Const AliasFile = "gcaaliaslist.ini"
    Public Const DefaultExtension = ".gca5"

    Public Const MathChars = "()+-/*=><&|^\"
    ''' <summary>
    ''' The folder suffixes end in a backslash, so a file name can be appended to them directly.
    ''' </summary>
    Public Const BooksFolderExt As String = "books\"
    Public Const LibrariesFolderExt As String = "libraries\"
    Public Const CharactersFolderExt As String = "characters\"
    Public Const ImagesFolderExt As String = "images\"
    Public Const PluginsFolderExt As String = "plugins\"


    ''' <summary>
    ''' List-type codes. Several names share a value: Stats and Attributes are 1, Ads and Advantages
    ''' 4, Disads and Disadvantages 6, Packages and Templates 12. Either spelling therefore selects
    ''' the same list, and prefixListRef stores these numbers.
    ''' </summary>
    Public Const StatsOther = 0
    Public Const Stats = 1
    Public Const Attributes = 1
    Public Const Languages = 2
    Public Const Cultures = 3
    Public Const Ads = 4
    Public Const Advantages = 4
    Public Const Perks = 5
    Public Const Disads = 6
    Public Const Disadvantages = 6
    Public Const Quirks = 7
    Public Const Features = 8
    Public Const Skills = 9
    Public Const Spells = 10
    Public Const Equipment = 11
    Public Const Packages = 12
    Public Const Templates = 12
    ''' <summary>
    ''' LastItemType matches the highest list code, 12, which Packages and Templates also use.
    ''' </summary>
    Public Const LastItemType = 12
    ''' <summary>
    ''' Mods sits at 112, outside the 0 to 12 range used by the list codes, so it cannot collide
    ''' with any of them.
    ''' </summary>
    Public Const Mods = 112

    Public Const BonusAdd = 1
    Public Const BonusMult = 2
    Public Const BonusStatic = 3
    Public Const BonusStaticMult = 4

    Public Const tString = 0
    Public Const tNumeric = 1

    Public Const GE = 1
    Public Const LE = 2
    Public Const NE = 3
    Public Const ET = 4
    Public Const GT = 5
    Public Const LT = 6
    Public Const NS = 7

    ''' <summary>
    ''' Each flag is a single bit, so flags combine with Or and are tested with And. For example,
    ''' flagAdding Or flagNoNeeds is &amp;H808, and &amp;H808 And flagDoNotOwn is 0.
    ''' </summary>
    Public Const flagSysRecommended As Integer = &H1
    Public Const flagSysSpecialCase As Integer = &H2
    Public Const flagAdding As Integer = &H8
    Public Const flagDoNotOwn As Integer = &H400
    Public Const flagNoNeeds As Integer = &H800
    Public Const flagRandomized As Integer = &H10000
    Public Const FlagJustLoadedFromGCA4 As Integer = &H8000 ' 32768

    Public Const TabooChecking As Integer = &H1

    ''' <summary>
    ''' All, SysOnly and CharOnly are likewise the bits 1, 2 and 4, and can be combined in one
    ''' value.
    ''' </summary>
    Public Const All As Integer = &H1
    Public Const SysOnly As Integer = &H2
    Public Const CharOnly As Integer = &H4

    ''' <summary>
    ''' Both are .NET custom numeric format strings. The money pattern turns 1234.5 into "1,234.50"
    ''' and the weight pattern turns 1234.56 into "1,234.6", using the current culture's separators.
    ''' </summary>
    Public Const DefaultMoneyFormat As String = "#,##0.00"
    Public Const DefaultWeightFormat As String = "#,0.0"

    ''' <summary>
    ''' The working formats start at the defaults but are plain public fields, so other code can
    ''' change them at run time while the constants keep the original patterns.
    ''' </summary>
    Public MoneyFormat As String = DefaultMoneyFormat
    Public WeightFormat As String = DefaultWeightFormat

    Public Const SysDropFormat As String = "GCA5.SystemTrait"

    Public AllUnassignedItemsText As String = "All unassigned items"

    ''' <summary>
    ''' Four parallel arrays: index i in each one describes the same prefix, so an entry must be
    ''' written to all four at the same index.
    ''' </summary>
    Public prefixName() As String
    Public prefixDefValue() As String
    Public prefixListRef() As Integer
    Public prefixTraitTypes() As TraitTypes

    Public Sub InitPrefixLists()
        ' prefixes are used to "adorn" the name of a trait or any string
        ' in the code, that is, as in <prefix>:Trait where the prefix is
        ' inserted before the trait name to indicate the type of attribute
        ' or list to search for a given name.

        ReDim prefixName(41)
        ReDim prefixListRef(41)
        ReDim prefixTraitTypes(41)
        ReDim prefixDefValue(41)

        ' Each ReDim above gives 42 slots, 0 to 41. Slot 0 stays empty and the 41 rows below fill
        ' 1 to 41 exactly, so adding a prefix means raising all four bounds, or the write runs
        ' past the end.
        Dim i As Integer = 0

        ' Each row advances i before writing, so the first row lands at index 1. SK defaults to
        ' "baselevel" while SK_RL uses "level", and SP and SP_RL split the same way.
        i += 1 : prefixName(i) = "SK" : prefixListRef(i) = Skills : prefixTraitTypes(i) = TraitTypes.Skills : prefixDefValue(i) = "baselevel"
        i += 1 : prefixName(i) = "AD" : prefixListRef(i) = Advantages : prefixTraitTypes(i) = TraitTypes.Ads : prefixDefValue(i) = "level"
        i += 1 : prefixName(i) = "DI" : prefixListRef(i) = Disadvantages : prefixTraitTypes(i) = TraitTypes.Disads : prefixDefValue(i) = "level"
        i += 1 : prefixName(i) = "PO" : prefixListRef(i) = Perks : prefixTraitTypes(i) = TraitTypes.Perks : prefixDefValue(i) = "level"
        ' ST and AT both point at the Stats list, as STAT and STATS do below. An alias simply
        ' repeats another row's list code, trait type and default value.
        i += 1 : prefixName(i) = "ST" : prefixListRef(i) = Stats : prefixTraitTypes(i) = TraitTypes.Stats : prefixDefValue(i) = "score"
        i += 1 : prefixName(i) = "AT" : prefixListRef(i) = Stats : prefixTraitTypes(i) = TraitTypes.Stats : prefixDefValue(i) = "score"
        i += 1 : prefixName(i) = "EQ" : prefixListRef(i) = Equipment : prefixTraitTypes(i) = TraitTypes.Equipment : prefixDefValue(i) = "cost"
        i += 1 : prefixName(i) = "CU" : prefixListRef(i) = Cultures : prefixTraitTypes(i) = TraitTypes.Cultures : prefixDefValue(i) = "level"
        i += 1 : prefixName(i) = "LA" : prefixListRef(i) = Languages : prefixTraitTypes(i) = TraitTypes.Languages : prefixDefValue(i) = "level"

        i += 1 : prefixName(i) = "ADS" : prefixListRef(i) = Advantages : prefixTraitTypes(i) = TraitTypes.Ads : prefixDefValue(i) = "level"
        i += 1 : prefixName(i) = "STAT" : prefixListRef(i) = Stats : prefixTraitTypes(i) = TraitTypes.Stats : prefixDefValue(i) = "score"
        i += 1 : prefixName(i) = "STATS" : prefixListRef(i) = Stats : prefixTraitTypes(i) = TraitTypes.Stats : prefixDefValue(i) = "score"
        i += 1 : prefixName(i) = "DISAD" : prefixListRef(i) = Disadvantages : prefixTraitTypes(i) = TraitTypes.Disads : prefixDefValue(i) = "level"
        i += 1 : prefixName(i) = "DISADS" : prefixListRef(i) = Disadvantages : prefixTraitTypes(i) = TraitTypes.Disads : prefixDefValue(i) = "level"
        i += 1 : prefixName(i) = "QU" : prefixListRef(i) = Quirks : prefixTraitTypes(i) = TraitTypes.Quirks : prefixDefValue(i) = "level"
        i += 1 : prefixName(i) = "QUIRK" : prefixListRef(i) = Quirks : prefixTraitTypes(i) = TraitTypes.Quirks : prefixDefValue(i) = "level"
        i += 1 : prefixName(i) = "QUIRKS" : prefixListRef(i) = Quirks : prefixTraitTypes(i) = TraitTypes.Quirks : prefixDefValue(i) = "level"
        ' POWER and POWERS map to the Perks list and type, with the same row values as PO, PE,
        ' PERK and PERKS.
        i += 1 : prefixName(i) = "POWER" : prefixListRef(i) = Perks : prefixTraitTypes(i) = TraitTypes.Perks : prefixDefValue(i) = "level"
        i += 1 : prefixName(i) = "POWERS" : prefixListRef(i) = Perks : prefixTraitTypes(i) = TraitTypes.Perks : prefixDefValue(i) = "level"
        i += 1 : prefixName(i) = "PE" : prefixListRef(i) = Perks : prefixTraitTypes(i) = TraitTypes.Perks : prefixDefValue(i) = "level"
        i += 1 : prefixName(i) = "PERK" : prefixListRef(i) = Perks : prefixTraitTypes(i) = TraitTypes.Perks : prefixDefValue(i) = "level"
        i += 1 : prefixName(i) = "PERKS" : prefixListRef(i) = Perks : prefixTraitTypes(i) = TraitTypes.Perks : prefixDefValue(i) = "level"
        i += 1 : prefixName(i) = "SK_RL" : prefixListRef(i) = Skills : prefixTraitTypes(i) = TraitTypes.Skills : prefixDefValue(i) = "level"
        i += 1 : prefixName(i) = "SKILLS" : prefixListRef(i) = Skills : prefixTraitTypes(i) = TraitTypes.Skills : prefixDefValue(i) = "baselevel"
        i += 1 : prefixName(i) = "SP" : prefixListRef(i) = Spells : prefixTraitTypes(i) = TraitTypes.Spells : prefixDefValue(i) = "baselevel"
        i += 1 : prefixName(i) = "SP_RL" : prefixListRef(i) = Spells : prefixTraitTypes(i) = TraitTypes.Spells : prefixDefValue(i) = "level"
        i += 1 : prefixName(i) = "SPELLS" : prefixListRef(i) = Spells : prefixTraitTypes(i) = TraitTypes.Spells : prefixDefValue(i) = "baselevel"
        i += 1 : prefixName(i) = "EQUIP" : prefixListRef(i) = Equipment : prefixTraitTypes(i) = TraitTypes.Equipment : prefixDefValue(i) = "cost"

        ' All the package, template and meta-trait spellings map to list code 12 and
        ' TraitTypes.Packages, with "level" as their default value.
        i += 1 : prefixName(i) = "PA" : prefixListRef(i) = Packages : prefixTraitTypes(i) = TraitTypes.Packages : prefixDefValue(i) = "level"
        i += 1 : prefixName(i) = "PACKAGE" : prefixListRef(i) = Packages : prefixTraitTypes(i) = TraitTypes.Packages : prefixDefValue(i) = "level"
        i += 1 : prefixName(i) = "TE" : prefixListRef(i) = Packages : prefixTraitTypes(i) = TraitTypes.Packages : prefixDefValue(i) = "level"
        i += 1 : prefixName(i) = "TEMPLATE" : prefixListRef(i) = Packages : prefixTraitTypes(i) = TraitTypes.Packages : prefixDefValue(i) = "level"
        i += 1 : prefixName(i) = "TEMPLATES" : prefixListRef(i) = Packages : prefixTraitTypes(i) = TraitTypes.Packages : prefixDefValue(i) = "level"

        i += 1 : prefixName(i) = "METATRAIT" : prefixListRef(i) = Packages : prefixTraitTypes(i) = TraitTypes.Packages : prefixDefValue(i) = "level"
        i += 1 : prefixName(i) = "METATRAITS" : prefixListRef(i) = Packages : prefixTraitTypes(i) = TraitTypes.Packages : prefixDefValue(i) = "level"
        i += 1 : prefixName(i) = "META-TRAIT" : prefixListRef(i) = Packages : prefixTraitTypes(i) = TraitTypes.Packages : prefixDefValue(i) = "level"
        i += 1 : prefixName(i) = "META-TRAITS" : prefixListRef(i) = Packages : prefixTraitTypes(i) = TraitTypes.Packages : prefixDefValue(i) = "level"
        i += 1 : prefixName(i) = "META" : prefixListRef(i) = Packages : prefixTraitTypes(i) = TraitTypes.Packages : prefixDefValue(i) = "level"

        ' The feature spellings close the table; this row is index 41, the last slot the ReDim
        ' bounds allow.
        i += 1 : prefixName(i) = "FE" : prefixListRef(i) = Features : prefixTraitTypes(i) = TraitTypes.Features : prefixDefValue(i) = "level"
        i += 1 : prefixName(i) = "FEATURE" : prefixListRef(i) = Features : prefixTraitTypes(i) = TraitTypes.Features : prefixDefValue(i) = "level"
        i += 1 : prefixName(i) = "FEATURES" : prefixListRef(i) = Features : prefixTraitTypes(i) = TraitTypes.Features : prefixDefValue(i) = "level"
    End Sub
#End Region

    '#######################################################################################################
    '#######################################################################################################

#Region "Known Book Codes and Functions to Acquire Them From the Records"

    ''' <summary>
    ''' The working tables hold system entries overlaid by user entries, while the System tables
    ''' keep only what came from the system data folder. All four stay Nothing until InitBookCodes
    ''' runs.
    ''' </summary>
    Public BookCodes As Dictionary(Of String, BookRef)
    Public LaunchCodes As Dictionary(Of String, LauncherRef)
    Public SystemBookCodes As Dictionary(Of String, BookRef)
    Public SystemLaunchCodes As Dictionary(Of String, LauncherRef)

    ''' <summary>
    ''' Replaces all four dictionaries before reading, so a second call discards everything loaded
    ''' or changed in memory since the first.
    ''' </summary>
    Public Sub InitBookCodes()
        BookCodes = New Dictionary(Of String, BookRef)
        SystemBookCodes = New Dictionary(Of String, BookRef)
        LaunchCodes = New Dictionary(Of String, LauncherRef)
        SystemLaunchCodes = New Dictionary(Of String, LauncherRef)

        ReadBookCodes()
    End Sub

    ''' <summary>
    ''' Receives problems found while parsing an .xsd schema file. The message carries the exception
    ''' text and its line number and goes to Notify at Red priority.
    ''' </summary>
    Private Sub XMLSchemaReadingHandler( _
            ByVal sender As Object, ByVal e As System.Xml.Schema.ValidationEventArgs)
        Dim WarningMessage As String = e.Exception.ToString + vbLf + "line: " + CStr(e.Exception.LineNumber)

        Notify(WarningMessage, Priority.Red)
    End Sub
    ''' <summary>
    ''' This handler is registered on the reader settings, so schema validation errors in a data
    ''' file arrive here instead of being thrown, and reading continues with the next node.
    ''' </summary>
    Private Sub XMLValidationCallBack( _
        ByVal sender As Object, ByVal e As System.Xml.Schema.ValidationEventArgs)
        ' This is called on a parsing error.
        Notify(String.Format("XMLValidationCallBack: Read Validation Error: {0}", e.Message), Priority.Red)
    End Sub
    ''' <summary>
    ''' The order matters. The system files fill the System tables, those are copied into the
    ''' working tables, and only then are the user files read into the copies. A user entry with an
    ''' existing key therefore replaces the system one in BookCodes, while SystemBookCodes keeps the
    ''' original. The function returns True in every case.
    ''' </summary>
    Private Function ReadBookCodes() As Boolean
        Dim FNWP As String = EngineConfig.BaseSystemDataFolder + "bookcodes.xml"

        ' Only these system reads pass the verbose flag. The user reads below use the default
        ' False, so replaced-entry messages appear only for duplicates inside the system files
        ' themselves.
        If Not XMLReadBookCodes(FNWP, SystemBookCodes, EngineConfig.VerboseBookProcessing) Then Notify("The system version of 'bookcodes.xml' file was not found. GCA will not know what books go with what page number codes.", Priority.None)

        FNWP = EngineConfig.BaseSystemDataFolder + "launchcodes.xml"

        If Not XMLReadLaunchCodes(FNWP, SystemLaunchCodes, EngineConfig.VerboseBookProcessing) Then Notify("The system version of 'launchcodes.xml' file was not found. GCA will not have sample launch strings for how to launch PDFs from page number codes.", Priority.None)

        ' This establishes bookcodes populated with the system data directory book codes.
        BookCodes = CopyBookCodes(SystemBookCodes)
        ' The copies are newly created BookRef and LauncherRef objects, distinct from those in the
        ' System tables.
        LaunchCodes = CopyLaunchCodes(SystemLaunchCodes)

        ' Now, if there is a bookcodes.xml in the user database,
        ' we want to add any codes the user puts in here.
        FNWP = EngineConfig.UserBookBin + "bookcodes.xml"

        ' A missing user file makes the reader return False, which is ignored here, so the working
        ' table stays equal to the system copy.
        XMLReadBookCodes(FNWP, BookCodes)

        ' Now, if there is a launchcodes.xml in the user database,
        ' we want to add any codes the user puts in here.
        FNWP = EngineConfig.UserBookBin + "launchcodes.xml"

        XMLReadLaunchCodes(FNWP, LaunchCodes)

        Return True
    End Function
    ''' <summary>
    ''' Builds a new dictionary of fresh BookRef objects filled by CopyTo, keyed by each copy's
    ''' DictionaryKey rather than the source key. If two copies report the same key, Add throws
    ''' ArgumentException. An empty source gives an empty dictionary.
    ''' </summary>
    Public Function CopyBookCodes(ByVal SourceBookCodes As Dictionary(Of String, BookRef)) As Dictionary(Of String, BookRef)
        Dim CP As Dictionary(Of String, BookRef) = New Dictionary(Of String, BookRef)
        Dim BR As BookRef
        Dim Entry As KeyValuePair(Of String, BookRef)

        For Each Entry In SourceBookCodes
            BR = New BookRef
            SourceBookCodes(Entry.Key).CopyTo(BR)
            CP.Add(BR.DictionaryKey, BR)
        Next

        Return CP
    End Function
    ''' <summary>
    ''' Follows the same pattern as CopyBookCodes, for LauncherRef objects keyed by their
    ''' DictionaryKey.
    ''' </summary>
    Public Function CopyLaunchCodes(ByVal SourceLaunchCodes As Dictionary(Of String, LauncherRef)) As Dictionary(Of String, LauncherRef)
        Dim CP As Dictionary(Of String, LauncherRef) = New Dictionary(Of String, LauncherRef)
        Dim L As LauncherRef
        Dim Entry As KeyValuePair(Of String, LauncherRef)

        For Each Entry In SourceLaunchCodes
            L = New LauncherRef
            SourceLaunchCodes(Entry.Key).CopyTo(L)
            CP.Add(L.DictionaryKey, L)
        Next

        Return CP
    End Function

    ''' <summary>
    ''' Reads every "book" element of one XML file into BookDictionary. Both system and user files
    ''' are checked against the bookcodes.xsd schema from the system data folder. Returns False only
    ''' when the data file does not exist. Read or XML errors are shown and logged but still return
    ''' True, and any books added before the error remain in the dictionary.
    ''' </summary>
    Private Function XMLReadBookCodes(ByVal FileNameWithPath As String, _
                ByVal BookDictionary As Dictionary(Of String, BookRef), _
                Optional ByVal Verbose As Boolean = False) As Boolean
        Dim XSS As System.Xml.Schema.XmlSchemaSet = New System.Xml.Schema.XmlSchemaSet
        Dim XS As New System.Xml.Schema.XmlSchema
        ' The schema file must be readable: it is opened before the data file's existence is
        ' checked, so a missing .xsd throws here even when there is nothing to read.
        Dim XSR As System.Xml.XmlReader = XmlReader.Create(EngineConfig.BaseSystemDataFolder + "bookcodes.xsd")
        Dim SVEH As System.Xml.Schema.ValidationEventHandler
        Dim B As BookRef
        Dim ExistingB As BookRef

        SVEH = AddressOf XMLSchemaReadingHandler
        XS = System.Xml.Schema.XmlSchema.Read(XSR, SVEH)
        XSR.Close()
        XSS.Add(XS)

        Dim settings As XmlReaderSettings = New XmlReaderSettings()
        settings.Schemas = XSS
        ' Auto conformance lets the reader accept a fragment as well as a whole document.
        ' ValidationType.Schema checks each node against the schema set loaded above.
        settings.ConformanceLevel = ConformanceLevel.Auto
        settings.ValidationType = ValidationType.Schema
        AddHandler settings.ValidationEventHandler, AddressOf XMLValidationCallBack

        If Not (FileExists(FileNameWithPath)) Then Return False

        Try
            Using reader As XmlReader = XmlReader.Create(FileNameWithPath, settings)
                While reader.Read()
                    Select Case reader.NodeType
                        Case XmlNodeType.Element
                            Select Case reader.Name
                                Case "book"
                                    B = New BookRef
                                    ' BookRef.XMLRead decides whether the element produced a
                                    ' usable record; a False result drops it without touching the
                                    ' dictionary.
                                    If B.XMLRead(reader) Then
                                        ' On a duplicate key the new record wins, but if it loaded
                                        ' no URL of its own it takes over the URL of the record it
                                        ' replaces. A user entry that reuses a system code without
                                        ' a URL therefore keeps the system URL.
                                        If BookDictionary.ContainsKey(B.DictionaryKey) Then
                                            ExistingB = BookDictionary.Item(B.DictionaryKey)

                                            If Verbose Then _
                                                Notify("Book '" + B.Name + "' claimed page number code '" + B.Code + "' which was already in use by book '" + BookDictionary.Item(B.DictionaryKey).Name + "'. The previous book reference was lost.", Priority.Orange)

                                            ' The old record is removed first because
                                            ' Dictionary.Add throws on a key that already exists.
                                            BookDictionary.Remove(B.DictionaryKey)

                                            If Not B.URLloaded Then _
                                                B.URL = ExistingB.URL
                                        End If

                                        BookDictionary.Add(B.DictionaryKey, B) ' overwrite any forgotten elements in the default bookcodes.xml
                                    End If
                            End Select
                    End Select
                End While
            End Using
        Catch ex As System.Xml.Schema.XmlSchemaException
            ' Each catch builds a message from the error number, text, line (where the exception
            ' has one) and stack trace. It shows the message in a box, logs it, then falls through
            ' to the final Return True.
            Dim Message As String = "XMLReadBookCodes: XMLSchemaException: " + CStr(Err.Number) + ": " + ex.Message + vbCrLf + " Line: " + CStr(ex.LineNumber) + vbCrLf + "Stack Trace: " + vbCrLf + ex.StackTrace

            MsgBox(Message)
            Notify(Message, Priority.None)
        Catch ex As System.Xml.XmlException
            Dim Message As String = "XMLReadBookCodes: XML.Exception: " + CStr(Err.Number) + ": " + ex.Message + vbCrLf + " Line: " + CStr(ex.LineNumber) + vbCrLf + "Stack Trace: " + vbCrLf + ex.StackTrace

            MsgBox(Message)
            Notify(Message, Priority.None)
        Catch ex As Exception
            Dim Message As String = "XMLReadBookCodes: " + CStr(Err.Number) + ": " + ex.Message + vbCrLf + "Stack Trace: " + vbCrLf + ex.StackTrace

            MsgBox(Message)
            Notify(Message, Priority.None)
        End Try

        Return True
    End Function
    ''' <summary>
    ''' Mirrors XMLReadBookCodes for "launcher" elements checked against launchcodes.xsd. A
    ''' duplicate DictionaryKey is replaced outright, with no field carried over from the old entry.
    ''' Returns False only when the file is missing.
    ''' </summary>
    Private Function XMLReadLaunchCodes(ByVal FileNameWithPath As String, _
                ByVal LauncherDictionary As Dictionary(Of String, LauncherRef), _
                Optional ByVal Verbose As Boolean = False) As Boolean
        Dim XSS As System.Xml.Schema.XmlSchemaSet = New System.Xml.Schema.XmlSchemaSet
        Dim XS As New System.Xml.Schema.XmlSchema
        Dim XSR As System.Xml.XmlReader = XmlReader.Create(EngineConfig.BaseSystemDataFolder + "launchcodes.xsd")
        Dim SVEH As System.Xml.Schema.ValidationEventHandler
        Dim B As LauncherRef

        SVEH = AddressOf XMLSchemaReadingHandler
        XS = System.Xml.Schema.XmlSchema.Read(XSR, SVEH)
        XSR.Close()
        XSS.Add(XS)

        Dim settings As XmlReaderSettings = New XmlReaderSettings()
        settings.Schemas = XSS
        settings.ConformanceLevel = ConformanceLevel.Auto
        settings.ValidationType = ValidationType.Schema
        AddHandler settings.ValidationEventHandler, AddressOf XMLValidationCallBack

        If Not (FileExists(FileNameWithPath)) Then Return False

        Try
            Using reader As XmlReader = XmlReader.Create(FileNameWithPath, settings)
                While reader.Read()
                    Select Case reader.NodeType
                        Case XmlNodeType.Element
                            Select Case reader.Name
                                Case "launcher"
                                    B = New LauncherRef
                                    If B.XMLRead(reader) Then
                                        ' The verbose message names the old launcher before Remove
                                        ' drops it. After that the new record takes the key
                                        ' unconditionally.
                                        If LauncherDictionary.ContainsKey(B.DictionaryKey) Then
                                            If Verbose Then _
                                                Notify("Launcher '" + B.Name + "' claimed EXE Name '" + B.Program + "' which was already in use by launcher '" + LauncherDictionary.Item(B.DictionaryKey).Name + "'. The previous reference was lost.", Priority.Orange)

                                            LauncherDictionary.Remove(B.DictionaryKey)
                                        End If
                                        LauncherDictionary.Add(B.DictionaryKey, B) ' overwrite any forgotten elements in the default launchcodes.xml
                                    End If
                            End Select
                    End Select
                End While
            End Using
        Catch ex As System.Xml.Schema.XmlSchemaException
            Dim Message As String = "XMLReadLaunchCodes: XMLSchemaException: " + CStr(Err.Number) + ": " + ex.Message + vbCrLf + " Line: " + CStr(ex.LineNumber) + vbCrLf + "Stack Trace: " + vbCrLf + ex.StackTrace

            MsgBox(Message)
            Notify(Message, Priority.None)
        Catch ex As System.Xml.XmlException
            Dim Message As String = "XMLReadLaunchCodes: XML.Exception: " + CStr(Err.Number) + ": " + ex.Message + vbCrLf + " Line: " + CStr(ex.LineNumber) + vbCrLf + "Stack Trace: " + vbCrLf + ex.StackTrace

            MsgBox(Message)
            Notify(Message, Priority.None)
        Catch ex As Exception
            Dim Message As String = "XMLReadLaunchCodes: " + CStr(Err.Number) + ": " + ex.Message + vbCrLf + "Stack Trace: " + vbCrLf + ex.StackTrace

            MsgBox(Message)
            Notify(Message, Priority.None)
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Writes the working BookCodes, so user entries are saved together with system ones, all
    ''' inside one knownbooks element in enumeration order. The caller supplies the writer and
    ''' handles the surrounding document.
    ''' </summary>
    Public Sub XMLWriteBookCodes(ByVal Writer As XmlWriter)
        Writer.WriteStartElement("knownbooks")

        Dim B As BookRef
        Dim Entry As KeyValuePair(Of String, BookRef)

        For Each Entry In BookCodes
            B = Entry.Value
            B.XMLWrite(Writer)
        Next

        Writer.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Writes LaunchCodes the same way inside a "Launchers" element. XML element names are
    ''' case-sensitive, so anything reading this back must match the capital L.
    ''' </summary>
    Public Sub XMLWriteLaunchCodes(ByVal Writer As XmlWriter)
        Writer.WriteStartElement("Launchers")

        Dim L As LauncherRef
        Dim Entry As KeyValuePair(Of String, LauncherRef)

        For Each Entry In LaunchCodes
            L = Entry.Value
            L.XMLWrite(Writer)
        Next

        Writer.WriteEndElement()
    End Sub
#End Region

    '#######################################################################################################
    '#######################################################################################################

#Region "Metric Conversions"
    ''' <summary>
    ''' Keyed by each converter's CollectionKey. It stays Nothing until InitUnitConversions runs, so
    ''' both FindUnitConverter overloads depend on that call.
    ''' </summary>
    Public UnitConverters As Dictionary(Of String, UnitValueConversion)

    ''' <summary>
    ''' Recreates the table on every call. Conversion strings pair up as inverses: in to cm is
    ''' "*2.5" and cm to in is "/2.5", ft and cm use "*30" and "/30", and so on. Each entry sets
    ''' exactly one of IsDistance, IsWeight or IsVolume.
    ''' </summary>
    Public Sub InitUnitConversions()
        UnitConverters = New Dictionary(Of String, UnitValueConversion)
        Dim UVC As UnitValueConversion

        UVC = New UnitValueConversion
        UVC.SourceUnit = "in"
        UVC.DestinationUnit = "cm"
        UVC.Conversion = "*2.5"
        UVC.IsDistance = True

        ' Add throws ArgumentException if a CollectionKey repeats an earlier one, so each source
        ' and destination pair may appear only once.
        UnitConverters.Add(UVC.CollectionKey, UVC)

        UVC = New UnitValueConversion
        UVC.SourceUnit = "cm"
        UVC.DestinationUnit = "in"
        UVC.Conversion = "/2.5"
        UVC.IsDistance = True

        UnitConverters.Add(UVC.CollectionKey, UVC)

        UVC = New UnitValueConversion
        UVC.SourceUnit = "ft"
        UVC.DestinationUnit = "cm"
        UVC.Conversion = "*30"
        UVC.IsDistance = True

        UnitConverters.Add(UVC.CollectionKey, UVC)

        UVC = New UnitValueConversion
        UVC.SourceUnit = "cm"
        UVC.DestinationUnit = "ft"
        UVC.Conversion = "/30"
        UVC.IsDistance = True

        UnitConverters.Add(UVC.CollectionKey, UVC)

        UVC = New UnitValueConversion
        UVC.SourceUnit = "y"
        UVC.DestinationUnit = "m"
        UVC.Conversion = ""
        UVC.IsDistance = True

        UnitConverters.Add(UVC.CollectionKey, UVC)

        UVC = New UnitValueConversion
        UVC.SourceUnit = "yd"
        UVC.DestinationUnit = "m"
        UVC.Conversion = ""
        UVC.IsDistance = True

        UnitConverters.Add(UVC.CollectionKey, UVC)

        UVC = New UnitValueConversion
        UVC.SourceUnit = "m"
        UVC.DestinationUnit = "y"
        UVC.Conversion = ""
        UVC.IsDistance = True

        UnitConverters.Add(UVC.CollectionKey, UVC)

        UVC = New UnitValueConversion
        UVC.SourceUnit = "m"
        UVC.DestinationUnit = "yd"
        UVC.Conversion = ""
        UVC.IsDistance = True

        UnitConverters.Add(UVC.CollectionKey, UVC)

        UVC = New UnitValueConversion
        UVC.SourceUnit = "mi"
        UVC.DestinationUnit = "km"
        UVC.Conversion = "*1.5"
        UVC.IsDistance = True

        UnitConverters.Add(UVC.CollectionKey, UVC)

        UVC = New UnitValueConversion
        UVC.SourceUnit = "km"
        UVC.DestinationUnit = "mi"
        UVC.Conversion = "/1.5"
        UVC.IsDistance = True

        UnitConverters.Add(UVC.CollectionKey, UVC)

        ' "lb" and "lbs" are separate entries with the same factor, so either spelling finds a
        ' converter. Volumes do the same with "liter" and "l".
        UVC = New UnitValueConversion
        UVC.SourceUnit = "lb"
        UVC.DestinationUnit = "kg"
        UVC.Conversion = "*.5"
        UVC.IsWeight = True

        UnitConverters.Add(UVC.CollectionKey, UVC)

        UVC = New UnitValueConversion
        UVC.SourceUnit = "lbs"
        UVC.DestinationUnit = "kg"
        UVC.Conversion = "*.5"
        UVC.IsWeight = True

        UnitConverters.Add(UVC.CollectionKey, UVC)

        UVC = New UnitValueConversion
        UVC.SourceUnit = "kg"
        UVC.DestinationUnit = "lb"
        UVC.Conversion = "/.5"
        UVC.IsWeight = True

        UnitConverters.Add(UVC.CollectionKey, UVC)

        UVC = New UnitValueConversion
        UVC.SourceUnit = "kg"
        UVC.DestinationUnit = "lbs"
        UVC.Conversion = "/.5"
        UVC.IsWeight = True

        UnitConverters.Add(UVC.CollectionKey, UVC)

        UVC = New UnitValueConversion
        UVC.SourceUnit = "oz"
        UVC.DestinationUnit = "g"
        UVC.Conversion = "*30"
        UVC.IsWeight = True

        UnitConverters.Add(UVC.CollectionKey, UVC)

        UVC = New UnitValueConversion
        UVC.SourceUnit = "g"
        UVC.DestinationUnit = "oz"
        UVC.Conversion = "/30"
        UVC.IsWeight = True

        UnitConverters.Add(UVC.CollectionKey, UVC)

        UVC = New UnitValueConversion
        UVC.SourceUnit = "gal"
        UVC.DestinationUnit = "liter"
        UVC.Conversion = "*4"
        UVC.IsVolume = True

        UnitConverters.Add(UVC.CollectionKey, UVC)

        UVC = New UnitValueConversion
        UVC.SourceUnit = "liter"
        UVC.DestinationUnit = "gal"
        UVC.Conversion = "/4"
        UVC.IsVolume = True

        UnitConverters.Add(UVC.CollectionKey, UVC)

        UVC = New UnitValueConversion
        UVC.SourceUnit = "gal"
        UVC.DestinationUnit = "l"
        UVC.Conversion = "*4"
        UVC.IsVolume = True

        UnitConverters.Add(UVC.CollectionKey, UVC)

        UVC = New UnitValueConversion
        UVC.SourceUnit = "l"
        UVC.DestinationUnit = "gal"
        UVC.Conversion = "/4"
        UVC.IsVolume = True

        UnitConverters.Add(UVC.CollectionKey, UVC)

        UVC = New UnitValueConversion
        UVC.SourceUnit = "qt"
        UVC.DestinationUnit = "liter"
        UVC.Conversion = ""
        UVC.IsVolume = True

        UnitConverters.Add(UVC.CollectionKey, UVC)

        UVC = New UnitValueConversion
        UVC.SourceUnit = "liter"
        UVC.DestinationUnit = "qt"
        UVC.Conversion = ""
        UVC.IsVolume = True

        UnitConverters.Add(UVC.CollectionKey, UVC)

        UVC = New UnitValueConversion
        UVC.SourceUnit = "qt"
        UVC.DestinationUnit = "l"
        UVC.Conversion = ""
        UVC.IsVolume = True

        UnitConverters.Add(UVC.CollectionKey, UVC)

        UVC = New UnitValueConversion
        UVC.SourceUnit = "l"
        UVC.DestinationUnit = "qt"
        UVC.Conversion = ""
        UVC.IsVolume = True

        UnitConverters.Add(UVC.CollectionKey, UVC)
    End Sub

    ''' <summary>
    ''' Lowercases both units and joins them with "-&gt;", so "LB" and "Kg" give "lb-&gt;kg", and
    ''' lookups through this key ignore the caller's letter case.
    ''' </summary>
    Public Function UnitConverterKey(ByVal SourceUnit As String, ByVal DestinationUnit As String) As String
        Return SourceUnit.ToLower + "->" + DestinationUnit.ToLower
    End Function

    ''' <summary>
    ''' Returns the stored converter when the built key is present. Otherwise it returns a new empty
    ''' UnitValueConversion, so callers never receive Nothing.
    ''' </summary>
    Public Function FindUnitConverter(
            ByVal SourceUnit As String,
            ByVal DestinationUnit As String) As UnitValueConversion
        Dim Key As String = UnitConverterKey(SourceUnit, DestinationUnit)
        Dim UVC As UnitValueConversion = New UnitValueConversion

        If UnitConverters.ContainsKey(Key) Then UVC = UnitConverters(Key)

        Return UVC
    End Function

    ''' <summary>
    ''' Scans in dictionary enumeration order and returns the first entry whose SourceUnit equals
    ''' the argument exactly, case included, unlike the two-argument overload. Several entries share
    ''' a source unit (cm leads to in and ft, kg to lb and lbs), so only one of them can come back.
    ''' With no match it returns an empty object.
    ''' </summary>
    Public Function FindUnitConverter(ByVal SourceUnit As String) As UnitValueConversion
        Dim UVC As UnitValueConversion
        Dim Entry As KeyValuePair(Of String, UnitValueConversion)

        For Each Entry In UnitConverters
            UVC = Entry.Value

            If UVC.SourceUnit = SourceUnit Then Return UVC
        Next

        Return New UnitValueConversion ' empty one
    End Function

    ''' <summary>
    ''' Holds the units treated as metric; it stays Nothing until InitMetricUnits fills it.
    ''' </summary>
    Public MetricUnits() As String

    Public Sub InitMetricUnits()
        ' ReDim(7) gives eight slots. The seven names below fill 1 to 7, leaving slot 0 empty to
        ' match the loop start in IsMetricUnit.
        ReDim MetricUnits(7)

        Dim i As Integer = 0

        i += 1 : MetricUnits(i) = "cm"
        i += 1 : MetricUnits(i) = "m"
        i += 1 : MetricUnits(i) = "km"
        i += 1 : MetricUnits(i) = "kg"
        i += 1 : MetricUnits(i) = "g"
        i += 1 : MetricUnits(i) = "liter"
        i += 1 : MetricUnits(i) = "l"
    End Sub

    ''' <summary>
    ''' Checks for an exact, case-sensitive match from index 1 to the upper bound, so "cm" counts as
    ''' metric but "CM", "lb" and "yd" do not. It needs InitMetricUnits first, since UBound on an
    ''' array that was never sized throws.
    ''' </summary>
    Public Function IsMetricUnit(ByVal UnitInQuestion As String) As Boolean
        Dim i As Integer

        For i = 1 To UBound(MetricUnits)
            If MetricUnits(i) = UnitInQuestion Then Return True
        Next

        Return False
    End Function
#End Region

    '#######################################################################################################
    '#######################################################################################################

End Module
