' Resolves a text reference from a calculation to a string value, read either from the root
' character's traits or from the item doing the calculation. The reference is stripped of quotes
' and braces and split into an optional prefix and a name. An optional "::field" selector or "
' pts" suffix can follow the name. A prefix picks a trait list and a default field from the
' prefixName, prefixListRef and prefixDefValue tables, then traits are searched by name,
' optionally filtered by "of"/"except" lists. Without a prefix, keywords such as me, owner, parent
' and linked are handled first, then name-and-extension and symbol lookups.
Partial Public Module modSolver
#Region "Evaluate"
    Public Function GetItemTextVal(ByVal ItemText As String, ByVal CalcItem As Object) As String
        Dim vPrereqs As String
        Dim ARoot As GCACharacter
        Dim ARef As GCATrait
        Dim RetStr As String
        Dim PrereqList As Collection
        Dim FoundItems As Collection
        Dim ItName As String
        Dim ItExt As String
        Dim ItType As Integer
        Dim BestAny As BestWorstAny
        Dim ItemMath As Integer
        Dim RefVal As String
        Dim Symbol As String
        Dim ItCount As Integer
        Dim Prefix As String = ""
        Dim prefKind As String = ""
        Dim ItemFound As Boolean
        Dim TestItem As String
        Dim TestExcept As String
        Dim rex As Parser
        Dim lists As Dictionary(Of String, Collection)
        Dim Part As String
        Dim TestItemVariant As Object
        Dim TestExceptVariant As Object
        Dim parent As GCATrait

        Part = ""
        ItName = ""
        ItExt = ""
        BestAny = BestWorstAny.Best
        RetStr = ""

        '-   If the itemtext is only a number, return
        '-   that number.
        If IsNumeric(ItemText) Then Return ItemText

        ' Numeric text has already returned, so the character lookup is only done for real
        ' references; every search below goes through ARoot.
        ARoot = modHelperFunctions.RootOwnerChar(CalcItem)

        Call RemoveQuotes(ItemText)
        Call RemoveBraces(ItemText)
        ItType = 0
        ' Prefix is upper-cased so matching against prefixName does not depend on how the
        ' reference was typed.
        Call SepNameAndPrefix(ItemText, Prefix, Part)
        Prefix = UCase(Prefix)

        If Prefix <> "" Then
            ' The table is scanned from index 1. If no entry matches, ItType stays 0 and prefKind
            ' stays empty.
            For ItemMath = 1 To UBound(prefixName)
                If prefixName(ItemMath) = Prefix Then
                    ItType = prefixListRef(ItemMath)
                    prefKind = prefixDefValue(ItemMath)
                    Exit For
                End If
            Next
        End If

        ' A "::" selector overrides the prefix's default field. For example, "Strength::basescore"
        ' gives prefKind "basescore" and Part "Strength", since InStr is 1-based and Left keeps
        ' the text before the "::".
        ItemMath = InStr(Part, "::")
        If ItemMath Then
            prefKind = LCase(Trim(Mid(Part, ItemMath + 2)))
            Part = Trim(Left(Part, ItemMath - 1))
        End If

        ' This runs after the "::" check, so a " pts" ending wins over any "::" field.
        If Part.EndsWith(" pts") Then
            prefKind = "points"
            Part = RemoveFromEnd(Part, " pts", True)
        End If
        '****    Trait and modifier sep-ing
        If Prefix <> "" Then
            Call SepNameAndExt(Part, ItName, ItExt)

            Dim cfSeparators = {"of", "except"}
            Dim vlist As String()
            Dim elist As String()
            Dim errstr As String

            ' Both arrays start with one slot and UBound 0, so the filters below stay off unless
            ' ParseArray returns an array with UBound above 0.
            vlist = New String(0) {}
            elist = New String(0) {}

            ' Only extensions starting with "#" are parsed for clauses. The text before the first
            ' separator (key "") becomes the new ItExt. For example, "#best of A, B" gives ItExt
            ' "#best" and an "of" list holding A and B. The lists are 1-based Collections, hence
            ' index (1).
            If ItExt.StartsWith("#") Then
                rex = New Parser()
                rex.MultiLongParseWithMatching(ItExt, cfSeparators, ParserMatch.BracesParensQuotes)
                lists = rex.MultiLongSepsAndFollowingFields

                If lists.ContainsKey("") Then
                    ItExt = CStr(lists("")(1))
                End If

                If lists.ContainsKey("of") Then
                    errstr = CStr(lists("of")(1))
                    vlist = ParseArray(errstr, ",", ParserMatch.BracesParensQuotes)
                End If

                If lists.ContainsKey("except") Then
                    errstr = CStr(lists("except")(1))
                    elist = ParseArray(errstr, ",", ParserMatch.BracesParensQuotes)
                End If

            End If

            ' The #any, #best and #worst modes match by name whatever the extension, #none
            ' requires an empty extension, and any other text matches the whole Part as name plus
            ' extension.
            Select Case ItExt.ToLower
                Case "#any"
                    FoundItems = ARoot.ItemsByName(ItName, ItType)
                    BestAny = BestWorstAny.Any
                Case "#best"
                    FoundItems = ARoot.ItemsByName(ItName, ItType)
                    BestAny = BestWorstAny.Best
                Case "#worst"
                    FoundItems = ARoot.ItemsByName(ItName, ItType)
                    BestAny = BestWorstAny.Worst
                Case "#none"
                    FoundItems = ARoot.ItemsByNameAndExt(ItName, "", ItType)
                    BestAny = BestWorstAny.Best
                Case Else
                    FoundItems = ARoot.ItemsByNameAndExt(Part, ItType)
                    BestAny = BestWorstAny.Best
            End Select

            If FoundItems.Count > 0 Then

                'in list is not empty filter out the items that are not in it
                If UBound(vlist) > 0 Then

                    PrereqList = New Collection

                    ' Items whose lower-case name and extension match no entry of the "of" list
                    ' are gathered first and then removed by CollectionKey in a second loop.
                    For Each CheckItem As Object In FoundItems
                        ItemFound = False
                        For Each TestItem In vlist
                            If TestItem <> "" Then
                                RemoveQuotes(TestItem)
                                RemoveBraces(TestItem)

                                ' TestItem is lower-cased, so this match depends on LCaseNameExt
                                ' already holding lower-case text.
                                If TestItem.ToLower = CheckItem.LCaseNameExt Then
                                    ItemFound = True
                                    Exit For
                                End If
                            End If
                        Next

                        If ItemFound = False Then
                            PrereqList.Add(CheckItem, CStr(CheckItem.CollectionKey))
                        End If
                    Next

                    'remove all the items that do not satisfy the requirements
                    For Each TestItemVariant In PrereqList
                        FoundItems.Remove(TestItemVariant.CollectionKey)
                    Next

                End If

                'out list is not empty filter out the items in it
                If UBound(elist) > 0 Then

                    PrereqList = New Collection

                    ' This is the reverse of the "of" filter: items that do match an "except"
                    ' entry are gathered and then removed.
                    For Each CheckItem As Object In FoundItems
                        ItemFound = False
                        For Each TestExcept In elist
                            If TestExcept <> "" Then
                                RemoveQuotes(TestExcept)
                                RemoveBraces(TestExcept)

                                If TestExcept.ToLower = CheckItem.LCaseNameExt Then
                                    ItemFound = True
                                    Exit For
                                End If
                            End If
                        Next

                        If ItemFound Then
                            PrereqList.Add(CheckItem, CStr(CheckItem.CollectionKey))
                        End If
                    Next

                    'remove all the items that do not satisfy the requirements
                    For Each TestExceptVariant In PrereqList
                        FoundItems.Remove(TestExceptVariant.CollectionKey)
                    Next

                End If

            End If

            RefVal = ""
            ARef = Nothing
            If FoundItems.Count > 0 Then
                '     Loop through those items for "inactive" or other no-value tags
                For Each CurTrait As GCATrait In FoundItems
                    RetStr = ""
                    If CurTrait.TagItem("inactive") <> "" Then
                        RetStr = ""
                    ElseIf CurTrait.TagItem(prefKind) <> "" Then
                        RetStr = CurTrait.TagItem(prefKind)
                    Else
                        RetStr = ""
                    End If
                    '     For the moment we take the first with any value
                    If RetStr <> "" Then
                        RefVal = RetStr
                        ARef = CurTrait
                        Exit For
                    End If
                Next

            ElseIf Prefix = "ST" Then
                ' The symbol lookup is only tried for an ST prefix and only when no item survived
                ' the search and filters. A position of 0 means not found.
                ItemMath = ARoot.ItemPositionBySymbol(Part, ItType, 0)
                If ItemMath Then RefVal = ARoot.Items(ItemMath).TagItem(prefKind)
            End If

        Else

            'By the end, if we get here, the answer needs to
            '-    be in RefVal

            ItCount = 0
            RefVal = ""
            ' Lower-casing makes the keyword cases below case-insensitive. Part itself is left
            ' unchanged for the later lookups.
            Symbol = LCase(Part)

            Select Case Symbol
                Case "char"
                    '-   This should extract any field by name
                    If prefKind = "" Then Return "1"
                    ' With no field given, "char" returns "1" rather than reading a tag.
                    Return ARoot.TagItem(prefKind)

                Case "owner"
                    '-   This should extract any field by name
                    If prefKind = "" Then prefKind = "level"
                    ' CalcItem is late-bound here, so it must expose Owner, and that owner must
                    ' expose TagItem.
                    Return CalcItem.Owner.TagItem(prefKind)

                Case "me"
                    '-   This should extract any field by name
                    If prefKind = "" Then prefKind = "level"
                    Return CalcItem.TagItem(prefKind)

                Case "parent"
                    '-   This should extract any field by name
                    If prefKind = "" Then prefKind = "level"
                    ' The parent is found by ParentKey used directly as an item key. Failing that,
                    ' the "keep" tag with "k" added in front is used. If neither resolves, control
                    ' falls through to the name lookups below.
                    If TypeOf CalcItem Is GCATrait Then
                        Symbol = CType(CalcItem, GCATrait).ParentKey
                        If Symbol = "" Then
                            Symbol = CType(CalcItem, GCATrait).TagItem("keep")
                            If Symbol <> "" Then
                                Symbol = "k" + Symbol
                                parent = ARoot.Items(Symbol)
                                If parent IsNot Nothing Then Return parent.TagItem(prefKind)
                            End If
                        Else
                            parent = ARoot.Items(Symbol)
                            If parent IsNot Nothing Then Return parent.TagItem(prefKind)
                        End If
                    End If
                ' The "linked" tag with "k" added in front becomes the item key. An unresolved
                ' link falls through like the parent case.
                Case "linked"
                    If prefKind = "" Then prefKind = "level"
                    If TypeOf CalcItem Is GCATrait Then
                        Symbol = CType(CalcItem, GCATrait).TagItem("linked")
                        If Symbol <> "" Then
                            Symbol = "k" + Symbol
                            parent = ARoot.Items(Symbol)
                            If parent IsNot Nothing Then Return parent.TagItem(prefKind)
                        End If
                    End If

                Case "%level"
                    Return CalcItem.TagItem("level")
                Case "%count"
                    Return CalcItem.TagItem("count")
                Case "prereq"
                    ' "prereq" and "lowprereq" take the same path, turning the item's prerequisite
                    ' list into values through GetValueList.
                    vPrereqs = GetPrereqList(0, CalcItem)
                    Return GetValueList(vPrereqs, CalcItem)
                Case "lowprereq"
                    vPrereqs = GetPrereqList(0, CalcItem)
                    Return GetValueList(vPrereqs, CalcItem)
                Case "default"
                    Return CalcItem.TagItem("deffrom")
            End Select

            ' This defaults the field to "score" only if no field was set. A failed parent or
            ' linked lookup has already set "level", so the fallback then reads "level".
            If prefKind = "" Then prefKind = "score"
            RefVal = ""

            '    First we try the name and extension
            ItemMath = ARoot.ItemPositionByNameAndExt(Part, 1, 0)
            If ItemMath Then
                RefVal = ARoot.Items(ItemMath).TagItem(prefKind)

            Else

                'Now let's try on the symbol
                ItemMath = ARoot.ItemPositionBySymbol(Part, 1, 0)
                If ItemMath Then
                    RefVal = ARoot.Items(ItemMath).TagItem(prefKind)
                End If

            End If
        End If

        ' RefVal is "" whenever no lookup produced a value, so callers get an empty string rather
        ' than an error.
        GetItemTextVal = RefVal

    End Function

#End Region

End Module
