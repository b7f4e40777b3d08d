' Evaluates the solver's built-in functions that work on lists, groups, dice, rounding, bonuses,
' modifiers and conditionals. Each function takes the raw argument text and the object being
' calculated (CalcItem), and resolves it to its root character or owning trait. Sub-expressions go
' back into Solver, so these functions nest inside larger formulas. GetValueList relies on
' ReturnGroupItemsList to expand "GR:" entries into item keys. The modifier queries raise the
' shared NoCache flag, and they return 0 when CalcItem is a character, since only items carry
' Mods.
Imports System.Text.RegularExpressions
Imports System.Runtime.InteropServices


Partial Public Module modSolver
    ''' <summary>
    ''' Builds a comma-separated string of numeric values, one per item named in ItemList, by
    ''' resolving each through GetItemVal. "GR:" entries expand to every member of that group. An
    ''' empty or unmatched list gives "". For example, "ST:Strength, GR:Blades" could return
    ''' "12,3,4" if the group holds two items.
    ''' </summary>
    Public Function GetValueList(ByVal ItemList As String, ByVal CalcItem As Object) As String
        Dim ScanChar As GCACharacter
        Dim ScanItem As GCATrait
        Dim WorkVal As Double
        Dim WorkFieldArray() As String
        Dim TheseValues() As Long
        Dim WorkKey As String
        Dim ThingCount As Integer
        Dim ScanThingCount As Integer
        Dim CalcStep As Integer
        Dim ScanString As String
        Dim CalcType As String

        ScanString = ""
        CalcType = ""
        Dim StartVal As Integer


        ScanChar = RootOwnerChar(CalcItem)
        ' A nonzero "sd" tag on CalcItem switches every lookup to the item's starting value, by
        ' appending "::score" for stats and "::level" for everything else. Val turns a missing or
        ' non-numeric tag into 0, which leaves the names untouched.
        StartVal = Val(CalcItem.TagItem("sd"))

        ReDim WorkFieldArray(0)
        ' Entries may be split by either '|' or ','. The matching mode keeps commas inside braces,
        ' parentheses or quotes within one entry. The loop starts at 1, so slot 0 of the parsed
        ' array is not read.
        WorkFieldArray = ParseArray(ItemList, "|,", ParserMatch.BracesParensQuotes)
        WorkKey = ""

        For ScanThingCount = 1 To UBound(WorkFieldArray)
            ' Group entries are matched without regard to case, as are the "ST:" tests below.
            If UCase(Left(WorkFieldArray(ScanThingCount), 3)) = "GR:" Then
                ReDim TheseValues(0)
                TheseValues = ReturnGroupItemsList(WorkFieldArray(ScanThingCount), CalcItem)
                For ThingCount = 1 To UBound(TheseValues)
                    ' ReturnGroupItemsList returns raw IDKeys, and the character's item collection
                    ' is keyed by "k" plus that ID. The key is rebuilt here as a prefix:name
                    ' reference so that GetItemVal resolves it the same way as a literal entry.
                    ScanItem = ScanChar.Items("k" & TheseValues(ThingCount))
                    WorkKey = ReturnListPrefix(ScanItem.ItemType) & ":" & ScanItem.FullName
                    ' For example, a stat named Strength becomes "ST:Strength::score" and a skill
                    ' becomes "SK:<name>::level".
                    If StartVal Then
                        If ScanItem.ItemType = TraitTypes.Stats Then
                            WorkKey = WorkKey & "::score"
                        Else
                            WorkKey = WorkKey & "::level"
                        End If
                    End If
                    WorkVal = GetItemVal(WorkKey, CalcItem)
                    ' The first value is written without a leading comma, and each later value is
                    ' prefixed with one.
                    If ScanString = "" Then
                        ScanString = "" & WorkVal
                    Else
                        ScanString = ScanString & "," & WorkVal
                    End If
                Next
            Else
                ' Literal entries are stripped of quotes and braces in place, so a quoted name
                ' with commas arrives here whole. Only the "ST:" prefix chooses "::score"; any
                ' other prefix gets "::level".
                RemoveQuotes(WorkFieldArray(ScanThingCount))
                RemoveBraces(WorkFieldArray(ScanThingCount))
                If StartVal Then
                    If UCase(Left(WorkFieldArray(ScanThingCount),3)) = "ST:" Then
                        WorkFieldArray(ScanThingCount) = WorkFieldArray(ScanThingCount) & "::score"
                    Else
                        WorkFieldArray(ScanThingCount) = WorkFieldArray(ScanThingCount) & "::level"
                    End If
                End If
                WorkVal = GetItemVal(WorkFieldArray(ScanThingCount), CalcItem)
                If ScanString = "" Then
                    ScanString = "" & WorkVal
                Else
                    ScanString = ScanString & "," & WorkVal
                End If
            End If
        Next
        GetValueList = ScanString

        ' Trace output only; it does not change the returned string.
        Debug.Print("GV: " & ItemList & " -> " & ScanString)
    End Function
    ''' <summary>
    ''' Returns the IDKeys of every character item that belongs to the named group, in a 1-based
    ''' array. An item belongs either through its own "group" tag or by matching an entry in the
    ''' character's defined group of that name.
    ''' </summary>
    Public Function ReturnGroupItemsList(ByVal GroupName As String, ByVal CalcItem As Object) As Long()
        Dim ScanChar As GCACharacter
        Dim ScanItem As GCATrait
        Dim InCount As Integer = 0
        Dim ScanGroup As Group
        Dim WorkCollection As Collection
        Dim TagCategoryList As String
        Dim ItemCount As Integer
        Dim DefaultGroup As Long()
        Dim WorkAbbrev As String
        Dim WorkName As String
        Dim CheckCount As Integer

        WorkAbbrev = ""
        WorkName = ""

        ReDim DefaultGroup(0)
        ReDim ReturnGroupItemsList(0)
        ScanChar = RootOwnerChar(CalcItem)
        ' The prefix is split off and discarded, and only the lowercased name is used. The lookup
        ' may yield Nothing, which is checked before the defined group is scanned.
        SepNameAndPrefix(GroupName, WorkAbbrev, WorkName)
        WorkName = LCase(WorkName)

        ScanGroup = ScanChar.Groups(WorkName)
        WorkCollection = New Collection

        For ItemCount = 1 To ScanChar.Items.Count
            ScanItem = ScanChar.Items(ItemCount)
            Dim ScanItemLName As String = ScanItem.LCaseName
            Dim ScanItemLNameExt As String = ScanItem.LCaseNameExt

            InCount = 0
            ' Tag membership is tested first; InCat checks whether the group name appears in the
            ' item's tag list.
            TagCategoryList = ScanItem.TagItem("group")
            If TagCategoryList <> "" Then
                If InCat(WorkName, TagCategoryList) Then
                    WorkCollection.Add(ScanItem.IDKey)
                    ' The -1 marker stops the same item from also being added through the
                    ' defined-group scan, so each IDKey appears at most once.
                    InCount = -1
                End If
            End If
            If InCount = 0 Then
                If Not (ScanGroup Is Nothing) Then
                    For CheckCount = 1 To ScanGroup.Count
                        If ScanItem.ItemType = ScanGroup.Items(CheckCount).ItemType Then
                            If ScanItemLName = LCase(ScanGroup.Items(CheckCount).Name) Then
                                ' An entry matches on type, on name ignoring case, and on name
                                ' extension. A group entry with an empty NameExt acts as a
                                ' wildcard for every extension of that name. Exit For stops at the
                                ' first matching entry, which again prevents duplicate keys.
                                If ScanItemLNameExt = LCase(ScanGroup.Items(CheckCount).NameExt) Or ScanGroup.Items(CheckCount).NameExt = "" Then
                                    WorkCollection.Add(ScanItem.IDKey)
                                    Exit For
                                End If
                            End If
                        End If
                    Next
                End If
            End If
        Next
        ' Slot 0 stays unused to match the 1-based loops of callers. An empty result has UBound 0,
        ' so a loop such as the one in GetValueList simply does not run.
        ReDim DefaultGroup(WorkCollection.Count)
        For CheckCount = 1 To WorkCollection.Count
            DefaultGroup(CheckCount) = WorkCollection(CheckCount)
        Next
        ReturnGroupItemsList = DefaultGroup
    End Function

#Region "Solver Function Calls"
    ''' <summary>
    ''' Converts a strength expression into the basic swing damage value. The expression is solved
    ''' to a number and looked up in the character's BasicDamageList, and the matched SWBase text is
    ''' solved in turn. The result is truncated by Int.
    ''' </summary>
    Public Function SolverReturnBaseSWDice(ByVal ValueText As String, ByVal CalcItem As Object) As Double
        Dim ScanChar As GCACharacter
        Dim DiceList As String
        Dim DiceListDetailCount As Integer
        Dim ScanPoint As Integer
        Dim STVal As Double
        Dim STScore As Integer
        Dim ScanSTScore As Integer
        Dim WorkParser As New Parser
        Dim ScanCollection As Collection
        Dim WorkHold As Double

        ScanChar = RootOwnerChar(CalcItem)
        STVal = Solver(ValueText, CalcItem)
        STScore = 0
        DiceList = ""
        ' The scan stops one short of the last entry and picks the first row whose ST is at or
        ' above STVal. For example, with rows for ST 10 and 11, a value of 10.5 selects the ST 11
        ' row.
        For ScanSTScore = 0 To ScanChar.BasicDamageList.Count - 2
            If STVal <= ScanChar.BasicDamageList(ScanSTScore).ST Then
                STScore = ScanSTScore
                DiceList = ScanChar.BasicDamageList(STScore).SWBase
                Exit For
            End If
        Next

        ' STScore still at 0 here sends control to the last table row. That row's SWBase text is
        ' treated as a formula whose "st:" references are replaced by the actual strength value.
        If STScore = 0 Then
            STScore = ScanChar.BasicDamageList.Count - 1
            DiceList = ScanChar.BasicDamageList(STScore).SWBase
            ' The text is split on arithmetic, comparison and parenthesis characters, with each
            ' separator kept. Rejoining each field with its separator rebuilds the original
            ' expression with only the "st:" fields changed.
            WorkParser.ParseWithMatching(DiceList, "()+-/*=><&|^\", ParserMatch.QuotesBraces)
            Dim TotalString As String = ""
            Dim SubParserData() As String
            Dim SubParserSepData() As String
            ReDim SubParserData(WorkParser.NumFields)
            ReDim SubParserSepData(WorkParser.NumFields)
            For DiceListDetailCount = 1 To WorkParser.NumFields
                SubParserData(DiceListDetailCount) = WorkParser.Field(DiceListDetailCount)
                SubParserSepData(DiceListDetailCount) = WorkParser.Sep(DiceListDetailCount)
                ' Search for item in array
                If LCase(Left(SubParserData(DiceListDetailCount), 3)) = "st:" Then
                    ' Str adds a leading space to non-negative numbers, so "st:ST" becomes for
                    ' example " 25". Solver must therefore tolerate that space.
                    SubParserData(DiceListDetailCount) = Str(STVal)
                End If
                TotalString = TotalString & SubParserData(DiceListDetailCount) & SubParserSepData(DiceListDetailCount)
            Next
            DiceList = TotalString
        End If
        ' Int rounds toward negative infinity, so 3.7 gives 3 and -0.5 gives -1.
        WorkHold = Solver(DiceList, CalcItem)
        Return Int(WorkHold)

    End Function
    ''' <summary>
    ''' Mirrors SolverReturnBaseSWDice step for step, but reads the THBase column of the damage
    ''' table.
    ''' </summary>
    Public Function SolverReturnBaseTHDice(ByVal ValueText As String, ByVal CalcItem As Object) As Double
        Dim ScanChar As GCACharacter
        Dim DiceList As String
        Dim DiceListDetailCount As Integer
        Dim ScanPoint As Integer
        Dim STVal As Double
        Dim STScore As Integer
        Dim ScanSTScore As Integer
        Dim WorkParser As New Parser
        Dim ScanCollection As Collection
        Dim WorkHold As Double

        ScanChar = RootOwnerChar(CalcItem)
        STVal = Solver(ValueText, CalcItem)
        STScore = 0
        DiceList = ""
        For ScanSTScore = 0 To ScanChar.BasicDamageList.Count - 2
            If STVal <= ScanChar.BasicDamageList(ScanSTScore).ST Then
                STScore = ScanSTScore
                DiceList = ScanChar.BasicDamageList(STScore).THBase
                Exit For
            End If
        Next

        ' Same last-row fallback and "st:" substitution as the swing version, applied to THBase.
        If STScore = 0 Then
            STScore = ScanChar.BasicDamageList.Count - 1
            DiceList = ScanChar.BasicDamageList(STScore).THBase
            WorkParser.ParseWithMatching(DiceList, "()+-/*=><&|^\", ParserMatch.QuotesBraces)
            Dim TotalString As String = ""
            Dim SubParserData() As String
            Dim SubParserSepData() As String
            ReDim SubParserData(WorkParser.NumFields)
            ReDim SubParserSepData(WorkParser.NumFields)
            For DiceListDetailCount = 1 To WorkParser.NumFields
                SubParserData(DiceListDetailCount) = WorkParser.Field(DiceListDetailCount)
                SubParserSepData(DiceListDetailCount) = WorkParser.Sep(DiceListDetailCount)
                ' Search for item in array
                If LCase(Left(SubParserData(DiceListDetailCount), 3)) = "st:" Then
                    SubParserData(DiceListDetailCount) = Str(STVal)
                End If
                TotalString = TotalString & SubParserData(DiceListDetailCount) & SubParserSepData(DiceListDetailCount)
            Next
            DiceList = TotalString
        End If
        WorkHold = Solver(DiceList, CalcItem)
        Return Int(WorkHold)

    End Function
    ''' <summary>
    ''' Returns the factorial of the solved argument as a Double. For example, 4 gives 1*2*3*4 = 24,
    ''' and any value of 1 or less, including negatives, gives 1.
    ''' </summary>
    Public Function SolverReturnFAC(ByVal ItemText As String, ByVal CalcItem As Object) As Double
        Dim ItemNumeral As Double
        Dim ItemNumeralInternal As Integer
        Dim WorkItemNumeralInternal As Integer

        ' Assigning the Double result to an Integer rounds it, with halves going to the nearest
        ' even number, so 4.6 is treated as 5. Results above 170 exceed the Double range and
        ' become Infinity.
        ItemNumeralInternal = Solver(ItemText, CalcItem)
        ItemNumeral = 1

        If ItemNumeralInternal > 1 Then
            For WorkItemNumeralInternal = 2 To ItemNumeralInternal
                ItemNumeral *= WorkItemNumeralInternal
            Next
        End If

        Return ItemNumeral
    End Function
    ''' <summary>
    ''' Fix truncates toward zero: 2.7 gives 2 and -2.7 gives -2.
    ''' </summary>
    Public Function SolverReturnFIX(ByVal ItemText As String, ByVal CalcItem As Object) As Double
        Dim WorkText As Double

        WorkText = Solver(ItemText, CalcItem)
        Return Fix(WorkText)
    End Function
    ''' <summary>
    ''' Rounds up: 2.1 gives 3 and -2.7 gives -2.
    ''' </summary>
    Public Function SolverReturnCEIL(ByVal ItemText As String, ByVal CalcItem As Object) As Double
        Dim WorkText As Double

        WorkText = Solver(ItemText, CalcItem)
        Return Math.Ceiling(WorkText)
    End Function
    ''' <summary>
    ''' Same as SolverReturnCEIL, provided under the longer function name.
    ''' </summary>
    Public Function SolverReturnCEILING(ByVal ItemText As String, ByVal CalcItem As Object) As Double
        Dim WorkText As Double

        WorkText = Solver(ItemText, CalcItem)
        Return Math.Ceiling(WorkText)
    End Function
    ''' <summary>
    ''' Rounds down: 2.7 gives 2 and -2.7 gives -3.
    ''' </summary>
    Public Function SolverReturnFLOOR(ByVal ItemText As String, ByVal CalcItem As Object) As Double
        Dim WorkText As Double

        WorkText = Solver(ItemText, CalcItem)
        Return Math.Floor(WorkText)
    End Function

    ''' <summary>
    ''' Returns the total additive bonus that applies to the tag named in Statement. The text is
    ''' cleaned and lowercased so that it matches regardless of quoting or case.
    ''' </summary>
    Public Function SolverReturnBonusAdds(ByVal Statement As String, ByVal CalcItem As Object) As Double
        Dim WorkItem As GCATrait
        RemoveQuotes(Statement)
        RemoveBraces(Statement)
        Statement = LCase(Trim(Statement))
        ' A trait is used directly. Anything else is resolved to its owning trait, and a missing
        ' owner yields 0.
        If TypeOf (CalcItem) Is GCATrait Then
            WorkItem = CalcItem
        Else
            WorkItem = RootOwnerItem(CalcItem)
            If WorkItem Is Nothing Then Return 0
        End If
        Return WorkItem.GetApplicableTargetTagBonusAdders(Statement)
    End Function
    ''' <summary>
    ''' Same resolution as SolverReturnBonusAdds, but asks for the multiplier bonuses. When no
    ''' owning trait exists it returns 0.
    ''' </summary>
    Public Function SolverReturnBonusMults(ByVal Statement As String, ByVal CalcItem As Object) As Double
        Dim WorkItem As GCATrait
        RemoveQuotes(Statement)
        RemoveBraces(Statement)
        Statement = LCase(Trim(Statement))
        If TypeOf (CalcItem) Is GCATrait Then
            WorkItem = CalcItem
        Else
            WorkItem = RootOwnerItem(CalcItem)
            If WorkItem Is Nothing Then Return 0
        End If
        Return WorkItem.GetApplicableTargetTagBonusMults(Statement)
    End Function
    ''' <summary>
    ''' Text counterpart of the bonus lookups; it returns the applicable bonus strings, or "" when
    ''' no owning trait exists.
    ''' </summary>
    Public Function TextReturnBonusStrings(ByVal Statement As String, ByVal CalcItem As Object) As String
        Dim WorkItem As GCATrait
        Dim Collector As String
        TextReturnBonusStrings = ""
        RemoveQuotes(Statement)
        RemoveBraces(Statement)
        Statement = LCase(Trim(Statement))
        If TypeOf (CalcItem) Is GCATrait Then
            WorkItem = CalcItem
        Else
            WorkItem = RootOwnerItem(CalcItem)
            If WorkItem Is Nothing Then Return ""
        End If
        Collector = WorkItem.GetApplicableTargetTagBonusStrings(Statement)
        Return Collector
    End Function

#End Region
    ''' <summary>
    ''' Returns the highest "level" tag among CalcItem's modifiers whose name or name extension
    ''' contains Statement as a substring, ignoring case. It returns 0 when nothing matches.
    ''' </summary>
    Public Function SolverReturnHasModIncludesText(ByVal Statement As String, ByVal CalcItem As Object) As Double

        Dim FoundFlag As Boolean = False
        Dim ScanMod As GCAModifier
        ' Set before the character check, so even the early return leaves the flag raised.
        NoCache = True
        If TypeOf CalcItem Is GCACharacter Then
            Return 0
        End If
        RemoveQuotes(Statement)
        RemoveBraces(Statement)
        Statement = LCase(Trim(Statement))
        FoundFlag = False
        Dim WorkValue, HoldValue As Double
        HoldValue = 0
        WorkValue = 0

        For Each ScanMod In CalcItem.Mods
            ' Substring matching means "fire" also matches "Wildfire". An empty search text makes
            ' InStr report a match for any modifier with a non-empty name or extension.
            If InStr(LCase(ScanMod.Name), Statement) > 0 OrElse InStr(LCase(ScanMod.NameExt), Statement) > 0 Then
                ' Val turns a missing or non-numeric level into 0.
                WorkValue = Val(ScanMod.TagItem("level"))
                ' The first match seeds HoldValue, so all-negative levels still return the true
                ' maximum. For example, levels -3 and -1 give -1 rather than the initial 0.
                If Not FoundFlag Then
                    HoldValue = WorkValue
                End If
                FoundFlag = True
                If WorkValue > HoldValue Then
                    HoldValue = WorkValue
                End If
            End If
        Next
        Return HoldValue
    End Function
    ''' <summary>
    ''' Same substring match as SolverReturnHasModIncludesText, but it returns the lowest level
    ''' among the matches, or 0 if none match.
    ''' </summary>
    Public Function SolverReturnHasModIncludesTextMin(ByVal Statement As String, ByVal CalcItem As Object) As Double

        Dim FoundFlag As Boolean = False
        Dim ScanMod As GCAModifier
        NoCache = True
        If TypeOf CalcItem Is GCACharacter Then
            Return 0
        End If
        RemoveQuotes(Statement)
        RemoveBraces(Statement)
        Statement = LCase(Trim(Statement))
        FoundFlag = False
        Dim WorkValue, HoldValue As Double
        HoldValue = 0
        WorkValue = 0

        For Each ScanMod In CalcItem.Mods
            If InStr(LCase(ScanMod.Name), Statement) > 0 OrElse InStr(LCase(ScanMod.NameExt), Statement) > 0 Then
                WorkValue = Val(ScanMod.TagItem("level"))
                If Not FoundFlag Then
                    HoldValue = WorkValue
                End If
                FoundFlag = True
                ' For example, matching levels 4, 2 and 6 give 2. Because of the seeding, a single
                ' match at level 5 returns 5, not 0.
                If WorkValue < HoldValue Then
                    HoldValue = WorkValue
                End If
            End If
        Next
        Return HoldValue
    End Function
    ''' <summary>
    ''' Takes "tag[, value]" and returns the highest level among modifiers whose tag is non-empty
    ''' or, when a value is given, equals that value ignoring case. It returns 0 on malformed input
    ''' or when nothing matches.
    ''' </summary>
    Public Function SolverReturnHasModWithTag(ByVal Statement As String, ByVal CalcItem As Object) As Double
        Dim ArrayValue() As String
        Dim ParserSplitter As String
        Dim FoundFlag As Boolean
        Dim ScanMod As GCAModifier
        Dim TestFlag As Boolean
        Dim HoldValue As Double
        Dim ArrayMax As Integer
        Dim WorkValue As Double

        ParserSplitter = ","
        NoCache = True
        If TypeOf CalcItem Is GCACharacter Then
            Return 0
        End If

        ' HasModWithTag
        ArrayValue = ParseArray(Statement, ParserSplitter, ParserMatch.BracesParensQuotes)
        ArrayMax = UBound(ArrayValue)
        If ArrayMax = 0 OrElse ArrayMax > 2 Then
            Notify("Wrongly formed @HasModWithTag() function: " & Statement, Priority.Red)
            Notify("Template: @HasModWithTag( <tag> [, <value>] )", Priority.None)
            Return 0
        End If
        Dim Tag As String = ""
        Dim Value As String = ""

        RemoveQuotes(ArrayValue(1))
        RemoveBraces(ArrayValue(1))
        Tag = LCase(ArrayValue(1).Trim)
        If Tag = "" Then
            Notify("No tag given in @HasModWithTag() function: " & Statement, Priority.Red)
            Notify("Template: @HasModWithTag( <tag> [, <value>] )", Priority.None)
            Return 0
        End If

        If ArrayMax = 2 Then
            RemoveQuotes(ArrayValue(2))
            RemoveBraces(ArrayValue(2))
            Value = ArrayValue(2).Trim.ToLower
        End If
        FoundFlag = False
        HoldValue = 0
        WorkValue = 0
        ' do executions for each instance of tag in the return values
        For Each ScanMod In CalcItem.Mods
            TestFlag = False
            ' With a value given, the comparison is exact text after lowercasing, so "2" does not
            ' match "2.0". Without a value, any non-empty tag counts.
            If Value <> "" Then
                If ScanMod.TagItem(Tag).ToLower = Value Then
                    TestFlag = True
                End If
            ElseIf ScanMod.TagItem(Tag) <> "" Then
                TestFlag = True
            End If
            If TestFlag Then
                WorkValue = Val(ScanMod.TagItem("level"))
                If Not FoundFlag Then
                    HoldValue = WorkValue
                End If
                FoundFlag = True
                If WorkValue > HoldValue Then
                    HoldValue = WorkValue
                End If
            End If
        Next
        Return HoldValue
    End Function
    ''' <summary>
    ''' Same argument rules and matching as SolverReturnHasModWithTag, but it keeps the lowest
    ''' matching level.
    ''' </summary>
    Public Function SolverReturnHasModWithTagMin(ByVal Statement As String, ByVal CalcItem As Object) As Double
        Dim ArrayValue() As String
        Dim ParserSplitter As String
        Dim FoundFlag As Boolean
        Dim ScanMod As GCAModifier
        Dim TestFlag As Boolean
        Dim HoldValue As Double
        Dim ArrayMax As Integer
        Dim WorkValue As Double

        ParserSplitter = ","
        NoCache = True
        If TypeOf CalcItem Is GCACharacter Then
            Return 0
        End If

        ' HasModWithTagMin
        ArrayValue = ParseArray(Statement, ParserSplitter, ParserMatch.BracesParensQuotes)
        ArrayMax = UBound(ArrayValue)
        If ArrayMax = 0 OrElse ArrayMax > 2 Then
            Notify("Wrongly formed @HasModWithTagMin() function: " & Statement, Priority.Red)
            Notify("Template: @HasModWithTagMin( <tag> [, <value>] )", Priority.None)
            Return 0
        End If
        Dim Tag As String = ""
        Dim Value As String = ""

        RemoveQuotes(ArrayValue(1))
        RemoveBraces(ArrayValue(1))
        Tag = LCase(ArrayValue(1).Trim)
        If Tag = "" Then
            Notify("No tag given in @HasModWithTagMin() function: " & Statement, Priority.Red)
            Notify("Template: @HasModWithTagMin( <tag> [, <value>] )", Priority.None)
            Return 0
        End If

        If ArrayMax = 2 Then
            RemoveQuotes(ArrayValue(2))
            RemoveBraces(ArrayValue(2))
            Value = ArrayValue(2).Trim.ToLower
        End If
        FoundFlag = False
        HoldValue = 0
        WorkValue = 0
        ' do executions for each instance of tag in the return values
        For Each ScanMod In CalcItem.Mods
            TestFlag = False
            If Value <> "" Then
                If ScanMod.TagItem(Tag).ToLower = Value Then
                    TestFlag = True
                End If
            ElseIf ScanMod.TagItem(Tag) <> "" Then
                TestFlag = True
            End If
            If TestFlag Then
                WorkValue = Val(ScanMod.TagItem("level"))
                If Not FoundFlag Then
                    HoldValue = WorkValue
                End If
                FoundFlag = True
                If WorkValue < HoldValue Then
                    HoldValue = WorkValue
                End If
            End If
        Next
        Return HoldValue
    End Function
    ''' <summary>
    ''' Numeric variant of the tag test. The optional value and each modifier's tag are both read
    ''' with Val, and the highest level among matches is returned.
    ''' </summary>
    Public Function SolverReturnHasModWithTagValue(ByVal Statement As String, ByVal CalcItem As Object) As Double
        Dim ArrayValue() As String
        Dim ParserSplitter As String
        Dim TestFlag As Boolean
        Dim ArrayMax As Integer
        Dim FoundFlag As Boolean
        Dim ScanMod As GCAModifier
        Dim HoldValue As Double
        Dim WorkValue As Double
        Dim Tag As String
        Dim Value As String
        Dim CheckInclude As Boolean = False

        ParserSplitter = ","
        NoCache = True
        If TypeOf CalcItem Is GCACharacter Then
            Return 0
        End If

        ' HasModWithTag
        ArrayValue = ParseArray(Statement, ParserSplitter, ParserMatch.BracesParensQuotes)
        ArrayMax = UBound(ArrayValue)
        If ArrayMax = 0 OrElse ArrayMax > 2 Then
            Notify("Wrongly formed @HasModWithTagValueMin() function: " & Statement, Priority.Red)
            Notify("Template: @HasModWithTagValueMin( <tag> [, <value>] )", Priority.None)
            Return 0
        End If
        Tag = ""
        Value = ""

        RemoveQuotes(ArrayValue(1))
        RemoveBraces(ArrayValue(1))
        Tag = LCase(ArrayValue(1).Trim)
        If Tag = "" Then
            Notify("No tag given in @HasModWithTagValueMin() function: " & Statement, Priority.Red)
            Notify("Template: @HasModWithTagValueMin( <tag> [, <value>] )", Priority.None)
            Return 0
        End If

        If ArrayMax = 2 Then
            RemoveQuotes(ArrayValue(2))
            RemoveBraces(ArrayValue(2))
            ' Both sides go through Val and then OutNumber, so they compare as normalized numbers.
            ' For example, a value of "3" matches a tag of "3.0", because both become the same
            ' text.
            Value = OutNumber(Val(ArrayValue(2).Trim))
            CheckInclude = True
        End If
        FoundFlag = False
        HoldValue = 0
        WorkValue = 0
        ' do executions for each instance of tag in the return values
        For Each ScanMod In CalcItem.Mods
            TestFlag = False
            If CheckInclude Then
                If OutNumber(Val(ScanMod.TagItem(Tag))) = Value Then
                    TestFlag = True
                End If
            ElseIf Val(ScanMod.TagItem(Tag)) <> 0 Then
                TestFlag = True
            End If
            If TestFlag Then
                WorkValue = Val(ScanMod.TagItem("level"))
                If Not FoundFlag Then
                    HoldValue = WorkValue
                End If
                FoundFlag = True
                If WorkValue > HoldValue Then
                    HoldValue = WorkValue
                End If
            End If
        Next
        Return HoldValue
    End Function
    ''' <summary>
    ''' Same numeric tag matching as SolverReturnHasModWithTagValue, but it keeps the lowest level
    ''' among matches.
    ''' </summary>
    Public Function SolverReturnHasModWithTagValueMin(ByVal Statement As String, ByVal CalcItem As Object) As Double
        Dim ArrayValue() As String
        Dim ParserSplitter As String
        Dim TestFlag As Boolean
        Dim ArrayMax As Integer
        Dim FoundFlag As Boolean
        Dim ScanMod As GCAModifier
        Dim HoldValue As Double
        Dim WorkValue As Double
        Dim Tag As String
        Dim Value As String
        Dim CheckInclude As Boolean = False

        ParserSplitter = ","
        NoCache = True
        If TypeOf CalcItem Is GCACharacter Then
            Return 0
        End If

        ' HasModWithTag
        ArrayValue = ParseArray(Statement, ParserSplitter, ParserMatch.BracesParensQuotes)
        ArrayMax = UBound(ArrayValue)
        If ArrayMax = 0 OrElse ArrayMax > 2 Then
            Notify("Wrongly formed @HasModWithTagValueMin() function: " & Statement, Priority.Red)
            Notify("Template: @HasModWithTagValueMin( <tag> [, <value>] )", Priority.None)
            Return 0
        End If
        Tag = ""
        Value = ""

        RemoveQuotes(ArrayValue(1))
        RemoveBraces(ArrayValue(1))
        Tag = LCase(ArrayValue(1).Trim)
        If Tag = "" Then
            Notify("No tag given in @HasModWithTagValueMin() function: " & Statement, Priority.Red)
            Notify("Template: @HasModWithTagValueMin( <tag> [, <value>] )", Priority.None)
            Return 0
        End If

        If ArrayMax = 2 Then
            RemoveQuotes(ArrayValue(2))
            RemoveBraces(ArrayValue(2))
            Value = OutNumber(Val(ArrayValue(2).Trim))
            CheckInclude = True
        End If
        FoundFlag = False
        HoldValue = 0
        WorkValue = 0
        ' do executions for each instance of tag in the return values
        For Each ScanMod In CalcItem.Mods
            TestFlag = False
            If CheckInclude Then
                If OutNumber(Val(ScanMod.TagItem(Tag))) = Value Then
                    TestFlag = True
                End If
            ElseIf Val(ScanMod.TagItem(Tag)) <> 0 Then
                TestFlag = True
            End If
            If TestFlag Then
                WorkValue = Val(ScanMod.TagItem("level"))
                If Not FoundFlag Then
                    HoldValue = WorkValue
                End If
                FoundFlag = True
                If WorkValue < HoldValue Then
                    HoldValue = WorkValue
                End If
            End If
        Next
        Return HoldValue
    End Function
    ''' <summary>
    ''' Returns the level of the first modifier whose full name, in either the current or the old
    ''' naming style, equals Statement ignoring case. It returns 0 when none matches or when
    ''' CalcItem is a character.
    ''' </summary>
    Public Function SolverReturnHasMod(ByVal Statement As String, ByVal CalcItem As Object) As Double
        Dim ScanMod As GCAModifier
        NoCache = True
        RemoveQuotes(Statement)
        RemoveBraces(Statement)

        Statement = LCase(Trim(Statement))
        If TypeOf CalcItem Is GCACharacter Then
            Return 0
        End If
        SolverReturnHasMod = 0
        For Each ScanMod In CalcItem.Mods
            ' Only exact whole-name matches count, unlike the substring test in
            ' SolverReturnHasModIncludesText.
            If Statement = LCase(ScanMod.FullName) Then
                ' CDbl, unlike the Val used elsewhere, throws on an empty or non-numeric level
                ' tag.
                SolverReturnHasMod = CDbl(ScanMod.TagItem("level"))
                Exit For
            End If
            If Statement = LCase(ScanMod.FullNameOldStyle) Then
                SolverReturnHasMod = CDbl(ScanMod.TagItem("level"))
                Exit For
            End If
        Next
    End Function
    ''' <summary>
    ''' Evaluates "&lt;expression&gt; then &lt;result&gt; else &lt;altresult&gt;". The condition is
    ''' solved, and only the chosen branch is then solved, so the other branch is never evaluated.
    ''' </summary>
    Public Function SolverReturnIf(ByVal Statement As String, ByVal CalcItem As Object) As Double
        Dim ResultField As String
        Dim ResultFieldFalse As String
        Dim CalcResult As Double
        Dim IfParser As New Parser
        Dim WorkString As String
        Dim TestFieldTrue As String
        Dim TestFieldFalse As String

        Dim ScanString As String

        ScanString = Statement
        WorkString = " then "
        ' The split requires the keyword with a space on each side. Parenthesis matching keeps a
        ' nested " then " inside parentheses within one field.
        IfParser.LongParseWithMatching(ScanString, WorkString, ParserMatch.Parens)
        If IfParser.LongNumFields > 2 Then
            Notify("Wrongly formed @if() function: " & Statement, Priority.Red)
            Notify("Template: @if(<expression> then <result> else <altresult>)", Priority.None)
            Return 0
        End If
        TestFieldTrue = IfParser.LongField(1)
        ScanString = IfParser.LongField(2)
        WorkString = " else "
        ' The text after " then " is split on " else ". Despite its name, TestFieldFalse receives
        ' the then-result and ResultFieldFalse receives the else-result.
        IfParser.LongParseWithMatching(ScanString, WorkString, ParserMatch.Parens)
        If IfParser.LongNumFields > 2 Then
            Notify("Wrongly formed @if() function: '" & Statement & "'; possibly part of " & CalcItem.FullName, Priority.Red)
            Notify("Template: @if(<expression> then <result> else <altresult>)", Priority.None)
            Return 0
        End If
        ' With no else part, the else-result is left empty and is still passed to Solver when the
        ' condition is false.
        If IfParser.LongNumFields = 2 Then
            TestFieldFalse = IfParser.LongField(1)
            ResultFieldFalse = IfParser.LongField(2)
        Else ' 1
            TestFieldFalse = IfParser.LongField(1)
            ResultFieldFalse = ""
        End If

        CalcResult = Solver(TestFieldTrue, CalcItem)
        ' Any nonzero condition counts as true. For example, a condition solving to 0.5 selects
        ' the then-result.
        If CalcResult Then
            SolverReturnIf = Solver(TestFieldFalse, CalcItem)
        Else
            SolverReturnIf = Solver(ResultFieldFalse, CalcItem)
        End If

    End Function

End Module
