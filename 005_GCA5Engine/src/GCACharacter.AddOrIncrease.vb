' Carries out a comma-separated list of add-or-increase requests on behalf of the trait newItem,
' putting each named trait on this character. Each entry is stripped of its clauses and flags in
' turn: a response stack, a " with " modifier list, the #donotown, #noneeds and #aschild flags and
' a #loadout() list. What remains is split into prefix, name and target value. The trait is then
' found among the character's unlocked items or added from the library, via a chooser when the
' name is ambiguous. It then gets its target value, its tie to newItem (child, owned, locked,
' hidden, linked) and its loadout placement. Visible entries are appended to newItem's "needs" tag
' at the end, and any pushed responses are cleared.
Option Strict Off
Option Explicit On

Partial Public Class GCACharacter


    Public Sub HandleAddOrIncrease(ByVal newItem As GCATrait, ByVal TagText As String)
        Dim NewKey As String
        Dim needAsChildTrait As Boolean
        Dim tmpIgnoreOwnership As Boolean
        Dim hideOnRoster As Boolean
        Dim noNeeds As Boolean
        Dim j As Integer
        Dim tmppos As Integer
        Dim NewItemKey As Long
        Dim EquipmentContainerNamePart As String
        Dim EquipmentContainerExtPart As String
        Dim ingotEcho As Boolean
        Dim AddID As Long
        Dim addedTraitID As String
        Dim HandleOwnershipAndKeep As Boolean
        Dim HandleLocked As Boolean
        Dim HandleCount As Boolean
        Dim HandleCountValue As String = ""
        Dim hasLoadOuts As Boolean
        Dim preftext As String
        Dim CompareType As Integer

        Dim dummyTrait As GCATrait

        ingotEcho = False
        preftext = ""
        EquipmentContainerNamePart = ""
        EquipmentContainerExtPart = ""
        ' An empty tag has nothing to parse, so the method ends at once, before any loadout is
        ' fetched or responses are pushed.
        If TagText = "" Then Exit Sub

        Dim LoadOutForAllUnassignedItems As LoadOut = Nothing
        ' Fetched once before the loop so that every entry naming the unassigned-items loadout
        ' adds to the same object, which is saved only once after the loop when hasLoadOuts is
        ' set.
        LoadOutForAllUnassignedItems = LoadOuts.UnassignedItemsAsLoadoutWithProtection(Me)

        hasLoadOuts = False
        HandleLocked = False
        HandleOwnershipAndKeep = True

        Dim searchArray As String()
        ReDim searchArray(0)
        ' The parse keeps commas inside braces, parentheses and quotes, so an entry like {Sword,
        ' Broad} stays whole. The loops read entries from index 1, so element 0 is never used.
        searchArray = modTools.ParseArray(TagText, ",", ParserMatch.BracesParensQuotes)

        Dim RequestedItemNames() As String
        ' Sized to match searchArray so that RequestedItemNames(v) lines up with entry v when the
        ' needs list is built.
        ReDim RequestedItemNames(UBound(searchArray))

        Dim tmpLoad As String
        Dim tmpLoadList As String
        Dim tmpLoads As Collection
        Dim tmpLoadsNoArmor As Collection
        Dim tmpLoadArcsSame As StringCollection
        Dim tmpArc As String
        Dim i As Integer
        Dim tmpb As Integer
        Dim leftside As String
        Dim rightSide As String
        Dim x As String
        Dim v As Integer
        Dim pposMax As Integer

        Dim tmpMods As String
        Dim newlist As String
        Dim richAddedTrait As GCATrait
        Dim listitem As ChooseListItem
        Dim CL As Collection
        Dim d As DialogOptions_Choose
        Dim CL_Selecteditem As Integer
        Dim noArmorLoad As String
        Dim arcValue As String
        Dim s As String
        Dim lo As LoadOut
        Dim di As String

        ' Flags such as HandleLocked and HandleCount are reset for each entry, because they
        ' describe only the entry being handled.
        For v = 1 To UBound(searchArray)
            HandleLocked = False
            HandleCount = False
            s = searchArray(v)

            '''''''''' begin insanely overwrought handling of using input to get around immunity '''''''''
            Dim tmpthing() As String
            ReDim tmpthing(0)
            tmpthing = modTools.ParseArrayLong(s, " respond ", ParserMatch.BracesParensQuotes)
            ' An upper bound of 1 means " respond " split nothing off, so " input " is tried
            ' instead; " respond " wins when both appear.
            If UBound(tmpthing) = 1 Then
                s = searchArray(v)
                ReDim tmpthing(0)
                tmpthing = modTools.ParseArrayLong(s, " input ", ParserMatch.BracesParensQuotes)
            End If
            Dim pushstack As String = ""
            ' When a keyword was found, the entry keeps only the text before it and the text after
            ' it becomes the stack of responses to push.
            If UBound(tmpthing) > 1 Then
                searchArray(v) = tmpthing(1)
                pushstack = tmpthing(2)

            End If
            If Not pushstack = "" Then

                ' The stack text is solved against newItem first, so its functions and values are
                ' worked out before the pieces are pushed.
                pushstack = modSolver.TextFunctionSolver(pushstack, newItem)

                '  stacks don't allow replacement of variables, so a "hack" we'll NOT fix.. (bad description of #responses as unable to use nested variables due to system limitations)

                modTools.ReplaceAll(pushstack, "$/", "$")

                modTools.RemoveQuotes(pushstack)
                modTools.RemoveBraces(pushstack)
                Dim pstack() As String
                ReDim pstack(0)
                ' Each comma-separated piece is unwrapped from braces, or from quotes with doubled
                ' quotes collapsed, and then pushed in order. The responses stay available until
                ' ClearResponses at the end of the method.
                pstack = modTools.ParseArray(pushstack, ",", ParserMatch.BracesParensQuotes)
                For i = 1 To UBound(pstack)
                    s = pstack(i)
                    If modTools.InBraces(s) Then
                        modTools.RemoveBraces(s)
                    ElseIf modTools.InQuotes(s) Then
                        modTools.RemoveQuotes(s)
                        modTools.RemoveDoubledQuotes(s)
                    End If

                    PushResponse(s)
                Next i
            End If
            s = searchArray(v)
            ReDim tmpthing(0)
            ' A " with " clause splits off a list of modifiers, applied to the resulting trait
            ' through AddModsFromAndList further down. Its presence also sets HandleLocked, which
            ' is passed to both add routines.
            tmpthing = modTools.ParseArrayLong(s, " with ", ParserMatch.BracesParensQuotes)

            Dim addmodstag As String = ""
            If UBound(tmpthing) > 1 Then
                searchArray(v) = tmpthing(1)
                addmodstag = tmpthing(2)
                HandleLocked = True
            End If
            '''''''''' end insanely overwrought handling of using input to get around immunity '''''''''

            hideOnRoster = False
            ' The search runs on a lowercased copy, so the flag matches in any case, but it is cut
            ' from the original text by position and its 9 characters. For "Shield #DoNotOwn",
            ' tmppos is 8, leftside is "Shield " and nothing follows. Only the first occurrence is
            ' removed.
            tmppos = InStr(1, LCase(searchArray(v)), "#donotown", CompareMethod.Binary)
            If tmppos > 0 Then
                hideOnRoster = True
                leftside = Left(searchArray(v), tmppos - 1)
                rightSide = Mid(searchArray(v), tmppos + 9)
                searchArray(v) = leftside & rightSide
            End If

            noNeeds = False
            ' The same cut as above with the 8 characters of #noneeds. The entry is still added
            ' but is left out of newItem's needs list.
            tmppos = InStr(1, LCase(searchArray(v)), "#noneeds", CompareMethod.Binary)
            If tmppos > 0 Then
                noNeeds = True
                leftside = Left(searchArray(v), tmppos - 1)
                rightSide = Mid(searchArray(v), tmppos + 8)
                searchArray(v) = leftside & rightSide
            End If

            needAsChildTrait = False
            ' An #aschild entry also counts as hidden, so all the owns, locks and hides handling
            ' below is skipped for it and it becomes a child of newItem instead.
            tmppos = InStr(1, LCase(searchArray(v)), "#aschild", CompareMethod.Binary)
            If tmppos > 0 Then
                needAsChildTrait = True
                hideOnRoster = True
                leftside = Left(searchArray(v), tmppos - 1)
                rightSide = Mid(searchArray(v), tmppos + 8)
                searchArray(v) = leftside & rightSide
            End If

            ' Fresh collections for each entry, so loadout names, no-armor marks and arcs from one
            ' entry never carry into the next.
            tmpLoads = New Collection
            tmpLoadsNoArmor = New Collection
            tmpLoadArcsSame = New StringCollection
            tmpArc = ""

            tmppos = InStr(1, LCase(searchArray(v)), "#loadout(", CompareMethod.Binary)

            If tmppos > 0 Then
                pposMax = 0
                tmpLoadList = ""
                tmpLoad = ""
                leftside = Left(searchArray(v), tmppos - 1)
                rightSide = Mid(searchArray(v), tmppos + 9)


                ' PMatch2 gives the position that ends the loadout list inside the remainder. The
                ' text before it is the list, the character at it is dropped, and the text after
                ' it is kept. When it returns 0, the #loadout( text stays in the entry unchanged.
                pposMax = modTools.PMatch2(rightSide)

                If pposMax > 0 Then
                    tmpLoadList = Left(rightSide, pposMax - 1)
                    rightSide = Mid(rightSide, pposMax + 1)
                    modHelperFunctions.Echo("AddItems(" & v & ") begin = " & searchArray(v), Priority.None)
                    modHelperFunctions.Echo(" tmpLoads = " & tmpLoadList, Priority.None)
                    modHelperFunctions.Echo(" leftside = " & leftside, Priority.None)
                    modHelperFunctions.Echo("rightside = " & rightSide, Priority.None)
                    searchArray(v) = leftside & rightSide
                    modHelperFunctions.Echo("AddItems(" & v & ") end = " & searchArray(v), Priority.None)
                    Dim tmpLoads2() As String
                    ReDim tmpLoads2(0)
                    tmpLoads2 = modTools.ParseArray(tmpLoadList, ",", ParserMatch.BracesParensQuotes)
                    For tmpb = 1 To UBound(tmpLoads2)
                        tmpArc = ""
                        tmpLoad = tmpLoads2(tmpb).Trim
                        modTools.RemoveBraces(tmpLoad)
                        modTools.RemoveQuotes(tmpLoad)
                        tmpLoad = tmpLoad.Trim
                        If tmpLoad = "" Then
                            ' A loadout name that is empty after trimming and unwrapping stands
                            ' for the unassigned-items loadout.
                            tmpLoad = AllUnassignedItemsText
                        End If
                        modHelperFunctions.Echo("tmpLoad = '" & tmpLoad & "'", Priority.None)
                        ' ARC(
                        tmppos = InStr(1, LCase(tmpLoad), "#arc(", CompareMethod.Binary)
                        If tmppos > 0 Then
                            modHelperFunctions.Echo("found #arc()", Priority.None)
                            leftside = Left(tmpLoad, tmppos - 1)
                            ' #arc( has 5 characters. The arc text inside the matching close is
                            ' taken out, and what is left of the loadout name is cleaned again.
                            rightSide = Mid(tmpLoad, tmppos + 5)
                            pposMax = modTools.PMatch2(rightSide)
                            If pposMax > 0 Then
                                ' tmpArc is reset for each loadout, so an arc applies only to
                                ' the loadout that gives it. For each loadout name, the first arc
                                ' recorded is kept.
                                tmpArc = (Left(rightSide, pposMax - 1)).Trim
                                rightSide = Mid(rightSide, pposMax + 1)
                                modHelperFunctions.Echo("tmpArc = " & tmpArc, Priority.None)
                                tmpLoad = leftside & rightSide
                                tmpLoad = tmpLoad.Trim
                                modTools.RemoveBraces(tmpLoad)
                                modTools.RemoveQuotes(tmpLoad)
                                tmpLoad = tmpLoad.Trim
                                If tmpLoad = "" Then
                                    tmpLoad = AllUnassignedItemsText
                                End If
                                modHelperFunctions.Echo("tmpLoad = '" & tmpLoad & "'", Priority.None)

                            End If
                        End If

                        ' #NOARMOR
                        tmppos = InStr(1, LCase(tmpLoad), "#noarmor", CompareMethod.Binary)
                        If tmppos > 0 Then
                            modHelperFunctions.Echo("found #noarmor", Priority.None)
                            ' The #noarmor mark is removed and the cleaned loadout name is
                            ' recorded. Items placed in that loadout are then not registered as
                            ' its protection.
                            modTools.ReplaceAll(tmpLoad, "#noarmor", "")
                            tmpLoad = tmpLoad.Trim
                            modTools.RemoveBraces(tmpLoad)
                            modTools.RemoveQuotes(tmpLoad)
                            tmpLoad = tmpLoad.Trim
                            If tmpLoad = "" Then
                                tmpLoad = AllUnassignedItemsText
                            End If
                            modHelperFunctions.Echo("tmpLoad = '" & tmpLoad & "'", Priority.None)
                            ' Collection.Add raises an error on a duplicate key, so each loadout
                            ' name is checked before it is added to these collections.
                            If Not tmpLoadsNoArmor.Contains(tmpLoad) Then
                                tmpLoadsNoArmor.Add(tmpLoad, tmpLoad)
                            End If
                        End If
                        If Not tmpArc = "" Then
                            modHelperFunctions.Echo("adding tmpArc '" & tmpArc & "' for tmpLoad '" & tmpLoad & "'", Priority.None)
                            If Not tmpLoadArcsSame.Contains(tmpLoad) Then
                                tmpLoadArcsSame.Add(tmpArc, tmpLoad)
                            End If
                        End If
                        If Not tmpLoads.Contains(tmpLoad) Then
                            tmpLoads.Add(tmpLoad, tmpLoad)
                        End If
                    Next tmpb
                End If

            End If

            Dim tmpcompnum As String

            tmpcompnum = ""
            tmpMods = ""
            ' The entry is passed as both input and output, so searchArray(v) is left holding only
            ' the part the routine returns as the name. Any target value goes to tmpcompnum and
            ' its kind to CompareType.
            GetCompareParts(searchArray(v), searchArray(v), tmpcompnum, CompareType)
            RemoveQuotes(searchArray(v))
            RemoveBraces(searchArray(v))

            ' Splits a prefix such as a list tag from the name, again writing the name back into
            ' searchArray(v).
            SepNameAndPrefix(searchArray(v), preftext, searchArray(v))

            Dim pref2 As Integer


            ' A prefix that maps to no list gives 0, and then the whole entry is skipped. Nothing
            ' is added and nothing is recorded in needs.
            pref2 = ReturnListForPrefix(preftext)

            If Not pref2 = 0 Then
                ' The engine setting for this list is saved here and written back at the end of a
                ' successful entry.
                ingotEcho = EngineConfig(pref2)

                'demand special handling of abilities, flaws, goodies, etc. and simply set them
                ' to be present.. flag them present.. validation will "synch" them up/ construct
                ' whatever. meaning we don't have to check validity and
                ' if not valid we don't make it null/omitted, it'll be added but
                ' won't be used.

                dummyTrait = Nothing

                HandleCount = False
                j = -1
                ' Scans the character's items from the start, with j starting at -1 so the first
                ' search begins at 0. Locked matches are passed over, and the first unlocked match
                ' is taken as the item to increase. The loop ends when the search returns 0.
                Do
                    j = ItemPositionByNameAndExt(searchArray(v), pref2, j + 1)
                    If j > 0 Then
                        dummyTrait = Items(j)
                        If dummyTrait.TagItem("locked") = "yes" Then
                            ' don't leave this as found.. regardless.. 
                            dummyTrait = Nothing
                        Else
                            HandleCount = True
                            NewItemKey = dummyTrait.IDKey
                            Exit Do
                        End If
                    End If
                Loop Until j = 0

                ' in one shot.. but handling ALREADY present but LOCKED.. OR UNLOCKED resident items
                If HandleCount Then
                Else
                    ' Only reached when no unlocked copy is on the character, so an exact name and
                    ' extension match is looked for in the library.
                    j = MyLibrary.ItemPositionByNameAndExt(searchArray(v), pref2, 0)
                    If j > 0 Then
                        ' FOUND in the base library.
                        NewKey = MyLibrary.Items(j).CollectionKey
                        ' Ownership is ignored for an #aschild entry, or when newItem owns items
                        ' and the entry is not hidden. Otherwise it is honoured, and then the
                        ' returned key is checked to see whether an existing item came back.
                        tmpIgnoreOwnership = False
                        If needAsChildTrait Then
                            tmpIgnoreOwnership = True
                        ElseIf Not newItem.TagItem("owns") = "" AndAlso hideOnRoster Then
                        ElseIf newItem.TagItem("owns") = "" Then
                        Else
                            tmpIgnoreOwnership = True
                        End If

                        If tmpIgnoreOwnership = False Then
                            ' LastKey is captured before the add. A returned key at or below it
                            ' was not newly issued, so the item already existed and counts as an
                            ' increase. With LastKey 40, a return of 17 sets HandleCount and a
                            ' return of 41 does not.
                            AddID = LastKey
                            NewItemKey = AddItemFromSystem(NewKey, "", HandleLocked, HandleOwnershipAndKeep, False)
                            If NewItemKey <= AddID And NewItemKey > 0 Then
                                HandleCount = True
                            End If
                        Else
                            NewItemKey = AddItemFromSystem(NewKey, "", HandleLocked, HandleOwnershipAndKeep, True)
                        End If
                    Else
                        NewItemKey = 0
                        ' A name with an extension goes down the create-with-extension path below;
                        ' a bare name may match several library entries.
                        SepNameAndExt(searchArray(v), EquipmentContainerNamePart, EquipmentContainerExtPart)
                        If EquipmentContainerExtPart = "" Then
                            ' FOUND in the base library COULD be more than one MATCH.
                            Dim matches() As String
                            ReDim matches(0)

                            ' The matches are library collection keys, used both to index
                            ' MyLibrary.Items and as NewKey for the add.
                            matches = MyLibrary.GetAllItems(EquipmentContainerNamePart, pref2)
                            If UBound(matches) > 0 Then
                                'We need to present a dialog , if the user is willing

                                CL = New Collection

                                For i = 1 To UBound(matches)
                                    listitem = New ChooseListItem
                                    listitem.Name = MyLibrary.Items(matches(i)).FullNameTL
                                    listitem.DisplayName = listitem.Name
                                    ' SourceIndex records the position in matches, so the selected
                                    ' list item can be mapped back to its library key.
                                    listitem.SourceIndex = i
                                    listitem.SourceObject = MyLibrary.Items(matches(i))
                                    If i = 1 Then listitem.Selected = True
                                    CL.Add(listitem)
                                Next i

                                d = New DialogOptions_Choose

                                ' Bit 65536 of Flags picks one match at random instead of asking.
                                ' Rnd() is below 1, so the pick is from 1 to Count; with 3 items
                                ' and Rnd 0.7, Int(2.1) is 2, giving 3.
                                If (Flags And 65536) Then
                                    CL_Selecteditem = 1 + CInt(Int(CL.Count * Rnd()))
                                    For i = 1 To CL.Count
                                        listitem = CL(i)
                                        listitem.Selected = False
                                        If i = CL_Selecteditem Then
                                            listitem.Selected = True
                                        End If
                                    Next i
                                Else
                                    d.FormTitle = "Choose Item: " & searchArray(v)
                                    d.FormExplainer = newItem.FullName & " requested the adding of " & searchArray(v) & ". Please select the specific one that you wish."

                                    d.ListItems = CL

                                    ' The handler's choice is read back after the event from the
                                    ' Selected flags on the list items and from d.WasCanceled.
                                    RaiseEvent ItemChoiceNeeded(Me, d)

                                End If

                                ' On cancel NewItemKey stays 0, so dummyTrait stays Nothing and
                                ' the entry is reported as not found.
                                If d.WasCanceled Then
                                Else
                                    ' handle one item at a time..
                                    For Each listitem In CL
                                        ' Only the first selected list item is added; both
                                        ' branches leave the loop after it.
                                        If listitem.Selected Then
                                            NewKey = matches(listitem.SourceIndex)
                                            tmpIgnoreOwnership = False

                                            If needAsChildTrait Then
                                                tmpIgnoreOwnership = True
                                            ElseIf Not newItem.TagItem("owns") = "" AndAlso hideOnRoster Then
                                            ElseIf newItem.TagItem("owns") = "" Then
                                            Else
                                                tmpIgnoreOwnership = True
                                            End If

                                            If tmpIgnoreOwnership = False Then
                                                AddID = LastKey
                                                NewItemKey = AddItemFromSystem(NewKey, "", HandleLocked, HandleOwnershipAndKeep, False)
                                                If NewItemKey <= AddID And NewItemKey > 0 Then
                                                    HandleCount = True
                                                    Exit For
                                                End If

                                            Else
                                                NewItemKey = AddItemFromSystem(NewKey, "", HandleLocked, HandleOwnershipAndKeep, True)
                                            End If

                                            Exit For

                                        End If
                                    Next
                                End If
                            End If
                        Else

                            ' Found a container/ equipment  piece that they already are carrying
                            j = MyLibrary.ItemPositionByNameAndExt(EquipmentContainerNamePart, pref2, 0)
                            If j > 0 Then
                                ' A temporary trait copies the library entry's tags and takes the
                                ' requested extension. Its tag list then serves as the definition
                                ' for CreateNewItem, and the temporary trait is dropped.
                                richAddedTrait = New GCATrait()
                                richAddedTrait.NewTagList(MyLibrary.Items(j).TagList)
                                richAddedTrait.NameExt = EquipmentContainerExtPart
                                tmpMods = richAddedTrait.TagList
                                richAddedTrait = Nothing
                                ' Add unless already present
                                tmpIgnoreOwnership = False

                                If needAsChildTrait Then
                                    tmpIgnoreOwnership = True
                                ElseIf Not newItem.TagItem("owns") = "" AndAlso hideOnRoster Then
                                ElseIf newItem.TagItem("owns") = "" Then
                                Else
                                    tmpIgnoreOwnership = True
                                End If


                                If tmpIgnoreOwnership = False Then
                                    AddID = LastKey
                                    NewItemKey = CreateNewItem(pref2, tmpMods, "", "", HandleLocked, HandleOwnershipAndKeep, False)

                                    If NewItemKey <= AddID And NewItemKey > 0 Then
                                        HandleCount = True
                                    End If

                                Else
                                    NewItemKey = CreateNewItem(pref2, tmpMods, "", "", HandleLocked, HandleOwnershipAndKeep, True)
                                End If


                            End If
                        End If
                    End If
                    ' Items are keyed by "k" followed by the numeric key, so key 17 is looked up
                    ' as "k17".
                    If Not NewItemKey = 0 Then
                        dummyTrait = Items("k" & NewItemKey)
                    End If
                End If

                If dummyTrait Is Nothing Then
                    ' Failures are reported only when verbose template processing is on; otherwise
                    ' the entry is skipped silently.
                    If EngineConfig.VerboseTemplateProcessing Then
                        Notify("Unable to find '" & ReturnListForPrefix(preftext) & ":" & searchArray(v) & "' to add  or set.", Priority.None)
                    End If
                Else
                    ' $ forces entry of the points value..
                    If Not tmpcompnum = "" Then

                        Dim currentvalue As Double

                        HandleCountValue = ""

                        addedTraitID = dummyTrait.FullNamePrefixed
                        ' A value ending in "pts" sets the points rather than the level or count.
                        ' For "5 pts", tmpMods is "5". If the item was already present with 10
                        ' points, it becomes "10+5", so the request adds to the current value.
                        If Right(tmpcompnum, 3) = "pts" Then
                            currentvalue = dummyTrait.Points
                            HandleCountValue = currentvalue.ToString
                            tmpMods = Trim(Left(tmpcompnum, Len(tmpcompnum) - 3))
                            If HandleCount Then
                                tmpMods = HandleCountValue & "+" & tmpMods
                            End If

                            SetExistingItemToValue(dummyTrait.CollectionKey, tmpMods, addedTraitID, CompareType, "points")
                        Else
                            ' The current value depends on the trait type: score for stats, the
                            ' count tag for equipment, and level for everything else.
                            Select Case dummyTrait.ItemType
                                Case TraitTypes.Stats
                                    currentvalue = dummyTrait.Score
                                    HandleCountValue = currentvalue.ToString
                                Case TraitTypes.Equipment
                                    HandleCountValue = dummyTrait.TagItem("count")
                                Case Else
                                    Dim currentvaluei As Integer

                                    currentvaluei = dummyTrait.Level
                                    HandleCountValue = currentvaluei.ToString

                            End Select
                            tmpMods = tmpcompnum

                            ' The current value is prefixed only when an existing item was reused.
                            ' A newly added trait is set to the requested value alone.
                            If HandleCount Then
                                tmpMods = HandleCountValue & "+" & tmpMods
                            End If

                            If dummyTrait.ItemType = TraitTypes.Equipment Then
                                SetExistingItemToValue(dummyTrait.CollectionKey, tmpMods, addedTraitID, CompareType, "count")
                            Else
                                SetExistingItemToValue(dummyTrait.CollectionKey, tmpMods, addedTraitID, CompareType, "")
                            End If
                        End If
                    End If

                    ' Applies the modifiers split off by a " with " clause; addmodstag is empty
                    ' when there was none.
                    AddModsFromAndList(addmodstag, dummyTrait)
                    ' add it as relation, cr
                    If needAsChildTrait Then
                        ' The link is made in both directions: newItem lists the trait as a child,
                        ' and the trait records newItem's key as its parent.
                        newItem.AddChild(dummyTrait)
                        dummyTrait.ParentKey = newItem.CollectionKey
                    End If

                    modHelperFunctions.Echo("DoNotProtect", Priority.None)
                    For Each noArmorLoad In tmpLoadsNoArmor
                        modHelperFunctions.Echo("  '" & noArmorLoad & "'", Priority.None)
                    Next
                    modHelperFunctions.Echo("ShieldArcs", Priority.None)
                    For Each arcValue In tmpLoadArcsSame
                        modHelperFunctions.Echo("  '" & arcValue & "'", Priority.None)
                    Next

                    ' Loadout placement is skipped for child traits and for traits that a visible
                    ' owns relation ties to newItem. It is applied otherwise, including when owns
                    ' is set but the entry is hidden.
                    If Not needAsChildTrait Then
                        If Not newItem.TagItem("owns") = "" AndAlso hideOnRoster Then

                        ElseIf Not newItem.TagItem("owns") = "" Then
                            GoTo SkipCompanionExpansion
                        End If

                        modHelperFunctions.Echo("AddedTrait = " & dummyTrait.FullName, Priority.None)
                        If dummyTrait.ItemType = TraitTypes.Equipment Then
                            modHelperFunctions.Echo("Is Equipment", Priority.None)
                            ' for every loadout requested, add the item to it;
                            ' a loadout that does not exist yet is created here.

                            If tmpLoads.Count > 0 Then

                                ' Each requested loadout name is handled once, since the
                                ' collection was kept free of duplicates.
                                For Each di In tmpLoads
                                    If di = AllUnassignedItemsText Then
                                        lo = LoadOutForAllUnassignedItems
                                        hasLoadOuts = True
                                    Else
                                        ' Named loadouts go through CreateLoadout. A Nothing
                                        ' result skips that loadout; the unassigned one instead
                                        ' marks the shared object for saving after the loop.
                                        lo = LoadOuts.CreateLoadout(di)
                                    End If
                                    If Not lo Is Nothing Then
                                        modHelperFunctions.Echo("s = '" & di & "'", Priority.None)
                                        modHelperFunctions.Echo("curLoadOut = '" & lo.Name & "'", Priority.None)
                                        modHelperFunctions.Echo("  AddedTrait '" & dummyTrait.FullName & "' should get added to this loadout.", Priority.None)
                                        lo.AddItem(dummyTrait)
                                        ' The item counts as protection in this loadout only if
                                        ' that loadout was not marked #noarmor and the item has a
                                        ' chardr or chardb tag.
                                        If Not tmpLoadsNoArmor.Contains(di) Then
                                            ' if it HAS protection add it as protection here
                                            If Not dummyTrait.TagItem("chardr") = "" OrElse Not dummyTrait.TagItem("chardb") = "" Then
                                                modHelperFunctions.Echo("  AddedTrait '" & dummyTrait.FullName & "' should add protection to this loadout.", Priority.None)
                                                lo.ArmorItemsAdd(dummyTrait)
                                            End If
                                        End If
                                        ' The arc is looked up by loadout name and applied only to
                                        ' the loadout it was given for.
                                        If tmpLoadArcsSame.Contains(di) Then
                                            modHelperFunctions.Echo("  AddedTrait '" & dummyTrait.FullName & "' should have shield arc '" & tmpLoadArcsSame(di) & "'.", Priority.None)
                                            lo.ChangeShieldArc(dummyTrait, tmpLoadArcsSame(di))
                                        End If
                                    End If

                                Next

                            End If
                        End If
                    End If
