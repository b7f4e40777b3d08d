' Checks each trait's prerequisite ("needs") and "taboo" tags, stores the results on the trait,
' and flags the trait's list in RefreshList whenever a result changes. NeedsCheckSelected and
' NeedsCheckAll repeat a check-only needs pass until the count of failing traits stops changing.
' They then run one logging pass and a taboo pass, and turn the failures into a
' DialogOptions_StillNeeded raised through the StillNeededItems event. ItemNeedsCheck reports a
' failure as a record: the collection key, Chr(8), then the alternatives separated by Chr(12); the
' two batch methods split that record again. When not check-only, ItemNeedsCheck picks one
' alternative and hands it to AddSpecifiedItems, which adjusts existing items or adds library
' items. ReturnThrFromScore separately turns a strength score into a dice string using
' BasicDamageList.
Option Strict Off
Option Explicit On


Partial Public Class GCACharacter
    Implements ITaggedObject

    ' Contains information about how to deal with the character

    ' This is the array used internally for most iterations over the character's traits.

    ' This is the master collection of all items that the character owns. 

    Public Sub NeedsCheckSelected(ByVal AllItemsToCheck As SortedTraitCollection, Optional ByVal CheckType As Integer = 0)

        Dim i As Integer
        Dim aLine As String
        Dim ItemStillNeeds As String
        Dim numBad As Integer
        Dim OldBad As Integer
        Dim TestItem As GCATrait
        Dim expectedCheck As Boolean
        Dim newCheck As Boolean
        Dim j As Integer

        ' aLine is passed ByRef to ItemNeedsCheck, which overwrites it only when a trait fails, so
        ' it must start as a valid string.
        aLine = ""
        OldBad = 0

        ' A trait's needs can depend on other traits, so the check-only pass is repeated. The loop
        ' stops when two consecutive passes count the same number of failures. Example: pass one
        ' finds 3 failures (OldBad 0), so it repeats; pass two finds 3 again, so it stops. If the
        ' first pass finds none, one pass is enough, because numBad starts at 0. Only the count is
        ' compared, not which traits fail.
        Do

            OldBad = numBad
            numBad = 0

            'What gets checked here affects the things that get listed in NeedsCheckAll for "other" traits.
            For i = 1 To AllItemsToCheck.Count()
                TestItem = AllItemsToCheck(i)

                ' ItemNeedsCheck writes curItem.NeedsCheck itself, so the old value must be read
                ' first to detect a change.
                expectedCheck = TestItem.NeedsCheck

                ' CheckOnly True means nothing is added to the character during these passes, and
                ' logging stays off so repeated passes don't flood the log.
                newCheck = ItemNeedsCheck(TestItem, aLine, True, False)

                ' RefreshList is indexed by item type, so only lists containing a trait whose
                ' status flipped are marked for redraw.
                If expectedCheck <> newCheck Then RefreshList(TestItem.ItemType) = True

                If Not newCheck Then
                    numBad = numBad + 1
                End If

            Next i

        Loop While OldBad <> numBad

        ItemStillNeeds = ""

        For i = 1 To AllItemsToCheck.Count()
            TestItem = AllItemsToCheck(i)
            expectedCheck = TestItem.NeedsCheck
            ' In this final pass DebugLogStillNeeded is True, so each failing trait's readable
            ' text is sent to Notify. aLine receives the key/Chr(8)/Chr(12) record.
            newCheck = ItemNeedsCheck(TestItem, aLine, True, True)

            If expectedCheck <> newCheck Then RefreshList(TestItem.ItemType) = True

            If Not newCheck Then
                If CheckType = 0 Then
                    ' For CheckType 0 the list prefix and a colon are put in front of the
                    ' collection key. They are removed again when the records are parsed.
                    aLine = ReturnListPrefix(TestItem.ItemType) & ":" & aLine
                End If

                ReplaceAll(aLine, "still needs: ", "still needs:" & Chr(13) & Chr(10))
                ReplaceAll(aLine, Chr(13) & Chr(10), Chr(13) & Chr(10) & Chr(9))
                ' Each record is followed by two line breaks. The empty pieces this produces are
                ' skipped by the Trim test when the text is split.
                ItemStillNeeds = ItemStillNeeds & aLine & Chr(13) & Chr(10) & Chr(13) & Chr(10)
            End If
        Next i

        For i = 1 To AllItemsToCheck.Count()
            TestItem = AllItemsToCheck(i)
            expectedCheck = TestItem.TabooFailed
            ' ItemTabooCheck returns True when the taboo applies, the opposite sense from
            ' ItemNeedsCheck. Its string argument is ByVal, so aLine is rebuilt below.
            newCheck = ItemTabooCheck(TestItem, aLine, True, False)

            If expectedCheck <> newCheck Then RefreshList(TestItem.ItemType) = True

            If newCheck Then
                ' A taboo record uses the same key/Chr(8) layout, but its reason starts with
                ' "Taboo exists: ". The parser below uses that marker to tell it apart from a
                ' needs record.
                aLine = TestItem.CollectionKey & Chr(8) & "Taboo exists: " & TestItem.TagItem("tabootext")
                If CheckType = 0 Then
                    aLine = ReturnListPrefix(TestItem.ItemType) & ":" & aLine
                End If
                ItemStillNeeds = ItemStillNeeds & aLine & Chr(13) & Chr(10) & Chr(13) & Chr(10)
            End If
        Next i


        ' The dialog is built and raised only if at least one needs or taboo failure was recorded.
        If Not ItemStillNeeds = "" Then
            Dim StillNeededItems As DialogOptions_StillNeeded
            StillNeededItems = New DialogOptions_StillNeeded


            If CheckType = 0 Then
                StillNeededItems.FormTitle = "Needs Check"
            Else
                StillNeededItems.FormTitle = "Needs Check: " & ReturnListNameNew(CheckType)
            End If
            StillNeededItems.FormExplainer = "The following items still have unsatisfied prerequisites."

            Dim TempStringArray() As String = {""}
            Dim TempStringArray2() As String = {""}
            Dim TempStringArray3() As String = {""}
            Dim aName As String
            Dim aReason As String
            Dim myList As Collection

            ' ParseArray results are read from index 1 to UBound. Each non-blank piece is one
            ' record.
            TempStringArray = ParseArray(ItemStillNeeds, vbCrLf, ParserMatch.None)
            For i = 1 To UBound(TempStringArray)
                If TempStringArray(i).Trim <> "" Then
                    ' Field 1 is the (possibly prefixed) collection key and field 2 is the reason
                    ' text.
                    TempStringArray3 = ParseArray(TempStringArray(i), Chr(8), ParserMatch.None)
                    aName = TempStringArray3(1)
                    ' Drops everything up to the first colon so the key can be looked up in Items.
                    ' Example: "XX:k12" becomes "k12".
                    If CheckType = 0 Then aName = Mid(aName, InStr(aName, ":") + 1)
                    aReason = TempStringArray3(2)
                    ' A taboo record becomes a one-entry list. A needs record is split on Chr(12)
                    ' so that each alternative becomes a separate entry for the dialog.
                    If aReason.Contains("Taboo exists: ") Then
                        TestItem = Items(aName)
                        myList = New Collection
                        myList.Add(aReason)
                        StillNeededItems.AddItemWithNeeds(TestItem, myList)
                    Else
                        TestItem = Items(aName)
                        TempStringArray2 = ParseArray(aReason, Chr(12), ParserMatch.None)
                        myList = New Collection
                        For j = 1 To UBound(TempStringArray2)
                            myList.Add(TempStringArray2(j))
                        Next j
                        StillNeededItems.AddItemWithNeeds(TestItem, myList)
                    End If

                End If
            Next i

            ' Handlers receive the filled dialog object. The engine builds the data and leaves
            ' displaying it to whoever handles the event.
            RaiseEvent StillNeededItems(Me, StillNeededItems)
        End If

    End Sub

    ''' <summary>
    ''' Does the same three passes as NeedsCheckSelected, but picks the collection from a TraitTypes
    ''' value and never adds a list prefix to the records. It can stop before any dialog is built.
    ''' </summary>
    Public Sub NeedsCheckAll(Optional ByVal CheckType As TraitTypes = TraitTypes.Other, Optional ByVal NoWindowUpdate As Boolean = False)

        Dim AllItemsToCheck As SortedTraitCollection
        Dim i As Integer
        Dim aLine As String
        Dim ItemStillNeeds As String
        Dim numBad As Integer
        Dim OldBad As Integer
        Dim TestItem As GCATrait
        Dim expectedCheck As Boolean
        Dim newCheck As Boolean
        Dim j As Integer

        aLine = ""

        ' TraitTypes.Other selects the master Items collection. Any other value selects only that
        ' type's ItemsByType collection.
        If CheckType = TraitTypes.Other Then
            AllItemsToCheck = Items
        Else
            AllItemsToCheck = ItemsByType(CheckType)
        End If

        OldBad = 0

        ' Same convergence rule as in NeedsCheckSelected: the check-only pass repeats until two
        ' passes count the same number of failures.
        Do

            OldBad = numBad
            numBad = 0

            For i = 1 To AllItemsToCheck.Count()
                TestItem = AllItemsToCheck(i)

                expectedCheck = TestItem.NeedsCheck

                newCheck = ItemNeedsCheck(TestItem, aLine, True, False)

                If expectedCheck <> newCheck Then RefreshList(TestItem.ItemType) = True

                If Not newCheck Then
                    numBad = numBad + 1
                End If

            Next i

        Loop While OldBad <> numBad

        ItemStillNeeds = ""

        For i = 1 To AllItemsToCheck.Count()
            TestItem = AllItemsToCheck(i)
            expectedCheck = TestItem.NeedsCheck
            newCheck = ItemNeedsCheck(TestItem, aLine, True, True)

            If expectedCheck <> newCheck Then RefreshList(TestItem.ItemType) = True

            If Not newCheck Then
                ' Records here are separated by a single vbCrLf, and no prefix is added, so keys
                ' go straight to Items lookup below.
                ItemStillNeeds = ItemStillNeeds & aLine & vbCrLf
            End If
        Next i

        For i = 1 To AllItemsToCheck.Count()
            TestItem = AllItemsToCheck(i)
            expectedCheck = TestItem.TabooFailed
            newCheck = ItemTabooCheck(TestItem, aLine, True, False)

            If expectedCheck <> newCheck Then RefreshList(TestItem.ItemType) = True

            If newCheck Then
                aLine = TestItem.CollectionKey & Chr(8) & "Taboo exists: " & TestItem.TagItem("tabootext")
                ' The separator goes before each taboo record. That gives a blank first piece if
                ' no needs records exist, which the Trim test skips.
                ItemStillNeeds = ItemStillNeeds & vbCrLf & aLine
            End If
        Next i

        ' With NoWindowUpdate the trait flags and RefreshList are still updated, but no dialog or
        ' event is produced.
        If NoWindowUpdate Then Exit Sub

        If Not ItemStillNeeds = "" Then
            Dim myDialog As DialogOptions_StillNeeded
            myDialog = New DialogOptions_StillNeeded

            If CheckType = TraitTypes.Other Then
                myDialog.FormTitle = "Needs Check"
            Else
                myDialog.FormTitle = "Needs Check: " & ReturnListNameNew(CheckType)
            End If
            myDialog.FormExplainer = "The following items still have unsatisfied prerequisites."
            If CheckType = TraitTypes.Other Then
                ' Only the all-items check sets IncludePrefixes, since its list mixes trait types.
                myDialog.IncludePrefixes = True
            End If

            Dim TempStringArray() As String = {""}
            Dim TempStringArray2() As String = {""}
            Dim TempStringArray3() As String = {""}
            Dim aName As String
            Dim aReason As String
            Dim myList As Collection

            TempStringArray = ParseArray(ItemStillNeeds, vbCrLf, ParserMatch.None)
            For i = 1 To UBound(TempStringArray)
                If TempStringArray(i).Trim <> "" Then
                    TempStringArray3 = ParseArray(TempStringArray(i), Chr(8), ParserMatch.None)
                    aName = TempStringArray3(1)
                    aReason = TempStringArray3(2)
                    ' Same split as in NeedsCheckSelected: a taboo reason stays whole, and needs
                    ' reasons are split into alternatives on Chr(12).
                    If aReason.Contains("Taboo exists: ") Then
                        TestItem = Items(aName)
                        myList = New Collection
                        myList.Add(aReason)
                        myDialog.AddItemWithNeeds(TestItem, myList)
                    Else
                        TestItem = Items(aName)
                        TempStringArray2 = ParseArray(aReason, Chr(12), ParserMatch.None)
                        myList = New Collection
                        For j = 1 To UBound(TempStringArray2)
                            myList.Add(TempStringArray2(j))
                        Next j
                        myDialog.AddItemWithNeeds(TestItem, myList)
                    End If

                End If
            Next i

            ' Raised synchronously, so any handler runs before NeedsCheckAll returns.
            RaiseEvent StillNeededItems(Me, myDialog)
        End If

    End Sub

    ' ********************************************************************************************
    '
    '	Check trait
    '
    '	Description:	This function checks to see whether the trait's needs are satisfied
    '
    '	Assumptions:	If CheckOnly = FALSE, then the needed items may be added, otherwise only the needs list will be returned
    '
    '		Input:	curItem				Trait to be checked
    '				ItemStillNeeds		String to hold the trait needs
    '				CheckOnly			Whether or not to only check the needs
    '
    '		Output:	Whether or not the trait needs were satisfied
    '
    '
    ' ********************************************************************************************
    Public Function ItemNeedsCheck(ByVal curItem As GCATrait, ByRef ItemStillNeeds As String, Optional ByVal CheckOnly As Boolean = False, Optional ByVal DebugLogStillNeeded As Boolean = False, Optional ByVal ShorterStillNeeds As Boolean = False) As Boolean
        Dim ts As String
        Dim i As Integer
        Dim ItemsNeeded() As String = {""}
        Dim NeedsCheck As Boolean
        Dim idx As Integer


        ' A missing trait counts as failing, and ItemStillNeeds is left untouched.
        If curItem Is Nothing Then Return False

        ts = curItem.TagItem("needs")
        ' A "$" in the needs tag marks text functions, which must be solved against this trait
        ' before the needs expression is evaluated.
        If InStr(1, ts, "$") > 0 Then
            ts = TextFunctionSolver(ts, curItem)
        End If

        'Check the string to see if it has no content
        If (Trim(ts) = "") Then
            'no qualifications
            NeedsCheck = True
        Else
            ' NeedsCheckORItems fills ItemsNeeded from index 1 with the unmet alternatives; any
            ' one of them would satisfy the trait.
            NeedsCheck = NeedsCheckORItems(curItem, ts, ItemsNeeded)
        End If

        ' The result is stored on the trait, which is how the batch methods detect changes between
        ' calls.
        curItem.NeedsCheck = NeedsCheck

        ' On success ItemStillNeeds keeps whatever the caller passed in; it is rewritten only on
        ' failure.
        If Not NeedsCheck Then
            ItemStillNeeds = ""
            ' Short form: the first alternative stands alone, later ones get "or: ", and all are
            ' joined by vbCrLf. Example with A, B, C: "A", "or: B", "or: C" on three lines. With a
            ' single alternative it is just "A".
            If ShorterStillNeeds Then
                For i = 1 To UBound(ItemsNeeded)
                    If i = 1 And UBound(ItemsNeeded) > 1 Then
                        ItemStillNeeds = ItemStillNeeds & ItemsNeeded(i) & vbCrLf
                    ElseIf i = UBound(ItemsNeeded) And i > 1 Then
                        ItemStillNeeds = ItemStillNeeds & "or: " & ItemsNeeded(i)
                    ElseIf i = UBound(ItemsNeeded) And i = 1 Then
                        ItemStillNeeds = ItemStillNeeds & ItemsNeeded(i)
                    Else
                        ItemStillNeeds = ItemStillNeeds & "or: " & ItemsNeeded(i) & vbCrLf
                    End If
                Next i
            Else
                ' Long form: the full name, then " still needs: ", then tab-indented alternatives
                ' separated by Chr(10), with "or" before every alternative after the first.
                ItemStillNeeds = curItem.FullName
                ItemStillNeeds = ItemStillNeeds & " still needs: " & Chr(10)
                For i = 1 To UBound(ItemsNeeded)
                    If i = 1 And UBound(ItemsNeeded) > 1 Then
                        ItemStillNeeds = ItemStillNeeds & Chr(9) & ItemsNeeded(i) & Chr(10)
                    ElseIf i = UBound(ItemsNeeded) And i > 1 Then
                        ItemStillNeeds = ItemStillNeeds & "or" & Chr(9) & ItemsNeeded(i)
                    ElseIf i = UBound(ItemsNeeded) And i = 1 Then
                        ItemStillNeeds = ItemStillNeeds & Chr(9) & ItemsNeeded(i)
                    Else
                        ItemStillNeeds = ItemStillNeeds & "or" & Chr(9) & ItemsNeeded(i) & Chr(10)
                    End If
                Next i
            End If

            ' The readable text built above is used only for this log message, because the next
            ' lines overwrite ItemStillNeeds with the record.
            If DebugLogStillNeeded Then Notify(Indent(1) & NeedsListUserFriendly(ItemStillNeeds), Priority.None)

            ' Builds the record the batch methods parse: key, Chr(8), then the alternatives
            ' separated by Chr(12). Example with alternatives A and B: "k5" & Chr(8) & "A" &
            ' Chr(12) & "B".
            ItemStillNeeds = curItem.CollectionKey & Chr(8)
            For i = 1 To UBound(ItemsNeeded) - 1
                ItemStillNeeds = ItemStillNeeds & ItemsNeeded(i) & Chr(12)
            Next i
            ' After the loop, i is UBound(ItemsNeeded), so this appends the last alternative
            ' without a trailing separator.
            ItemStillNeeds = ItemStillNeeds & ItemsNeeded(i)


            'Make it automatically go through everything that's selected and add the things the user has checked items for
            If Not CheckOnly Then
                Dim choicesNeeded As Integer
                Dim myListChoose As Collection
                Dim chosenListItem As ChooseListItem
                Dim userSaidCancel As Boolean
                Dim idxChosen As Integer
                Dim myDialog As DialogOptions_Choose

                ' The number of alternatives decides whether the user must be asked which one to
                ' use.
                choicesNeeded = UBound(ItemsNeeded)

                ' Only a single alternative is applied without asking, and only when
                ' EngineConfig.AutoAddNeeds is set. Otherwise even one alternative goes through
                ' the choice dialog.
                If EngineConfig.AutoAddNeeds AndAlso choicesNeeded = 1 Then
                    userSaidCancel = False
                    idxChosen = 1

                Else
                    'We need to give the user a chance to choose which requirement to satisfy
                    myListChoose = New Collection
                    ' SourceIndex maps each dialog entry back to its position in ItemsNeeded. The
                    ' first entry is preselected.
                    For idx = 1 To choicesNeeded
                        chosenListItem = New ChooseListItem
                        chosenListItem.Name = NeedsListUserFriendly(ItemsNeeded(idx))
                        chosenListItem.DisplayName = chosenListItem.Name
                        chosenListItem.SourceIndex = idx
                        If idx = 1 Then chosenListItem.Selected = True
                        myListChoose.Add(chosenListItem)
                    Next idx

                    myDialog = New DialogOptions_Choose
                    myDialog.FormTitle = "Choose Prereqs: " & curItem.FullName
                    myDialog.FormExplainer = "Please select the list of items that you wish to use to satisfy the prerequisites for " & curItem.FullName & "."
                    myDialog.ListItems = myListChoose
                    ' MinNumber and MaxNumber of 1 ask the dialog for exactly one selection.
                    myDialog.SelectByNumberOrByCost = 1
                    myDialog.MinNumber = 1
                    myDialog.MaxNumber = 1

                    ' RaiseEvent runs the handlers synchronously, so the dialog's Selected and
                    ' WasCanceled values are read right after it.
                    RaiseEvent ItemChoiceNeeded(Me, myDialog)
                    If myDialog.WasCanceled Then
                        userSaidCancel = True
                    Else
                        userSaidCancel = False
                        For Each chosenListItem In myListChoose
                            ' The first selected entry wins. Its SourceIndex picks the alternative
                            ' passed to AddSpecifiedItems.
                            If chosenListItem.Selected Then idxChosen = chosenListItem.SourceIndex : Exit For
                        Next chosenListItem
                    End If


                End If

                If Not userSaidCancel Then
                    'Now, we do the adding automatically.
                    AddSpecifiedItems(curItem.FullName, ItemsNeeded(idxChosen), False)

                    ' The array is reset so that re-evaluating the same solved needs string
                    ' against the changed character starts clean. The returned result reflects the
                    ' state after adding, but ItemStillNeeds still holds the record from before.
                    ReDim ItemsNeeded(0)
                    NeedsCheck = NeedsCheckORItems(curItem, ts, ItemsNeeded)
                    curItem.NeedsCheck = NeedsCheck

                End If

            End If
        End If

        Return NeedsCheck
    End Function

    ''' <summary>
    ''' Looks the trait up by collection key. A key that finds nothing returns False, as a missing
    ''' trait does in the other overload.
    ''' </summary>
    Public Function ItemNeedsCheck(ByVal CollectionKey As String, ByRef ItemStillNeeds As String, Optional ByVal CheckOnly As Boolean = False, Optional ByVal DebugLogStillNeeded As Boolean = False, Optional ByVal ShorterStillNeeds As Boolean = False) As Boolean

        Dim curItem As GCATrait = Items(CollectionKey)

        If curItem Is Nothing Then Return False

        Return ItemNeedsCheck(curItem, ItemStillNeeds, CheckOnly, DebugLogStillNeeded, ShorterStillNeeds)

    End Function
    ''' <summary>
    ''' Looks the trait up by collection key. A key that finds nothing returns False.
    ''' </summary>
    Public Function ItemTabooCheck(ByVal CollectionKey As String, ByVal ItemStillNeeds As String, Optional ByVal CheckOnly As Boolean = False, Optional ByVal DebugLogStillNeeded As Boolean = False) As Boolean

        Dim curItem As GCATrait = Items(CollectionKey)

        If curItem Is Nothing Then Return False

        Return ItemTabooCheck(curItem, ItemStillNeeds, CheckOnly, DebugLogStillNeeded)

    End Function
    ''' <summary>
    ''' Returns True when the taboo applies. It also stores that state in TabooFailed and the
    ''' "tabootext" tag, which the batch methods read.
    ''' </summary>
    Public Function ItemTabooCheck(ByVal curItem As GCATrait, ByVal ItemStillNeeds As String, Optional ByVal CheckOnly As Boolean = False, Optional ByVal DebugLogStillNeeded As Boolean = False) As Boolean
        Dim ts As String
        Dim vb6result As Boolean
        Dim NeedsCheck As Boolean
        Dim TabooText As String = ""

        If curItem Is Nothing Then Return False

        ' A "mitigated" tag of "gives" or an empty value lets the taboo be evaluated. Any other
        ' value clears the taboo state and reports no taboo.
        Select Case LCase(curItem.TagItem("mitigated"))
            Case "gives"
            Case ""
                'do the rest as normal
            Case Else
                'already mitigated, or set by a return comparison or text solver
                curItem.DeleteTag("tabootext")
                curItem.TabooFailed = False
                Return False
        End Select


        ' The IsBeingCalculated bit is set while the taboo expression is evaluated.
        Flags = Flags Or GCAFlags.IsBeingCalculated

        ts = curItem.TagItem("taboo")

        'Check the string to see if it has no content
        If (Trim(ts) = "") Then
            'no qualifications
            vb6result = True
        Else
            ' TabooCheckItems returns True when the taboo is not triggered and puts the
            ' explanation into TabooText.
            vb6result = TabooCheckItems(curItem, ts, TabooText)
        End If

        ' The result is inverted so that True means the taboo applies. An empty taboo tag
        ' therefore returns False.
        NeedsCheck = Not vb6result
        If NeedsCheck Then
            curItem.TagItem("tabootext") = TabooText
            curItem.TabooFailed = True

        Else
            curItem.DeleteTag("tabootext")
            curItem.TabooFailed = False
        End If

        ' Xor clears the bit only because the Or above guaranteed it was set. A bit that was
        ' already set on entry is also cleared on exit.
        Flags = Flags Xor GCAFlags.IsBeingCalculated

        Return NeedsCheck
    End Function

    ''' <summary>
    ''' Applies a comma-separated requirement list to the character. Each entry names an item and
    ''' may carry a comparison operator with a target value and a "::" modifier extension. For each
    ''' entry it adjusts an item already on the character, or adds one from MyLibrary (asking the
    ''' user to choose when several match). If neither works, it reports through Notify.
    ''' </summary>
    Public Sub AddSpecifiedItems(ByVal Requestor As String, ByVal ItemList As String, Optional ByVal NoBuild As Boolean = False)
        Dim aLine As String
        Dim i As Integer
        Dim LookItems() As String
        Dim FoundKey As String
        Dim aName As String
        Dim aPrefix As String
        Dim aNameShort As String
        Dim ItemOperator() As String
        Dim OperPos As Integer
        Dim aName2 As String
        Dim j As Integer
        Dim NewString() As String
        Dim TestIndex As Integer
        Dim OperFound As Integer
        Dim NewItemName As String
        Dim NewItemExt As String
        Dim ExistsKey As Integer
        Dim NewKey As Long
        Dim myList As Collection
        Dim myDialog As DialogOptions_Choose
        Dim LookupArray() As String
        Dim userChoice As Integer
        Dim ModifierExt As String = ""

        aPrefix = ""
        aName = ""
        aNameShort = ""
        aName2 = ""
        NewItemExt = ""
        NewItemName = ""
        ModifierExt = ""


        ' Order matters: each operator is tried in turn and the first one found anywhere in the
        ' entry wins. Two-character operators come first so ">=" isn't taken as ">" and "<>" isn't
        ' taken as "<". Example: "X >= 12" gives TestIndex 2, aName "X" and NewItemName "12".
        ReDim ItemOperator(7)
        ItemOperator(1) = "<>"
        ItemOperator(2) = ">="
        ItemOperator(3) = "<="
        ItemOperator(4) = "=="
        ItemOperator(5) = ">"
        ItemOperator(6) = "<"
        ItemOperator(7) = "="

        ' QuotesParens keeps commas inside quotes or parentheses from splitting an entry.
        LookItems = ParseArray(ItemList, ",", ParserMatch.QuotesParens)
        For i = 1 To UBound(LookItems)
            ModifierExt = ""
            ' Check to see if the item includes "::", which specifies an extension to this item as a modifier tag.
            If InStr(LookItems(i), "::") > 0 Then
                ' The last "::" piece becomes ModifierExt and the rest is rejoined without the
                ' separators. Example: "Name=3::points" becomes "Name=3" with ModifierExt
                ' "points".
                NewString = ParseArrayLong(LookItems(i), "::", ParserMatch.QuotesParens)
                ModifierExt = NewString(UBound(NewString))
                aLine = ""
                For j = 1 To UBound(NewString) - 1
                    aLine = aLine & NewString(j)
                Next j
                LookItems(i) = aLine
            End If

            TestIndex = 0
            For j = 1 To UBound(ItemOperator)
                OperFound = InStr(1, LookItems(i), ItemOperator(j))
                If OperFound > 0 Then
                    TestIndex = j
                    OperPos = OperFound
                    Exit For
                End If
            Next j

            If TestIndex > 0 Then
                'we found an operator
                aName = Trim(Left(LookItems(i), OperPos - 1))
                NewItemName = Mid(LookItems(i), OperPos + Len(ItemOperator(TestIndex)))
                NewItemName = Trim(NewItemName)

            Else
                ' An entry with no operator is treated as "= 0" (TestIndex 7 is "=").
                aName = LookItems(i)
                NewItemName = "0"
                TestIndex = 7
            End If

            RemoveQuotes(aName)
            RemoveBraces(aName)

            ' The name is split into a list prefix and a short name, and then the short name into
            ' a base name and an extension. These outputs drive both lookups below.
            SepNameAndPrefix(aName, aPrefix, aNameShort)
            SepNameAndExt(aNameShort, aName2, NewItemExt)

            'Try to find the target item

            If Not aPrefix = "" Then
                ' Qualified search
                userChoice = ReturnListForPrefix(aPrefix)
                If userChoice > 0 Then
                    ' Look for item on the character
                    ExistsKey = ItemPositionByNameAndExt(aNameShort, userChoice, 1)

                    Dim SkillAdjustingPoints As Boolean

                    If ExistsKey = 0 Then
                        ' It isn't on the character at all.
                        ' Is it just the specialty that is missing?
                        If NewItemExt = "" Then
                            ' Only when no extension was given, any item with the same base name
                            ' on the character counts as a match.
                            ExistsKey = ItemPositionByNameOnly(aName2, userChoice, 1)
                            If ExistsKey > 0 Then
                                ' Only the "points" and "baseapppoints" modifier extensions are
                                ' passed on; any other ModifierExt is replaced by "".
                                SkillAdjustingPoints = ModifierExt = "points" OrElse ModifierExt = "baseapppoints"
                                If SkillAdjustingPoints Then
                                    SetExistingItemToValue(Me.Items(ExistsKey).CollectionKey, NewItemName, aName, TestIndex, ModifierExt)
                                Else
                                    SetExistingItemToValue(Me.Items(ExistsKey).CollectionKey, NewItemName, aName, TestIndex, "")
                                End If
                            End If
                        End If
                    ElseIf Not Me.Items.Item(ExistsKey).TagItem("locked") = "" Then
                        ' this item is a component of one of the other items, and Needs can't adjust it.
                        FoundKey = "k" & Me.Items.Item(ExistsKey).TagItem("keep")

                        aLine = "Item '" & Me.Items.Item(ExistsKey).FullName & "' is a component of item '" & Me.Items(FoundKey).FullName & "', and can't be auto-adjusted by Needs."
                        Notify(aLine, Priority.None)

                    Else
                        'exists the collection
                        'just adjust the number
                        SkillAdjustingPoints = ModifierExt = "points" OrElse ModifierExt = "baseapppoints"
                        If SkillAdjustingPoints Then
                            SetExistingItemToValue(Me.Items(ExistsKey).CollectionKey, NewItemName, aName, TestIndex, ModifierExt)
                        Else
                            SetExistingItemToValue(Me.Items(ExistsKey).CollectionKey, NewItemName, aName, TestIndex, "")
                        End If

                    End If

                    ' ExistsKey is still 0 only when nothing matched on the character even by base
                    ' name. Found or locked items skip the library search.
                    If ExistsKey = 0 Then
                        ' It isn't on the character at all.
                        ' Is it just the specialty that is missing?
                        ExistsKey = MyLibrary.ItemPositionByNameAndExt(aNameShort, userChoice, 1)
                        If ExistsKey = 0 Then
                            ' It isn't missing the specialty, it isn't there at all.
                            ' Can we show the user a list of possibilities?
                            ' First, look-up all matching items
                            ' Then, throw up the "choose" dialog options
                            If NewItemExt = "" Then
                                ' With no extension requested, every library item with that base
                                ' name in the list is offered for the user to pick.
                                LookupArray = MyLibrary.GetAllItems(aName2, userChoice)
                                If UBound(LookupArray) > 0 Then
                                    ' 1. Define the ChooseDialog
                                    myList = New Collection
                                    For j = 1 To UBound(LookupArray)
                                        Dim newChoice As New ChooseListItem
                                        newChoice.Name = MyLibrary.Items(LookupArray(j)).FullName
                                        newChoice.DisplayName = newChoice.Name
                                        newChoice.SourceObject = MyLibrary.Items(LookupArray(j))
                                        newChoice.SourceIndex = j
                                        If j = 1 Then newChoice.Selected = True
                                        myList.Add(newChoice)
                                    Next j
                                    myDialog = New DialogOptions_Choose
                                    myDialog.FormTitle = "Choose Item: " & aNameShort
                                    myDialog.FormExplainer = Requestor & " needs " & aNameShort & ". Please select the specific one that you wish."
                                    myDialog.ListItems = myList
                                    myDialog.SelectByNumberOrByCost = 1
                                    myDialog.MinNumber = 1
                                    myDialog.MaxNumber = 1

                                    ' 2. Raise the interaction event
                                    RaiseEvent ItemChoiceNeeded(Me, myDialog)
                                    ' This is the point that the interaction with the user happens, when the preceeding
                                    ' dialog is shown to the user.

                                    ' 3. Handle whatever came back in myDialog: 
                                    ' i.e. for the item that was selected as a source item, create a new item from it and add it to the
                                    ' user's character with value = NewItemName.
                                    If Not myDialog.WasCanceled Then
                                        ' The selected entry's SourceIndex selects which
                                        ' LookupArray key is added.
                                        For Each anItem As ChooseListItem In myList
                                            If anItem.Selected Then
                                                j = anItem.SourceIndex
                                                Exit For
                                            End If
                                        Next anItem

                                        aLine = LookupArray(j)

                                        SkillAdjustingPoints = ModifierExt = "points" OrElse ModifierExt = "baseapppoints"
                                        ' This branch passes True as the no-build argument
                                        ' whatever NoBuild was, while the other library branches
                                        ' pass NoBuild through. A positive return is the new
                                        ' item's number, and "k" & NewKey is its collection key.
                                        NewKey = AddItemFromSystem(aLine, "", True, False, False)

                                        If NewKey > 0 Then
                                            Notify("Auto-added to character: " & Items("k" & NewKey).FullName, Priority.None)
                                            If SkillAdjustingPoints Then
                                                SetExistingItemToValue("k" & NewKey, NewItemName, aName, TestIndex, ModifierExt)
                                            Else
                                                SetExistingItemToValue("k" & NewKey, NewItemName, aName, TestIndex, "")
                                            End If
                                        End If
                                    End If

                                Else
                                    Notify(Requestor & ": I couldn't find: " & aName & ". You'll have to add it manually.", Priority.None)
                                End If
                            End If

                        Else
                            ' KeyFound was for the missing specialty.
                            ' Just pass the Selected Item, and the specialty will be automagically appended
                            ' through the subtleties of the AddItem routine.
                            aLine = MyLibrary.Items(ExistsKey).ItemType & MyLibrary.Items(ExistsKey).FullName

                            ' Here the library item's type and full name are concatenated to name
                            ' the item, unlike the unqualified branch, which passes the collection
                            ' key.
                            SkillAdjustingPoints = ModifierExt = "points" OrElse ModifierExt = "baseapppoints"

                            NewKey = AddItemFromSystem(aLine, "", NoBuild, False, False)
                            If NewKey > 0 Then
                                Notify("Auto-added to character: " & Items("k" & NewKey).FullName, Priority.None)
                                If SkillAdjustingPoints Then
                                    SetExistingItemToValue("k" & NewKey, NewItemName, aName, TestIndex, ModifierExt)
                                Else
                                    SetExistingItemToValue("k" & NewKey, NewItemName, aName, TestIndex, "")
                                End If
                            End If

                        End If
                    End If
                End If

            Else
                ' Unqualified search
                ' This is not going to be found in the trait collection

                userChoice = 1
                ' Without a prefix the character is searched in list 1, then in list 10, and only
                ' after that is the library's list 10 searched.
                ExistsKey = ItemPositionByNameAndExt(aNameShort, userChoice, 1)


                Dim SkillAdjustingPoints As Boolean

                If ExistsKey = 0 Then
                    ' It isn't on the character at all.
                    userChoice = 10
                    ExistsKey = ItemPositionByNameAndExt(aNameShort, userChoice, 1)
                    If ExistsKey = 0 Then
                        ExistsKey = MyLibrary.ItemPositionByNameAndExt(aNameShort, userChoice, 1)
                        If ExistsKey = 0 Then
                            ' It isn't missing the specialty, it isn't there at all.
                            ' Can we show the user a list of possibilities?
                            Notify(Requestor & ": I couldn't find: " & aName & ". You'll have to add it manually.", Priority.None)
                        Else
                            ' KeyFound was for the missing specialty.
                            ' Just pass the Selected Item, and the specialty will be automagically appended
                            ' through the subtleties of the AddItem routine.
                            aLine = MyLibrary.Items(ExistsKey).CollectionKey
                            SkillAdjustingPoints = ModifierExt = "points" OrElse ModifierExt = "baseapppoints"

                            ' NoBuild is passed through here, so the caller decides whether adding
                            ' the item triggers a rebuild.
                            NewKey = AddItemFromSystem(aLine, "", NoBuild, False, False)

                            If NewKey > 0 Then
                                Notify("Auto-added to character: " & Items("k" & NewKey).FullName, Priority.None)
                                If SkillAdjustingPoints Then
                                    SetExistingItemToValue("k" & NewKey, NewItemName, aName, TestIndex, ModifierExt)
                                Else
                                    SetExistingItemToValue("k" & NewKey, NewItemName, aName, TestIndex, "")
                                End If
                            End If

                        End If
                    ElseIf Not Me.Items.Item(ExistsKey).TagItem("locked") = "" Then
                        ' this item is a component of one of the other items, and Needs can't adjust it.
                        FoundKey = "k" & Me.Items.Item(ExistsKey).TagItem("keep")
                        aLine = "Item '" & Me.Items.Item(ExistsKey).FullName & "' is a component of item '" & Me.Items(FoundKey).FullName & "', and can't be auto-adjusted by Needs."
                        Notify(aLine, Priority.None)
                    Else
                        ' item is already on the character
                        SkillAdjustingPoints = ModifierExt = "points" OrElse ModifierExt = "baseapppoints"

                        If SkillAdjustingPoints Then
                            SetExistingItemToValue(Me.Items(ExistsKey).CollectionKey, NewItemName, aName, TestIndex, ModifierExt)
                        Else
                            SetExistingItemToValue(Me.Items(ExistsKey).CollectionKey, NewItemName, aName, TestIndex, "")
                        End If

                    End If


                ElseIf Not Me.Items.Item(ExistsKey).TagItem("locked") = "" Then
                    ' this item is a component of one of the other items, and Needs can't adjust it.
                    FoundKey = "k" & Me.Items.Item(ExistsKey).TagItem("keep")
                    aLine = "Item '" & Me.Items.Item(ExistsKey).FullName & "' is a component of item '" & Me.Items(FoundKey).FullName & "', and can't be auto-adjusted by Needs."
                    Notify(aLine, Priority.None)
                Else
                    ' An item found in list 1 is set directly, and ModifierExt is never passed
                    ' here, unlike the other branches.
                    SetExistingItemToValue(Me.Items(ExistsKey).CollectionKey, NewItemName, aName, TestIndex, "")
                End If

            End If

        Next i

    End Sub

    ''' <summary>
    ''' Returns a dice string such as "1d-2", "2d" or "3d+1" for a strength score. It uses the first
    ''' BasicDamageList row whose ST is at least the score, or extrapolates from the last row.
    ''' </summary>
    Public Function ReturnThrFromScore(ByVal STScore As Double) As String
        Dim index As Integer
        Dim StringSolver As New Parser
        Dim idx As Integer
        Dim ThrString(0) As String
        Dim operString(0) As String
        Dim idxDetail As Integer
        Dim hostString As String
        Dim newString As String
        Dim addVal As Integer
        Dim thrVal As Integer
        Dim prTHBase As String
        Dim prTHAdd As String

        ' Caps the score at 2e9, just under the 32-bit Integer maximum.
        If STScore > 2.0E+09 Then STScore = 2.0E+09

        index = -1 ' index is the assumed value accessed outside the collection
        ' The search stops before the last row, so that row is used only by the extrapolation
        ' branch. A score equal to a row's ST matches that row because the test is <=.
        For idx = 0 To BasicDamageList.Count - 2
            If STScore <= BasicDamageList.Item(idx).ST Then
                index = idx
                Exit For
            End If
        Next idx

        'If we didn't find a breakpoint in the BasicDamageList
        If index = -1 Then
            ' Take the numbers from the last element of the list, but solve the
            ' expressions like "sm+st/10" with index = the ST score of the character

            index = BasicDamageList.Count - 1
            prTHBase = BasicDamageList.Item(index).THBase
            prTHAdd = BasicDamageList.Item(index).THAdd


            ' The expression is split at operators and brackets, keeping braces and quotes intact.
            ' Each field is copied back with its separator, so the rebuilt string differs from the
            ' original only where an "st:" field was substituted.
            StringSolver.ParseWithMatching(prTHBase, "()+-/*=><&|^\", ParserMatch.QuotesBraces)
            hostString = ""
            ReDim ThrString(StringSolver.NumFields)
            ReDim operString(StringSolver.NumFields)
            For idxDetail = 1 To StringSolver.NumFields
                ThrString(idxDetail) = StringSolver.Field(idxDetail)
                operString(idxDetail) = StringSolver.Sep(idxDetail)
                ' With Option Strict Off, the Double score converts to text on assignment.
                ' Example: a field "st:x" with score 25 becomes "25".
                If LCase(Left(ThrString(idxDetail), 3)) = "st:" Then ThrString(idxDetail) = STScore
                hostString = hostString & ThrString(idxDetail) & operString(idxDetail)
            Next idxDetail
            prTHBase = hostString

            StringSolver.ParseWithMatching(prTHAdd, "()+-/*=><&|^\", ParserMatch.QuotesBraces)
            hostString = ""
            ReDim ThrString(StringSolver.NumFields)
            ReDim operString(StringSolver.NumFields)
            For idxDetail = 1 To StringSolver.NumFields
                ThrString(idxDetail) = StringSolver.Field(idxDetail)
                operString(idxDetail) = StringSolver.Sep(idxDetail)
                If LCase(Left(ThrString(idxDetail), 3)) = "st:" Then ThrString(idxDetail) = STScore
                hostString = hostString & ThrString(idxDetail) & operString(idxDetail)
            Next idxDetail
            prTHAdd = hostString

        Else
            prTHBase = BasicDamageList.Item(index).THBase
            prTHAdd = BasicDamageList.Item(index).THAdd

        End If


        ' Solver evaluates each expression for this character, and the results are stored as
        ' Integers.
        thrVal = Solver(prTHBase, Me)
        addVal = Solver(prTHAdd, Me)

        ' Str$ puts a leading space before non-negative numbers, hence the Trim. A negative add
        ' keeps its own minus sign and a zero add is omitted. Example: thrVal 1 and addVal -2 give
        ' "1d-2".
        newString = Trim(Str$(thrVal))
        newString = newString & "d"
        If addVal > 0 Then
            newString = newString & "+" & Trim(Str$(addVal))
        ElseIf addVal < 0 Then
            newString = newString & Trim(Str$(addVal))
        End If

        ReturnThrFromScore = newString

    End Function

End Class
