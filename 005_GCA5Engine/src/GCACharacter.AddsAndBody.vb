' Applies the special tags a trait carries once it is on the character, each tag changing the
' character beyond the trait itself. Every one-argument handler reads its tag, deletes it from the
' trait and hands the text to the two-argument overload, so a trait's tag is processed only once.
' HandleAdds parses a comma list of items with optional answers, modifiers, flags and loadout
' directives. It adds each item from the library, ties it to the source trait through owns, locks,
' hides and links tags, and appends what it added to the source's needs tag. The remaining
' handlers replace character-level settings and record the old and new values in ChangeLog.
Option Explicit On
Option Strict On

Imports GCA5Engine.modErrorHandler
Imports GCA5Engine.modTools
Imports GCA5Engine.modHelperFunctions
Imports GCA5Engine.modOTFFunctions
Imports GCA5Engine.modSolver
Imports GCA5Engine.modConstants
Imports GCA5Engine.modExceptionClasses
Imports GCA5Engine.Icons
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Xml.Serialization
Imports System.Collections.ObjectModel
Imports System
Imports System.Collections.Specialized
Imports System.Collections.Generic
Imports System.Linq
Partial Public Class GCACharacter
    Implements ITaggedObject

    ''' <summary>
    ''' Processes an adds text for newItem. Each comma-separated entry may carry, stripped in this
    ''' order, a ' respond ' or ' input ' tail of answers, a ' with ' tail of modifiers, the flags
    ''' #donotown, #noneeds and #aschild, a #loadout(...) list, and finally a comparison such as
    ''' '=2' or '=10 pts'.
    ''' </summary>
    Public Sub HandleAdds(ByVal newItem As GCATrait, ByVal TagText As String)
        Dim compareOp As Integer
        Dim AddedTrait As GCATrait
        Dim addList() As String
        Dim compareValue As String
        Dim itemKey As String
        Dim prevLastKey As Long
        Dim doNotOwn As Boolean
        Dim allowDup As Boolean
        Dim usedUnassigned As Boolean
        Dim i As Integer
        Dim newKey As Long
        Dim listType As Integer
        Dim j As Integer
        Dim nameExt As String
        Dim baseName As String
        Dim leftside As String
        Dim needsList() As String
        Dim fullNameWithPrefix As String
        Dim needsText As String
        Dim fromTemplate As Boolean
        Dim hasMods As Boolean
        Dim noNeeds As Boolean
        ' prefix holds the list prefix split from the current entry; it is reused later when that
        ' entry's needs text is built.
        Dim prefix As String = ""

        baseName = ""
        nameExt = ""

        If TagText = "" Then
            Exit Sub
        End If

        Dim pos As Integer
        Dim responseText As String
        Dim rightside As String
        Dim libKey As String
        Dim tmp As String
        Dim unassignedLoadout As LoadOut = Nothing

        ' Fetched once before the loop so every entry aimed at the unassigned items shares one
        ' loadout object, which is saved back once after the loop if any entry used it.
        unassignedLoadout = LoadOuts.UnassignedItemsAsLoadoutWithProtection(Me)
        usedUnassigned = False

        hasMods = False
        ' fromTemplate stays True for every item added by this method.
        fromTemplate = True

        ReDim addList(0)
        ' ParseArray results are read from index 1 on; needsList is sized to match so needsList(i)
        ' pairs with addList(i).
        addList = ParseArray(TagText, ",", ParserMatch.BracesParensQuotes)
        ReDim needsList(UBound(addList))

        Dim modsText As String
        Dim loadoutNames As Collection
        Dim asChild As Boolean
        Dim noArmorLoadouts As Collection
        Dim shieldArcs As Collection
        Dim tmpArc As String
        Dim parts() As String
        Dim responses() As String
        Dim closePos As Integer
        Dim tmpLoad As String
        Dim tmpLoads As String
        Dim loads() As String
        Dim k As Integer
        Dim matchKeys() As String
        Dim listItem As ChooseListItem
        Dim choices As Collection
        Dim chooseOptions As DialogOptions_Choose
        Dim randomPick As Integer
        Dim tmpTrait As GCATrait
        Dim curLoadOut As LoadOut
        Dim s As String

        For i = 1 To UBound(addList)
            hasMods = False

            tmp = addList(i)
            If tmp = "" Then
                Continue For
            End If

            ReDim parts(0)
            ' When ' respond ' is absent the parse yields a single part (UBound 1), so ' input '
            ' is tried as the alternative keyword; with either, parts(1) is the item text and
            ' parts(2) the answers.
            parts = ParseArrayLong(tmp, " respond ", ParserMatch.BracesParensQuotes)
            If UBound(parts) = 1 Then
                tmp = addList(i)
                ReDim parts(0)
                parts = ParseArrayLong(tmp, " input ", ParserMatch.BracesParensQuotes)
            End If
            responseText = ""
            If UBound(parts) > 1 Then
                addList(i) = parts(1)
                responseText = parts(2)
            End If

            If responseText <> "" Then
                ' The answers are solved as text functions against newItem, '$/' is turned back
                ' into '$', and each answer in the comma list is unwrapped from braces or quotes
                ' (doubled quotes collapsed) before it is pushed; pushed answers stay queued until
                ' ClearResponses at the end of this call.
                responseText = TextFunctionSolver(responseText, newItem)
                ReplaceAll(responseText, "$/", "$")
                RemoveQuotes(responseText)
                RemoveBraces(responseText)

                ReDim responses(0)
                responses = ParseArray(responseText, ",", ParserMatch.BracesParensQuotes)
                For j = 1 To UBound(responses)
                    tmp = responses(j)
                    If InBraces(tmp) Then
                        RemoveBraces(tmp)
                    ElseIf InQuotes(tmp) Then
                        RemoveQuotes(tmp)
                        RemoveDoubledQuotes(tmp)
                    End If
                    PushResponse(tmp)
                Next
            End If

            tmp = addList(i)
            ReDim parts(0)
            ' Everything after ' with ' is modifier text later applied by AddModsFromAndList;
            ' hasMods is passed to the add calls and is reset at the top of each entry.
            parts = ParseArrayLong(tmp, " with ", ParserMatch.BracesParensQuotes)
            modsText = ""
            If UBound(parts) > 1 Then
                addList(i) = parts(1)
                modsText = parts(2)
                hasMods = True
            End If

            doNotOwn = False
            ' Each flag is found case-insensitively and cut out of the entry; the Mid offsets skip
            ' the flag's length, 9 for #donotown and 8 for #noneeds and #aschild.
            pos = InStr(1, LCase(addList(i)), "#donotown")
            If pos > 0 Then
                doNotOwn = True
                leftside = Left(addList(i), pos - 1)
                rightside = Mid(addList(i), pos + 9)
                addList(i) = leftside & rightside
            End If

            noNeeds = False
            pos = InStr(1, LCase(addList(i)), "#noneeds")
            If pos > 0 Then
                noNeeds = True
                leftside = Left(addList(i), pos - 1)
                rightside = Mid(addList(i), pos + 8)
                addList(i) = leftside & rightside
            End If

            asChild = False
            asChild = False
            ' An item added as a child is never owned, so #aschild also sets doNotOwn, which keeps
            ' it out of the needs list; loadout placement is skipped for children separately.
            pos = InStr(1, LCase(addList(i)), "#aschild")
            If pos > 0 Then
                asChild = True
                doNotOwn = True
                leftside = Left(addList(i), pos - 1)
                rightside = Mid(addList(i), pos + 8)
                addList(i) = leftside & rightside
            End If

            ' The three collections are rebuilt for each entry and keyed by loadout name:
            ' loadoutNames lists target loadouts, noArmorLoadouts those where the item gives no
            ' protection, shieldArcs the arc for each loadout.
            loadoutNames = New Collection
            noArmorLoadouts = New Collection
            shieldArcs = New Collection
            tmpArc = ""
            pos = InStr(1, LCase(addList(i)), "#loadout(")
            If pos > 0 Then
                closePos = 0
                tmpLoads = ""
                tmpLoad = ""
                leftside = Left(addList(i), pos - 1)
                rightside = Mid(addList(i), pos + 9)
                ' PMatch2 gives the position of the parenthesis closing '#loadout(' within
                ' rightside; when none is found the directive stays in the entry text and no
                ' loadouts are recorded.
                closePos = PMatch2(rightside)
                If closePos > 0 Then
                    tmpLoads = Left(rightside, closePos - 1)
                    rightside = Mid(rightside, closePos + 1)
                    Echo("AddItems(" & i & ") begin = " & addList(i), Priority.None)
                    Echo(" tmpLoads = " & tmpLoads, Priority.None)
                    Echo(" leftside = " & leftside, Priority.None)
                    Echo("rightside = " & rightside, Priority.None)
                    addList(i) = leftside & rightside
                    Echo("AddItems(" & i & ") end = " & addList(i), Priority.None)

                    ReDim loads(0)
                    loads = ParseArray(tmpLoads, ",", ParserMatch.BracesParensQuotes)
                    ' Example: '#loadout(Combat #noarmor, #arc(front))' yields loadout 'Combat'
                    ' marked no-armor, plus the unassigned-items loadout with arc 'front', because
                    ' a name left blank after stripping becomes AllUnassignedItemsText.
                    For k = 1 To UBound(loads)
                        tmpArc = ""
                        tmpLoad = loads(k).Trim()
                        RemoveBraces(tmpLoad)
                        RemoveQuotes(tmpLoad)
                        tmpLoad = tmpLoad.Trim()
                        If tmpLoad = "" Then
                            tmpLoad = AllUnassignedItemsText
                        End If
                        Echo("tmpLoad = '" & tmpLoad & "'", Priority.None)

                        ' 5 is the length of "#arc(". tmpArc is cleared for each loadout, so an
                        ' arc found here applies only to this loadout.
                        pos = InStr(1, LCase(tmpLoad), "#arc(")
                        If pos > 0 Then
                            Echo("found #arc()", Priority.None)
                            leftside = Left(tmpLoad, pos - 1)
                            rightside = Mid(tmpLoad, pos + 5)
                            closePos = PMatch2(rightside)
                            If closePos > 0 Then
                                tmpArc = Left(rightside, closePos - 1).Trim()
                                rightside = Mid(rightside, closePos + 1)
                                Echo("tmpArc = " & tmpArc, Priority.None)
                                tmpLoad = leftside & rightside
                                tmpLoad = tmpLoad.Trim()
                                RemoveBraces(tmpLoad)
                                RemoveQuotes(tmpLoad)
                                tmpLoad = tmpLoad.Trim()
                                If tmpLoad = "" Then
                                    tmpLoad = AllUnassignedItemsText
                                End If
                                Echo("tmpLoad = '" & tmpLoad & "'", Priority.None)
                            End If
                        End If

                        pos = InStr(1, LCase(tmpLoad), "#noarmor")
                        If pos > 0 Then
                            Echo("found #noarmor", Priority.None)
                            ReplaceAll(tmpLoad, "#noarmor", "")
                            tmpLoad = tmpLoad.Trim()
                            RemoveBraces(tmpLoad)
                            RemoveQuotes(tmpLoad)
                            tmpLoad = tmpLoad.Trim()
                            If tmpLoad = "" Then
                                tmpLoad = AllUnassignedItemsText
                            End If
                            Echo("tmpLoad = '" & tmpLoad & "'", Priority.None)
                            ' Collection.Contains tests keys, so a loadout named twice is recorded
                            ' once, and for shieldArcs the first arc given for a loadout is the
                            ' one kept.
                            If Not noArmorLoadouts.Contains(tmpLoad) Then
                                noArmorLoadouts.Add(tmpLoad, tmpLoad)
                            End If
                        End If

                        If tmpArc <> "" Then
                            Echo("adding tmpArc '" & tmpArc & "' for tmpLoad '" & tmpLoad & "'", Priority.None)
                            If Not shieldArcs.Contains(tmpLoad) Then
                                shieldArcs.Add(tmpArc, tmpLoad)
                            End If
                        End If

                        If Not loadoutNames.Contains(tmpLoad) Then
                            loadoutNames.Add(tmpLoad, tmpLoad)
                        End If
                    Next
                End If
            End If

            compareValue = ""
            tmp = ""
            ' GetCompareParts moves any trailing comparison into compareValue and compareOp,
            ' leaving just the name; the prefix split off next selects which trait list is
            ' searched.
            GetCompareParts(addList(i), addList(i), compareValue, compareOp)
            RemoveQuotes(addList(i))
            RemoveBraces(addList(i))

            SepNameAndPrefix(addList(i), prefix, addList(i))
            listType = ReturnListForPrefix(prefix)

            ' First try an exact library match on name plus extension; a position of 0 means no
            ' match.
            pos = MyLibrary.ItemPositionByNameAndExt(addList(i), listType, 0)
            If pos > 0 Then
                libKey = MyLibrary.Items(pos).CollectionKey

                ' allowDup rules: a child may always duplicate; an owning source may duplicate
                ' unless the entry is #donotown; a non-owning source may not. The empty ElseIf
                ' makes an owning source with #donotown fall through with allowDup False.
                allowDup = False
                If asChild Then
                    allowDup = True
                ElseIf newItem.TagItem("owns") <> "" AndAlso doNotOwn Then
                ElseIf newItem.TagItem("owns") <> "" Then
                    allowDup = True
                End If

                If Not allowDup Then
                    ' A returned key no higher than LastKey before the call was not newly issued,
                    ' so the add is treated as having hit an existing item: DuplicateItemAdded is
                    ' raised and the add is repeated with the duplicate flag set.
                    prevLastKey = LastKey
                    newKey = AddItemFromSystem(libKey, "", hasMods, fromTemplate, False)
                    If newKey <= prevLastKey AndAlso newKey > 0 Then
                        RaiseEvent DuplicateItemAdded(Me, newKey)
                        newKey = AddItemFromSystem(libKey, "", hasMods, fromTemplate, True)
                    End If
                Else
                    newKey = AddItemFromSystem(libKey, "", hasMods, fromTemplate, True)
                End If
            Else
                newKey = 0
                ' With no exact match, the entry is split into base name and extension. Without an
                ' extension every library item of that base name becomes a choice; with one, the
                ' base item is cloned under the new extension.
                SepNameAndExt(addList(i), baseName, nameExt)
                If nameExt = "" Then
                    ReDim matchKeys(0)
                    matchKeys = MyLibrary.GetAllItems(baseName, listType)
                    ' UBound above 0 means at least one candidate; with none, newKey stays 0 and
                    ' the entry reaches the needs list only as the text typed.
                    If UBound(matchKeys) > 0 Then
                        choices = New Collection
                        For j = 1 To UBound(matchKeys)
                            listItem = New ChooseListItem
                            listItem.Name = MyLibrary.Items(matchKeys(j)).FullNameTL
                            listItem.DisplayName = listItem.Name
                            ' SourceIndex maps a choice back to its slot in matchKeys; the first
                            ' candidate starts selected, so a choice left untouched adds that one.
                            listItem.SourceIndex = j
                            listItem.SourceObject = MyLibrary.Items(matchKeys(j))
                            If j = 1 Then
                                listItem.Selected = True
                            End If
                            choices.Add(listItem)
                        Next

                        chooseOptions = New DialogOptions_Choose
                        ' When bit 65536 of Flags is set no event is raised and one choice is
                        ' picked at random: with 3 choices and Rnd giving 0.7, randomPick is 1 +
                        ' Int(2.1) = 3.
                        If (Flags And 65536) <> 0 Then
                            randomPick = 1 + CInt(Int(choices.Count * Rnd()))
                            For j = 1 To choices.Count
                                listItem = CType(choices(j), ChooseListItem)
                                listItem.Selected = False
                                If j = randomPick Then
                                    listItem.Selected = True
                                End If
                            Next
                        Else
                            chooseOptions.FormTitle = "Choose Item: " & addList(i)
                            chooseOptions.FormExplainer = newItem.FullName & " requested the adding of " & addList(i) & ". Please select the specific one that you wish."
                            chooseOptions.ListItems = choices
                            ' The handler receives chooseOptions holding the same ChooseListItem
                            ' objects, so whatever it marks Selected is read back from choices
                            ' below.
                            RaiseEvent ItemChoiceNeeded(Me, chooseOptions)
                        End If

                        If chooseOptions.WasCanceled Then
                        Else
                            ' Only the first selected item is added; a cancel adds nothing and
                            ' leaves newKey at 0.
                            For Each listItem In choices
                                If listItem.Selected Then
                                    libKey = matchKeys(listItem.SourceIndex)

                                    allowDup = False
                                    If asChild Then
                                        allowDup = True
                                    ElseIf newItem.TagItem("owns") <> "" AndAlso doNotOwn Then
                                    ElseIf newItem.TagItem("owns") <> "" Then
                                        allowDup = True
                                    End If

                                    If Not allowDup Then
                                        prevLastKey = LastKey
                                        newKey = AddItemFromSystem(libKey, "", hasMods, fromTemplate, False)
                                        If newKey <= prevLastKey And newKey > 0 Then
                                            RaiseEvent DuplicateItemAdded(Me, newKey)
                                            newKey = AddItemFromSystem(libKey, "", hasMods, fromTemplate, True)
                                        End If
                                    Else
                                        newKey = AddItemFromSystem(libKey, "", hasMods, fromTemplate, True)
                                    End If
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                Else
                    pos = MyLibrary.ItemPositionByNameAndExt(baseName, listType, 0)
                    If pos > 0 Then
                        ' A scratch trait copies the library item's tags and takes the requested
                        ' extension; its rebuilt tag list is the definition CreateNewItem builds
                        ' the item from, in place of a library key.
                        tmpTrait = New GCATrait
                        tmpTrait.NewTagList(MyLibrary.Items(pos).TagList)
                        tmpTrait.NameExt = nameExt
                        tmp = tmpTrait.TagList
                        tmpTrait = Nothing

                        allowDup = False
                        If asChild Then
                            allowDup = True
                        ElseIf newItem.TagItem("owns") <> "" AndAlso doNotOwn Then
                        ElseIf newItem.TagItem("owns") <> "" Then
                            allowDup = True
                        End If

                        If Not allowDup Then
                            prevLastKey = LastKey
                            newKey = CreateNewItem(listType, tmp, "", "", hasMods, fromTemplate, False)
                            If newKey <= prevLastKey And newKey > 0 Then
                                RaiseEvent DuplicateItemAdded(Me, newKey)
                                newKey = CreateNewItem(listType, tmp, "", "", hasMods, fromTemplate, True)
                            End If
                        Else
                            newKey = CreateNewItem(listType, tmp, "", "", hasMods, fromTemplate, True)
                        End If
                    End If
                End If
            End If

            If newKey > 0 Then
                ' Items are keyed by 'k' followed by the numeric key.
                itemKey = "k" & newKey
                AddedTrait = Items(itemKey)

                If compareValue <> "" Then
                    fullNameWithPrefix = ReturnListPrefix(AddedTrait.ItemType)
                    fullNameWithPrefix = fullNameWithPrefix & ":" & AddedTrait.FullName
                    ' A comparison ending in 'pts' sets points, e.g. '10 pts' passes '10'; for
                    ' equipment a bare value sets the count; other item types are passed a blank
                    ' mode.
                    If Right(compareValue, 3) = "pts" Then
                        tmp = Trim(Left(compareValue, Len(compareValue) - 3))
                        SetExistingItemToValue(itemKey, tmp, fullNameWithPrefix, compareOp, "points")
                    ElseIf ReturnListPrefix(AddedTrait.ItemType) = "EQ" Then
                        SetExistingItemToValue(itemKey, compareValue, fullNameWithPrefix, compareOp, "count")
                    Else
                        SetExistingItemToValue(itemKey, compareValue, fullNameWithPrefix, compareOp, "")
                    End If
                End If

                ' Called for every added item, including when modsText is empty.
                AddModsFromAndList(modsText, AddedTrait)

                If asChild Then
                    ' The child link is set on both sides: the source holds the item, and the item
                    ' records the source's CollectionKey.
                    newItem.AddChild(AddedTrait)
                    AddedTrait.ParentKey = newItem.CollectionKey
                End If

                Echo("DoNotProtect", Priority.None)
                For Each noArmorName As String In noArmorLoadouts
                    Echo("  '" & noArmorName & "'", Priority.None)
                Next
                Echo("ShieldArcs", Priority.None)
                For Each arcLoad As String In shieldArcs
                    Echo("  '" & arcLoad & "'", Priority.None)
                Next

                If Not asChild Then
                    ' Only equipment from a non-owning source, or from an owning one whose entry
                    ' is #donotown, is placed into loadouts.
                    If (newItem.TagItem("owns") <> "" AndAlso doNotOwn) OrElse newItem.TagItem("owns") = "" Then
                        Echo("AddedTrait = " & AddedTrait.FullName, Priority.None)
                        If AddedTrait.ItemType = TraitTypes.Equipment Then
                            Echo("Is Equipment", Priority.None)
                            If loadoutNames.Count > 0 Then
                                For Each s In loadoutNames
                                    ' The unassigned name maps to the loadout fetched before the
                                    ' loop and marks it for saving; any other name goes through
                                    ' CreateLoadout, and a Nothing result skips that name.
                                    If s = AllUnassignedItemsText Then
                                        curLoadOut = unassignedLoadout
                                        usedUnassigned = True
                                    Else
                                        curLoadOut = LoadOuts.CreateLoadout(s)
                                    End If

                                    If curLoadOut IsNot Nothing Then
                                        Echo("s = '" & s & "'", Priority.None)
                                        Echo("curLoadOut = '" & curLoadOut.Name & "'", Priority.None)
                                        Echo("  AddedTrait '" & AddedTrait.FullName & "' should get added to this loadout.", Priority.None)
                                        curLoadOut.AddItem(AddedTrait)

                                        If Not noArmorLoadouts.Contains(s) Then
                                            ' The item adds protection to a loadout only when it
                                            ' has a chardr or chardb tag and that loadout was not
                                            ' marked #noarmor.
                                            If AddedTrait.TagItem("chardr") <> "" OrElse AddedTrait.TagItem("chardb") <> "" Then
                                                Echo("  AddedTrait '" & AddedTrait.FullName & "' should add protection to this loadout.", Priority.None)
                                                curLoadOut.ArmorItemsAdd(AddedTrait)
                                            End If
                                        End If

                                        If shieldArcs.Contains(s) Then
                                            Echo("  AddedTrait '" & AddedTrait.FullName & "' should have shield arc '" & CStr(shieldArcs(s)) & "'.", Priority.None)
                                            curLoadOut.ChangeShieldArc(AddedTrait, CStr(shieldArcs(s)))
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    End If
                End If

                ' Ownership: the item stores the owner's IDKey in keep and is marked owned, while
                ' the owner's pkids list gains the item's numeric key.
                If newItem.TagItem("owns") <> "" AndAlso Not doNotOwn Then
                    AddedTrait.TagItem("keep") = newItem.IDKey.ToString()
                    tmp = newItem.TagItem("pkids")
                    InsertItemIntoList("" & newKey, tmp)
                    newItem.TagItem("pkids") = tmp
                    AddedTrait.TagItem("owned") = "yes"
                End If

                ' locks and hides pass to the item whenever the source has them and the entry is
                ' not #donotown or #aschild, whether or not the source owns.
                If newItem.TagItem("locks") <> "" AndAlso Not doNotOwn Then
                    AddedTrait.TagItem("locked") = "yes"
                End If

                If newItem.TagItem("hides") <> "" AndAlso Not doNotOwn Then
                    AddedTrait.TagItem("hide") = newItem.TagItem("hides")
                End If

                ' Linking applies only when the source does not own: the item points back through
                ' linked, and the source's linkedfrom list gains the item's IDKey.
                If newItem.TagItem("links") <> "" AndAlso newItem.TagItem("owns") = "" Then
                    AddedTrait.TagItem("linked") = newItem.IDKey.ToString()
                    tmp = newItem.TagItem("linkedfrom")
                    InsertItemIntoList(AddedTrait.IDKey.ToString(), tmp)
                    newItem.TagItem("linkedfrom") = tmp
                End If
            End If

            ' Entries not marked #donotown, #aschild or #noneeds become needs of the source:
            ' '{prefix:Full Name}' when an item was added, or 'prefix:entry' as typed when none
            ' was, followed by '=value' when a comparison was given.
            If Not doNotOwn Then
                If Not noNeeds Then
                    If newKey > 0 Then
                        itemKey = "k" & newKey
                        AddedTrait = Items(itemKey)
                        needsList(i) = "{" & prefix & ":" & AddedTrait.FullName & "}"
                    Else
                        needsList(i) = prefix & ":" & addList(i)
                    End If
                    If compareValue <> "" Then
                        needsList(i) = needsList(i) & "=" & compareValue
                    End If
                End If
            End If
        Next

        ' The shared unassigned loadout is written back once, after every entry has been placed.
        If usedUnassigned Then
            SaveThisLoadoutAsAllUnassignedItems(unassignedLoadout)
        End If

        needsText = ""
        For i = 1 To UBound(needsList)
            If needsList(i) <> "" Then
                needsText = needsText & ", " & needsList(i)
            End If
        Next
        ' Needs are appended as ', item' pieces; an existing needs value containing '|' is first
        ' wrapped in parentheses, e.g. 'A|B' becomes '(A|B), {EQ:Rope}', and the leading comma
        ' left when needs was empty is trimmed.
        If needsText <> "" Then
            tmp = newItem.TagItem("needs")
            If InStr(1, tmp, "|") > 0 Then
                tmp = "(" & tmp & ")" & needsText
            Else
                tmp &= needsText
            End If
            If Left(tmp, 1) = "," Then
                tmp = Trim(Mid(tmp, 2))
            End If
            newItem.TagItem("needs") = tmp
        End If

        ' Answers pushed by any entry are cleared only here, after the last entry; the early exit
        ' for empty text pushes none.
        ClearResponses()
    End Sub

    ''' <summary>
    ''' The adds tag is deleted before processing, so handling the same trait again does not add its
    ''' items a second time.
    ''' </summary>
    Public Sub HandleAdds(ByVal newItem As GCATrait)
        Dim tagText As String = newItem.TagItem("adds")
        If tagText = "" Then
            Exit Sub
        End If
        newItem.DeleteTag("adds")
        HandleAdds(newItem, tagText)
    End Sub

    ''' <summary>
    ''' Each entry of the features tag becomes a creates entry for a feature trait, with the
    ''' source's name given through cat().
    ''' </summary>
    Public Sub HandleFeatures(ByVal newItem As GCATrait)
        Dim tmp As String = newItem.TagItem("features")
        If tmp = "" Then
            Exit Sub
        End If
        newItem.DeleteTag("features")

        Dim features(0) As String
        features = ParseArray(tmp, ",", ParserMatch.BracesParensQuotes)

        ' For Each visits every slot, including index 0, which the numbered loops elsewhere skip;
        ' the empty check passes over blank slots.
        For Each feature As String In features
            If feature <> "" Then
                RemoveQuotes(feature, MatchContainers.BracesParensQuotes)
                RemoveBraces(feature, MatchContainers.BracesParensQuotes)

                ' Commas in the source's name become underscores so the name stays a single
                ' argument inside cat(): 'Sword, Long' with feature 'Sharp' gives
                ' '{FE:Sharp,0,cat(Sword_ Long)}'.
                tmp = newItem.FullName
                If InStr(tmp, ",") > 0 Then
                    ReplaceAll(tmp, ",", "_")
                End If
                feature = "{FE:" & feature & ",0,cat(" & tmp & ")}"
                HandleCreates(newItem, feature)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Looks the table up by its lower-cased name. An unknown name leaves the hit table as it is,
    ''' notifies only under verbose template processing, and logs no change.
    ''' </summary>
    Public Sub HandleHitTable(ByVal newItem As GCATrait, ByVal TagText As String)
        If TagText = "" Then
            Exit Sub
        End If

        Dim newTable As HitLocationTable
        Dim change As ChangeItem
        ' The old name is read before CopyTo overwrites DefaultHitTable, so the change entry holds
        ' the value from before the replacement.
        Dim oldValue As String = DefaultHitTable.Name

        newTable = Nothing
        If Library.HitTables.Contains(TagText.ToLower()) Then
            newTable = CType(Library.HitTables(TagText.ToLower()), HitLocationTable)
        ElseIf EngineConfig.VerboseTemplateProcessing Then
            Notify("Hit Location Table '" & TagText & "' was not found; not changed.", Priority.None)
        End If

        If newTable IsNot Nothing Then
            newTable.CopyTo(DefaultHitTable)

            change = New ChangeItem
            change.Op = "replace"
            change.Target = -1
            change.Source = newItem.IDKey
            change.OldValue = oldValue
            change.NewValue = TagText
            change.Tag = "hittable"
            ChangeLog.Add(change)
        End If
    End Sub

    ''' <summary>
    ''' Deletes the hittable tag before applying it, so the trait's table is applied once.
    ''' </summary>
    Public Sub HandleHitTable(ByVal newItem As GCATrait)
        Dim tagText As String = newItem.TagItem("hittable")
        If tagText = "" Then
            Exit Sub
        End If
        newItem.DeleteTag("hittable")
        HandleHitTable(newItem, tagText)
    End Sub

    ''' <summary>
    ''' Deletes the setloadout tag before applying it, so the trait's loadout is applied once.
    ''' </summary>
    Public Sub HandleSetLoadout(ByVal newItem As GCATrait)
        Dim tagText As String = newItem.TagItem("setloadout")
        If tagText = "" Then
            Exit Sub
        End If
        newItem.DeleteTag("setloadout")
        HandleSetLoadout(newItem, tagText)
    End Sub

    ''' <summary>
    ''' An unknown loadout is created first, so the name is made current in either case, with a
    ''' notice only under verbose template processing.
    ''' </summary>
    Public Sub HandleSetLoadout(ByVal newItem As GCATrait, ByVal TagText As String)
        If TagText = "" Then
            Exit Sub
        End If

        If LoadOuts.Contains(TagText) Then
        Else
            LoadOuts.CreateLoadout(TagText)
            If EngineConfig.VerboseTemplateProcessing Then
                Notify("Loadout '" & TagText & "' was not found; it has been created.", Priority.None)
            End If
        End If
        SetCurrentLoadout(TagText)
    End Sub

    ''' <summary>
    ''' Unlike the hit table, DefaultBodyType is set to the text and a change is logged even when no
    ''' matching body exists; only the copy into DefaultBody depends on the lookup.
    ''' </summary>
    Public Sub HandleBodyType(ByVal newItem As GCATrait, ByVal TagText As String)
        If TagText = "" Then
            Exit Sub
        End If

        Dim newBody As Body
        Dim change As ChangeItem
        ' The previous body type name is captured before DefaultBodyType is replaced, for the
        ' change entry.
        Dim oldValue As String = DefaultBodyType

        DefaultBodyType = TagText

        newBody = Nothing
        If Library.Bodies.Contains(TagText.ToLower()) Then
            newBody = CType(Library.Bodies(TagText.ToLower()), Body)
        ElseIf EngineConfig.VerboseTemplateProcessing Then
            Notify("Body '" & TagText & "' was not found; not changed.", Priority.None)
        End If

        If newBody IsNot Nothing Then
            newBody.CopyTo(DefaultBody)
        End If

        DefaultBodyType = TagText

        change = New ChangeItem
        change.Op = "replace"
        change.Target = -1
        change.Source = newItem.IDKey
        change.OldValue = oldValue
        change.NewValue = TagText
        change.Tag = "bodytype"
        ChangeLog.Add(change)
    End Sub

    ''' <summary>
    ''' Deletes the bodytype tag before applying it, so the trait's body type is applied once.
    ''' </summary>
    Public Sub HandleBodyType(ByVal newItem As GCATrait)
        Dim tagText As String = newItem.TagItem("bodytype")
        If tagText = "" Then
            Exit Sub
        End If
        newItem.DeleteTag("bodytype")
        HandleBodyType(newItem, tagText)
    End Sub

    ''' <summary>
    ''' Height is replaced as given, empty text included; only the one-argument overload skips a
    ''' blank tag.
    ''' </summary>
    Public Sub HandleCharHeight(ByVal newItem As GCATrait, ByVal TagText As String)
        Dim change As ChangeItem
        Dim oldValue As String = Height

        Height = TagText

        change = New ChangeItem
        change.Op = "replace"
        change.Target = -1
        change.Source = newItem.IDKey
        change.OldValue = oldValue
        change.NewValue = TagText
        change.Tag = "height"
        ChangeLog.Add(change)
    End Sub

    ''' <summary>
    ''' Reads charheight, deletes it, and applies it through the overload above, which logs the
    ''' change.
    ''' </summary>
    Public Sub HandleCharHeight(ByVal newItem As GCATrait)
        Dim tagText As String = newItem.TagItem("charheight")
        If tagText = "" Then
            Exit Sub
        End If
        newItem.DeleteTag("charheight")
        HandleCharHeight(newItem, tagText)
    End Sub

    ''' <summary>
    ''' Weight is set as given and logged with tag 'weight', newItem as source and the previous
    ''' value as the old value; this overload applies empty text too.
    ''' </summary>
    Public Sub HandleCharWeight(ByVal newItem As GCATrait, ByVal TagText As String)
        Dim change As ChangeItem
        Dim oldValue As String = Weight

        Weight = TagText

        change = New ChangeItem
        change.Op = "replace"
        change.Target = -1
        change.Source = newItem.IDKey
        change.OldValue = oldValue
        change.NewValue = TagText
        change.Tag = "weight"
        ChangeLog.Add(change)
    End Sub

End Class