SkipCompanionExpansion:
                    ' An owned trait records newItem's key in "keep" and is marked "owned", and
                    ' its key is added to newItem's "pkids" list. The hidden case skips all of
                    ' this.
                    If Not newItem.TagItem("owns") = "" Then
                        If hideOnRoster Then
                            GoTo SkipOwns
                        End If

                        dummyTrait.TagItem("keep") = newItem.IDKey.ToString
                        tmpMods = newItem.TagItem("pkids")
                        ' The list in tmpMods is updated in place and then written back to the
                        ' tag. NewItemKey is the reused item's key when an existing item was
                        ' found.
                        InsertItemIntoList("" & NewItemKey, tmpMods)
                        newItem.TagItem("pkids") = tmpMods
                        dummyTrait.TagItem("owned") = "yes"

                    End If
SkipOwns:

                    ' When newItem locks its items, the trait is marked locked. Later add requests
                    ' then skip it in the search loop above and add from the library instead.
                    If Not newItem.TagItem("locks") = "" Then
                        If hideOnRoster Then
                            GoTo SkipLocks
                        End If
                        dummyTrait.TagItem("locked") = "yes"
                    End If
SkipLocks:

                    ' newItem's hides value is copied as is into the trait's hide tag, again only
                    ' for entries that are not hidden.
                    If Not newItem.TagItem("hides") = "" Then
                        If hideOnRoster Then
                            GoTo SkipHides
                        End If

                        dummyTrait.TagItem("hide") = newItem.TagItem("hides")
                    End If
