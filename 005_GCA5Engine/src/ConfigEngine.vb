Option Compare Text
Option Explicit On
Imports Utilities
Imports UUSubs
''' <summary>
''' The engine's configuration: folders, rule options, sorting and display flags, verbosity and
''' the working-progress calls. The shared instance is modConstants.EngineConfig. The user options
''' are kept in the settings file under the section that ReadSettings and SaveSettings are given;
''' folders are stored by the program in its own "Folders" section, and the run-time flags
''' (verbosity of the current book file, line number, progress) are never stored.
''' </summary>
Partial Public Class ConfigEngine

    ''' <summary>
    ''' Raised only by LogPrint; when no handler is attached, RaiseEvent does nothing, so log lines
    ''' are simply dropped.
    ''' </summary>
    Public Event LogMessage(ByVal LogText As String, ByVal Priority As Priority)
    ''' <summary>
    ''' Raised only by WorkingStart, and only when the nesting depth goes from 0 to 1.
    ''' </summary>
    Public Event ProgressStart(ByVal NumberOfSteps As Integer, ByVal Caption As String)
    Public Event ProgressNextStep()
    Public Event ProgressEnd()

#Region "Folders"
    ''' <summary>
    ''' Every folder ends in "\". A folder that was never set follows its base folder: the system
    ''' bins sit in BaseSystemDataFolder, the user bins in BaseMyDocsFolder, the backup and compiled
    ''' plugin folders in BaseAppDataFolder.
    ''' </summary>
    Private FolderValues As New Dictionary(Of String, String)

    ''' <summary>
    ''' A stored empty string counts as unset, just like a missing key, so setting a folder to ""
    ''' makes it follow its default again. The default is built at each read, so a derived folder
    ''' tracks later changes to its base folder.
    ''' </summary>
    Private Function FolderValue(ByVal Key As String, ByVal DefaultFolder As String) As String
        Dim s As String = ""
        If FolderValues.TryGetValue(Key, s) AndAlso s <> "" Then Return s
        Return DefaultFolder
    End Function
    Private Sub SetFolderValue(ByVal Key As String, ByVal Value As String)
        ' Adds the trailing "\" to every non-empty value except DefaultLibrary, which holds a file
        ' path rather than a folder. For example, "C:\Data" becomes "C:\Data\". An empty value is
        ' stored unchanged and FolderValue treats it as unset.
        If Value <> "" AndAlso Not Value.EndsWith("\") AndAlso Key <> "DefaultLibrary" Then Value &= "\"
        FolderValues(Key) = Value
    End Sub

    Public Property BaseProgramFolder As String
        Get
            ' With no stored value this returns "", and so do the base folders that fall back to
            ' it. The defaults built on them then come out as relative paths such as
            ' "autobackup\".
            Return FolderValue("BaseProgramFolder", "")
        End Get
        Set(value As String)
            SetFolderValue("BaseProgramFolder", value)
        End Set
    End Property
    Public Property BaseAppDataFolder As String
        Get
            ' The fallback is read from BaseProgramFolder at each call, not copied when this
            ' folder is set.
            Return FolderValue("BaseAppDataFolder", BaseProgramFolder)
        End Get
        Set(value As String)
            SetFolderValue("BaseAppDataFolder", value)
        End Set
    End Property
    Public Property BaseSystemDataFolder As String
        Get
            Return FolderValue("BaseSystemDataFolder", BaseProgramFolder)
        End Get
        Set(value As String)
            SetFolderValue("BaseSystemDataFolder", value)
        End Set
    End Property
    Public Property BaseMyDocsFolder As String
        Get
            ' The personal folder's own trailing "\" is trimmed before one is added, so the path
            ' never gets a doubled separator. For example, "D:\Docs\" becomes "D:\Docs\" &
            ' AppFolderName & "\".
            Return FolderValue("BaseMyDocsFolder", Environment.GetFolderPath(Environment.SpecialFolder.Personal).TrimEnd("\"c) & "\" & AppFolderName & "\")
        End Get
        Set(value As String)
            SetFolderValue("BaseMyDocsFolder", value)
        End Set
    End Property
    ''' <summary>
    ''' Kept outside FolderValues, so it gets no trailing-"\" rule and no base-folder fallback.
    ''' CopyTo still copies it through its backing field.
    ''' </summary>
    Public Property FolderAltHome As String = ""

    Public Property SystemBookBin As String
        Get
            ' The system bins all append their subfolder to BaseSystemDataFolder. Because of the
            ' "\" rule, plain concatenation yields a well-formed path.
            Return FolderValue("SystemBookBin", BaseSystemDataFolder & BooksFolderExt)
        End Get
        Set(value As String)
            SetFolderValue("SystemBookBin", value)
        End Set
    End Property
    Public Property SystemCharacterBin As String
        Get
            Return FolderValue("SystemCharacterBin", BaseSystemDataFolder & CharactersFolderExt)
        End Get
        Set(value As String)
            SetFolderValue("SystemCharacterBin", value)
        End Set
    End Property
    Public Property SystemImageBin As String
        Get
            Return FolderValue("SystemImageBin", BaseSystemDataFolder & ImagesFolderExt)
        End Get
        Set(value As String)
            SetFolderValue("SystemImageBin", value)
        End Set
    End Property
    Public Property SystemPluginBin As String
        Get
            Return FolderValue("SystemPluginBin", BaseSystemDataFolder & PluginsFolderExt)
        End Get
        Set(value As String)
            SetFolderValue("SystemPluginBin", value)
        End Set
    End Property
    Public Property UserLibraryBin As String
        Get
            ' The user bins append their subfolder to BaseMyDocsFolder; UserLibraryBin is also the
            ' base of DefaultLibrary's default.
            Return FolderValue("UserLibraryBin", BaseMyDocsFolder & LibrariesFolderExt)
        End Get
        Set(value As String)
            SetFolderValue("UserLibraryBin", value)
        End Set
    End Property
    Public Property UserBookBin As String
        Get
            Return FolderValue("UserBookBin", BaseMyDocsFolder & BooksFolderExt)
        End Get
        Set(value As String)
            SetFolderValue("UserBookBin", value)
        End Set
    End Property
    Public Property UserCharacterBin As String
        Get
            Return FolderValue("UserCharacterBin", BaseMyDocsFolder & CharactersFolderExt)
        End Get
        Set(value As String)
            SetFolderValue("UserCharacterBin", value)
        End Set
    End Property
    Public Property UserImageBin As String
        Get
            Return FolderValue("UserImageBin", BaseMyDocsFolder & ImagesFolderExt)
        End Get
        Set(value As String)
            SetFolderValue("UserImageBin", value)
        End Set
    End Property
    Public Property UserPluginBin As String
        Get
            Return FolderValue("UserPluginBin", BaseMyDocsFolder & PluginsFolderExt)
        End Get
        Set(value As String)
            SetFolderValue("UserPluginBin", value)
        End Set
    End Property
    Public Property UserPDFBin As String
        Get
            ' Unlike the other bins, the subfolder name here is a literal rather than a shared
            ' constant.
            Return FolderValue("UserPDFBin", BaseMyDocsFolder & "pdfs\")
        End Get
        Set(value As String)
            SetFolderValue("UserPDFBin", value)
        End Set
    End Property
    Public Property AutoBackupFolder As String
        Get
            ' AutoBackupFolder and CompiledPluginsFolder derive from BaseAppDataFolder, which
            ' itself falls back to BaseProgramFolder when unset.
            Return FolderValue("AutoBackupFolder", BaseAppDataFolder & "autobackup\")
        End Get
        Set(value As String)
            SetFolderValue("AutoBackupFolder", value)
        End Set
    End Property
    Public Property CompiledPluginsFolder As String
        Get
            Return FolderValue("CompiledPluginsFolder", BaseAppDataFolder & "compiledplugins\")
        End Get
        Set(value As String)
            SetFolderValue("CompiledPluginsFolder", value)
        End Set
    End Property
    ''' <summary>
    ''' The library a new character gets when the user is not asked for one.
    ''' </summary>
    Public Property DefaultLibrary As String
        Get
            ' The default is a file inside UserLibraryBin, so it moves with that folder until a
            ' library path is set explicitly.
            Return FolderValue("DefaultLibrary", UserLibraryBin & "default.gds")
        End Get
        Set(value As String)
            SetFolderValue("DefaultLibrary", value)
        End Set
    End Property
#End Region

#Region "Stored options"
    ' Rule options; a new library's LibrarySettings start from these.
    Public Property DefaultTL As String = "3"
    ''' <summary>
    ''' These initial values stay in force until ReadSettings finds a stored value. A new option is
    ''' saved and read only if its exact name is added to the matching Stored array below.
    ''' </summary>
    Public Property BasePoints As Integer = 150
    Public Property DisadLimit As Integer = -75
    Public Property QuirkLimit As Integer = -5
    Public Property HasDisadLimit As Boolean = True
    Public Property HasQuirkLimit As Boolean = True
    Public Property RuleOf As Integer = 20
    Public Property GlobalRuleOf As Boolean = False
    Public Property UseDiceAddsConversion As Boolean = False
    Public Property ModMultPercents As Boolean = False
    Public Property AllowNonIQOptSpecs As Boolean = False
    Public Property ModMaxNegPercentLimit As Integer = -80
    Public Property NoDefaultLevelDiscount As Boolean = True
    Public Property FlagOverspentSkills As Boolean = True
    Public Property ApplyDBToActiveDefenses As Boolean = False
    Public Property ShowBreak As Boolean = False
    Public Property ShowMalf As Boolean = False
    Public Property ShowLC As Boolean = False
    Public Property AllowStackingFortify As Boolean = False
    Public Property AllowStackingDeflect As Boolean = False
    Public Property AllowHalfPointSpells As Boolean = False
    Public Property NeedsDefaultLevelStats As Integer = 1
    Public Property NeedsDefaultLevelAds As Integer = 1
    Public Property NeedsDefaultLevelSkills As Integer = 1
    Public Property NeedsDefaultLevelSpells As Integer = 1
    Public Property NeedsDefaultLevelEquipment As Integer = 1
    Public Property NeedsDefaultLevelManeuvers As Integer = 1
    Public Property NeedsDefaultValueStats As String = "score"
    Public Property NeedsDefaultValueAds As String = "level"
    Public Property NeedsDefaultValueSkills As String = "baseapppoints"
    Public Property NeedsDefaultValueSpells As String = "baseapppoints"
    Public Property NeedsDefaultValueEquipment As String = "count"
    Public Property NeedsDefaultValueManeuvers As String = "level"

    ' Character building
    Public Property AddSkillsAtMinCost As Boolean = True
    Public Property AutoAddNeeds As Boolean = False
    Public Property DecrementToZero As Boolean = False
    Public Property UptoAffectsPoints As Boolean = False
    Public Property SeparatePackageCosts As Boolean = False
    Public Property ShowBonusesToMyself As Boolean = False
    Public Property AllowMiniModes As Boolean = False
    Public Property AllowUserTraitOrdering As Boolean = False
    Public Property AlwaysAskForLibraryOnNewCharacter As Boolean = False
    Public Property NeverAskAboutNewModes As Boolean = False
    Public Property NeverAskAboutTemplateDuplicates As Boolean = False
    Public Property StorePortraitsInCharacterFiles As Boolean = True
    Public Property DefaultPlayerName As String = ""

    ' Display
    Public Property ShowMeDirty As Boolean = False
    Public Property ShowEquipmentDisplayNameTL As Boolean = False
    Public Property ShowCharacterTraitSymbols As Boolean = True
    Public Property RenderNonLoadoutItemsInactive As Boolean = False
    Public Property GrayOutInactiveItems As Boolean = True
    Public Property IncludeUnassignedItemsInCurrentLoadout As Boolean = True
    Public Property ModifierGroupByType As Boolean = False
    ''' <summary>
    ''' 0 leaves children in their order, -1 sorts descending and any other value ascending.
    ''' </summary>
    Public Property ChildrenSortOrder As Integer = 0
    ''' <summary>
    ''' The sort-by flags work alongside ChildrenSortOrder, whose value picks the direction.
    ''' </summary>
    Public Property ChildrenSortByName As Boolean = True
    Public Property ChildrenSortByPoints As Boolean = False
    Public Property ChildrenSortByTag As Boolean = False
    ''' <summary>
    ''' Saved as a string through StoredStrings; an empty value is stored as an empty string.
    ''' </summary>
    Public Property ChildrenTagForSorting As String = ""
    Public Property ChildrenGroupByType As Boolean = False

    ' Sheets
    Public Property DefaultPrintSheet As String = ""
    Public Property DefaultExportSheet As String = ""
    Public Property DefaultQuickView As String = ""
    ''' <summary>
    ''' Sheet names, each keyed by itself.
    ''' </summary>
    Public Property AlternatePrintSheets As New Collection
    ''' <summary>
    ''' Filled and saved the same way as AlternatePrintSheets, through ReadSheetList and
    ''' CreateSheetList.
    ''' </summary>
    Public Property AlternateExportSheets As New Collection

    ' Books and PDFs
    Public Property VerboseBookProcessing As Boolean = False
    Public Property VerboseTemplateProcessing As Boolean = False
    Public Property TrackBookTouches As Boolean = False
    Public Property PDFLaunchApp As String = ""
    Public Property PDFLaunchArgs As String = ""
    ''' <summary>
    ''' Saved through ColorValue rather than the Stored arrays, because its type is a Color.
    ''' </summary>
    Public Property PDFLinkColor As Color = Color.Blue
    Public Property PDFUnderlineLinks As Boolean = True
    Public Property PDFBoldLinks As Boolean = False
    Public Property PDFLaunchWithDoubleClick As Boolean = False

    ' Updates
    ''' <summary>
    ''' Days between update checks; 0 never checks.
    ''' </summary>
    Public Property CheckForUpdatesPeriod As Integer = 7
    ''' <summary>
    ''' New Date(0) is DateTime.MinValue. It stays that value until ReadSettings finds a numeric
    ''' stored check time.
    ''' </summary>
    Public Property LastUpdateCheck As Date = New Date(0)
    Public Property UpdaterRemoteHost As String = ""

    ''' <summary>
    ''' Neither ReadSettings nor SaveSettings reads or writes this object.
    ''' </summary>
    Public Property SystemBoxColors As New ColorSettings

    ''' <summary>
    ''' One flag per trait list (1 to LastItemType): when set, adding a trait already on the
    ''' character returns the existing one instead of a duplicate.
    ''' </summary>
    Private RefuseDupesList() As Boolean = {False, True, True, True, True, True, True, True, True, True, True, False, False}
    ''' <summary>
    ''' The default property lets callers write config(3) to read a list's flag. An out-of-range
    ''' index reads as False, and a set with one is ignored without an error.
    ''' </summary>
    Default Public Property RefuseDupes(ByVal ListNumber As Integer) As Boolean
        Get
            If ListNumber < 0 OrElse ListNumber > UBound(RefuseDupesList) Then Return False
            Return RefuseDupesList(ListNumber)
        End Get
        Set(value As Boolean)
            If ListNumber < 0 OrElse ListNumber > UBound(RefuseDupesList) Then Exit Property
            RefuseDupesList(ListNumber) = value
        End Set
    End Property

    ''' <summary>
    ''' Each name is both the settings key and the property that CallByName resolves at run time. A
    ''' name that matches no property therefore fails only when ReadSettings or SaveSettings runs.
    ''' </summary>
    Private Shared ReadOnly StoredBooleans() As String = {"HasDisadLimit", "HasQuirkLimit", "GlobalRuleOf", "UseDiceAddsConversion",
        "ModMultPercents", "AllowNonIQOptSpecs", "NoDefaultLevelDiscount", "FlagOverspentSkills", "ApplyDBToActiveDefenses", "ShowBreak",
        "ShowMalf", "ShowLC", "AllowStackingFortify", "AllowStackingDeflect", "AllowHalfPointSpells", "AddSkillsAtMinCost", "AutoAddNeeds",
        "DecrementToZero", "UptoAffectsPoints", "SeparatePackageCosts", "ShowBonusesToMyself", "AllowMiniModes", "AllowUserTraitOrdering",
        "AlwaysAskForLibraryOnNewCharacter", "NeverAskAboutNewModes", "NeverAskAboutTemplateDuplicates", "StorePortraitsInCharacterFiles",
        "ShowMeDirty", "ShowEquipmentDisplayNameTL", "ShowCharacterTraitSymbols", "RenderNonLoadoutItemsInactive", "GrayOutInactiveItems",
        "IncludeUnassignedItemsInCurrentLoadout", "ModifierGroupByType", "ChildrenSortByName", "ChildrenSortByPoints", "ChildrenSortByTag",
        "ChildrenGroupByType", "VerboseBookProcessing", "VerboseTemplateProcessing", "TrackBookTouches", "PDFUnderlineLinks", "PDFBoldLinks",
        "PDFLaunchWithDoubleClick"}
    ''' <summary>
    ''' Values are converted with CInt, so each listed property must hold a whole number.
    ''' </summary>
    Private Shared ReadOnly StoredIntegers() As String = {"BasePoints", "DisadLimit", "QuirkLimit", "RuleOf", "ModMaxNegPercentLimit",
        "NeedsDefaultLevelStats", "NeedsDefaultLevelAds", "NeedsDefaultLevelSkills", "NeedsDefaultLevelSpells", "NeedsDefaultLevelEquipment",
        "NeedsDefaultLevelManeuvers", "ChildrenSortOrder", "CheckForUpdatesPeriod"}
    ''' <summary>
    ''' String options listed here round-trip as plain text under their own names.
    ''' </summary>
    Private Shared ReadOnly StoredStrings() As String = {"DefaultTL", "NeedsDefaultValueStats", "NeedsDefaultValueAds", "NeedsDefaultValueSkills",
        "NeedsDefaultValueSpells", "NeedsDefaultValueEquipment", "NeedsDefaultValueManeuvers", "DefaultPlayerName", "ChildrenTagForSorting",
        "DefaultPrintSheet", "DefaultExportSheet", "DefaultQuickView", "PDFLaunchApp", "PDFLaunchArgs"}

    ''' <summary>
    ''' Each value is read with its current value as the default, so a missing key leaves it as is.
    ''' </summary>
    Public Sub ReadSettings(ByVal SectionName As String, ByVal UserSettings As SettingsManager)
        For Each n As String In StoredBooleans
            ' The inner CallByName reads the current value to use as the default. The outer one
            ' writes back either the stored value or that same current value.
            CallByName(Me, n, CallType.Let, UserSettings.BooleanValue(SectionName, n, CBool(CallByName(Me, n, CallType.Get))))
        Next
        For Each n As String In StoredIntegers
            CallByName(Me, n, CallType.Let, UserSettings.IntegerValue(SectionName, n, CInt(CallByName(Me, n, CallType.Get))))
        Next
        For Each n As String In StoredStrings
            CallByName(Me, n, CallType.Let, UserSettings.StringValue(SectionName, n, CStr(CallByName(Me, n, CallType.Get))))
        Next
        ' The color uses its current value as the default too, so a missing key leaves it
        ' unchanged.
        PDFLinkColor = UserSettings.ColorValue(SectionName, "PDFLinkColor", PDFLinkColor)

        ' An empty or missing value leaves every RefuseDupes flag as it is.
        Dim s As String = UserSettings.StringValue(SectionName, "RefuseDupes", "")
        If s <> "" Then
            Dim Flags() As Boolean = ReturnTrueFalseArrayFromString_ZeroBased(s)
            ' Only the overlapping indices are copied. For example, 5 stored flags replace indices
            ' 0 to 4 and keep 5 to 12; 20 stored flags set all 13 and ignore the extra 7.
            For i As Integer = 0 To Math.Min(UBound(Flags), UBound(RefuseDupesList))
                RefuseDupesList(i) = Flags(i)
            Next
        End If
        ' Unlike the other options, a missing key here replaces the list with an empty collection,
        ' because ReadSheetList("") finds no names.
        AlternatePrintSheets = ReadSheetList(UserSettings.StringValue(SectionName, "AlternatePrintSheets", ""))
        AlternateExportSheets = ReadSheetList(UserSettings.StringValue(SectionName, "AlternateExportSheets", ""))

        ' Stored by the program as the DateTime binary form.
        s = UserSettings.StringValue(SectionName, "LastUpdateCheck", "")
        ' A missing or non-numeric value leaves LastUpdateCheck unchanged. A numeric one is
        ' decoded by the same binary form that SaveSettings writes.
        If IsNumeric(s) Then LastUpdateCheck = Date.FromBinary(CLng(s))
    End Sub

    ''' <summary>
    ''' Writes the same keys that ReadSettings reads, so any key added in one method must be added
    ''' in the other for the value to survive a save and reload.
    ''' </summary>
    Public Sub SaveSettings(ByVal SectionName As String, ByVal UserSettings As SettingsManager)
        For Each n As String In StoredBooleans
            UserSettings.BooleanValue(SectionName, n) = CBool(CallByName(Me, n, CallType.Get))
        Next
        For Each n As String In StoredIntegers
            UserSettings.IntegerValue(SectionName, n) = CInt(CallByName(Me, n, CallType.Get))
        Next
        For Each n As String In StoredStrings
            UserSettings.StringValue(SectionName, n) = CStr(CallByName(Me, n, CallType.Get))
        Next
        UserSettings.ColorValue(SectionName, "PDFLinkColor") = PDFLinkColor
        ' Stored as a single text value. ReadSettings parses it with the matching zero-based
        ' helper, so the element order is kept.
        UserSettings.StringValue(SectionName, "RefuseDupes") = ReturnSettingsStringFromBooleanArray_ZeroBased(RefuseDupesList)
        UserSettings.StringValue(SectionName, "AlternatePrintSheets") = CreateSheetList(AlternatePrintSheets)
        UserSettings.StringValue(SectionName, "AlternateExportSheets") = CreateSheetList(AlternateExportSheets)
        ' ToBinary keeps the date's Kind as well as its ticks, so FromBinary in ReadSettings
        ' restores the same value.
        UserSettings.StringValue(SectionName, "LastUpdateCheck") = LastUpdateCheck.ToBinary.ToString
    End Sub

    Private Function ReadSheetList(ByVal Value As String) As Collection
        Dim Sheets As New Collection
        ' Splits on "|", skips empty pieces and drops repeats. For example, "A|B||A" gives A and
        ' B, each keyed by its own name. A name containing "|" cannot survive this format.
        For Each s As String In Value.Split("|"c)
            ' Keys in a Visual Basic Collection compare without regard to case, so "Sheet" and
            ' "sheet" count as the same sheet.
            If s <> "" AndAlso Not Sheets.Contains(s) Then Sheets.Add(s, s)
        Next
        Return Sheets
    End Function
    ''' <summary>
    ''' An empty collection yields "", which ReadSheetList turns back into an empty collection.
    ''' </summary>
    Private Function CreateSheetList(ByVal Sheets As Collection) As String
        Dim Names As New List(Of String)
        For Each s As Object In Sheets
            Names.Add(CStr(s))
        Next
        Return String.Join("|", Names)
    End Function

    ''' <summary>
    ''' Copies every option and folder into Target. Event handlers stay with each object, and
    ''' lists and collections are copied so the two objects never share them.
    ''' </summary>
    Public Sub CopyTo(ByVal Target As ConfigEngine)
        ' Walks every instance field, public or private, including the hidden backing fields of
        ' the auto-implemented properties. The run-time state (Sys, WorkingCharacter, verbosity
        ' flags, working depth) is copied along with the options, while the shared Stored arrays
        ' are left out.
        For Each f As Reflection.FieldInfo In GetType(ConfigEngine).GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic)
            ' The backing fields of the events hold delegates; skipping them leaves each object
            ' with its own subscribers.
            If GetType([Delegate]).IsAssignableFrom(f.FieldType) Then Continue For
            ' Reference-typed fields are copied by reference here. The lines after the loop then
            ' give Target its own folder dictionary, RefuseDupes array and sheet collections.
            f.SetValue(Target, f.GetValue(Me))
        Next
        Target.FolderValues = New Dictionary(Of String, String)(FolderValues)
        ' Clone returns an Object, so it is cast back to a Boolean array. The result is a separate
        ' array of the same length.
        Target.RefuseDupesList = CType(RefuseDupesList.Clone, Boolean())
        ' Going through text builds a fresh Collection. It also drops empty and repeated names,
        ' just as ReadSettings would.
        Target.AlternatePrintSheets = ReadSheetList(CreateSheetList(AlternatePrintSheets))
        Target.AlternateExportSheets = ReadSheetList(CreateSheetList(AlternateExportSheets))
    End Sub
#End Region

#Region "Run-time state"
    ''' <summary>
    ''' The system and the character that library-only code (such as SystemTrait) works for.
    ''' </summary>
    Public Property Sys As GCASystem
    ''' <summary>
    ''' A run-time reference only: it is not saved, and CopyTo passes the same object to Target.
    ''' </summary>
    Public Property WorkingCharacter As GCACharacter

    ''' <summary>
    ''' Set by the #Verbose and #ModifierGroupWarnings commands of the book file being read; both
    ''' are cleared at the start of each library load.
    ''' </summary>
    Public Property BookFileSetVerbose As Boolean = False
    Public Property Verbose_BookFileSetModifierGroupReplacementWarnings As Boolean = False
    Public ReadOnly Property CurrentlyVerbose As Boolean
        Get
            ' Either the saved user option or a book file's #Verbose command turns verbose
            ' processing on; the book file cannot turn the user option off.
            Return VerboseBookProcessing OrElse BookFileSetVerbose
        End Get
    End Property
    Public ReadOnly Property CurrentlyModifierGroupReplacementWarnings As Boolean
        Get
            Return Verbose_BookFileSetModifierGroupReplacementWarnings
        End Get
    End Property
    ''' <summary>
    ''' The line of the data file being read, for messages.
    ''' </summary>
    Public Property ReadingLineNumber As Long = 0

    ''' <summary>
    ''' These run-time switches are in none of the Stored arrays, so they are never saved, though
    ''' CopyTo copies them.
    ''' </summary>
    Public Property EchoSolver As Boolean = False
    Public Property NoAutoRecalc As Boolean = False
    Public Property NoCalcSecondaryFeatures As Boolean = False
#End Region

#Region "Working progress"
    ''' <summary>
    ''' Hands a line of the engine's work log (modUIAssistance.WorkPrint) to the program.
    ''' </summary>
    Friend Sub LogPrint(ByVal LogText As String, ByVal Priority As Priority)
        RaiseEvent LogMessage(LogText, Priority)
    End Sub

    ''' <summary>
    ''' Counts WorkingStart calls not yet matched by WorkingEnd; only the change from 0 to 1 and
    ''' back to 0 raises events.
    ''' </summary>
    Private WorkingDepth As Integer = 0
    Private mWorkingInProgress As String = ""

    ''' <summary>
    ''' The name given to the outermost WorkingStart still running, or "" when none is.
    ''' </summary>
    Public ReadOnly Property WorkingInProgress As String
        Get
            Return mWorkingInProgress
        End Get
    End Property

    ''' <summary>
    ''' Only the outermost job shows progress: a WorkingStart inside a running job, and its steps
    ''' and end, raise no events.
    ''' </summary>
    Public Sub WorkingStart(ByVal Name As String, ByVal NumberOfSteps As Integer, ByVal Caption As String)
        ' The depth is raised before the check, so a nested start still needs its own WorkingEnd
        ' to unwind.
        WorkingDepth += 1
        ' For a nested start, the outer name and the outer progress display stay as they are.
        If WorkingDepth > 1 Then Exit Sub
        mWorkingInProgress = Name
        RaiseEvent ProgressStart(NumberOfSteps, Caption)
    End Sub

    Public Sub WorkingNextStep()
        ' Only steps at depth 1 are passed on. For example, if an outer job of 3 steps starts an
        ' inner job, every step call, the outer job's included, is ignored until the inner job
        ' ends.
        If WorkingDepth = 1 Then RaiseEvent ProgressNextStep()
    End Sub

    Public Sub WorkingEnd()
        ' An unmatched WorkingEnd is ignored, so the depth never drops below zero.
        If WorkingDepth = 0 Then Exit Sub
        WorkingDepth -= 1
        ' For example, Start(A), Start(B), End, End: the depth goes 1, 2, 1, 0, and only the last
        ' End clears the name and raises ProgressEnd.
        If WorkingDepth > 0 Then Exit Sub
        mWorkingInProgress = ""
        RaiseEvent ProgressEnd()
    End Sub
#End Region

#Region "Interpreting of special symbols"
#End Region

End Class
