' Manages a trait's attack modes, its display text and its tag lookups. The mode routines take
' parallel arrays of tag names and values. They expand the placeholders %copyprevious, %copyprev
' and %copyfirst from earlier modes and recompute selected tags through the class's bonus, range
' and reach calculators. The result is stored either in a Mode object or, in the older routine, as
' a pipe-separated string in one tag. BaseDisplayScore and BaseDisplayName build the score and
' name shown for each trait type. The ITaggedObject routines search and list tags, and the DR
' notes routines convert between a comma-separated tag text and the DRNotes collection.
Option Strict Off
Option Explicit On


Partial Public Class GCATrait
    Implements ITaggedObject, ICollectibleObject 'implementing multiple interfaces
    Implements IModifiableObject

#Region "Fields"

    'recurring bits core data are stored in Tags collection.
#End Region

#Region "Modes"
    ''' <summary>
    ''' Rewrites tags of the already existing mode at ModeIndex, pairing NewModeTags(i) with
    ''' NewModeTagValues(i) from index 1 up, so both arrays must share that range and index 0 is not
    ''' read. Unlike AddNewModeAddData it handles only %copyprevious and %copyfirst and runs no
    ''' TextFunctionSolver pass, so text tags such as damtype are stored as given.
    ''' </summary>
    Private Sub UpdateExistingModeData(ModeIndex As Integer, NewModeTags() As String, NewModeTagValues() As String)

        Dim Tagname As String
        Dim Newtagvar As String
        Dim CurMode As Mode = Modes.Mode(ModeIndex)
        For ArrayIndex As Integer = 1 To UBound(NewModeTags)
            Tagname = NewModeTags(ArrayIndex)
            Newtagvar = NewModeTagValues(ArrayIndex)
            'now see if "%copyfirst" or "%copyprevious" are found
            If InStr(1, Newtagvar, "%copyprevious") <> 0 Then
                'use tagitem values
                Dim oldvar As String
                ' Mode 1 has no previous mode, so %copyprevious there becomes an empty string; for
                ' mode 3 it takes mode 2's value of the same tag.
                If ModeIndex > 1 Then
                    oldvar = Modes.TagItem(ModeIndex - 1, Tagname)
                Else
                    oldvar = ""
                End If
                ReplaceAll(Newtagvar, "%copyprevious", oldvar)
            End If

            ' Runs after the %copyprevious step, so a value holding both tokens gets each
            ' replaced; %copyfirst always reads mode 1, so when ModeIndex is 1 it copies that
            ' mode's current stored value.
            If InStr(1, Newtagvar, "%copyfirst") <> 0 Then
                'use tagitem values
                Dim oldvar As String
                oldvar = Modes.TagItem(1, Tagname) 'copy with first value in | array data
                Echo("Found %copyfirst", Priority.None)
                Echo("Cur Data is: " & Newtagvar, Priority.None)
                Echo("Replace data is: " & oldvar, Priority.None)
                ReplaceAll(Newtagvar, "%copyfirst", oldvar)
                Echo("New data is: " & Newtagvar, Priority.None)
            End If


            'here prepare for open-modes calcs. Most modes don't need calcs. "Traits.modtools.CalcTagValueWithBonuses" uses a lot of cpu,
            '...and it's mostly unnecessary here while adding new modes.

            'first check tag name to see if no calculations necessary.
            Dim addnum As Double = 0
            ' Neutral inputs for the calculators: add nothing, multiply by one, no bonus text.
            Dim multnum As Double = 1
            Dim bonustext As String = ""
            Dim CurModeCriteria As String

            ' Only tags with a calculation branch are changed here; the empty Case lines keep
            ' their values as given, and any tag name not listed also passes through unchanged.
            Select Case Tagname
                Case "mode"
                Case "damage"
                Case "armordivisor"
                    Newtagvar = CalcTagValueWithBonuses(ModeIndex, Newtagvar, multnum, addnum, bonustext, True)
                    If Newtagvar = "0" Or Newtagvar = "1" Then
                        Newtagvar = ""
                    End If
                Case "damtype"
                Case "acc"
                    Newtagvar = CalcTagValueWithBonusesKeepingSuffixText(Newtagvar, multnum, addnum, bonustext, 0, True)
                Case "rangehalfdam"
                    ' Range values depend on what this mode's damage is based on, so the mode's
                    ' damagebasedon entry is read first and handed to CalcRange; rangemax uses the
                    ' same lookup.
                    CurModeCriteria = DamageModeTagItem(ModeIndex, "damagebasedon")
                    Newtagvar = CalcRange(Newtagvar, multnum, addnum, bonustext, CurModeCriteria)
                Case "rangemax"
                    CurModeCriteria = DamageModeTagItem(ModeIndex, "damagebasedon")
                    Newtagvar = CalcRange(Newtagvar, multnum, addnum, bonustext, CurModeCriteria)
                Case "rof"
                Case "shots"
                    Newtagvar = CalcTagValueWithBonusesKeepingSuffixText(Newtagvar, multnum, addnum, bonustext, 0, True)
                Case "skillused"
                Case "minst"
                    Newtagvar = CalcTagValueWithBonusesKeepingSuffixText(Newtagvar, multnum, addnum, bonustext, 0, True)
                Case "minstbasedon"
                Case "damagebasedon"
                Case "parry"
                Case "reach"
                    Newtagvar = CalcReach(ModeIndex, Newtagvar, multnum, addnum, bonustext, True, "")
                Case "notes"
                Case "lc"
                Case "rcl"
                Case "radius"
                    Newtagvar = CalcTagValueWithBonuses(ModeIndex, Newtagvar, multnum, addnum, bonustext, True)
                Case "damageistext"
            End Select

            ' Each tag is written into the existing Mode object as soon as it is processed, so a
            ' tag name listed twice in the arrays ends with the later value.
            CurMode.TagItem(Tagname) = Newtagvar

        Next ArrayIndex

    End Sub

    ''' <summary>
    ''' Processes one tag of a mode being added and stores the result in NewMode. ModeIndex goes to
    ''' the calculators and the damagebasedon lookup, while the placeholders read modes already in
    ''' Modes: %copyprevious and %copyprev take the last one (index Modes.Count), %copyfirst takes
    ''' mode 1, and each becomes empty when Modes holds none. The function always returns 0, the
    ''' success value of the stated return convention.
    ''' </summary>
    Private Function AddNewModeAddData(NewMode As Mode, ModeIndex As Integer, TagName As String, TagValue As String) As Integer

        'Return values of 1 or higher mean failed Add, so loop must exit.  Zero or negative mean success.

        'replace tagdata with new data, or add new tagdata

        Dim DoCalcs As Boolean = False
        'see if "%copyprevious" is found
        If InStr(1, TagValue, "%copyprevious") <> 0 Then
            'use tagitem values
            Dim oldvar As String
            If Modes.Count > 0 Then
                oldvar = Modes.TagItem(Modes.Count, TagName)
            Else
                oldvar = ""
            End If
            ReplaceAll(TagValue, "%copyprevious", oldvar)
        End If

        'here handling "%copyprev" for backwards compatibility - The dialogs will change to use %copyprevious and the engine is backwards compatible
        If InStr(1, TagValue, "%copyprev") <> 0 Then
            'use tagitem values
            Dim oldvar As String
            ' This step must follow the %copyprevious replacement: "%copyprev" is the start of
            ' "%copyprevious", so running it first would leave "ious" after the inserted value.
            ' Once the longer token is gone, only bare %copyprev tokens remain to match.
            If Modes.Count > 0 Then
                oldvar = Modes.TagItem(Modes.Count, TagName)
            Else
                oldvar = ""
            End If
            ReplaceAll(TagValue, "%copyprev", oldvar)
        End If

        'first see if "%copyfirst" is found
        If InStr(1, TagValue, "%copyfirst") <> 0 Then
            'use tagitem values
            Dim oldvar As String
            ' Example: with two modes whose damage values are "1d" and "2d", a new damage value of
            ' "%copyfirst+1" becomes "1d+1".
            If Modes.Count > 0 Then
                oldvar = Modes.TagItem(1, TagName) 'copy with first value in | array data
            Else
                oldvar = ""
            End If

            Echo("Found %copyfirst", Priority.None)
            Echo("Cur Data is: " & TagValue, Priority.None)
            Echo("Replace data is: " & oldvar, Priority.None)
            ReplaceAll(TagValue, "%copyfirst", oldvar)
            Echo("New data is: " & TagValue, Priority.None)
        End If

        ' The %calcme marker is only stripped from the text here; the tag-name switch below
        ' decides which values are calculated.
        If InStr(1, TagValue, "%calcme") <> 0 Then
            DoCalcs = True
            ReplaceAll(TagValue, "%calcme", "")
            Echo("New data is: " & TagValue, Priority.None)
        End If

        'now handle calcs
        Dim addnum As Double = 0
        Dim multnum As Double = 1
        Dim bonustext As String = ""
        Dim CurModeCriteria As String

        ' Same tag switch as UpdateExistingModeData, plus TextFunctionSolver on the plain text
        ' tags (damtype, rof, skillused, minstbasedon, damagebasedon, parry, lc, rcl), so text
        ' functions in them are resolved against this trait; mode, damage, notes and damageistext
        ' are stored unchanged.
        Select Case TagName
            Case "mode"
            Case "damage"
            Case "armordivisor"
                TagValue = CalcTagValueWithBonuses(ModeIndex, TagValue, multnum, addnum, bonustext, True)
                If TagValue = "0" Or TagValue = "1" Then
                    TagValue = ""
                End If
            Case "damtype"
                TagValue = TextFunctionSolver(TagValue, Me)
            Case "acc"
                TagValue = CalcTagValueWithBonusesKeepingSuffixText(TagValue, multnum, addnum, bonustext, 0, True)
            Case "rangehalfdam"
                CurModeCriteria = DamageModeTagItem(ModeIndex, "damagebasedon")
                TagValue = CalcRange(TagValue, multnum, addnum, bonustext, CurModeCriteria)
            Case "rangemax"
                CurModeCriteria = DamageModeTagItem(ModeIndex, "damagebasedon")
                TagValue = CalcRange(TagValue, multnum, addnum, bonustext, CurModeCriteria)
            Case "rof"
                TagValue = TextFunctionSolver(TagValue, Me)
            Case "shots"
                TagValue = CalcTagValueWithBonusesKeepingSuffixText(TagValue, multnum, addnum, bonustext, 0, True)
            Case "skillused"
                TagValue = TextFunctionSolver(TagValue, Me)
            Case "minst"
                TagValue = CalcTagValueWithBonusesKeepingSuffixText(TagValue, multnum, addnum, bonustext, 0, True)
            Case "minstbasedon"
                TagValue = TextFunctionSolver(TagValue, Me)
            Case "damagebasedon"
                TagValue = TextFunctionSolver(TagValue, Me)
            Case "parry"
                TagValue = TextFunctionSolver(TagValue, Me)
            Case "reach"
                TagValue = CalcReach(ModeIndex, TagValue, multnum, addnum, bonustext, True, "")
            Case "notes"
            Case "lc"
                TagValue = TextFunctionSolver(TagValue, Me)
            Case "rcl"
                TagValue = TextFunctionSolver(TagValue, Me)
            Case "radius"
                TagValue = CalcTagValueWithBonuses(ModeIndex, TagValue, multnum, addnum, bonustext, True)
            Case "damageistext"
        End Select

        'add data to tag
        NewMode.TagItem(TagName) = TagValue
        Return 0
    End Function

    ''' <summary>
    ''' Older tag-string form of adding a mode. The tag TagName holds one value per mode separated
    ''' by "|"; this routine appends a new value at position ModeCountWanted + 1 and writes the
    ''' joined string back with TagItem. TagName must be lowercase, since it is matched against
    ''' LCase of each NewModeTags entry. A return of NewTagIndex above zero reports that the tag
    ''' already held more than ModeCountWanted values; otherwise it returns 0.
    ''' </summary>
    Private Function AddNewModeAddData_OLD(TagName As String, ModeCountWanted As Integer, NewModeTags() As String, NewModeTagValues() As String) As Integer

        'Return values of 1 or higher mean failed Add, so loop must exit.  Zero or negative mean success.

        Dim Newtagvar As String
        Dim NTValsArray(0) As String
        Dim CurTagValue As String = TagItem(TagName)
        Dim ArrayIndex As Integer
        Dim SearchIndex As Integer
        Dim NewTagIndex As Integer
        Dim DoCalcs As Boolean
        Dim FoundatOne As Integer

        'first add data to temporary array for modification before adding to tag
        NTValsArray = ParseArray(CurTagValue, "|", ParserMatch.BracesParensQuotes)
        NewTagIndex = UBound(NTValsArray) 'find out how many sub-values are found
        ' More existing entries than existing modes cannot be lined up with the new mode, so the
        ' add is refused and the entry count is returned as the failure code.
        If NewTagIndex > ModeCountWanted Then
            Notify("Tried to add new mode to " & Me.FullName & " but there were too many modes already in tag: " & TagName, Priority.Red)
            Return NewTagIndex
        End If
        ' Fewer entries than modes: a single-entry tag is padded only if this add also supplies
        ' that tag, while a tag with two or more entries is always padded.
        If NewTagIndex <> ModeCountWanted Then
            'array is too small, so grow it - but see next note.....
            If NewTagIndex = 1 Then
                'if only one field exists in tag, check
                'if existing field is being update by new value. if so, add an additional value to array
                FoundatOne = 0
                For SearchIndex = 1 To UBound(NewModeTags)
                    If TagName = LCase(NewModeTags(SearchIndex)) Then
                        FoundatOne = -1
                        Exit For
                    End If
                Next SearchIndex
            End If
            'if we have only one value, such as a description that needs updating and
            '...not an array, there's no need to expand the cur data by another mode. For
            '...a simple description field, there's only one mode. The else is for fields that
            '...really need to be multi-modes, due to adding multiple new tags.
            If NewTagIndex > 1 Or FoundatOne = -1 Then
                'this is a multi-mode function, to add more modes to the end of list. Or single mode update,
                'increase to a two-mode description  array.
                ReDim Preserve NTValsArray(ModeCountWanted)
                ' Pads by repeating the last existing entry. Example: "a|b" with ModeCountWanted 3
                ' becomes a, b, b, and the new value later goes to index 4, giving "a|b|b|new".
                For SearchIndex = NewTagIndex + 1 To ModeCountWanted
                    NTValsArray(SearchIndex) = NTValsArray(NewTagIndex)
                Next
            End If
        End If

        ' Opens the slot for the new mode one past ModeCountWanted; NewTagIndex then points at
        ' that slot for the rest of the routine.
        ReDim Preserve NTValsArray(ModeCountWanted + 1)
        NewTagIndex = UBound(NTValsArray) 'find out how many sub-values are found
        ' Only the first NewModeTags entry matching TagName is used; the Exit For at the end of
        ' the branch stops the search.
        For ArrayIndex = 1 To UBound(NewModeTags)
            If TagName = LCase(NewModeTags(ArrayIndex)) Then
                DoCalcs = False
                Newtagvar = NewModeTagValues(ArrayIndex)

                'see if "%copyprevious" is found
                If InStr(1, Newtagvar, "%copyprevious") <> 0 Then
                    'use tagitem values
                    Dim oldvar As String
                    ' NewTagIndex - 1 is the last existing mode's entry, so %copyprevious copies
                    ' the value from mode ModeCountWanted.
                    If NewTagIndex > 1 Then
                        oldvar = NTValsArray(NewTagIndex - 1)
                    Else
                        oldvar = ""
                    End If
                    ReplaceAll(Newtagvar, "%copyprevious", oldvar)
                End If

                'here handling "%copyprev" for backwards compatibility - The dialogs will change to use %copyprevious and the engine is backwards compatible
                If InStr(1, Newtagvar, "%copyprev") <> 0 Then
                    'use tagitem values
                    Dim oldvar As String
                    If NewTagIndex > 1 Then
                        oldvar = NTValsArray(NewTagIndex - 1)
                    Else
                        oldvar = ""
                    End If
                    ReplaceAll(Newtagvar, "%copyprev", oldvar)
                End If

                'first see if "%copyfirst" is found
                If InStr(1, Newtagvar, "%copyfirst") <> 0 Then
                    'use tagitem values
                    Dim oldvar As String
                    ' Index 1 holds the first mode's entry.
                    oldvar = NTValsArray(1) 'copy with first value in | array data
                    Echo("Found %copyfirst", Priority.None)
                    Echo("Cur Data is: " & Newtagvar, Priority.None)
                    Echo("Replace data is: " & oldvar, Priority.None)
                    ReplaceAll(Newtagvar, "%copyfirst", oldvar)
                    Echo("New data is: " & Newtagvar, Priority.None)
                End If

                If InStr(1, Newtagvar, "%calcme") <> 0 Then
                    DoCalcs = True
                    ReplaceAll(Newtagvar, "%calcme", "")
                    Echo("New data is: " & Newtagvar, Priority.None)
                End If

                'replace tagdata with new data, or add new tagdata
                NTValsArray(NewTagIndex) = Newtagvar

                'now handle calcs
                Dim addnum As Double = 0
                Dim multnum As Double = 1
                Dim bonustext As String = ""
                Dim CurModeCriteria As String
                ' Same calculations as AddNewModeAddData, but applied to the array slot, with
                ' NewTagIndex as the mode number passed to the calculators and to the
                ' damagebasedon lookup.
                Select Case TagName
                    Case "mode"
                    Case "damage"
                    Case "armordivisor"
                        NTValsArray(NewTagIndex) = CalcTagValueWithBonuses(NewTagIndex, NTValsArray(NewTagIndex), multnum, addnum, bonustext, True)
                        If NTValsArray(NewTagIndex) = "0" Or NTValsArray(NewTagIndex) = "1" Then
                            NTValsArray(NewTagIndex) = ""
                        End If
                    Case "damtype"
                        NTValsArray(NewTagIndex) = TextFunctionSolver(NTValsArray(NewTagIndex), Me)
                    Case "acc"
                        NTValsArray(NewTagIndex) = CalcTagValueWithBonusesKeepingSuffixText(NTValsArray(NewTagIndex), multnum, addnum, bonustext, 0, True)
                    Case "rangehalfdam"
                        CurModeCriteria = DamageModeTagItem(NewTagIndex, "damagebasedon")
                        NTValsArray(NewTagIndex) = CalcRange(NTValsArray(NewTagIndex), multnum, addnum, bonustext, CurModeCriteria)
                    Case "rangemax"
                        CurModeCriteria = DamageModeTagItem(NewTagIndex, "damagebasedon")
                        NTValsArray(NewTagIndex) = CalcRange(NTValsArray(NewTagIndex), multnum, addnum, bonustext, CurModeCriteria)
                    Case "rof"
                        NTValsArray(NewTagIndex) = TextFunctionSolver(NTValsArray(NewTagIndex), Me)
                    Case "shots"
                        NTValsArray(NewTagIndex) = CalcTagValueWithBonusesKeepingSuffixText(NTValsArray(NewTagIndex), multnum, addnum, bonustext, 0, True)
                    Case "skillused"
                        NTValsArray(NewTagIndex) = TextFunctionSolver(NTValsArray(NewTagIndex), Me)
                    Case "minst"
                        NTValsArray(NewTagIndex) = CalcTagValueWithBonusesKeepingSuffixText(NTValsArray(NewTagIndex), multnum, addnum, bonustext, 0, True)
                    Case "minstbasedon"
                        NTValsArray(NewTagIndex) = TextFunctionSolver(NTValsArray(NewTagIndex), Me)
                    Case "damagebasedon"
                        NTValsArray(NewTagIndex) = TextFunctionSolver(NTValsArray(NewTagIndex), Me)
                    Case "parry"
                        NTValsArray(NewTagIndex) = TextFunctionSolver(NTValsArray(NewTagIndex), Me)
                    Case "reach"
                        NTValsArray(NewTagIndex) = CalcReach(NewTagIndex, NTValsArray(NewTagIndex), multnum, addnum, bonustext, True, "")
                    Case "notes"
                    Case "lc"
                        NTValsArray(NewTagIndex) = TextFunctionSolver(NTValsArray(NewTagIndex), Me)
                    Case "rcl"
                        NTValsArray(NewTagIndex) = TextFunctionSolver(NTValsArray(NewTagIndex), Me)
                    Case "radius"
                        NTValsArray(NewTagIndex) = CalcTagValueWithBonuses(NewTagIndex, NTValsArray(NewTagIndex), multnum, addnum, bonustext, True)
                    Case "damageistext"
                End Select
                Exit For
            End If
        Next ArrayIndex

        'now rebuild the total array

        Dim tagi As Integer
        ' Rejoins entries 1 through NewTagIndex with "|"; when no NewModeTags entry matched
        ' TagName, the new slot is still joined, as an empty string.
        Dim tagv As String = NTValsArray(1)

        For tagi = 2 To NewTagIndex
            tagv = tagv & "|" & NTValsArray(tagi)
        Next
        TagItem(TagName) = tagv
        Return 0

    End Function
