' Decides whether a trait's prerequisite text is met by the traits of the character that owns it.
' NeedChecksOkay handles a single need. It first hands the text to CheckSpecialCases, which
' recognises counting forms and routes them to the CheckSpecialCaseNumber* counters. Only when no
' such form is found does it parse a name, an operator, a level and a tag itself, using
' CheckSpecificItem for prefixed names. NeedsCheckORItems and NeedsCheckANDItems recurse over '|'
' alternatives and comma lists and build the combinations still unmet. All paths share
' GetComparisonValues for parsing, GetNeededDefaults for missing levels and tags, ValidNeedsCheck
' for filtering candidates and CheckCompare for the final test.
Option Explicit On

Public Module modNeeds
    ''' <summary>
    ''' Tests curLevel against NeededLevel with the operator coded by CompareType: 1 and 7 mean
    ''' &gt;=, 2 &lt;=, 3 &lt;&gt;, 4 =, 5 &gt; and 6 &lt;, the same codes GetComparisonValues
    ''' produces. Any other code, 0 included, returns False. Example: NeededLevel 12 and curLevel 14
    ''' give True under code 1 and False under code 6.
    ''' </summary>
    Private Function CheckCompare(NeededLevel As Double, curLevel As Double, CompareType As Integer) As Boolean

        Dim ReturnValue As Boolean = False

        Select Case CompareType
            ' Code 7 is what GetComparisonValues returns when the text has no operator, so a bare
            ' need is read as "at least the required level".
            Case 1, 7
                If curLevel >= NeededLevel Then
                    ReturnValue = True
                End If
                Return ReturnValue
            Case 2
                If curLevel <= NeededLevel Then
                    ReturnValue = True
                End If
                Return ReturnValue
            Case 6
                If curLevel < NeededLevel Then
                    ReturnValue = True
                End If
                Return ReturnValue
            Case 5
                If curLevel > NeededLevel Then
                    ReturnValue = True
                End If
                Return ReturnValue
            Case 4
                If curLevel = NeededLevel Then
                    ReturnValue = True
                End If
                Return ReturnValue
            Case 3
                If curLevel <> NeededLevel Then
                    ReturnValue = True
                End If
                Return ReturnValue
            Case Else
                Return ReturnValue
        End Select
    End Function

    'v5.0.200...
    'Works off {category} instead of name parts
    Public Function CheckSpecialCaseNumberFromACategory(CheckItem As Object, ItemNeededText As String, NumberNeeded As Integer, CollegeName As String, Optional ListNum As Integer = 10) As Boolean
        'Returns True If as many items In a category meet (or exceed) the
        'given condition. It accounts for doubles And will not check the
        'current item against its own prerequisite!

        'ItemNeeded holds "number category(if necessary) condition(if necessary) :: tag(if necessary)"
        'e.g.    "2 agility", "2 agility >=2 :: remainder"

        '040413 changed to go with changes to needs processing for spell assists and spell prerequisites
        'rewrote to go from a TraitPositionByNameAndExt() sent in CheckItem As Object so that all spell assists
        'can exceed. Also required passing in ListNum for grabbing trait as well.

        'on each item call from GetSpellAssistsPrereqOf() supply tedref.ParentNum, Me.ItemsColKey()(a), tedref.ItemNeeded or assistitem

        Dim SourceChar As GCACharacter
        ' TestNum carries the operator code; BaseLevel and BaseTag end up as the required level
        ' and the tag that each candidate's value is read from.
        Dim TestNum As Integer, NumMet As Integer, BaseLevel As Double
        Dim BaseTag As String
        Dim RefBonus As GCATrait
        Dim CatColKey As String
        Dim TestLevel As Double, TestTag As String, CheckFlag As Boolean
        'CheckItem should be passed as an object or string()?!?!

        Dim PreCompare As String = ""
        Dim PostCompare As String = ""
        Dim PreCompSplit As Integer
        Dim ItemTag As Integer
        Dim tempStr1 As String

        TestNum = 0
        BaseTag = ""

        ' Counts traits of list ListNum on the owning character that sit in the category named by
        ' CollegeName and whose tag value passes the comparison parsed from ItemNeededText.
        ' Returns True as soon as NumberNeeded of them are counted. Otherwise the function result
        ' keeps its default False.
        SourceChar = RootOwnerChar(CheckItem)

        ' Only the operator code and the text after the operator are used here; the text before
        ' the operator is not, because the category arrives through CollegeName.
        GetComparisonValues(ItemNeededText, PreCompare, PostCompare, TestNum)

        ' -9999 marks "no level given"; when the text has no operator it survives to
        ' GetNeededDefaults, which swaps in the list's configured default level.
        BaseLevel = -9999
        TestTag = ""
        If PostCompare <> "" Then
            ItemTag = InStr(PostCompare, "::")
            If ItemTag <> 0 Then
                ' Text after '::' names a tag. Example: '>=2 :: remainder' leaves PostCompare '2'
                ' and TestTag 'remainder'.
                TestTag = LCase(Trim(Mid(PostCompare, ItemTag + 2)))
                PostCompare = Trim(Left(PostCompare, ItemTag - 1))
            End If
            ' A trailing 'pts' in any case is cut off before solving and selects baseapppoints.
            ' Example: '>=20pts' solves '20' and compares baseapppoints, while '>=2' compares
            ' level.
            If (Right(LCase(PostCompare), 3) = "pts") Then
                PostCompare = Left(PostCompare, Len(PostCompare) - 3)
                TestTag = "baseapppoints"
            Else
                TestTag = "level"
            End If
            ' Solver turns the remaining text into the required level, evaluated against
            ' CheckItem.
            BaseLevel = Solver(PostCompare, CheckItem)
        End If

        ' BaseLevel goes in both as the given level, which is passed by value, and as the output.
        ' The given value is therefore read before it is overwritten. BaseTag receives the tag to
        ' compare.
        GetNeededDefaults(SourceChar, BaseLevel, TestTag, ListNum, BaseLevel, BaseTag)

        ' The category may be named by its Name or its Code, compared case-insensitively. A Code
        ' match replaces CatColKey with the Name, because InCat below is tested against names in
        ' each trait's cat tag. If nothing matches, no trait is scanned and the result is False.
        CatColKey = LCase(CollegeName)
        CheckFlag = False
        For PreCompSplit = 1 To SourceChar.Cats.Count
            If LCase(SourceChar.Cats(PreCompSplit).Name) = CatColKey Then
                CheckFlag = True
                Exit For
            ElseIf LCase(SourceChar.Cats(PreCompSplit).Code) = CatColKey Then
                CheckFlag = True
                CatColKey = LCase(SourceChar.Cats(PreCompSplit).Name)
                Exit For
            End If
        Next PreCompSplit

        If CheckFlag Then
            NumMet = 0

            For PreCompSplit = 1 To SourceChar.Items.Count
                RefBonus = SourceChar.Items(PreCompSplit)
                ' Only traits of the requested list are considered; each trait's whole cat tag is
                ' lower-cased so the comparison with CatColKey ignores case.
                If RefBonus.ItemType = ListNum Then
                    tempStr1 = LCase(RefBonus.TagItem("cat"))

                    ' InCat tests membership in the trait's cat list. ValidNeedsCheck drops
                    ' inactive traits and traits whose countasneed tag rules them out for
                    ' CheckItem.
                    If InCat(CatColKey, tempStr1) AndAlso ValidNeedsCheck(CheckItem, RefBonus) Then
                        ' The candidate's value is read from the tag chosen by GetNeededDefaults,
                        ' so one required level and tag apply to every candidate in the list.
                        TestLevel = CDbl(RefBonus.TagItem(BaseTag))
                        If CheckCompare(BaseLevel, TestLevel, TestNum) = True Then
                            ' The trait being checked never counts toward its own need, but the
                            ' threshold test still runs for it. A NumberNeeded of 0 or less
                            ' therefore returns True on the first passing trait, CheckItem
                            ' included. Example: NumberNeeded 2 with three passing traits, one of
                            ' them CheckItem, returns True on the third.
                            If CheckItem.IDKey <> RefBonus.IDKey Then NumMet = NumMet + 1
                            If (NumMet >= NumberNeeded) Then
                                CheckSpecialCaseNumberFromACategory = True
                                Exit Function
                            End If
                        End If
                    End If
                End If
            Next PreCompSplit
        End If

    End Function

    ''' <summary>
    ''' Counts like CheckSpecialCaseNumberFromACategory, but candidates come from the group named
    ''' GroupName through ReturnGroupItemsList. The required level and tag are worked out for each
    ''' candidate from its own list, so one group can mix lists with different defaults and tags.
    ''' </summary>
    Public Function CheckSpecialCaseNumberFromAGroup(CheckItem As Object, ItemNeededText As String, NumberNeeded As Integer, GroupName As String) As Boolean
        'Returns True If as many items from a group meet (or exceed) the
        'given condition. It accounts for doubles And will not check the
        'current item against its own prerequisite!

        'ItemNeeded holds "number category(if necessary) condition(if necessary) :: tag(if necessary)"
        'e.g.    "2 agility", "2 agility >=2 :: remainder"

        '040413 changed to go with changes to needs processing for spell assists and spell prerequisites
        'rewrote to go from a TraitPositionByNameAndExt() sent in CheckItem As Object so that all spell assists
        'can exceed. Also required passing in ListNum for grabbing trait as well.

        'on each item call from GetSpellAssistsPrereqOf() supply tedref.ParentNum, Me.ItemsColKey()(a), tedref.ItemNeeded or assistitem

        Dim SourceChar As GCACharacter
        Dim ItemKey As String
        Dim TestNum As Integer, NumMet As Integer, BaseLevel As Double
        Dim GroupItemList() As Long
        Dim TestItem As GCATrait
        Dim BaseTag As String
        Dim g As Integer
        Dim TestLevel As Double, TestTag As String
        Dim CurLevel As Double
        'CheckItem should be passed as an object or string()?!?!

        Dim PreCompare As String = ""
        Dim PostCompare As String = ""
        Dim ItemTag As Integer

        TestNum = 0
        BaseTag = ""
        TestLevel = 0

        SourceChar = RootOwnerChar(CheckItem)

        GetComparisonValues(ItemNeededText, PreCompare, PostCompare, TestNum)

        ' As in the category counter, -9999 stands for "no level given" and is resolved per
        ' candidate below.
        BaseLevel = -9999
        TestTag = ""
        If PostCompare <> "" Then
            ItemTag = InStr(PostCompare, "::")
            If ItemTag <> 0 Then
                TestTag = LCase(Trim(Mid(PostCompare, ItemTag + 2)))
                PostCompare = Trim(Left(PostCompare, ItemTag - 1))
            End If
            If (Right(LCase(PostCompare), 3) = "pts") Then
                PostCompare = Left(PostCompare, Len(PostCompare) - 3)
                TestTag = "baseapppoints"
            Else
                TestTag = "level"
            End If
            BaseLevel = Solver(PostCompare, CheckItem)
        End If

        ' A NumberNeeded of 0 means every member of the group: the count is read from the
        ' character's Groups entry under the lower-cased name. If no such entry exists,
        ' NumberNeeded stays 0 and the first passing member returns True.
        If NumberNeeded = 0 Then
            ItemKey = LCase(GroupName)
            If SourceChar.Groups.Contains(ItemKey) Then
                NumberNeeded = SourceChar.Groups.Item(ItemKey).Count
            End If
        End If

        ReDim GroupItemList(0)
        ' ReturnGroupItemsList gives numeric item keys from index 1, and index 0 is not read. Each
        ' key is looked up in SourceChar.Items as 'k' followed by the number.
        GroupItemList = ReturnGroupItemsList(GroupName, CheckItem)

        For g = 1 To UBound(GroupItemList)
            ItemKey = "k" & GroupItemList(g)
            TestItem = SourceChar.Items.Item(ItemKey)
            If ValidNeedsCheck(CheckItem, TestItem) = True Then
                ' TestLevel receives the required level for this candidate's list, while BaseLevel
                ' keeps the parsed value or -9999. The required level is therefore recomputed on
                ' every pass rather than once before the loop.
                GetNeededDefaults(SourceChar, BaseLevel, TestTag, TestItem.ItemType, TestLevel, BaseTag)

                ' BaseTag was set by GetNeededDefaults for this candidate's list just above, so
                ' the tag read can differ from member to member.
                CurLevel = CDbl(TestItem.TagItem(BaseTag))
                If CheckCompare(TestLevel, CurLevel, TestNum) = True Then
                    ' CheckItem itself never adds to NumMet. NumMet starts at the Integer default
                    ' of 0.
                    If CheckItem.IDKey <> TestItem.IDKey Then NumMet = NumMet + 1
                    If (NumMet >= NumberNeeded) Then
                        CheckSpecialCaseNumberFromAGroup = True
                        Exit Function
                    End If
                End If
            End If
        Next g

    End Function

    ''' <summary>
    ''' Counts how many distinct passing traits list each category in their cat tag. Returns True
    ''' when at least NumberNeededCats categories each hold NumberNeededItems or more. ListNum 0
    ''' scans every list and takes defaults from each trait's own list. Any nonzero ExcludeOwnerCat
    ''' skips categories that also appear in CheckItem's own cat tag.
    ''' </summary>
    Public Function CheckSpecialCaseNumberOfCats(CheckItem As Object, ItemNeededText As String, NumberNeededCats As Integer, NumberNeededItems As Integer, ExcludeOwnerCat As Integer, Optional ListNum As Integer = 0) As Boolean
        'Returns True If a given condition (like at least this number of ads must come from this many different ad categories)
        'is met. It accounts for doubles (e.g. Charisma and Empathy would never add to the total number met as these ads always
        'come in pairs).Otherwise works just like CheckSpecialCaseNumberFromACategory.
        'ExcludeOwnerCat can be:
        '-1 = exclude owner cat
        '0  = don't exclude owner cat
        'positive number:
        '1=Languages
        '2=Cultures
        '3=Colleges
        '4=Advantages
        '5=Disadvantages
        '6=Skills

        Dim CatsMet() As String, NumInCats() As Integer
        Dim tempItemIDKeyChecking() As Integer
        Dim SourceChar As GCACharacter
        Dim TestNum As Integer, BaseLevel As Double, NumOfCats As Integer, g As Integer, SplitCount As Integer
        Dim ItemCounted As Boolean
        Dim CatFound As Boolean
        Dim RefBonus As GCATrait
        Dim TestLevel As Double, TestTag As String
        Dim ExcludeCatCheck As String = ""

        Dim ItemNeededTestLevel As Double = 0
        Dim ItemNeededTestTag As String = ""
        Dim PreCompare As String = ""
        Dim PostCompare As String = ""
        Dim PreCompSplit As Integer
        Dim ItemTag As Integer
        Dim TestItem As String
        Dim tempStr1 As String
        Dim SplitString() As String

        TestNum = 0

        SourceChar = RootOwnerChar(CheckItem)

        GetComparisonValues(ItemNeededText, PreCompare, PostCompare, TestNum)

        ' Parses operator, required level and tag the same way as the other counters; the text
        ' before the operator is not used.
        BaseLevel = -9999
        TestTag = ""
        If PostCompare <> "" Then
            ItemTag = InStr(PostCompare, "::")
            If ItemTag <> 0 Then
                TestTag = LCase(Trim(Mid(PostCompare, ItemTag + 2)))
                PostCompare = Trim(Left(PostCompare, ItemTag - 1))
            End If
            If (Right(LCase(PostCompare), 3) = "pts") Then
                PostCompare = Left(PostCompare, Len(PostCompare) - 3)
                TestTag = "baseapppoints"
            Else
                TestTag = "level"
            End If
            BaseLevel = Solver(PostCompare, CheckItem)
        End If

        ' A requirement of zero or fewer items per category is raised to one, so a category counts
        ' once any passing trait is in it.
        If NumberNeededItems <= 0 Then NumberNeededItems = 1

        If ExcludeOwnerCat <> 0 Then
            ' The owner's cat tag is read only when exclusion is asked for; otherwise
            ' ExcludeCatCheck stays empty and is never tested.
            ExcludeCatCheck = CheckItem.TagItem("cat")
        End If

        ' The three arrays run in parallel from index 1: CatsMet holds each category text,
        ' NumInCats its count and tempItemIDKeyChecking the ID of the last trait counted there.
        ' Index 0 is unused.
        ReDim CatsMet(0) : ReDim NumInCats(0) : ReDim tempItemIDKeyChecking(0)

        NumOfCats = 0

        For PreCompSplit = 1 To SourceChar.Items.Count
            RefBonus = SourceChar.Items(PreCompSplit)
            ' ListNum 0 admits traits of every list; a positive ListNum restricts the scan to that
            ' list.
            If RefBonus.ItemType = ListNum Or ListNum = 0 Then
                ' CheckItem is skipped before any test, so it can never supply a category toward
                ' its own need.
                If CheckItem.IDKey <> RefBonus.IDKey Then
                    If ValidNeedsCheck(CheckItem, RefBonus) = True Then
                        ' With all lists allowed, each trait gets the default level and tag of its
                        ' own list. Example: a level-less need compares each trait against its own
                        ' list's configured default.
                        If ListNum = 0 Then
                            GetNeededDefaults(SourceChar, BaseLevel, TestTag, RefBonus.ItemType, ItemNeededTestLevel, ItemNeededTestTag)
                        Else
                            GetNeededDefaults(SourceChar, BaseLevel, TestTag, ListNum, ItemNeededTestLevel, ItemNeededTestTag)
                        End If
                        TestLevel = CDbl(RefBonus.TagItem(ItemNeededTestTag))
                        ' Only traits that pass the comparison contribute categories; failing
                        ' traits are not counted at all.
                        If CheckCompare(ItemNeededTestLevel, TestLevel, TestNum) = True Then
                            'Split the collegelist here!!!
                            tempStr1 = LCase(RefBonus.TagItem("cat"))
                            ReDim SplitString(0)
                            ' Each entry of the trait's cat tag is handled separately, so one
                            ' trait can add to several categories.
                            SplitString = ParseArray(tempStr1, ",", ParserMatch.BracesParensQuotes)
                            For SplitCount = 1 To UBound(SplitString)
                                TestItem = SplitString(SplitCount)
                                ItemCounted = False
                                If ExcludeOwnerCat <> 0 Then
                                    ' A category that InCat finds in the owner's cat list is
                                    ' marked as counted and skipped, so it neither opens a new
                                    ' slot nor raises a count.
                                    If InCat(TestItem, ExcludeCatCheck) Then
                                        ItemCounted = True
                                    End If
                                End If

                                If ItemCounted = False Then
                                    CatFound = False
                                    For g = 1 To UBound(CatsMet)
                                        If CatsMet(g) = TestItem Then
                                            CatFound = True
                                            ' A trait that names the same category twice is
                                            ' counted once there, because the slot remembers the
                                            ' ID of the last trait that added to it. Example: cat
                                            ' 'fire, fire' adds 1 to fire, not 2.
                                            If tempItemIDKeyChecking(g) = RefBonus.IDKey Then
                                                'Dont Count
                                            Else
                                                NumInCats(g) = NumInCats(g) + 1
                                                tempItemIDKeyChecking(g) = CInt(RefBonus.IDKey)
                                            End If
                                            Exit For
                                        End If
                                    Next g
                                    ' A category not yet seen gets a new slot with a count of 1
                                    ' and this trait's ID.
                                    If CatFound = False Then
                                        NumOfCats = NumOfCats + 1
                                        ReDim Preserve CatsMet(NumOfCats) : ReDim Preserve NumInCats(NumOfCats) : ReDim Preserve tempItemIDKeyChecking(NumOfCats)
                                        CatsMet(NumOfCats) = TestItem
                                        NumInCats(NumOfCats) = 1
                                        tempItemIDKeyChecking(NumOfCats) = CInt(RefBonus.IDKey)
                                    End If
                                End If
                            Next SplitCount
                        End If
                    End If
                End If
            End If
        Next PreCompSplit

        ' UBound(CatsMet) equals the number of distinct categories found, so fewer than
        ' NumberNeededCats cannot pass. Example: traits with cats 'fire, air' and 'fire' give fire
        ' 2 and air 1. With 2 categories of 1 item this returns True; with 2 items per category
        ' only fire qualifies, so it returns False.
        If UBound(CatsMet) >= NumberNeededCats Then
            'Quick check, but still must check that there are enough meeting more than one in a given cat
            CheckSpecialCaseNumberOfCats = False
            ' NumOfCats is reused here to count categories that reach NumberNeededItems; if the
            ' loop ends without reaching NumberNeededCats, the result stays False.
            NumOfCats = 0
            For PreCompSplit = 1 To UBound(NumInCats)
                If NumInCats(PreCompSplit) >= NumberNeededItems Then
                    NumOfCats = NumOfCats + 1
                    If NumOfCats >= NumberNeededCats Then
                        CheckSpecialCaseNumberOfCats = True
                        Exit Function
                    End If
                End If
            Next PreCompSplit
        Else
            'if not, return false
            CheckSpecialCaseNumberOfCats = False
            Exit Function
        End If

    End Function

    ''' <summary>
    ''' Counts passing traits in the single list ListNum, with one required level and tag for the
    ''' whole list. Returns True once NumberNeeded is reached. Category is not considered, and
    ''' CheckItem itself never adds to the count.
    ''' </summary>
    Public Function CheckSpecialCaseNumberOfItems(CheckItem As Object, ItemNeededText As String, NumberNeeded As Integer, ListNum As Integer) As Boolean
        'Returns True If a given condition (like at least this number of ads must come from the ads list)
        'is met. It does not account for doubles. Otherwise works just like CheckSpecialCaseNumberFromACategory.
        'ExcludeSource can be:
        '1=Languages
        '2=Cultures
        '3=Colleges
        '4=Advantages
        '5=Disadvantages
        '6=Skills

        Dim SourceChar As GCACharacter
        Dim TestNum As Integer, NumMet As Integer, BaseLevel As Double
        Dim BaseTag As String
        Dim TestItem As GCATrait
        Dim TestLevel As Double, TestTag As String
        Dim PreCompare As String = ""
        Dim PostCompare As String = ""
        Dim PreCompSplit As Integer = 0
        Dim ItemTag As Integer


        TestNum = 0
        BaseTag = ""
        TestLevel = 0

        SourceChar = RootOwnerChar(CheckItem)

        GetComparisonValues(ItemNeededText, PreCompare, PostCompare, TestNum)

        BaseLevel = -9999
        TestTag = ""
        If PostCompare <> "" Then
            ItemTag = InStr(PostCompare, "::")
            If ItemTag <> 0 Then
                TestTag = LCase(Trim(Mid(PostCompare, ItemTag + 2)))
                PostCompare = Trim(Left(PostCompare, ItemTag - 1))
            End If
            If (Right(LCase(PostCompare), 3) = "pts") Then
                PostCompare = Left(PostCompare, Len(PostCompare) - 3)
                TestTag = "baseapppoints"
            Else
                TestTag = "level"
            End If
            BaseLevel = Solver(PostCompare, CheckItem)
        End If

        ' As in the category counter, BaseLevel is both the given value and the output, so a
        ' missing level becomes the list default.
        GetNeededDefaults(SourceChar, BaseLevel, TestTag, ListNum, BaseLevel, BaseTag)

        NumMet = 0

        For PreCompSplit = 1 To SourceChar.Items.Count
            TestItem = SourceChar.Items(PreCompSplit)
            If TestItem.ItemType = ListNum Then
                If ValidNeedsCheck(CheckItem, TestItem) = True Then
                    TestLevel = CDbl(TestItem.TagItem(BaseTag))
                    If CheckCompare(BaseLevel, TestLevel, TestNum) = True Then
                        ' The threshold test runs even for CheckItem, so a NumberNeeded of 0 is
                        ' met by the first passing trait.
                        If CheckItem.IDKey <> TestItem.IDKey Then NumMet = NumMet + 1
                        If (NumMet >= NumberNeeded) Then
                            CheckSpecialCaseNumberOfItems = True
                            Exit Function
                        End If
                    End If
                End If
            End If
        Next PreCompSplit

    End Function

    ''' <summary>
    ''' Recognises prerequisite forms that count several traits instead of naming one, and routes
    ''' each to a counter. FoundSpecialCase becomes True whenever a form is recognised, even if the
    ''' counter fails. That tells NeedChecksOkay not to parse the text as an ordinary named need.
    ''' The result is True only when a counter succeeds; otherwise it keeps its default False.
    ''' </summary>
    Public Function CheckSpecialCases(CheckItem As Object, ItemNeededText As String, ByRef FoundSpecialCase As Boolean) As Boolean

        Dim ListNum As Integer, CompareType As Integer, NumberNeeded As Integer, NumberNeededItems As Integer
        Dim SpecFldNeed As String, LowerPrereq As String
        Dim TestCat As String, TestString As String, SpecialSwitchCat As Boolean
        Dim ItemTemp As String, ItemTemp2 As String, ItemTemp3 As Integer
        Dim ItemPreCompare As String = ""
        Dim ItemPostCompare As String = ""
        Dim CheckTheseStatus As Boolean
        Dim SplitString() As String

        ItemTemp = ""
        TestCat = ""
        TestString = ""
        SpecFldNeed = ""

        ListNum = 0
        NumberNeeded = 0

        ' Phrase tests use the lower-cased copy, while word splitting and the counters receive the
        ' original text.
        LowerPrereq = LCase(ItemNeededText)

        FoundSpecialCase = False 'Set to false here and do not worry about other special cases
        '(if any) once we find one.

        If InStr(1, LowerPrereq, " spells from ") Then
            FoundSpecialCase = True
            ReDim SplitString(0)
            ' Words are split on spaces, and the first word is at index 1. Example: '2 spells from
            ' 3 colleges' gives NumberNeededItems 2 (items per category) and NumberNeeded 3
            ' (categories). A text with fewer than five words is flagged as special but not
            ' checked.
            SplitString = ParseArray(ItemNeededText, " ", ParserMatch.BracesParensQuotes)
            If UBound(SplitString) >= 4 Then
                NumberNeededItems = Val(SplitString(1))
                NumberNeeded = Val(SplitString(4))
                ' Endings with 'other' exclude categories the owner shares. The counter runs on
                ' list 10, the same list the 'spells' keyword below uses.
                If (Right(LowerPrereq, 14) = "other colleges") OrElse (Right(LowerPrereq, 10) = "other cats") OrElse (Right(LowerPrereq, 16) = "other categories") Then
                    CheckTheseStatus = CheckSpecialCaseNumberOfCats(CheckItem, ItemNeededText, NumberNeeded, NumberNeededItems, -1, 10)
                Else
                    CheckTheseStatus = CheckSpecialCaseNumberOfCats(CheckItem, ItemNeededText, NumberNeeded, NumberNeededItems, 0, 10)
                End If
                If CheckTheseStatus = True Then
                    CheckSpecialCases = True
                    Exit Function
                End If
            End If
        End If

        ' Reached when the spells form was absent or failed, so a text containing both phrases is
        ' tried both ways. Word positions are read as above and counted on list 9, the list the
        ' 'skills' keyword uses.
        If InStr(1, LowerPrereq, " skills from ") Then
            FoundSpecialCase = True
            ReDim SplitString(0)
            SplitString = ParseArray(ItemNeededText, " ", ParserMatch.BracesParensQuotes)
            If UBound(SplitString) >= 4 Then
                NumberNeededItems = Val(SplitString(1))
                NumberNeeded = Val(SplitString(4))
                ' Both 'other' ending families exclude the owner's categories; only a text with
                ' neither ending keeps them.
                If (Right(LowerPrereq, 13) = "other classes") OrElse (Right(LowerPrereq, 10) = "other cats") OrElse (Right(LowerPrereq, 16) = "other categories") Then
                    CheckTheseStatus = CheckSpecialCaseNumberOfCats(CheckItem, ItemNeededText, NumberNeeded, NumberNeededItems, -1, 9)
                ElseIf (Right(LowerPrereq, 19) = "other skill classes") OrElse (Right(LowerPrereq, 16) = "other skill cats") OrElse (Right(LowerPrereq, 22) = "other skill categories") Then
                    CheckTheseStatus = CheckSpecialCaseNumberOfCats(CheckItem, ItemNeededText, NumberNeeded, NumberNeededItems, -1, 9)
                Else
                    'is "other skills" just skills except owner skill?
                    CheckTheseStatus = CheckSpecialCaseNumberOfCats(CheckItem, ItemNeededText, NumberNeeded, NumberNeededItems, 0, 9)
                End If
                If CheckTheseStatus = True Then
                    CheckSpecialCases = True
                    Exit Function
                End If
            End If
        End If

        SpecialSwitchCat = False
        ' General form: ItemTemp receives the text before the operator. The operator code itself
        ' is left to the counters, which parse the full text again.
        GetComparisonValues(ItemNeededText, ItemTemp, ItemPostCompare, CompareType)

        ItemTemp2 = ItemTemp
        NumberNeeded = 0

        ' A positive leading number turns on counting mode. Example: '3 quirks >= 1' gives
        ' NumberNeeded 3 and ItemTemp2 'quirks'. A zero or non-numeric first word leaves counting
        ' mode off and NumberNeeded at 0.
        ItemTemp3 = InStr(1, ItemTemp2, " ")
        If ItemTemp3 <> 0 Then
            If Val(Left(ItemTemp2, ItemTemp3 - 1)) > 0 Then
                NumberNeeded = Val(Left(ItemTemp2, ItemTemp3 - 1))
                ItemTemp2 = Trim(Mid(ItemTemp2, ItemTemp3 + 1))
                SpecialSwitchCat = True
            End If
        End If

        ' SepNameAndPrefix puts the list prefix into SpecFldNeed and the rest into ItemPreCompare.
        ' The prefix is upper-cased so the Select below matches it in any case.
        SepNameAndPrefix(ItemTemp2, SpecFldNeed, ItemPreCompare)
        SepNameAndExt(ItemPreCompare, TestCat, TestString)
        SpecFldNeed = UCase(SpecFldNeed)

        CheckTheseStatus = False

        If SpecialSwitchCat Then
            'Handle Hard Codes Here
            Select Case SpecFldNeed
                Case ""
                    ' Keywords are compared with the whole remainder after the number, lower-cased
                    ' and trimmed. Example: '2 skills >= 12' leaves 'skills' and matches, while '2
                    ' skills at 12' would reach Case Else instead.
                    Select Case LCase(ItemTemp2)
                        Case "cultures", "cultural familiarities"
                            FoundSpecialCase = True
                            CheckTheseStatus = CheckSpecialCaseNumberOfItems(CheckItem, ItemNeededText, NumberNeeded, 3)
                            If CheckTheseStatus = True Then
                                CheckSpecialCases = CheckTheseStatus
                                Exit Function
                            End If
                        Case "languages", "language"
                            FoundSpecialCase = True
                            CheckTheseStatus = CheckSpecialCaseNumberOfItems(CheckItem, ItemNeededText, NumberNeeded, 2)
                            If CheckTheseStatus = True Then
                                CheckSpecialCases = CheckTheseStatus
                                Exit Function
                            End If
                        Case "quirks"
                            FoundSpecialCase = True
                            CheckTheseStatus = CheckSpecialCaseNumberOfItems(CheckItem, ItemNeededText, NumberNeeded, 7)
                            If CheckTheseStatus = True Then
                                CheckSpecialCases = CheckTheseStatus
                                Exit Function
                            End If
                        Case "perks"
                            FoundSpecialCase = True
                            CheckTheseStatus = CheckSpecialCaseNumberOfItems(CheckItem, ItemNeededText, NumberNeeded, 5)
                            If CheckTheseStatus = True Then
                                CheckSpecialCases = CheckTheseStatus
                                Exit Function
                            End If
                        Case "spells"
                            FoundSpecialCase = True
                            CheckTheseStatus = CheckSpecialCaseNumberOfItems(CheckItem, ItemNeededText, NumberNeeded, 10)
                            If CheckTheseStatus = True Then
                                CheckSpecialCases = CheckTheseStatus
                                Exit Function
                            End If
                        Case "skills"
                            FoundSpecialCase = True
                            CheckTheseStatus = CheckSpecialCaseNumberOfItems(CheckItem, ItemNeededText, NumberNeeded, 9)
                            If CheckTheseStatus = True Then
                                CheckSpecialCases = CheckTheseStatus
                                Exit Function
                            End If
                        Case "colleges", "spell cats", "spell categories" 'by popular demand, if no specification for a cat, assume college
                            FoundSpecialCase = True
                            ' The plain category keywords ask for NumberNeeded categories holding
                            ' at least one passing trait each; the 'other' variants below also
                            ' drop the owner's categories.
                            CheckTheseStatus = CheckSpecialCaseNumberOfCats(CheckItem, ItemNeededText, NumberNeeded, 1, 0, 10)
                            If CheckTheseStatus = True Then
                                CheckSpecialCases = CheckTheseStatus
                                Exit Function
                            End If
                        Case "other colleges", "other spell cats", "other spell categories" 'by popular demand, if no specification for a cat, assume college
                            FoundSpecialCase = True
                            CheckTheseStatus = CheckSpecialCaseNumberOfCats(CheckItem, ItemNeededText, NumberNeeded, 1, -1, 10)
                            If CheckTheseStatus = True Then
                                CheckSpecialCases = CheckTheseStatus
                                Exit Function
                            End If
                        Case "classes", "skill cats", "skill categories"
                            FoundSpecialCase = True
                            CheckTheseStatus = CheckSpecialCaseNumberOfCats(CheckItem, ItemNeededText, NumberNeeded, 1, 0, 9)
                            If CheckTheseStatus = True Then
                                CheckSpecialCases = CheckTheseStatus
                                Exit Function
                            End If
                        Case "other classes", "other skill cats", "other skill categories" 'defines "other colleges" as not being
                            '"this owner's college" ... just excludes owner from set unless ExcludeCat is empty!
                            FoundSpecialCase = True
                            CheckTheseStatus = CheckSpecialCaseNumberOfCats(CheckItem, ItemNeededText, NumberNeeded, 1, -1, 9)
                            If CheckTheseStatus = True Then
                                CheckSpecialCases = CheckTheseStatus
                                Exit Function
                            End If
                        Case Else
                            FoundSpecialCase = True
                            ' An unrecognised word is taken as a category name in list 10.
                            ' Example: '2 fire' asks for two passing traits of list 10 in category
                            ' fire.
                            CheckTheseStatus = CheckSpecialCaseNumberFromACategory(CheckItem, ItemNeededText, NumberNeeded, ItemPreCompare, 10)
                            If CheckTheseStatus = True Then
                                CheckSpecialCases = CheckTheseStatus
                                Exit Function
                            End If
                    End Select
                ' A group prefix with a count hands the name to the group counter, which works out
                ' defaults per member.
                Case "GR" 'Is there a group name set with these conditions?
                    FoundSpecialCase = True
                    CheckTheseStatus = CheckSpecialCaseNumberFromAGroup(CheckItem, ItemNeededText, NumberNeeded, ItemPreCompare)
                    If CheckTheseStatus = True Then
                        CheckSpecialCases = CheckTheseStatus
                        Exit Function
                    End If
                Case "SAMECAT" 'is an item from the owner's category needed Or W/e (e.g Gunner weapon skill)
                    FoundSpecialCase = True
                    ' The category name comes from the need text, while the list searched is
                    ' CheckItem's own list.
                    ListNum = CheckItem.ItemType
                    CheckTheseStatus = CheckSpecialCaseNumberFromACategory(CheckItem, ItemNeededText, NumberNeeded, ItemPreCompare, ListNum)
                    If CheckTheseStatus = True Then
                        CheckSpecialCases = CheckTheseStatus
                        Exit Function
                    Else
                        'Does not meet first needs checks so do not look for any more matches!
                    End If
                Case "CUCAT", "LACAT"
                    FoundSpecialCase = True
                    Select Case SpecFldNeed
                        Case "CUCAT"
                            ' Each of these prefixes fixes a single list; a miss there ends the
                            ' special-case check with False.
                            ListNum = 3
                        Case "LACAT"
                            ListNum = 2
                    End Select
                    CheckTheseStatus = CheckSpecialCaseNumberFromACategory(CheckItem, ItemNeededText, NumberNeeded, ItemPreCompare, ListNum)
                    If CheckTheseStatus = True Then
                        CheckSpecialCases = CheckTheseStatus
                        Exit Function
                    Else
                        'Does not meet first needs checks so do not look for any more matches!
                    End If
                Case "CA", "ADCAT", "DICAT", "DISADCAT", "POCAT", "POWERCAT", "PECAT", "PERKCAT"
                    FoundSpecialCase = True
                    Select Case SpecFldNeed
                        Case "CA", "ADCAT"
                            ListNum = 4
                        Case "DICAT", "DISADCAT"
                            ListNum = 6
                        Case "POCAT", "POWERCAT", "PECAT", "PERKCAT"
                            ListNum = 5
                    End Select
                    CheckTheseStatus = CheckSpecialCaseNumberFromACategory(CheckItem, ItemNeededText, NumberNeeded, ItemPreCompare, ListNum)
                    If CheckTheseStatus = True Then
                        CheckSpecialCases = CheckTheseStatus
                        Exit Function
                    End If
                    ' When the main list falls short, lists 3 and 2 are tried in turn with the
                    ' same category and count. Each list is counted on its own, so matches are not
                    ' pooled across lists.
                    ListNum = 3 'check CUADs
                    CheckTheseStatus = CheckSpecialCaseNumberFromACategory(CheckItem, ItemNeededText, NumberNeeded, ItemPreCompare, ListNum)
                    If CheckTheseStatus = True Then
                        CheckSpecialCases = CheckTheseStatus
                        Exit Function
                    End If
                    ListNum = 2 'check LADisads
                    CheckTheseStatus = CheckSpecialCaseNumberFromACategory(CheckItem, ItemNeededText, NumberNeeded, ItemPreCompare, ListNum)
                    If CheckTheseStatus = True Then
                        CheckSpecialCases = CheckTheseStatus
                        Exit Function
                    End If
                Case "CO", "SPCAT", "SPELLCAT", "CL", "SKCAT", "SKILLCAT"
                    FoundSpecialCase = True
                    Select Case SpecFldNeed
                        Case "CO", "SPCAT", "SPELLCAT"
                            ' Both prefix families use the category counter; only the list
                            ' differs.
                            ListNum = 10
                        Case "CL", "SKCAT", "SKILLCAT"
                            ListNum = 9
                    End Select
                    CheckTheseStatus = CheckSpecialCaseNumberFromACategory(CheckItem, ItemNeededText, NumberNeeded, ItemPreCompare, ListNum)
                    If CheckTheseStatus = True Then
                        CheckSpecialCases = CheckTheseStatus
                        Exit Function
                    Else
                        'Does not meet first needs checks so do not look for any more matches!
                    End If
                Case "EQCAT", "EQUIPCAT"
                    FoundSpecialCase = True
                    ' Equipment-category prefixes search list 11, the list for which
                    ' GetNeededDefaults picks 'count' as the fallback tag.
                    ListNum = 11
                    CheckTheseStatus = CheckSpecialCaseNumberFromACategory(CheckItem, ItemNeededText, NumberNeeded, ItemPreCompare, ListNum)
                    If CheckTheseStatus = True Then
                        CheckSpecialCases = CheckTheseStatus
                        Exit Function
                    Else
                        'Does not meet first needs checks so do not look for any more matches!
                    End If
                Case "TECAT", "PACAT"
                    FoundSpecialCase = True
                    ListNum = 12
                    CheckTheseStatus = CheckSpecialCaseNumberFromACategory(CheckItem, ItemNeededText, NumberNeeded, ItemPreCompare, ListNum)
                    If CheckTheseStatus = True Then
                        CheckSpecialCases = CheckTheseStatus
                        Exit Function
                    Else
                        'Does not meet first needs checks so do not look for any more matches!
                    End If
            End Select
        Else
            ' Without a leading number only a group prefix is special, and NumberNeeded is then 0,
            ' which the group counter reads as every member of the group. Any other prefix leaves
            ' FoundSpecialCase as the phrase checks above set it.
            If SpecFldNeed = "GR" Then
                FoundSpecialCase = True
                CheckTheseStatus = CheckSpecialCaseNumberFromAGroup(CheckItem, ItemNeededText, NumberNeeded, ItemPreCompare)
                If CheckTheseStatus = True Then
                    CheckSpecialCases = CheckTheseStatus
                    Exit Function
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Finds the traits in list ListNum that match a name and optional extension, narrows them with
    ''' 'of' and 'except' lists, and compares the chosen one's NeededTag value with NeededLevel
    ''' using CompareType. The extension decides both which traits match and how one is picked:
    ''' #any, #best, #worst, #none, no extension, or a literal extension.
    ''' </summary>
    Public Function CheckSpecificItem(
        CheckItem As Object, NameAndExt As String, ListNum As Integer,
        NeededLevel As Double, NeededTag As String, CompareType As Integer) As Boolean
        'Goes through specific item conditions required when names given
        'between separation characters such as # and <>. Newer version of
        'this code uses matching functions and sees all options as being
        'of or except conditions on the item(s).

        Dim SourceChar As GCACharacter
        Dim NameFld As String, CompSplit As String
        Dim MatchMode As BestWorstAny
        Dim RefBonus As GCATrait
        Dim NameCheck As String
        Dim appMatches As Collection, SplitOf() As String, SplitExcept() As String
        Dim TestLevel As Double, ItemExcluded As Boolean
        Dim BestItem As GCATrait, BestLevel As Double, CheckFlag As Boolean, Returnvalue As Boolean

        NameFld = ""
        NameCheck = ""
        CompSplit = ""
        MatchMode = BestWorstAny.Best

        SourceChar = RootOwnerChar(CheckItem)

        Dim splSep() As String = {"of", "except"}
        Dim pMatch As ParserMatch = ParserMatch.BracesParensQuotes
        Dim matchOf As String = ""
        Dim matchExcept As String = ""


        ReDim SplitOf(0)
        ReDim SplitExcept(0)
        Dim p As Parser

        Returnvalue = False

        ' NameCheck receives the extension part; only an extension starting with '#' is parsed for
        ' keywords.
        SepNameAndExt(NameAndExt, NameFld, NameCheck)

        'Standard Code
        If NameCheck.StartsWith("#") Then
            p = New Parser
            ' The Parser splits the text at the words 'of' and 'except'. The field before any
            ' keyword (key '') becomes the mode. Example: '#best of a, b except c' gives mode
            ' '#best', of-list 'a, b' and except-list 'c'.
            p.MultiLongParseWithMatching(NameCheck, splSep, pMatch)
            Dim dCage As Dictionary(Of String, Collection) = p.MultiLongSepsAndFollowingFields()
            If dCage.ContainsKey("") Then NameCheck = CStr(dCage("")(1))
            If dCage.ContainsKey("of") Then
                matchOf = CStr(dCage("of")(1))
                SplitOf = ParseArray(matchOf, ",", pMatch)
            End If
            If dCage.ContainsKey("except") Then
                matchExcept = CStr(dCage("except")(1))
                SplitExcept = ParseArray(matchExcept, ",", pMatch)
            End If
        End If

        'Select and call off item(s) meeting condition
        'linear search for condition means no need to reset collection, doAll and such
        Select Case NameCheck.ToLower
            ' #any, #best and #worst take every trait with the name whatever its extension. #none
            ' takes only the trait with an empty extension. No extension takes all by name in Any
            ' mode. Any other extension is matched literally with the full NameAndExt in Best
            ' mode.
            Case "#any"
                appMatches = SourceChar.ItemsByName(NameFld, ListNum)
                MatchMode = BestWorstAny.Any
            Case "#best"
                appMatches = SourceChar.ItemsByName(NameFld, ListNum)
                MatchMode = BestWorstAny.Best
            Case "#worst"
                appMatches = SourceChar.ItemsByName(NameFld, ListNum)
                MatchMode = BestWorstAny.Worst
            Case "#none"
                appMatches = SourceChar.ItemsByNameAndExt(NameFld, "", ListNum)
                MatchMode = BestWorstAny.Best
            Case ""
                appMatches = SourceChar.ItemsByName(NameFld, ListNum)
                MatchMode = BestWorstAny.Any
            Case Else
                appMatches = SourceChar.ItemsByNameAndExt(NameAndExt, ListNum)
                MatchMode = BestWorstAny.Best
        End Select

        If appMatches.Count > 0 Then
            ' ParseArray results start at index 1, so UBound above 0 means the list has entries.
            ' With an of-list, only traits whose lower-cased name and extension equal an entry
            ' survive. The rest are gathered first and removed after the walk, so appMatches is
            ' not changed while it is being enumerated.
            If UBound(SplitOf) > 0 Then
                Dim removalsCol As New Collection
                For Each RefBonus In appMatches

                    ItemExcluded = False
                    For Each CompSplit In SplitOf
                        If CompSplit <> "" Then
                            RemoveQuotes(CompSplit)
                            RemoveBraces(CompSplit)
                            If CompSplit.ToLower = RefBonus.LCaseNameExt Then
                                ItemExcluded = True
                                Exit For
                            End If
                        End If
                    Next
                    If ItemExcluded = True Then
                    Else
                        removalsCol.Add(RefBonus, RefBonus.CollectionKey)
                    End If
                Next
                For Each RefBonus In removalsCol
                    appMatches.Remove(RefBonus.CollectionKey)
                Next
            End If

            ' The except-list works the other way: traits equal to an entry are gathered and
            ' removed, and all others stay.
            If UBound(SplitExcept) > 0 Then
                Dim removalsCol As New Collection
                For Each RefBonus In appMatches
                    ItemExcluded = False
                    For Each CompSplit In SplitExcept
                        If CompSplit <> "" Then
                            RemoveQuotes(CompSplit)
                            RemoveBraces(CompSplit)
                            If CompSplit.ToLower = RefBonus.LCaseNameExt Then
                                ItemExcluded = True
                                ''Match, Don't Count
                                Exit For
                            End If
                        End If
                    Next
                    If ItemExcluded = True Then
                        removalsCol.Add(RefBonus, RefBonus.CollectionKey)
                    End If
                Next
                For Each RefBonus In removalsCol
                    appMatches.Remove(RefBonus.CollectionKey)
                Next
            End If

        End If

        'Set a base level to compare to so that only the next tied best is used OR
        'break out of solver when tested level > highest level found (i.e. if
        'any item valid or any item with level >=X are enough etc.)
        BestLevel = 0
        ' BestLevel starts at 0, so Best mode only ever picks a positive level. If every candidate
        ' is 0 or negative, BestItem stays Nothing and the result is False.
        BestItem = Nothing
        If appMatches.Count > 0 Then
            For Each RefBonus In appMatches

                ' Traits rejected by NotMitigated, inactive ones included, are skipped entirely.
                ' Val reads the tag's leading number and gives 0 for empty or non-numeric text.
                If NotMitigated(SourceChar, RefBonus) = True Then
                    TestLevel = 0
                    If RefBonus.TagItem("inactive") <> "" Then
                        TestLevel = 0
                    Else
                        TestLevel = Val(RefBonus.TagItem(NeededTag))
                    End If
                    ' ValidNeedsCheck applies the countasneed rules, so a trait can be found by
                    ' name yet still play no part in the choice.
                    If ValidNeedsCheck(CheckItem, RefBonus) = True Then
                        CheckFlag = True
                    Else
                        CheckFlag = False
                    End If
                    If CheckFlag = True Then
                        Select Case MatchMode
                            Case BestWorstAny.Any
                                'At first or first valid item, test that. Exit once it is true.
                                If TestLevel = 0 Then
                                Else
                                    ' Any mode ignores level-0 traits and returns True at the
                                    ' first one whose level passes. A failing one is remembered,
                                    ' so the comparison after the loop repeats its result.
                                    BestLevel = TestLevel
                                    BestItem = RefBonus
                                    Returnvalue = CheckCompare(NeededLevel, TestLevel, CompareType)
                                    If Returnvalue Then
                                        'No special flags to flip, simply quit search
                                        Return Returnvalue
                                    End If

                                End If
                            Case BestWorstAny.Best
                                If TestLevel > BestLevel Then
                                    BestLevel = TestLevel
                                    BestItem = RefBonus
                                End If
                            Case BestWorstAny.Worst
                                ' Worst mode is seeded from the first valid trait, so unlike Best
                                ' it can settle on a level of 0.
                                If BestItem Is Nothing Then
                                    'must be first item so set this values to current
                                    BestLevel = TestLevel
                                    BestItem = RefBonus
                                Else
                                    If TestLevel < BestLevel Then
                                        BestLevel = TestLevel
                                        BestItem = RefBonus
                                    End If
                                End If
                        End Select
                    End If
                End If
            Next

            ' Example in Best mode: valid levels 12, 14 and 0 with NeededLevel 13 pick 14. Code 1
            ' then returns True and code 6 returns False, since only the best level is compared.
            If BestItem IsNot Nothing Then
                'As of version 1.42, mod system modifications to needs of the BuyCondition type now choose more carefully!
                'Therefore, Best, Worst and Any are all "true" as long as the item is valid. Compare Type is handled here!
                Returnvalue = CheckCompare(NeededLevel, BestLevel, CompareType)

            End If
        End If

        Return Returnvalue
    End Function

    ''' <summary>
    ''' Turns a comparison code back into its operator text, matching CheckCompare. Codes 1 and 7
    ''' both give '&gt;=', and any unknown code gives an empty string.
    ''' </summary>
    Public Function CompareTypeString(CompareType As Integer) As String
        Dim RetVal As String = ""
        Select Case CompareType
            Case 1, 7
                RetVal = ">="
            Case 2
                RetVal = "<="
            Case 6
                RetVal = "<"
            Case 5
                RetVal = ">"
            Case 4
                RetVal = "="
            Case 3
                RetVal = "<>"
        End Select
        Return RetVal
    End Function

    ''' <summary>
    ''' Splits need text at its first comparison operator into the text before it, the text after it
    ''' and an operator code. Neither side is trimmed, so 'DX &lt;= 12' leaves 'DX ' and ' 12'. Here
    ''' a lone '=' means an exact match (code 4). Without any operator the whole text is PreCompare,
    ''' PostCompare is empty and the code is 7.
    ''' </summary>
    Public Sub GetAbsoluteComparisonValues(ItemNeededText As String, ByRef PreCompare As String, ByRef PostCompare As String, ByRef CompareType As Integer)
        Dim SearchItem As Integer
        ' The order of the tests sets precedence: '<=', '>=' and '<>' are tried before the single
        ' signs, and '==' before '='. Example: 'DX<=12' is read as '<=', not as '<' followed by
        ' '=12'.
        If InStr(ItemNeededText, "<=") Then
            SearchItem = InStr(ItemNeededText, "<=")
            PreCompare = Left(ItemNeededText, SearchItem - 1)
            PostCompare = Mid(ItemNeededText, SearchItem + 2)
            CompareType = 2
        ElseIf InStr(ItemNeededText, ">=") Then
            SearchItem = InStr(ItemNeededText, ">=")
            PreCompare = Left(ItemNeededText, SearchItem - 1)
            PostCompare = Mid(ItemNeededText, SearchItem + 2)
            CompareType = 1
        ElseIf InStr(ItemNeededText, "<>") Then
            SearchItem = InStr(ItemNeededText, "<>")
            PreCompare = Left(ItemNeededText, SearchItem - 1)
            PostCompare = Mid(ItemNeededText, SearchItem + 2)
            CompareType = 3
        ElseIf InStr(ItemNeededText, ">") Then
            SearchItem = InStr(ItemNeededText, ">")
            PreCompare = Left(ItemNeededText, SearchItem - 1)
            PostCompare = Mid(ItemNeededText, SearchItem + 1)
            CompareType = 5
        ElseIf InStr(ItemNeededText, "<") Then
            SearchItem = InStr(ItemNeededText, "<")
            PreCompare = Left(ItemNeededText, SearchItem - 1)
            PostCompare = Mid(ItemNeededText, SearchItem + 1)
            CompareType = 6
        ElseIf InStr(ItemNeededText, "==") Then
            SearchItem = InStr(ItemNeededText, "==")
            PreCompare = Left(ItemNeededText, SearchItem - 1)
            PostCompare = Mid(ItemNeededText, SearchItem + 2)
            CompareType = 4
        ElseIf InStr(ItemNeededText, "=") Then
            SearchItem = InStr(ItemNeededText, "=")
            PreCompare = Left(ItemNeededText, SearchItem - 1)
            PostCompare = Mid(ItemNeededText, SearchItem + 1)
            CompareType = 4
        Else
            'must be defaults
            CompareType = 7
            PreCompare = ItemNeededText
            PostCompare = ""
        End If
    End Sub

    ''' <summary>
    ''' Same split as GetAbsoluteComparisonValues, except that a single '=' gives code 1 (&gt;=).
    ''' Example: 'ST=12' gives PreCompare 'ST', PostCompare '12' and code 1, so 12 or more meets it;
    ''' only 'ST==12' asks for exactly 12. Plain 'ST' gives code 7, which CheckCompare also treats
    ''' as &gt;=.
    ''' </summary>
    Public Sub GetComparisonValues(ItemNeededText As String, ByRef PreCompare As String, ByRef PostCompare As String, ByRef CompareType As Integer)
        Dim SearchItem As Integer
        If InStr(ItemNeededText, "<=") Then
            SearchItem = InStr(ItemNeededText, "<=")
            PreCompare = Left(ItemNeededText, SearchItem - 1)
            PostCompare = Mid(ItemNeededText, SearchItem + 2)
            CompareType = 2
        ElseIf InStr(ItemNeededText, ">=") Then
            SearchItem = InStr(ItemNeededText, ">=")
            PreCompare = Left(ItemNeededText, SearchItem - 1)
            PostCompare = Mid(ItemNeededText, SearchItem + 2)
            CompareType = 1
        ElseIf InStr(ItemNeededText, "<>") Then
            SearchItem = InStr(ItemNeededText, "<>")
            PreCompare = Left(ItemNeededText, SearchItem - 1)
            PostCompare = Mid(ItemNeededText, SearchItem + 2)
            CompareType = 3
        ElseIf InStr(ItemNeededText, ">") Then
            SearchItem = InStr(ItemNeededText, ">")
            PreCompare = Left(ItemNeededText, SearchItem - 1)
            PostCompare = Mid(ItemNeededText, SearchItem + 1)
            CompareType = 5
        ElseIf InStr(ItemNeededText, "<") Then
            SearchItem = InStr(ItemNeededText, "<")
            PreCompare = Left(ItemNeededText, SearchItem - 1)
            PostCompare = Mid(ItemNeededText, SearchItem + 1)
            CompareType = 6
        ElseIf InStr(ItemNeededText, "==") Then
            SearchItem = InStr(ItemNeededText, "==")
            PreCompare = Left(ItemNeededText, SearchItem - 1)
            PostCompare = Mid(ItemNeededText, SearchItem + 2)
            CompareType = 4
        ElseIf InStr(ItemNeededText, "=") Then
            SearchItem = InStr(ItemNeededText, "=")
            PreCompare = Left(ItemNeededText, SearchItem - 1)
            PostCompare = Mid(ItemNeededText, SearchItem + 1)
            CompareType = 1
        Else
            'must be defaults
            CompareType = 7
            PreCompare = ItemNeededText
            PostCompare = ""
        End If
    End Sub

    ''' <summary>
    ''' Checks one need, such as 'DX &gt;= 12' or a prefixed name with a '#' mode, against the
    ''' character that owns CheckItem. Counting forms go to CheckSpecialCases. Everything else is
    ''' parsed into a name side, an operator code, a required level and a tag, after which the named
    ''' trait is found and compared. An empty need is always met.
    ''' </summary>
    Public Function NeedChecksOkay(CheckItem As Object, OriginalNeedItem As String) As Boolean

        Dim SourceChar As GCACharacter

        Dim NeededLevel As Double

        Dim SpecFldNeed As String = ""
        Dim SpecFldVal As String, PostCompare As String
        Dim SpecFldNum As Integer
        Dim BaseLevel As Double, BaseTag As String = "", NameCheck As String = ""
        Dim TestListIndex As Integer = 0, TestLevel As Double
        Dim BaseKey As String
        Dim TestName As String
        Dim ItemExcluded As Boolean
        Dim SpecialCaseFound As Boolean
        Dim ListNum As Integer
        Dim PrefixListNum As Integer
        Dim PreCompare2 As String = ""
        Dim TestSpecifier As String = ""
        Dim ItemTag As Integer

        SpecFldVal = "" : TestName = ""
        TestSpecifier = ""

        BaseKey = OriginalNeedItem : PostCompare = ""

        If BaseKey = "" Then Return True

        SourceChar = RootOwnerChar(CheckItem)

        'Handle Hard Codes Here
        SpecialCaseFound = False

        Dim iRet As Boolean = False
        ' When CheckSpecialCases recognises the text, its result is final. The ordinary parsing
        ' below is skipped even if the special check failed.
        iRet = CheckSpecialCases(CheckItem, BaseKey, SpecialCaseFound)

        If Not SpecialCaseFound Then

            'Handle all other needs prereqs here
            GetComparisonValues(BaseKey, SpecFldNeed, PostCompare, SpecFldNum)

            ' -9999 stays as the required level when the text has no operator; the lookups below
            ' swap in the list default.
            NeededLevel = -9999
            SpecFldVal = ""

            ' Quotes and braces are stripped from the name side only; the level text after the
            ' operator keeps them for Solver.
            RemoveQuotes(SpecFldNeed)
            RemoveBraces(SpecFldNeed)

            'Begin by handling possible special case that needs pre-tag here
            'PostCompare is expected to be pre-tag if "pts" flag is in item tag
            If PostCompare <> "" Then
                ItemTag = InStr(PostCompare, "::")
                If ItemTag <> 0 Then
                    SpecFldVal = LCase(Trim(Mid(PostCompare, ItemTag + 2)))
                    PostCompare = Trim(Left(PostCompare, ItemTag - 1))
                End If
                ' Unlike the counters, a missing 'pts' leaves SpecFldVal as set by '::' or empty,
                ' so GetNeededDefaults can choose the tag.
                If (Right(LCase(PostCompare), 3) = "pts") Then
                    PostCompare = Left(PostCompare, Len(PostCompare) - 3)
                    SpecFldVal = "baseapppoints"
                End If
                NeededLevel = Solver(PostCompare, CheckItem)
            End If

            'Now continue with main part
            ItemTag = InStr(SpecFldNeed, "::")
            ' A '::tag' on the name side, e.g. 'DX::score >= 10', also sets the tag and takes
            ' precedence over one written after the operator.
            If ItemTag <> 0 Then
                SpecFldVal = LCase(Trim(Mid(SpecFldNeed, ItemTag + 2)))
                SpecFldNeed = Trim(Left(SpecFldNeed, ItemTag - 1))
            End If

            'handle "if self only" needs here
            If SpecFldNeed.ToLower = "me" Then
                TestLevel = Solver(SpecFldNeed & "::" & SpecFldVal, CheckItem)
                iRet = CheckCompare(NeededLevel, TestLevel, SpecFldNum)
            End If

            'Now handle all actual prereqs (names of items)
            If iRet = False Then
                ' TestSpecifier receives the list prefix and TestName the rest. ListNum from the
                ' prefix is only a starting value and is replaced below when an unprefixed name is
                ' found.
                SepNameAndPrefix(SpecFldNeed, TestSpecifier, TestName)
                SepNameAndExt(TestName, PreCompare2, NameCheck)
                'TestSpecifier holds the list prefix

                'Note following Select code removed from multiple locations and centralized here 10/22/2012
                ListNum = ReturnListForPrefix(TestSpecifier)

                Select Case UCase(TestSpecifier)
                    Case ""
                        ItemExcluded = False
                        ' Without a prefix, the name is looked up in list 1 by name and extension,
                        ' then by symbol, then in list 10 by name and extension. The first hit
                        ' wins, and any nonzero position counts as found.
                        TestListIndex = SourceChar.ItemPositionByNameAndExt(TestName, 1, 1)
                        If TestListIndex Then
                        Else
                            TestListIndex = SourceChar.ItemPositionBySymbol(TestName, 1, 1)
                        End If
                        If TestListIndex Then
                            ListNum = 1
                            ' GetNeededDefaults supplies level and tag for the list found; if no
                            ' level was given, the default replaces NeededLevel. Example: 'DX'
                            ' alone has code 7 and level -9999, so it is compared with
                            ' NeedsDefaultLevelStats using the tag from NeedsDefaultValueStats.
                            GetNeededDefaults(SourceChar, NeededLevel, SpecFldVal, ListNum, BaseLevel, BaseTag)
                            If NeededLevel = -9999 Then
                                NeededLevel = BaseLevel
                                SpecFldVal = BaseTag
                            End If
                            TestLevel = CDbl(SourceChar.Items.Item(TestListIndex).TagItem(BaseTag))
                            ' ItemExcluded here means the trait was found and passed
                            ' ValidNeedsCheck; only then is the final comparison made.
                            If ValidNeedsCheck(CheckItem, SourceChar.Items.Item(TestListIndex)) = True Then
                                ItemExcluded = True
                            Else
                                ItemExcluded = False
                            End If
                        End If
                        If TestListIndex = 0 Then
                            ' List 10 is searched only by name and extension, not by symbol.
                            TestListIndex = SourceChar.ItemPositionByNameAndExt(TestName, 10, 1)
                            If TestListIndex Then
                                ListNum = 10
                                GetNeededDefaults(SourceChar, NeededLevel, SpecFldVal, ListNum, BaseLevel, BaseTag)
                                If NeededLevel = -9999 Then
                                    NeededLevel = BaseLevel
                                    SpecFldVal = BaseTag
                                End If
                                TestLevel = CDbl(SourceChar.Items.Item(TestListIndex).TagItem(BaseTag))

                                If ValidNeedsCheck(CheckItem, SourceChar.Items.Item(TestListIndex)) = True Then
                                    ItemExcluded = True
                                Else
                                    ItemExcluded = False
                                End If
                            End If
                        End If
                        If TestListIndex = 0 Then
                            'Here, check for an unknown (anything) item that no tags assigned and try to get highest level of it
                            TestLevel = Solver(SpecFldNeed, CheckItem)
                            If TestLevel > 0 Then
                                ItemExcluded = True
                            End If
                        End If
                    Case Else
                        'Here the specifier is there so the list must be known, likewise run for TestName
                        ItemExcluded = False
                        ' With a prefix, the named trait is judged by CheckSpecificItem in that
                        ' list. An unrecognised prefix (list 0) leaves the need unmet.
                        PrefixListNum = ReturnListForPrefix(TestSpecifier)
                        Select Case PrefixListNum
                            Case 0

                            Case Else
                                ' When the text gave no level, BaseLevel is the list's default, so
                                ' a prefixed name with no operator asks for that default level in
                                ' the default tag.
                                GetNeededDefaults(SourceChar, NeededLevel, SpecFldVal, ListNum, BaseLevel, BaseTag)
                                iRet = CheckSpecificItem(CheckItem, TestName, PrefixListNum, BaseLevel, BaseTag, SpecFldNum)
                        End Select
                End Select
            End If
        End If

        ' The comparison is made only for a trait found and admitted above; a failed 'me' or
        ' special check leaves iRet False and lands here.
        If iRet = False Then
            If ItemExcluded Then
                iRet = CheckCompare(NeededLevel, TestLevel, SpecFldNum)
            End If
        End If

        'Ensure prereq text is valid and override with defaults and modified values if not.
        If iRet Then
            NeedChecksOkay = True
        Else
            ' OperatorList is indexed by the comparison code: 1 and 7 give '>=', 2 '<=', 3 '<>', 4
            ' '=', 5 '>' and 6 '<'.
            Dim OperatorList() As String = {"", ">=", "<=", "<>", "=", ">", "<", ">="}
            If SpecialCaseFound Then
                OriginalNeedItem = BaseKey
            Else
                ' An unmet ordinary need is rebuilt with the default level and tag, and '::tag' is
                ' written only when the tag is not level, score or count. Example: name
                ' 'Broadsword', code 1, level 12 and tag 'level' give 'Broadsword>=12'.
                GetNeededDefaults(SourceChar, NeededLevel, SpecFldVal, ListNum, BaseLevel, BaseTag)
                Select Case BaseTag
                    Case "level", "score", "count"
                        OriginalNeedItem = SpecFldNeed & OperatorList(SpecFldNum) & BaseLevel
                    Case Else
                        'Fine Tuned to fix "skill" with no mod in Horse Archer
                        OriginalNeedItem = SpecFldNeed & OperatorList(SpecFldNum) & BaseLevel & "::" & BaseTag
                End Select
            End If
            NeedChecksOkay = False
        End If

    End Function

    ''' <summary>
    ''' Returns every pairing of an entry of SourceArray1 with an entry of SourceArray2, joined by
    ''' ', ', in an array counted from index 1. Example: {A, B} and {C, D, E} give 'A, C', 'A, D',
    ''' 'A, E', 'B, C', 'B, D', 'B, E'. If either array has no entries, only the unused index 0
    ''' exists.
    ''' </summary>
    Public Function NeedsBigArray(SourceArray1() As String, SourceArray2() As String) As String()
        Dim ArraySize1 As Integer, ArraySize2 As Integer, TotalSize As Integer
        Dim a As Integer, b As Integer, c As Integer
        Dim TempList() As String

        'Returns a TempList with the total of both lists combined for the ORItem Set checks (AND/OR manipulations)

        ArraySize1 = UBound(SourceArray1)
        ArraySize2 = UBound(SourceArray2)

        TotalSize = ArraySize1 * ArraySize2
        ReDim TempList(TotalSize)
        a = 0

        For b = 1 To ArraySize1
            For c = 1 To ArraySize2
                a = a + 1
                TempList(a) = SourceArray1(b) & ", " & SourceArray2(c)
            Next c
        Next b

        Return TempList

    End Function

    ''' <summary>
    ''' Checks a comma list in which plain entries must all be met and parenthesised entries hold
    ''' '|' alternatives, one of which must be met. StillNeeded collects unmet plain entries.
    ''' TheList receives every remaining way to satisfy the list: one entry per combination of
    ''' alternatives from the failed groups, each followed by the unmet plain entries. Returns True
    ''' only when TheList ends empty.
    ''' </summary>
    Public Function NeedsCheckANDItems(CheckItem As Object, NeedsList As String, ByRef StillNeeded As String, ByRef TheList() As String) As Boolean
        'Needs Check AND Items checks both the needs presented in the OR blocks and those
        'presented in the AND blocks. OK if it passes them all... cool!

        Dim CheckList() As String, HoldList() As String, NewTempArray() As String
        Dim SplitString() As String, ArrayNeeded() As String, SortColArray() As String
        Dim SplitCount As Integer, TempCount As Integer
        Dim CompSplit As Integer, HoldIndex As Integer
        Dim UseListIndex As Integer
        Dim TestIteration As String
        Dim Returnvalue As Boolean, CheckFlag As Boolean

        ReDim CheckList(0) : ReDim HoldList(0)

        ReDim SplitString(0)

        ' Bracket-aware splitting keeps commas inside parentheses, braces or quotes from breaking
        ' a group apart.
        SplitString = ParseArray(NeedsList, ",", ParserMatch.BracesParensQuotes)


        For SplitCount = 1 To UBound(SplitString)
            RemoveQuotes(SplitString(SplitCount))
            RemoveBraces(SplitString(SplitCount))
        Next SplitCount


        For SplitCount = 1 To UBound(SplitString)
            ' An entry starting with '(' is an OR group. PMatch2 gives the position of the
            ' matching close, and the text between the brackets goes to NeedsCheckORItems, which
            ' recurses back here for each alternative.
            If Left(SplitString(SplitCount), 1) = "(" Then
                TestIteration = SplitString(SplitCount)
                'Strip Leading Extra Paren
                TestIteration = Mid(TestIteration, 2)
                'Nest Aware Strip Following Parens (accounting for unbalanced ones)
                UseListIndex = PMatch2(TestIteration, MatchContainers.BracesParensQuotes)
                TestIteration = Left(TestIteration, UseListIndex - 1)
                ReDim ArrayNeeded(0)
                CheckFlag = NeedsCheckORItems(CheckItem, TestIteration, ArrayNeeded)
                If CheckFlag = False Then
                    'Add ArrayNeeded() items to HoldList()
                    UseListIndex = UBound(HoldList) + 1
                    ReDim Preserve HoldList(UseListIndex)
                    For HoldIndex = 1 To UBound(ArrayNeeded)
                        If Trim(HoldList(UseListIndex)) = "" Then
                            HoldList(UseListIndex) = ArrayNeeded(HoldIndex)
                        Else
                            HoldList(UseListIndex) = HoldList(UseListIndex) & "|" & ArrayNeeded(HoldIndex)
                        End If
                    Next HoldIndex
                End If
            Else
                ' Plain entries go straight to NeedChecksOkay, and any entry it rejects is kept as
                ' it was written.
                CheckFlag = NeedChecksOkay(CheckItem, SplitString(SplitCount))
                If CheckFlag = False Then
                    'Add SplitString item to CheckList
                    UseListIndex = UBound(CheckList) + 1
                    ReDim Preserve CheckList(UseListIndex)
                    CheckList(UseListIndex) = SplitString(SplitCount)
                End If
            End If
        Next
        ' StillNeeded is appended to, not cleared, when entries are unmet, so the caller's
        ' starting value becomes the head of the list.
        If UBound(CheckList) = 0 Then
            StillNeeded = ""
        Else
            For SplitCount = 1 To UBound(CheckList)
                If Trim(StillNeeded) = "" Then
                    StillNeeded = CheckList(SplitCount)
                Else
                    StillNeeded = StillNeeded & ", " & CheckList(SplitCount)
                End If
            Next SplitCount
        End If

        If UBound(HoldList) > 0 Then
            ReDim NewTempArray(0)
            ' The alternatives of the first failed group seed TheList, and each further group
            ' multiplies it through NeedsBigArray. Example: 'A, (B|C), D' with A, B and C unmet
            ' and D met gives StillNeeded 'A' and TheList 'B, A' and 'C, A'.
            TheList = ParseArray(HoldList(1), "|", ParserMatch.BracesParensQuotes)
            For HoldIndex = 2 To UBound(HoldList)
                ReDim SortColArray(0)
                SortColArray = ParseArray(HoldList(HoldIndex), "|", ParserMatch.BracesParensQuotes)
                NewTempArray = NeedsBigArray(TheList, SortColArray)
                TempCount = UBound(NewTempArray)
                ReDim TheList(TempCount)
                For CompSplit = 1 To TempCount
                    TheList(CompSplit) = NewTempArray(CompSplit)
                Next CompSplit
            Next HoldIndex
        Else
            ReDim TheList(0)
        End If

        If UBound(TheList) > 0 Then
            If StillNeeded <> "" Then
                'there are still AND items so add them to the end of each ORItem Array Post
                For HoldIndex = 1 To UBound(TheList)
                    TheList(HoldIndex) = TheList(HoldIndex) & ", " & StillNeeded
                Next HoldIndex
            Else
                'there were no AND items so don't add anything
            End If
        ElseIf StillNeeded <> "" Then
            ' With no failed groups but unmet plain entries, TheList holds the single remaining
            ' list.
            ReDim TheList(1) : TheList(1) = StillNeeded
        End If

        If UBound(TheList) = 0 Then
            Returnvalue = True
        Else
            Returnvalue = False
        End If

        Return Returnvalue

    End Function

    ''' <summary>
    ''' Splits NeedsList at '|' into alternatives and checks each as an AND list, stopping at the
    ''' first that is fully met. Until then, the remaining combinations of each failed alternative
    ''' are appended to StillNeeds after its current last index, so entries already there are kept.
    ''' </summary>
    Public Function NeedsCheckORItems(CheckItem As Object, NeedsList As String, ByRef StillNeeds As String()) As Boolean
        Dim SplitCount As Integer, ArrayTemp As String, ArrayTemp2 As String()
        Dim ArrayOffset As Integer, TempCount As Integer
        Dim CompSplit As Integer
        Dim Returnvalue As Boolean
        Dim ArrayNeeded() As String
        'NeedsList:
        'This deals with a string that may contain numerous OR cases and possibly
        'a series of AND blocks of items within those OR cases. If any OR
        'case is fully met the cycle exits.

        'NeedsList can have a format of:
        '"Item A,Item B,(Item C,Item D),(Item F,Item G,Item H),Item I"

        'Deal with ORItems First
        ReDim ArrayNeeded(0)


        ArrayNeeded = ParseArray(NeedsList, "|", ParserMatch.BracesParensQuotes)
        Returnvalue = False

        For SplitCount = 1 To UBound(ArrayNeeded)

            ArrayTemp = ""
            'ArrayTemp2 has the returned list of still needed items from the AND Item list
            ReDim ArrayTemp2(0)

            ' ArrayTemp2 returns the combinations still open for this alternative; ArrayTemp, its
            ' plain unmet entries, is not used further.
            Returnvalue = NeedsCheckANDItems(CheckItem, ArrayNeeded(SplitCount), ArrayTemp, ArrayTemp2)

            TempCount = UBound(ArrayTemp2)

            If TempCount > 0 Then
                'Build Preserved StillNeeds array to hold values
                ArrayOffset = UBound(StillNeeds)
                ReDim Preserve StillNeeds(ArrayOffset + TempCount)
                For CompSplit = 1 To TempCount
                    StillNeeds(ArrayOffset + CompSplit) = ArrayTemp2(CompSplit)
                Next CompSplit
            End If
            ' Once an alternative passes, StillNeeds may still hold entries from earlier failed
            ' alternatives, but the True result tells the caller the group is met.
            If Returnvalue Then
                Exit For
            End If
        Next SplitCount

        'Returns ByRef array list AND and a boolean of ALL requirements met
        If Returnvalue Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Decides whether a trait still counts. Nothing counts, an inactive trait does not, and when
    ''' bit 1 of the character's Flags is set only traits whose mitigated tag is empty or 'gives',
    ''' in any case, count. With the bit clear every active trait counts.
    ''' </summary>
    Public Function NotMitigated(basechar As GCACharacter, curTrait As GCATrait) As Boolean
        If curTrait Is Nothing Then Return True
        If curTrait.TagItem("inactive") <> "" Then Return False
        If (basechar.Flags And 1) <> 0 Then
            Dim mv As String = LCase(curTrait.TagItem("mitigated"))
            If mv = "gives" OrElse mv = "" Then
                Return True
            Else
                Return False
            End If
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Checks a comma list the opposite way to NeedsCheckANDItems. Entries that are met are joined
    ''' into TheList with ', ' after any text already there, and True is returned only when no entry
    ''' is met. Parenthesised groups get no special handling; each entry goes to NeedChecksOkay
    ''' whole.
    ''' </summary>
    Public Function TabooCheckItems(CheckItem As Object, NeedsList As String, ByRef TheList As String) As Boolean
        Dim SplitCount As Integer
        Dim NewPrereqCount As Integer
        Dim OKFlag As Boolean
        Dim NewSplitArray As String()
        Dim SplitString As String()
        Dim NewIndx As Integer

        ReDim NewSplitArray(0)
        ReDim SplitString(0)

        SplitString = ParseArray(NeedsList, ",", ParserMatch.BracesParensQuotes)

        For SplitCount = 1 To UBound(SplitString)
            OKFlag = NeedChecksOkay(CheckItem, SplitString(SplitCount))
            If OKFlag Then
                NewIndx = UBound(NewSplitArray) + 1
                ReDim Preserve NewSplitArray(NewIndx)
                NewSplitArray(NewIndx) = SplitString(SplitCount)
            End If
        Next SplitCount

        ' When nothing is met, TheList is cleared even if the caller passed text in, which makes
        ' the result True.
        If UBound(NewSplitArray) = 0 Then
            TheList = ""
        Else
            For NewPrereqCount = 1 To UBound(NewSplitArray)
                If Trim(TheList) = "" Then
                    TheList = NewSplitArray(NewPrereqCount)
                Else
                    TheList = TheList & ", " & NewSplitArray(NewPrereqCount)
                End If
            Next NewPrereqCount
        End If

        If TheList = "" Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Decides whether ItemToCheck may count toward CheckItem's needs. A False NeedsCheck or a
    ''' non-empty inactive tag excludes it. An empty countasneed tag admits it, and 'no' in any case
    ''' excludes it. Any other countasneed value admits it only when InCat finds one of CheckItem's
    ''' comma-separated ident entries in that value.
    ''' </summary>
    Public Function ValidNeedsCheck(CheckItem As Object, ItemToCheck As GCATrait) As Boolean

        Dim ReturnValue As Boolean
        Dim SplitString() As String
        Dim SplitCount As Integer

        ReturnValue = ItemToCheck.NeedsCheck

        If Not ReturnValue Then
            Return ReturnValue
        End If

        If ItemToCheck.TagItem("inactive") <> "" Then
            Return False
        End If

        Dim CheckAsNeed As String = ItemToCheck.TagItem("countasneed")

        If CheckAsNeed = "" Then
            Return True
        ElseIf LCase(CheckAsNeed) = "no" Then
            Return False
        End If

        ReturnValue = False

        Dim iTagList As String = CheckItem.TagItem("ident")
        ReDim SplitString(0)
        ' Each ident entry has quotes and braces removed before the match, so quoted or braced
        ' names compare on their bare text.
        SplitString = ParseArray(iTagList, ",", ParserMatch.QuotesBraces)
        For SplitCount = 1 To UBound(SplitString)
            RemoveQuotes(SplitString(SplitCount))
            RemoveBraces(SplitString(SplitCount))
            If InCat(SplitString(SplitCount), CheckAsNeed) Then
                Return True
            End If
        Next SplitCount

        Return ReturnValue

    End Function


    ''' <summary>
    ''' Works out the level and tag a need should use for list ListNum when the text gave none, with
    ''' -9999 as GivenNeededLevel meaning no level. With no level, the level comes from the
    ''' character's settings for the list, and so does the tag unless one was given. With a level,
    ''' it is kept and a missing tag becomes 'score' for list 1, 'count' for list 11 and 'level'
    ''' otherwise. Lists outside 1 to 12 use the skills settings.
    ''' </summary>
    Public Sub GetNeededDefaults(Character As GCACharacter, GivenNeededLevel As Double, GivenNeededTag As String, ListNum As Integer, ByRef DefaultNeededLevel As Double, ByRef DefaultNeededTag As String)
        'Find the default level and tag for this item line and needed options

        'Default values
        DefaultNeededLevel = -9999 : DefaultNeededTag = ""

        If GivenNeededLevel = -9999 Then
            Select Case ListNum
                Case 1 'Stats
                    DefaultNeededLevel = Character.Settings.NeedsDefaultLevelStats
                Case 4, 5, 6, 7 'CAs DIs POWERS PERKS
                    DefaultNeededLevel = Character.Settings.NeedsDefaultLevelAds
                Case 2, 3, 8 'LAs LADis CUAs
                    DefaultNeededLevel = Character.Settings.NeedsDefaultLevelAds
                Case 9 'Skills
                    DefaultNeededLevel = Character.Settings.NeedsDefaultLevelSkills
                Case 10 'Spells
                    DefaultNeededLevel = Character.Settings.NeedsDefaultLevelSpells
                Case 11 'Equipment
                    DefaultNeededLevel = Character.Settings.NeedsDefaultLevelEquipment
                Case 12
                    DefaultNeededLevel = Character.Settings.NeedsDefaultLevelAds
                Case Else
                    DefaultNeededLevel = Character.Settings.NeedsDefaultLevelSkills
            End Select
        Else
            ' Example: level 12, tag '' and list 11 give 12 and 'count'; level -9999, tag 'points'
            ' and list 9 give NeedsDefaultLevelSkills and 'points'.
            DefaultNeededLevel = GivenNeededLevel

            If GivenNeededTag = "" Then
                Select Case ListNum
                    Case 1 'Stats
                        DefaultNeededTag = "score"
                    Case 2, 3, 4, 5, 6, 7, 8 'LAs CUAs CAs DIs LADisads POWERS PERKS
                        DefaultNeededTag = "level"
                    Case 9, 10 'Skills Spells
                        DefaultNeededTag = "level"
                    Case 11 'Equipment
                        DefaultNeededTag = "count"
                    Case 12
                        DefaultNeededTag = "level"
                    Case Else
                        DefaultNeededTag = "level" 'skills "level" default
                End Select
            End If
        End If

        ' The tag is still empty here either when no level was given or when both a level and a
        ' tag were given; in both cases a given tag is used unchanged.
        If DefaultNeededTag = "" Then
            If GivenNeededTag = "" Then
                Select Case ListNum
                    Case 1 'Stats
                        DefaultNeededTag = Character.Settings.NeedsDefaultValueStats
                    Case 2, 3, 4, 5, 6, 7, 8 'LAs CUAs CAs DIs LADisads POWERS PERKS
                        DefaultNeededTag = Character.Settings.NeedsDefaultValueAds
                    Case 9 'Skills
                        DefaultNeededTag = Character.Settings.NeedsDefaultValueSkills
                    Case 10 'Spells
                        DefaultNeededTag = Character.Settings.NeedsDefaultValueSpells
                    Case 11 'Equipment
                        DefaultNeededTag = Character.Settings.NeedsDefaultValueEquipment
                    Case 12
                        DefaultNeededTag = Character.Settings.NeedsDefaultValueAds
                    Case Else
                        DefaultNeededTag = Character.Settings.NeedsDefaultValueSkills
                End Select
            Else
                DefaultNeededTag = GivenNeededTag
            End If
        End If
    End Sub
End Module