SkipHides:

                    ' Linking records newItem's key on the trait and the trait's key in newItem's
                    ' "linkedfrom" list. It is skipped whenever newItem also owns, so a trait is
                    ' never both.
                    If Not newItem.TagItem("links") = "" Then
                        ' Should never be both owned and linked.
                        If Not newItem.TagItem("owns") = "" Then
                        Else
                            dummyTrait.TagItem("linked") = newItem.IDKey.ToString
                            tmpMods = newItem.TagItem("linkedfrom")
                            InsertItemIntoList(dummyTrait.IDKey.ToString, tmpMods)
                            newItem.TagItem("linkedfrom") = tmpMods
                        End If

                    End If

                    ' Hidden and #noneeds entries leave RequestedItemNames(v) empty, so they are
                    ' left out of the needs list.
                    If hideOnRoster Then
                        GoTo SkipAdded
                    End If
                    If noNeeds Then
                        GoTo SkipAdded
                    End If
                    If Not dummyTrait Is Nothing Then
                        RequestedItemNames(v) = "{" & dummyTrait.FullNamePrefixed & "}"
                    Else
                        RequestedItemNames(v) = preftext & ":" & searchArray(v)
                    End If

                    ' A target value is kept in the recorded need. An entry for skill X at 3 would
                    ' become something like {SK:X}=3.
                    If Not tmpcompnum = "" Then
                        RequestedItemNames(v) = RequestedItemNames(v) & "=" & tmpcompnum
                    End If