#End Region

#Region "IModifiableObject Implementations"
    ''' <summary>
    ''' Returns the number shown beside a trait: Score for stats, the combolevel tag for skills and
    ''' spells whose Maneuver is 2, the count tag for equipment, and Level for every other type.
    ''' </summary>
    Public Function BaseDisplayScore() As String
        Select Case ItemType
            Case TraitTypes.Stats
                Return Score.ToString
            Case TraitTypes.Languages, TraitTypes.Cultures,
                 TraitTypes.Ads, TraitTypes.Perks, TraitTypes.Disads, TraitTypes.Quirks,
                 TraitTypes.Features
                Return Level.ToString
            Case TraitTypes.Skills, TraitTypes.Spells
                If Maneuver = 2 Then
                    Return TagItem("combolevel")
                Else
                    Return Level.ToString
                End If
            Case TraitTypes.Equipment
                Return TagItem("count")
            Case TraitTypes.Packages
                Return Level.ToString()
            Case Else
                Return Level.ToString
        End Select
    End Function

    ''' <summary>
    ''' Builds the display name from Name, an optional "/TL" suffix, then a parenthesized,
    ''' semicolon-joined list of extra info (NameExt, then modifier captions). For leveled trait
    ''' types the level name follows the name when the trait has no levelnames tag, and leads the
    ''' parentheses when it has one. Equipment shows its TL only when
    ''' EngineConfig.ShowEquipmentDisplayNameTL is set; stats and packages use FullName, and any
    ''' other type uses plain Name.
    ''' </summary>
    Public Function BaseDisplayName() As String
        Dim DisplayName As String = ""

        Dim DisplayTL As String = ""

        Dim LevelInfo As String
        Dim DispInfo As String
        Dim ModChoices As String
        Dim hasLevelTag As Boolean

        LevelInfo = ""
        hasLevelTag = False
        ModChoices = ""
        DispInfo = ""
        DisplayName = ""

        Select Case ItemType
            Case TraitTypes.Stats
                Return FullName
            Case TraitTypes.Languages, TraitTypes.Cultures,
                  TraitTypes.Ads, TraitTypes.Perks, TraitTypes.Disads, TraitTypes.Quirks,
                  TraitTypes.Features
                DispInfo = ""

                ' Example: Name "Foo" with LevelName "3", NameExt "Bar" and no modifiers gives
                ' "Foo 3 (Bar)" without a levelnames tag, or "Foo (3; Bar)" with one.
                LevelInfo = LevelName
                If LevelInfo <> "" Then
                    ' hasLevelTag only becomes true when there is a level name to show, so an
                    ' empty LevelName leaves the name the same either way.
                    If TagItem("levelnames") <> "" Then
                        hasLevelTag = True
                    End If
                End If

                If NameExt <> "" Then
                    DispInfo = NameExt
                End If

                If Mods.Count() > 0 Then
                    ModChoices = ExpandedModCaptions(True, False) 'show hidden modifiers in basedisplayname
                    If DispInfo = "" Then
                        DispInfo = ModChoices
                    Else
                        DispInfo = DispInfo & "; " & ModChoices
                    End If
                End If

                ' The TL suffix goes straight after the name and before the level name, e.g.
                ' "Foo/TL8 3".
                DisplayName = Name
                If TagItem("tl") <> "" Then
                    DisplayName = DisplayName & "/TL" & TagItem("tl")
                End If

                If LevelInfo <> "" Then
                    If hasLevelTag = False Then
                        DisplayName = DisplayName & " " & LevelInfo
                    ElseIf DispInfo = "" Then
                        DispInfo = LevelInfo
                    Else
                        DispInfo = LevelInfo & "; " & DispInfo
                    End If
                End If
                If DispInfo <> "" Then DisplayName = DisplayName & " (" & DispInfo & ")"
                Return DisplayName
            Case TraitTypes.Skills, TraitTypes.Spells
                DispInfo = ""
                If NameExt <> "" Then
                    DispInfo = NameExt
                End If

                If Mods.Count() > 0 Then
                    ModChoices = ExpandedModCaptions(True, False) 'show hidden modifiers in basedisplayname
                    If DispInfo = "" Then
                        DispInfo = ModChoices
                    Else
                        DispInfo = DispInfo & "; " & ModChoices
                    End If
                End If

                DisplayName = Name
                If TagItem("tl") <> "" Then
                    DisplayName = DisplayName & "/TL" & TagItem("tl")
                End If

                If DispInfo <> "" Then DisplayName = DisplayName & " (" & DispInfo & ")"
                Return DisplayName
            Case TraitTypes.Equipment
                DispInfo = ""
                If NameExt <> "" Then
                    DispInfo = NameExt
                End If

                If Mods.Count() > 0 Then
                    ModChoices = ExpandedModCaptions(True, False) 'show hidden modifiers in basedisplayname
                    If DispInfo = "" Then
                        DispInfo = ModChoices
                    Else
                        DispInfo = DispInfo & "; " & ModChoices
                    End If
                End If

                DisplayName = Name
                If TagItem("tl") <> "" Then
                    If EngineConfig.ShowEquipmentDisplayNameTL Then
                        DisplayName = DisplayName & "/TL" & TagItem("tl")
                    End If
                End If

                If DispInfo <> "" Then DisplayName = DisplayName & " (" & DispInfo & ")"
                Return DisplayName

            Case TraitTypes.Packages
                Return FullName
            Case Else
                Return Name
        End Select

    End Function
