' Turns a named reference in a calculation into a number for the character that owns CalcItem.
' GetItemVal returns numeric text directly, then checks the character's CachedTokens. Otherwise it
' splits the text into prefix, name and optional tag selector. With a prefix it collects matching
' items, filters them by "of"/"except" lists and picks the first nonzero, highest or lowest tag
' value. Without a prefix it handles special names or a plain area reference. GetPrereqArray
' strips comparisons from the "needs" tag, GetPrereqList joins the names, and the prereq special
' names feed that list back into the solver.
Option Strict Off
Option Explicit On

Imports System.Text

Partial Public Module modSolver
    ' NoCache (declared in modSolver.vb) is set to True by every result that is resolved relative
    ' to CalcItem or picked from a list scan. None of those results are added to CachedTokens.

    Public Function GetItemVal(ByVal ItemText As String, ByVal CalcItem As Object) As Double
        Dim i, count As Integer
        Dim ItemPre As String = ""
        Dim ItemName As String = ""
        Dim ItemExt As String = ""
        Dim stemp As String = ""
        Dim bVal As Double = 0
        Dim itemlist As Collection
        Dim itemkeep As GCATrait
        Dim itemCharOwner As GCACharacter
        Dim bBestWorstAny As BestWorstAny = BestWorstAny.Best
        Dim TempVal As Double
        Dim Temptkn As Token
        Dim PrefixDef As String
        Dim parser As Parser
        Dim args As String

        ' Numeric text returns before quotes or braces are stripped and before the cache is read,
        ' so "12" gives 12 without touching CalcItem.
        If IsNumeric(ItemText) Then
            GetItemVal = Val(ItemText)
            Exit Function
        End If

        ' All cache reads, item lookups and token additions below go through this root character,
        ' so every item in one character shares one cache.
        itemCharOwner = RootOwnerChar(CalcItem)

        ' Stripping happens before the cache check, and Temptkn.p takes the stripped text, so
        ' Contains and Add use the same key.
        RemoveQuotes(ItemText)
        RemoveBraces(ItemText)

        If itemCharOwner.CachedTokens.Contains(ItemText) Then
            GetItemVal = itemCharOwner.CachedTokens.Item(ItemText).Value
            Exit Function
        End If

        Temptkn = New Token
        Temptkn.p = ItemText
        count = 0

        PrefixDef = ""
        ' The prefix is uppercased and compared exactly with each prefixName entry from index 1. A
        ' match gives count, which is passed to the item lookups, and PrefixDef, the tag whose
        ' value is read. With no match both stay at 0 and "".
        SepNameAndPrefix(ItemText, ItemPre, ItemName)
        ItemPre = UCase(ItemPre)
        'look for prefixes in the calculation like 'st', 'level', etc.
        If ItemPre <> "" Then
            For i = 1 To UBound(prefixName)
                If prefixName(i) = ItemPre Then
                    count = prefixListRef(i)
                    PrefixDef = prefixDefValue(i)
                    Exit For
                End If
            Next
        End If
        'look for prefixes in definitions like Default Skill:MA::BL
        i = InStr(ItemName, "::")
        If i Then
            PrefixDef = LCase(Trim(Mid(ItemName, i + 2)))
            ItemName = Trim(Left(ItemName, i - 1))
        End If

        ' Checked after "::", so a " pts" suffix wins over both. "Broadsword pts" becomes ItemName
        ' "Broadsword" with tag "points". The match is case-sensitive.
        If ItemName.EndsWith(" pts") Then
            PrefixDef = "points"
            ItemName = RemoveFromEnd(ItemName, " pts", True)
        End If
        If ItemPre <> "" Then
            ' stemp receives the part that may hold a # selector. Only # selectors are parsed
            ' further for "of" and "except" clauses.
            SepNameAndExt(ItemName, ItemExt, stemp)
            Dim arrCriteria(1) As String
            arrCriteria(0) = "of"
            arrCriteria(1) = "except"
            Dim sOf(0) As String
            Dim sExcept(0) As String
            If stemp.StartsWith("#") Then
                parser = New Parser
                parser.MultiLongParseWithMatching(stemp, arrCriteria, ParserMatch.BracesParensQuotes)
                Dim llist As Dictionary(Of String, Collection) = parser.MultiLongSepsAndFollowingFields
                ' The "" key holds the text before the first keyword. For example, "#best of A, B"
                ' leaves stemp as "#best" and sOf holding A and B. Without a clause, sOf and
                ' sExcept stay one-element arrays with UBound 0, which the filters below treat as
                ' no list.
                If llist.ContainsKey("") Then stemp = CStr(llist("")(1))
                If llist.ContainsKey("of") Then
                    args = CStr(llist("of")(1))
                    sOf = ParseArray(args, ",", ParserMatch.BracesParensQuotes)
                End If
                If llist.ContainsKey("except") Then
                    args = CStr(llist("except")(1))
                    sExcept = ParseArray(args, ",", ParserMatch.BracesParensQuotes)
                End If
            End If
            ' The selector decides the lookup and the scoring. #any, #best and #worst search by
            ' ItemExt. #none searches by name with an empty extension. Anything else searches by
            ' the full ItemName and keeps the highest value.
            Select Case stemp.ToLower
                Case "#any"
                    itemlist = itemCharOwner.ItemsByName(ItemExt, count)
                    bBestWorstAny = BestWorstAny.Any
                Case "#best"
                    itemlist = itemCharOwner.ItemsByName(ItemExt, count)
                    bBestWorstAny = BestWorstAny.Best 'highest score wins
                Case "#worst"
                    itemlist = itemCharOwner.ItemsByName(ItemExt, count)
                    bBestWorstAny = BestWorstAny.Worst 'lowest score wins
                Case "#none"
                    itemlist = itemCharOwner.ItemsByNameAndExt(ItemExt, "", count) '2nd argument intentionally "" - we want no ext
                    bBestWorstAny = BestWorstAny.Best
                Case Else 'blank or specific ext required
                    itemlist = itemCharOwner.ItemsByNameAndExt(ItemName, count)
                    bBestWorstAny = BestWorstAny.Best 'highest score wins
            End Select
            Dim delItem As Boolean
            If itemlist.Count > 0 Then
                ' Items matching no "of" entry (quotes, braces and case ignored) are gathered
                ' first and removed in a second loop, so itemlist is not changed while it is being
                ' enumerated. Empty entries are skipped.
                If UBound(sOf) > 0 Then
                    Dim delList As New Collection
                    ' now handle the Of lists, keeping only those that are on both lists
                    For Each titem As Object In itemlist
                        delItem = False
                        For Each crit As String In sOf
                            If crit <> "" Then
                                ' remove quotes if any  and  remove braces if any
                                RemoveQuotes(crit)
                                RemoveBraces(crit)
                                If crit.ToLower = titem.LCaseNameExt Then
                                    delItem = True
                                    Exit For
                                End If
                            End If
                        Next
                        If Not delItem Then delList.Add(titem, titem.CollectionKey)
                    Next titem
                    For Each titem As Object In delList
                        itemlist.Remove(titem.CollectionKey)
                    Next titem
                End If
                ' This is the inverse of the "of" filter. Items whose LCaseNameExt equals any
                ' "except" entry are removed, again in a second loop.
                If UBound(sExcept) > 0 Then
                    Dim delList As New Collection
                    ' now handle the Except lists, removing those on both lists
                    For Each titem As Object In itemlist
                        delItem = False
                        For Each crit As String In sExcept
                            If crit <> "" Then
                                ' remove quotes if any  and  remove braces if any
                                RemoveQuotes(crit)
                                RemoveBraces(crit)
                                If crit.ToLower = titem.LCaseNameExt Then
                                    delItem = True
                                    Exit For
                                End If
                            End If
                        Next
                        If delItem Then delList.Add(titem, titem.CollectionKey)
                    Next titem
                    For Each titem As Object In delList
                        itemlist.Remove(titem.CollectionKey)
                    Next titem
                End If
            End If
            TempVal = 0
            itemkeep = Nothing
            If itemlist.Count > 0 Then
                ' Inactive items and items lacking the tag score 0. Any keeps the first nonzero
                ' score; if all are zero, TempVal stays 0. Best and Worst start from the first
                ' item and replace only on a strictly higher or lower score. For scores 3, 5, 5,
                ' Best keeps the first 5; Worst over 4, 0 keeps 0, even if that 0 comes from an
                ' inactive item.
                For Each itempointer As GCATrait In itemlist
                    bVal = 0
                    If itempointer.TagItem("inactive") <> "" Then
                        bVal = 0
                    ElseIf itempointer.TagItem(PrefixDef) <> "" Then
                        bVal = CDbl(itempointer.TagItem(PrefixDef))
                    Else
                        bVal = 0
                    End If
                    If bBestWorstAny = BestWorstAny.Any Then
                        If bVal Then
                            TempVal = bVal
                            itemkeep = itempointer
                            Exit For
                        End If
                    ElseIf bBestWorstAny = BestWorstAny.Best Then
                        If itemkeep Is Nothing Then
                            TempVal = bVal
                            itemkeep = itempointer
                        ElseIf bVal > TempVal Then
                            TempVal = bVal
                            itemkeep = itempointer
                        End If
                    ElseIf bBestWorstAny = BestWorstAny.Worst Then
                        If itemkeep Is Nothing Then
                            TempVal = bVal
                            itemkeep = itempointer
                        ElseIf bVal < TempVal Then
                            TempVal = bVal
                            itemkeep = itempointer
                        End If
                    End If
                Next
                NoCache = True
            ElseIf ItemPre = "ST" Then 'skill not found, check techniques for default
                count = itemCharOwner.ItemPositionBySymbol(ItemName, count, 0)
                If count Then
                    itemkeep = itemCharOwner.Items(count)
                    If itemkeep.TagItem("inactive") <> "" Then
                        TempVal = 0
                        Temptkn.ReferenceKey = "k0"
                        Temptkn.Value = TempVal
                        itemCharOwner.CachedTokens.Add(Temptkn, Temptkn.p)
                    Else
                        If itemkeep.TagItem(PrefixDef) <> "" Then
                            TempVal = CDbl(itemkeep.TagItem(PrefixDef))
                        Else
                            TempVal = 0
                        End If
                        Temptkn.ReferenceKey = "k" & itemkeep.IDKey
                        Temptkn.Value = TempVal
                        itemCharOwner.CachedTokens.Add(Temptkn, Temptkn.p)
                    End If
                End If
            Else
                ' An empty result for other prefixes caches 0 under "k0", so repeated lookups of
                ' the same text stop at the cache check.
                Temptkn.ReferenceKey = "k0"
                Temptkn.Value = TempVal
                itemCharOwner.CachedTokens.Add(Temptkn, Temptkn.p)
            End If
            bVal = TempVal
        Else 'special names
            ' Each recognised special name sets specvarnum to -1 (True). Not specvarnum is
            ' therefore True only when no case matched, which sends the name to the area lookup
            ' below.
            Dim specvarnum As Integer
            specvarnum = 0
            bVal = 0
            Select Case LCase(ItemName)
                Case "char"
                    ' With no tag selector, "char" is 1. Otherwise the character's tag text is
                    ' solved as an expression relative to CalcItem.
                    If PrefixDef = "" Then
                        bVal = 1
                    Else
                        bVal = Solver(itemCharOwner.TagItem(PrefixDef), CalcItem)
                    End If
                    specvarnum = -1
                    NoCache = True
                Case "owner"
                    ' The owner's tag defaults to level and is solved relative to the owner, not
                    ' CalcItem. A trait owner that is inactive gives 0; any other owner type is
                    ' solved without that check.
                    If PrefixDef = "" Then PrefixDef = "level"
                    If TypeOf CalcItem.Owner Is GCATrait Then
                        itemkeep = CalcItem.Owner
                        If itemkeep.TagItem("inactive") <> "" Then
                            bVal = 0
                        Else
                            bVal = Solver(CalcItem.Owner.TagItem(PrefixDef), CalcItem.Owner)
                        End If
                    Else
                        bVal = Solver(CalcItem.Owner.TagItem(PrefixDef), CalcItem.Owner)
                    End If
                    specvarnum = -1
                    NoCache = True
                Case "me"
                    ' "me" solves CalcItem's own tag, level by default, so the tag text may itself
                    ' be an expression.
                    If PrefixDef = "" Then PrefixDef = "level"
                    bVal = Solver(CalcItem.TagItem(PrefixDef), CalcItem)
                    specvarnum = -1
                    NoCache = True
                Case "parent" 'item's parent
                    ' The parent is found through ParentKey as a ready collection key, or else
                    ' through the "keep" tag with "k" prepended. Unlike owner, its tag is solved
                    ' relative to CalcItem. A non-trait CalcItem, a missing key or an inactive
                    ' parent gives 0.
                    bVal = 0
                    If PrefixDef = "" Then PrefixDef = "level"
                    If TypeOf CalcItem Is GCATrait Then
                        stemp = CType(CalcItem, GCATrait).ParentKey
                        If stemp = "" Then
                            stemp = CType(CalcItem, GCATrait).TagItem("keep")
                            If stemp <> "" Then
                                stemp = "k" & stemp
                                itemkeep = itemCharOwner.Items.Item(stemp)
                                If Not itemkeep Is Nothing Then
                                    If itemkeep.TagItem("inactive") <> "" Then
                                        bVal = 0
                                    Else
                                        bVal = Solver(itemkeep.TagItem(PrefixDef), CalcItem)
                                    End If
                                End If
                            End If
                        Else
                            itemkeep = itemCharOwner.Items(stemp)
                            If Not itemkeep Is Nothing Then
                                If itemkeep.TagItem("inactive") <> "" Then
                                    bVal = 0
                                Else
                                    bVal = Solver(itemkeep.TagItem(PrefixDef), CalcItem)
                                End If
                            End If
                        End If
                    End If
                    specvarnum = -1
                    NoCache = True
                Case "linked" 'item the value has as linked item reference
                    ' This works like the "keep" path of parent, but reads the "linked" tag: "k"
                    ' plus its value locates the item, and inactive or missing items give 0.
                    bVal = 0
                    If PrefixDef = "" Then PrefixDef = "level"
                    If TypeOf CalcItem Is GCATrait Then
                        stemp = CType(CalcItem, GCATrait).TagItem("linked")
                        If stemp <> "" Then
                            stemp = "k" & stemp
                            itemkeep = itemCharOwner.Items.Item(stemp)
                            If Not itemkeep Is Nothing Then
                                If itemkeep.TagItem("inactive") <> "" Then
                                    bVal = 0
                                Else
                                    bVal = Solver(itemkeep.TagItem(PrefixDef), CalcItem)
                                End If
                            End If
                        End If
                    End If

                    specvarnum = -1
                    NoCache = True
                Case "%level"
                    ' The raw tag is read with Val and not solved, so text that does not start
                    ' with a number yields 0.
                    stemp = CalcItem.TagItem("level")
                    bVal = Val(stemp)
                    specvarnum = -1
                    NoCache = True
                Case "%count"
                    stemp = CalcItem.TagItem("count")
                    bVal = Val(stemp)
                    specvarnum = -1
                    NoCache = True
                Case "prereq"
                    ' The prerequisite names (comparisons removed) go through GetValueList, and
                    ' the largest resulting value is returned; lowprereq below takes the smallest.
                    Dim keeplist As String
                    keeplist = GetPrereqList(0, CalcItem)
                    stemp = GetValueList(keeplist, CalcItem)
                    bVal = SolverReturnMax(stemp, CalcItem)
                    specvarnum = -1
                    NoCache = True
                Case "lowprereq"
                    Dim keeplist As String
                    keeplist = GetPrereqList(0, CalcItem)
                    stemp = GetValueList(keeplist, CalcItem)
                    bVal = SolverReturnMin(stemp, CalcItem)
                    specvarnum = -1
                    NoCache = True
                Case "default"
                    ' The deffrom tag is solved with SolverReturnMin, so the lowest of its
                    ' alternatives is the result.
                    stemp = CalcItem.TagItem("deffrom")
                    bVal = SolverReturnMin(stemp, CalcItem)
                    specvarnum = -1
                    NoCache = True
            End Select

            If Not specvarnum Then
                'no actual condition, just an area reference as in "MA" without a skill name
                If PrefixDef = "" Then PrefixDef = "score"

                bVal = 0
                count = itemCharOwner.ItemPositionByNameAndExt(ItemName, 1, 0)
                If count Then
                    If itemCharOwner.Items(count).TagItem(PrefixDef) <> "" Then
                        bVal = CDbl(itemCharOwner.Items(count).TagItem(PrefixDef))
                    Else
                        bVal = 0
                    End If
                    Temptkn.ReferenceKey = "k" & itemCharOwner.Items(count).IDKey
                    Temptkn.Value = bVal
                    itemCharOwner.CachedTokens.Add(Temptkn, Temptkn.p)
                Else
                    'trait name not found and no prefix specified, check if skill list
                    count = itemCharOwner.ItemPositionBySymbol(ItemName, 1, 0)
                    If count Then
                        If itemCharOwner.Items(count).TagItem(PrefixDef) <> "" Then
                            bVal = CDbl(itemCharOwner.Items(count).TagItem(PrefixDef))
                        Else
                            bVal = 0
                        End If
                        Temptkn.ReferenceKey = "k" & itemCharOwner.Items(count).IDKey
                        Temptkn.Value = bVal
                        itemCharOwner.CachedTokens.Add(Temptkn, Temptkn.p)
                    End If
                End If
            End If
        End If
        Return bVal
    End Function

    Public Function GetPrereqArray(ByVal CalcItem As Object) As String()
        Dim splitterpos As Integer
        Dim sPos, splitterIndex, i, count As Integer
        ' Index 0 is never checked. Operators are tried in list order, and the first one present
        ' sets the cut, even if another operator appears further left.
        Dim splitters As String() = {Nothing, "<>", ">=", "<=", "==", ">", "<", "="}
        Dim prereqs As String
        Dim parts As String() = Nothing
        Dim newvalues As String() = Nothing
        Dim value As String

        prereqs = CalcItem.TagItem("needs")
        ' Entries are split on commas and pipes, with braces, parentheses and quotes respected.
        ' Elements start at index 1, which the loop follows, so newvalues(0) is left unset.
        parts = ParseArray(prereqs, ",|", ParserMatch.BracesParensQuotes)
        ReDim newvalues(UBound(parts))
        value = ""
        For i = 1 To UBound(parts)
            splitterIndex = 0
            For count = 1 To UBound(splitters)
                sPos = InStr(1, parts(i), splitters(count), CompareMethod.Binary)
                If sPos Then
                    splitterIndex = count
                    splitterpos = sPos
                    Exit For
                End If
            Next
            ' For example, "SK:Stealth >= 12" is cut before ">=" and trimmed to "SK:Stealth". An
            ' entry with no operator is copied untrimmed.
            If splitterIndex > 0 Then parts(i) = Trim(Left(parts(i), splitterpos - 1))

            newvalues(i) = parts(i)

        Next
        Return newvalues
    End Function

    Public Function GetPrereqList(ByVal IDKey As Long, ByVal CalcItem As Object) As String
        Dim i As Integer
        Dim values As String()
        Dim sb As New StringBuilder(128)

        ReDim values(0)
        values = GetPrereqArray(CalcItem)
        ' Names are joined with ", " starting from index 1. An empty or missing needs tag gives an
        ' empty string, which the prereq cases above pass on to GetValueList.
        For i = 1 To UBound(values)
            If i = 1 Then
                sb.Append(values(i))
            Else
                sb.Append(", " & values(i))
            End If
        Next
        Return sb.ToString
    End Function
End Module