SkipAdded:

                    ' Writes back the engine setting saved before this entry was handled.
                    EngineConfig(pref2) = ingotEcho

                End If
            End If
        Next

        ' The unassigned-items loadout is saved once, and only if some entry actually put an item
        ' into it.
        If hasLoadOuts Then
            SaveThisLoadoutAsAllUnassignedItems(LoadOutForAllUnassignedItems)

        End If

        ' Builds ", a, b" from the recorded entries, skipping empty slots left by hidden, skipped
        ' or failed entries.
        newlist = ""
        For v = 1 To UBound(RequestedItemNames)
            If Not RequestedItemNames(v) = "" Then
                newlist = newlist & ", " & RequestedItemNames(v)
            End If
        Next v
        If Not newlist = "" Then
            x = newItem.TagItem("needs")
            ' An existing needs value that contains "|" is wrapped in parentheses before the new
            ' items are appended. "A|B" plus ", {SK:X}" gives "(A|B), {SK:X}", keeping the
            ' alternatives grouped.
            If InStr(1, x, "|") > 0 Then
                x = "(" & x & ")" & newlist
            Else
                x = x & newlist
            End If
            ' When needs was empty, the result starts with the comma of newlist, which is cut off
            ' here along with the space after it.
            If Left(x, 1) = "," Then x = Trim(Mid(x, 2))
            newItem.TagItem("needs") = x

        End If
        ' Responses pushed by any entry are dropped here, so they cannot carry into a later call.
        ClearResponses()
    End Sub


End Class