#End Region

#Region "ITaggedObject Implementations"
    ''' <summary>
    ''' Lists the keys of TagDictionaryExpanded, each added to a Collection under itself as key, so
    ''' callers can look one up by name as well as by position.
    ''' </summary>
    Public Function TagDict_Tags() As Collection
        Dim tcol As New Collection
        For Each kvp As KeyValuePair(Of String, String) In TagDictionaryExpanded
            tcol.Add(kvp.Key, kvp.Key)
        Next
        Return tcol
    End Function

    ''' <summary>
    ''' Case-insensitive substring search (CompareMethod.Text) that stops at the first hit. Name,
    ''' NameExt and SkillType are searched only when IncludeNameAndType is set, and Description only
    ''' when IncludeDescriptionAndNotes is set. The values in Tags (not their keys) and the names
    ''' and values of Vars are always searched.
    ''' </summary>
    Public Function TagDict_AnyTagContains(ByVal FindThis As String, Optional IncludeNameAndType As Boolean = False, Optional IncludeDescriptionAndNotes As Boolean = False) As Boolean
        If IncludeNameAndType Then
            If InStr(Name, FindThis, CompareMethod.Text) > 0 Then Return True
            If InStr(NameExt, FindThis, CompareMethod.Text) > 0 Then Return True
            If InStr(SkillType, FindThis, CompareMethod.Text) > 0 Then Return True
        End If
        If IncludeDescriptionAndNotes Then
            If InStr(Description, FindThis, CompareMethod.Text) > 0 Then Return True
        End If

        Dim FoundIt As Boolean
        For Each kvp As KeyValuePair(Of String, String) In Tags
            If InStr(kvp.Value, FindThis, CompareMethod.Text) > 0 Then
                FoundIt = True
                GoTo lbl_Exit
            End If
        Next
        If Vars.Count > 0 Then
            Dim v As Variable
            For Each v In Vars
                If InStr(v.Name, FindThis, CompareMethod.Text) > 0 Then
                    FoundIt = True
                    GoTo lbl_Exit
                End If
                If InStr(v.Value, FindThis, CompareMethod.Text) > 0 Then
                    FoundIt = True
                    GoTo lbl_Exit
                End If
            Next v
        End If
        ' Reached only when nothing matched; every hit jumps to lbl_Exit with FoundIt set to True.
        Return False
lbl_Exit:
        Return FoundIt
    End Function

    ''' <summary>
    ''' Checks Tags directly, so it looks only at the stored tag keys, not at TagDictionaryExpanded
    ''' used by TagDict_Tags.
    ''' </summary>
    Public Function TagDict_ContainsTag(ByVal ThisTag As String) As Boolean
        If Tags.ContainsKey(ThisTag) Then
            Return True
        Else
            Return False
        End If
    End Function

#End Region

#Region "Routines for Symbols"
    ''' <summary>
    ''' Joins SymbolNames with commas, e.g. "A,B", dropping the trailing comma; with no symbols the
    ''' result is an empty string.
    ''' </summary>
    Public Function AppliedSymbols() As String
        Dim tempstr As String = ""
        If SymbolNames.Count > 0 Then
            For Each SymbolName As Object In SymbolNames
                tempstr = tempstr & SymbolName & ","
            Next SymbolName
            tempstr = RemoveFromEnd(tempstr, ",", True)
        End If
        Return tempstr
    End Function
#End Region

#Region "Routines for Damage Resistance Notes"
    ''' <summary>
    ''' Replaces DRNotes with a fresh collection before parsing, so blank tag data leaves an empty
    ''' collection rather than the previous notes.
    ''' </summary>
    Private Sub CreateDRNotesFromTag(DRNotesTagData As String)
        DRNotes = New Collection
        If DRNotesTagData.Trim = "" Then Exit Sub
        'parse data in itemtag into DRNotes
        'values may be separated by commas (but only if not inside other symbol pairs - use ParseArray)
        '...braces should be removed if first and last characters in each array item.
        Dim ParseArrayData() As String
        Dim ArrayIndex As Integer
        Dim sitem As String
        ReDim ParseArrayData(0)
        ' Commas inside braces, parentheses or quotes do not split, so "{cold, wet},heat" yields
        ' two notes, "cold, wet" and "heat", once quotes and outer braces are stripped; entries
        ' that end up blank are dropped.
        ParseArrayData = ParseArray(DRNotesTagData, ",", ParserMatch.BracesParensQuotes)
        For ArrayIndex = 1 To UBound(ParseArrayData)
            sitem = ParseArrayData(ArrayIndex).Trim
            RemoveQuotes(sitem)
            RemoveBraces(sitem)
            If sitem.Trim <> "" Then DRNotes.Add(sitem)
        Next ArrayIndex

    End Sub
    ''' <summary>
    ''' Reverses CreateDRNotesFromTag. Each note is wrapped in braces so commas inside it survive
    ''' the next parse; for example, the notes "cold, wet" and "heat" become "{cold, wet},{heat}".
    ''' It returns an empty string when there are no notes.
    ''' </summary>
    Private Function CreateTagTextFromDRNotes() As String
        'notes are separated by commas, each wrapped in braces
        Dim CntIndex As Integer
        Dim d_toaddstring As String = ","
        Dim DRNotesTagData As String = ""
        If DRNotes.Count = 0 Then Return DRNotesTagData
        DRNotesTagData = "{" & DRNotes.Item(1) & "}"
        For CntIndex = 2 To DRNotes.Count
            DRNotesTagData = DRNotesTagData & d_toaddstring & "{" & DRNotes.Item(CntIndex) & "}"
        Next CntIndex
        Return DRNotesTagData
    End Function
    ''' <summary>
    ''' Reads DRNotes, which CreateDRNotesFromTag fills from the tag text.
    ''' </summary>
    Public Function DRNotesCount() As Integer
        Return DRNotes.Count
    End Function
#End Region

End Class
