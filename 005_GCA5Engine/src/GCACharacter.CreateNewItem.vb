' Builds new character traits and works out swing-damage strings from a strength score.
' CreateNewItem drives the work: it runs pre-creation directives, makes a GCATrait from a tag
' list, and registers it in Items and ItemsByType. It then runs middle directives, triggers,
' select levels, final directives and the many Handle* passes on that trait. Because the trait is
' registered before any of these run, every abort path must call RemoveItem on its key and return
' 0. HandleSpecialDirectives and HandleDirectives share one scan loop over "#name(" markers, and
' HandleAddedItemsList expands the %AddedItemsList% placeholder from the trait's pkids tag.
' ReturnSwFromScore looks up BasicDamageList and evaluates its formulas with Solver to produce
' text such as "2d-1".
Partial Public Class GCACharacter
    Implements ITaggedObject

    Public Function ReturnSwFromScore(STScore As Double) As String
        Dim AddValue As Integer
        Dim DNumber As Integer
        Dim BaseSWStr As String
        Dim OneStr As String
        Dim i As Integer
        Dim thingy As Integer
        Dim MatchSW As String
        Dim MatchSWAdd As String
        Dim SWFields(0) As String
        Dim SWSeps(0) As String

        Dim myParser As New Parser

        ' Caps the score just below the Integer maximum of 2,147,483,647, so the value placed into
        ' formulas and compared with table ST values stays in Integer range.
        If STScore > 2000000000 Then STScore = 2000000000

        'find the matching sw data for the str score.
        Dim DmgIndex As Integer = -1
        ' Only rows up to Count-2 are compared. The last row is never matched by its ST value and
        ' serves as the catch-all for scores above every other row.
        For i = 0 To BasicDamageList.Count - 2
            If STScore <= BasicDamageList(i).ST Then
                DmgIndex = i
                Exit For
            End If
        Next
        ' No row matched, so the last row is used. Its SWBase and SWAdd are treated as formulas in
        ' which any field starting with "st:" is replaced by the actual score.
        If DmgIndex = -1 Then
            DmgIndex = BasicDamageList.Count - 1
            MatchSW = BasicDamageList(DmgIndex).SWBase
            MatchSWAdd = BasicDamageList(DmgIndex).SWAdd

            ' Splits the formula into fields and their following separators, keeping quoted and
            ' braced text whole. The arrays are 1-based, and slot 0 is left unused.
            myParser.ParseWithMatching(MatchSW, "()+-/*=><&|^\", ParserMatch.QuotesBraces)
            OneStr = ""
            ReDim SWFields(myParser.NumFields)
            ReDim SWSeps(myParser.NumFields)
            For i = 1 To myParser.NumFields
                SWFields(i) = myParser.Field(i)
                SWSeps(i) = myParser.Sep(i)

                ' The prefix test ignores case. With a score of 150, a field such as "ST:anything"
                ' becomes "150", while its separator is kept, so the rebuilt formula keeps its
                ' operators.
                If LCase(Left(SWFields(i), 3)) = "st:" Then SWFields(i) = CStr(STScore)

                OneStr = OneStr & SWFields(i) & SWSeps(i)
            Next
            MatchSW = OneStr

            ' Performs the same "st:" substitution on the add formula, so both dice count and
            ' modifier scale with the score.
            myParser.ParseWithMatching(MatchSWAdd, "()+-/*=><&|^\", ParserMatch.QuotesBraces)
            OneStr = ""
            ReDim SWFields(myParser.NumFields)
            ReDim SWSeps(myParser.NumFields)
            For i = 1 To myParser.NumFields
                SWFields(i) = myParser.Field(i)
                SWSeps(i) = myParser.Sep(i)
                If LCase(Left(SWFields(i), 3)) = "st:" Then SWFields(i) = CStr(STScore)
                OneStr = OneStr & SWFields(i) & SWSeps(i)
            Next
            MatchSWAdd = OneStr
        Else
            MatchSW = BasicDamageList(DmgIndex).SWBase
            MatchSWAdd = BasicDamageList(DmgIndex).SWAdd
        End If

        ' Both strings are evaluated in this character's context. For matched rows they are used
        ' as stored, and for the last row they are used after substitution.
        DNumber = Solver(MatchSW, Me)
        AddValue = Solver(MatchSWAdd, Me)

        ' Str puts a leading space before non-negative numbers, which Trim removes. For example,
        ' DNumber 2 and AddValue -1 give "2d-1", DNumber 3 and AddValue 2 give "3d+2", and an
        ' AddValue of 0 gives just "3d".
        BaseSWStr = Trim(Str(DNumber)) & "d"

        If AddValue > 0 Then
            BaseSWStr = BaseSWStr & "+" & Trim(Str(AddValue))
        ElseIf AddValue < 0 Then
            BaseSWStr = BaseSWStr & Trim(Str(AddValue))
        End If

        Return BaseSWStr

    End Function

    ''' <summary>
    ''' Creates a trait from TagList and returns its IDKey. It returns 0 when any directive,
    ''' trigger, select level, buildcombo or #deleteme removes it. When duplicates are limited for
    ''' the type, it returns the existing item's key. NoBuild skips initial modifiers and is passed
    ''' to the build directives, and NoAutoAddNeeds skips the needs check on the new item itself.
    ''' </summary>
    Public Function CreateNewItem(ByVal ItemType As Integer, ByVal TagList As String, _
    Optional ByVal SystemItemKey As String = "", Optional ByVal ParentKey As String = "", _
    Optional ByVal NoBuild As Boolean = False, Optional ByVal NoAutoAddNeeds As Boolean = False, _
    Optional ByVal ForceDupes As Boolean = False) As Long

        Dim NewKeyVal As Integer, DupeKeyCount As Integer
        Dim LogStr As String
        Dim DupeKeys As Collection, DupeNames As Collection
        Dim ChildKey As String, BaseTraitPoints As Double
        Dim tmpStr As String
        Dim i As Integer, CharWeightID As Integer, CharHeightID As Integer, ItemIndex As Integer
        Dim retbool As Boolean, RecalcNeeded As Boolean
        Dim NewItemKey As String
        Dim tmpParentKey As String = ""
        Dim newTrait As GCATrait, theTrait As GCATrait, ChildTrait As GCATrait
        Dim NewModKey2 As Long
        Dim RequiredModKey As Long
        Dim TmpModList As String, tmpTraitList As String, tmpStr2 As String
        Dim RequiredModTraitList() As String, LoopStrengthCtrl2 As Integer
        Dim ModifierFound As GCAModifier
        Dim BaseFullName As String
        Dim ModKeyArray() As String
        Dim TotalSelect As Integer, HitItem As Boolean
        Dim ThisSortableTraitCollection As SortedTraitCollection
        Dim SecondSortableTraitCollection As SortedTraitCollection
        Dim WipeCount As Collection
        Dim RetainCount As Collection
        Dim linkname As String
        Dim ProtectedVars(1) As String
        Dim UnprocessedDirectives As String
        Dim doAbort As Boolean
        Dim oOptions As Boolean
        Dim oQty As Boolean
        Dim StringArray() As String
        Dim tmpThisKey As String
        Dim tmplist As String
        Dim tmpPtsStr As String
        Dim f As Double
        Dim SkillDef As SkillCosts

        'Protected vars in the ProtectedVars array
        ProtectedVars(1) = "%AddedItemsList%"
        doAbort = False
        UnprocessedDirectives = ""
        ' Input-style directives run on the raw tag list before any trait exists, so aborting here
        ' needs no cleanup. TagList is passed ByRef and may be rewritten before it is parsed into
        ' the trait.
        doAbort = HandleSpecialDirectives(TagList, UnprocessedDirectives, ProtectedVars)
        If doAbort = True Then Return 0

        newTrait = New GCATrait
        newTrait.Owner = Me
        newTrait.NewTagList(TagList)
        newTrait.ItemType = ItemType

        'If ShowMeDirty is set, and we're the first new item we create, become the FirstToucher.
        If EngineConfig.ShowMeDirty = True Then
            ' Only the first item created while ShowMeDirty is on clears the dirty marks and
            ' records itself. Later items leave FirstToucher unchanged.
            If FirstToucher Is Nothing Then
                ScrubDirtyItems()
                FirstToucher = newTrait
            End If
        End If

        newTrait.HistoricalSelectOptions = New Collection
        'This section deals with whether to create a new item with this code.
        ItemIndex = ItemPositionByNameAndExt(newTrait.FullName, _
        CType(newTrait.ItemType, Integer), 0)
        If ItemIndex > 0 Then
            'If the item already exists and duplicates of its type are limited, we return
            'the existing key unless ForceDupes is True.  Otherwise, we continue.
            If EngineConfig(CType(newTrait.ItemType, Integer)) = True Then
                If ForceDupes = False Then
                    Return Me.Items(ItemIndex).IDKey
                End If
            End If
        End If

        'Ok, we're going on down the line.  Get an ID key and assign the values to it.
        newTrait.IDKey = NewKey
        newTrait.ParentKey = ParentKey

        'Clear the touchlist tag.
        newTrait.DeleteTag("touchlist")
        ' The collection key is captured once here and used for every later RemoveItem on an abort
        ' path.
        NewItemKey = newTrait.CollectionKey
        'If we're adding, set the IsAdding flag.  THIS SHOULD NOT BE SAVED!!!!
        If newTrait.ItemType <> TraitTypes.Stats Then newTrait.IsAdding = True

        ' The trait is added to both lists before directives run, so later handlers can find it by
        ' key. For the same reason, each abort below must call RemoveItem.
        Me.Items.Add(newTrait)
        Me.ItemsByType(ItemType).Add(newTrait)

        'If the parentkey isn't nothing, then we join as a child of the parentkey specified.
        If ParentKey <> "" Then Items(ParentKey).AddChild(NewItemKey)

        'If we have associated items, we have to create those associates first.
        Dim NewInitModValue As String
        Dim NewModKey As Long

        NewInitModValue = newTrait.TagItem("initmods")

        ' Initial modifiers from the initmods tag are created only when building. Entries are
        ' split on "|" while keeping braced, parenthesised and quoted parts together, and index 0
        ' is skipped.
        If Not NoBuild Then
            If NewInitModValue <> "" Then
                Dim NewInit() As String
                ReDim NewInit(0)
                NewInit = modTools.ParseArray(NewInitModValue, "|", ParserMatch.BracesParensQuotes)
                For i = 1 To UBound(NewInit)
                    tmpStr = NewInit(i)
                    modTools.RemoveQuotes(tmpStr, MatchContainers.BracesParensQuotes)
                    modTools.RemoveBraces(tmpStr, MatchContainers.BracesParensQuotes)
                    tmpStr = tmpStr.Trim
                    ' An entry such as "#ref Name" is looked up through GetModifier using the
                    ' trait's mods tag. Any other entry is treated as a library modifier name and
                    ' turned into its tag list.
                    If tmpStr.ToLower.StartsWith("#ref") Then
                        Dim ReferenceModName As String
                        ReferenceModName = Mid(tmpStr, 5).Trim
                        ModifierFound = MyLibrary.GetModifier(ReferenceModName, newTrait.TagItem("mods"))
                        ' A missing reference only raises a red notice. The loop continues with
                        ' the next entry, and the trait is still created.
                        If ModifierFound Is Nothing Then
                            'This is REALLY, REALLY, REALLY bad.  Only the library content creator
                            'should be able to make these, so if 'em talking to me, their in the
                            'creator.
                            modUIAssistance.Notify("Creating trait '" & newTrait.FullName & _
                            "' which asked for a modifier that couldn't be found: '" & tmpStr & "'.", Priority.Red)
                        Else
                            NewInitModValue = ModifierFound.TagList
                            NewModKey = CreateNewMod(NewInitModValue, "Initial", newTrait)
                        End If
                    Else
                        NewInitModValue = MyLibrary.ReturnModTagList(tmpStr)
                        NewModKey = CreateNewMod(NewInitModValue, "Initial", newTrait)
                    End If

                Next
            End If
        End If

        'Set Base Values upon creation.
        BaseTraitPoints = 0

        ' Sets starting values by type. Levels default to 1 unless an init or baseqty formula
        ' gives another value, and stats start at a score of 0.
        Select Case newTrait.ItemType
            Case TraitTypes.Stats
                newTrait.TagItem("score") = "0"
            Case TraitTypes.Languages, TraitTypes.Cultures, TraitTypes.Ads, _
            TraitTypes.Perks, TraitTypes.Disads, TraitTypes.Quirks
                i = 1
                If newTrait.TagItem("init") <> "" Then
                    tmpStr = newTrait.TagItem("init")
                    i = Solver(tmpStr, newTrait)
                End If
                newTrait.TagItem("baselevel") = i.ToString
            Case TraitTypes.Features
                i = 1
                If newTrait.TagItem("init") <> "" Then
                    tmpStr = newTrait.TagItem("init")
                    ' Features call modSolver.Solver directly and convert the result with CInt,
                    ' while the other types above and below call Solver.
                    i = CInt(modSolver.Solver(tmpStr, newTrait))
                End If
                newTrait.TagItem("baselevel") = i.ToString
            Case TraitTypes.Skills
                ' Skills get the minimum cost of their skill type only when the engine option is
                ' on. This happens only if the type is known, its default stat is not "%default",
                ' and no base points are set yet.
                If EngineConfig.AddSkillsAtMinCost Then
                    tmpStr = newTrait.TagItem("type")
                    SkillDef = ReturnSkillTypeFromName(tmpStr)
                    If IsNothing(SkillDef) = False Then
                        If LCase(SkillDef.DefaultStat) = "%default" Then
                            'Nothing here
                        Else
                            If newTrait.BasePoints = 0 Then newTrait.BasePoints = SkillDef.MinCost
                        End If
                    End If
                End If
            ' Spells follow the same type check as skills but take a fixed 1 base point, whatever
            ' the engine option says.
            Case TraitTypes.Spells
                tmpStr = newTrait.TagItem("type")
                SkillDef = ReturnSkillTypeFromName(tmpStr)
                If IsNothing(SkillDef) = False Then
                    If LCase(SkillDef.DefaultStat) = "%default" Then
                        'Nothing here
                    Else
                        If newTrait.BasePoints = 0 Then newTrait.BasePoints = 1
                    End If
                End If
            Case TraitTypes.Equipment
                i = 1
                If newTrait.TagItem("baseqty") <> "" Then
                    tmpStr = newTrait.TagItem("baseqty")
                    i = Solver(tmpStr, newTrait)
                End If
                newTrait.TagItem("count") = CStr(i)
            Case TraitTypes.Packages
                i = 1
                If newTrait.TagItem("init") <> "" Then
                    tmpStr = newTrait.TagItem("init")
                    i = Solver(tmpStr, newTrait)
                End If
                newTrait.TagItem("baselevel") = CStr(i)
        End Select

        'OK Let's process some directives now.
        newTrait.Calculate()

        'Ok, we're doing middle directives now.  These are all new, and I think they're
        'purdy keen.
        Dim ModList As String
        ' The middle pass passes %AddedItemsList% as a protected variable, and the final pass
        ' further down passes an empty list. The placeholder is expanded between the two passes.
        ReDim ProtectedVars(1)
        ProtectedVars(1) = "%AddedItemsList%"
        doAbort = False
        UnprocessedDirectives = ""
        ModList = newTrait.TagList
        ' Directives operate on a copy of the tag list, which is written back into the trait only
        ' if nothing aborted.
        doAbort = HandleDirectives(ModList, UnprocessedDirectives, ProtectedVars)
        If doAbort = True Then
            RemoveItem(NewItemKey)
            Return 0
        End If
        newTrait.NewTagList(ModList)

        'First, handle commands which bump other traits.
        doAbort = HandleTriggers(newTrait)
        If doAbort = True Then
            RemoveItem(NewItemKey)
            Me.RefreshList(ItemType) = True
            Me(ItemType) = True
            RaiseEvent ItemsChanged(Me)
            newTrait.HistoricalSelectOptions = Nothing
            Return 0
        End If
        ' These handlers run in a fixed order, with removals before sets, creates, adds and
        ' modifier changes.
        HandleRemoves(newTrait)
        HandleRemovesByTag(newTrait)
        HandleSets(newTrait)
        HandleCreates(newTrait)
        HandleAdds(newTrait)
        HandleAddOrIncrease(newTrait)
        HandleAddMods(newTrait)
        HandleRemoveMods(newTrait)
        HandleFeatures(newTrait)

        'Now loop through the rest of the select directives.
        'First, get the total # of select directives.
        TotalSelect = 99
        ' Counts select1, select2 and so on up to the first missing number. A gap ends the count,
        ' so select3 is ignored when select2 is empty. If all 99 are present, TotalSelect stays
        ' 99.
        For i = 1 To 99
            tmpStr = newTrait.TagItem("select" & CStr(i))
            If tmpStr = "" Then
                TotalSelect = i - 1
                Exit For
            End If
        Next i
        'Handle the select directive, one level at a time, until it's done.
        HitItem = False
        WipeCount = New Collection
        RetainCount = New Collection

        ' Each select level fills two collections. Keys are gathered across levels into WipeCount
        ' and RetainCount, and a key is added only once because the collections are keyed by
        ' CollectionKey.
        For i = 1 To TotalSelect
            SecondSortableTraitCollection = New SortedTraitCollection
            ThisSortableTraitCollection = New SortedTraitCollection

            HitItem = HandleSelect(newTrait, i, SecondSortableTraitCollection, ThisSortableTraitCollection, TotalSelect)
            If i = -1 Then
                Exit For
            End If

            For Each theTrait In SecondSortableTraitCollection
                If WipeCount.Contains(theTrait.CollectionKey) = True Then
                    'NOP.
                Else
                    WipeCount.Add(theTrait, theTrait.CollectionKey)
                End If
            Next theTrait

            For Each theTrait In ThisSortableTraitCollection
                If RetainCount.Contains(theTrait.CollectionKey) = True Then
                    'NOP.
                Else
                    RetainCount.Add(theTrait, theTrait.CollectionKey)
                End If
            Next theTrait

            'Ok, I'm adding some checking in this loop to break out early if the item gets aborted.
            'Basically, if the item gets bumped by now directive, we need to check to see if there's
            'any force saying NOT to be bumped. If not, we exit out and advise why we aren't adding
            'the item after ordering it to remove any prior additions.
            If HitItem = True Then
                For Each theTrait In RetainCount
                    WipeCount.Remove(theTrait.CollectionKey)
                Next theTrait
                For Each theTrait In WipeCount
                    Me.RefreshList(CInt(theTrait.ItemType)) = True
                    RemoveItem(theTrait.CollectionKey)
                Next theTrait
                WipeCount = Nothing
                RetainCount = Nothing
                RemoveItem(NewItemKey)
                'Just restore the refreshlist and clear the recalc flag (by returning the item key)
                'And raising the ItemsChanged event.
                Me.RefreshList(ItemType) = True
                Me(ItemType) = True
                RaiseEvent ItemsChanged(Me)
                newTrait.HistoricalSelectOptions = Nothing
                Return 0
            End If
        Next i
        ' Reached only when no level hit. The type list is refreshed if any level put traits into
        ' the wipe set.
        If WipeCount.Count > 0 Then
            Me.RefreshList(ItemType) = True
            RaiseEvent ItemsChanged(Me)
        End If

        'ADDITIONAL DIRECTIVES.
        Dim tmp As String

        'Handle the addeditemslist directive.
        tmp = newTrait.TagList
        ' The placeholder is found without regard to case and expanded into a list of the items
        ' recorded in pkids.
        If InStr(1, LCase(tmp), "%addeditemslist%") > 0 Then
            HandleAddedItemsList(tmp, newTrait)
        End If
        newTrait.NewTagList(tmp)

        'Handle any final directives in the ModList after these middle directives have been processed (save buildlist)
        tmp = newTrait.TagList
        ReDim ProtectedVars(0)
        tmpStr = ""
        ' Final directive pass with no protected variables. An abort removes the item, and here no
        ' list refresh or event follows.
        doAbort = HandleDirectives(tmp, tmpStr, ProtectedVars)
        If doAbort = True Then
            RemoveItem(NewItemKey)
            newTrait.HistoricalSelectOptions = Nothing
            Return 0
        End If
        newTrait.NewTagList(tmp)
        'Handle parentof and childof directives.
        HandleParentOf(newTrait)
        HandleChildOf(newTrait)
        'Handle the mergetag directives.
        HandleMergeTags(newTrait)
        'Handle the replacetag directives (for later).
        HandleReplaceTags(newTrait)

        HandleRace(newTrait)

        HandleBodyType(newTrait)

        HandleHitTable(newTrait)

        HandleLoadout(newTrait)
        'Note this is the loadout that equipment autoloads with.
        HandleSetLoadout(newTrait)

        'Handle the one-off char stats.
        HandleCharWeight(newTrait)
        HandleCharHeight(newTrait)

        HandleMessage(newTrait)
        newTrait.HistoricalSelectOptions = Nothing

        'techlvl sets tl (tl is parsed), but tl itself is parsed
        tmp = newTrait.TagItem("techlvl")
        If tmp <> "" Then
            Dim strArray() As String
            ReDim strArray(0)
            strArray = ParseArray(tmp, "-", ParserMatch.None)
            ' ParseArray results are 1-based, so an upper bound above 1 means at least two parts,
            ' read as a low-high range.
            If UBound(strArray) > 1 Then
                If IsNumeric(TL) Then
                    If Val(strArray(1)) <= Val(TL) And Val(strArray(2)) >= Val(TL) Then
                        newTrait.TagItem("tl") = TL
                    ElseIf Val(strArray(1)) >= Val(TL) Then
                        newTrait.TagItem("tl") = strArray(1)
                    Else : newTrait.TagItem("tl") = strArray(2)
                    End If
                Else
                    newTrait.TagItem("tl") = TL
                End If
            Else
                If IsNumeric(TL) Then
                    If Val(strArray(1)) <= Val(TL) Then
                        newTrait.TagItem("tl") = TL
                    Else
                        newTrait.TagItem("tl") = strArray(1)
                    End If
                Else
                    newTrait.TagItem("tl") = TL
                End If
            End If
        End If

        ' Applies the same range clamp to tl, which techlvl may have just set. A single tl value
        ' is kept as its own first part rather than compared with TL.
        tmp = newTrait.TagItem("tl")
        If tmp <> "" Then
            Dim strArray() As String
            ReDim strArray(0)
            strArray = ParseArray(tmp, "-", ParserMatch.None)
            If UBound(strArray) > 1 Then
                If IsNumeric(TL) Then
                    If Val(strArray(1)) <= Val(TL) And Val(strArray(2)) >= Val(TL) Then
                        newTrait.TagItem("tl") = TL
                    ElseIf Val(strArray(1)) >= Val(TL) Then
                        newTrait.TagItem("tl") = strArray(1)
                    Else : newTrait.TagItem("tl") = strArray(2)
                    End If
                Else
                    newTrait.TagItem("tl") = TL
                End If
            Else
                newTrait.TagItem("tl") = strArray(1)
            End If
        End If

        AddBonusesFromOwner(newTrait)
        AddTaboosFromOwner(newTrait)

        ' Records the library item's full name in basedon only when the created trait's name
        ' differs from it.
        If SystemItemKey <> "" Then
            If MyLibrary.Items(SystemItemKey).FullName <> newTrait.FullName Then
                newTrait.TagItem("basedon") = MyLibrary.Items(SystemItemKey).FullName
            End If
        End If
        'buildcombo directive.  This is buildit squared.
        If InStr(1, newTrait.TagList.ToLower, "#buildcombo") > 0 Then
            ' buildcombo can mark the trait as aborting. The trait is then removed and its list
            ' refreshed, but Me(ItemType) is not set on this path.
            HandleDirectiveBuildCombo(newTrait, NoBuild)
            If newTrait.IsAborting = True Then
                RemoveItem(NewItemKey)
                Me.RefreshList(ItemType) = True
                RaiseEvent ItemsChanged(Me)
                Return 0
            End If
        End If

        If InStr(1, newTrait.TagList.ToLower, "#buildit") > 0 Then
            HandleDirectiveBuildIt(NewItemKey, NoBuild)
        End If

        If InStr(1, newTrait.TagList.ToLower, "#edit") > 0 Then
            HandleDirectiveEdit(NewItemKey)
        End If

        'Handle the deleteme directive.
        RecalcNeeded = False
        ' #deleteme only sets a flag here. The item still goes through links, recalculation and
        ' needs checks, and is removed near the end.
        If InStr(1, newTrait.TagList.ToLower, "#deleteme") > 0 Then
            RecalcNeeded = True
        End If

        ' Links are created before recalculation is pushed, so the items that depend on this trait
        ' are queued along with it.
        CreateAffectsLinks(newTrait)

        PushRecalcItems(newTrait)

        ' Recalculates the trait itself and then passes recalculation on to the queued items.
        newTrait.Calculate()
        TrickleRecalcItems()

        'Check on each member of the newitem's "pkids" tag for NeedsCheck.
        tmpStr = newTrait.TagItem("pkids")
        Dim PKIDArray() As String

        ' pkids holds comma-separated numeric IDs. Each one is turned into a key by prefixing "k"
        ' and checked for needs.
        If Not tmpStr = "" Then
            ReDim PKIDArray(0)
            PKIDArray = modTools.ParseArray(tmpStr, ",", ParserMatch.None)
            For i = 1 To UBound(PKIDArray)
                retbool = ItemNeedsCheck("k" & PKIDArray(i), tmpParentKey, False, False, False)
            Next i
        End If

        retbool = False
        ' The new item's own needs check is skipped when NoAutoAddNeeds is True, while the checks
        ' on pkids above always run.
        If Not NoAutoAddNeeds Then
            retbool = ItemNeedsCheck(NewItemKey, tmpParentKey, False, False, False)
        End If
        'Go add any nonexistent categories to the item.
        CheckForNewCats(newTrait.TagItem("cat"), CInt(newTrait.ItemType))

        ' A #deleteme trait is removed only after it has done its work, so its side effects stay
        ' in place while it returns 0.
        If RecalcNeeded = True Then
            RemoveItem(newTrait.CollectionKey)
            Me.RefreshList(ItemType) = True
            Me(ItemType) = True
            RaiseEvent ItemsChanged(Me)
            Return 0
        End If
        ' Finishing steps for a kept item: system tags are removed, symbols built and the item is
        ' shown in viewports. Then its type list is marked for refresh and ItemsChanged is raised.
        RemoveSystemTraitTags(newTrait)
        BuildTraitSymbols(newTrait)

        Me.Viewports.AddItemToViewports(newTrait)

        Me.RefreshList(ItemType) = True
        'Raise event to mark the item as not loading.
        Me(ItemType) = True
        RaiseEvent ItemsChanged(Me)

        'Return the new item's key to indicate successful load.
        Return newTrait.IDKey

    End Function
    'Handle special directives.
    Public Function HandleSpecialDirectives(ByRef tmp As String, ByRef UnprocessedDirectives As String, _
    ByVal ProtectedVars() As String) As Boolean
        Dim UseBool As Boolean, firstBool As Boolean
        Dim CtrlPtr As Integer, LastCtrlPtr As Integer
        Dim tmpStr As String
        Dim tmpExtractedDirectives As String
        Dim LoopStrengthCtrl2 As Integer

        HandleSpecialDirectives = False
        If tmp = "" Then Exit Function
        UnprocessedDirectives = ""
        LastCtrlPtr = 1
        'New extraction method.  This should clean up a lot of this so-called code.
        Do
            UseBool = False
            firstBool = False
            ' The marker is read from "#" through the next "(" and lowercased, so "#Input("
            ' matches "#input(".
            CtrlPtr = InStr(LastCtrlPtr, tmp, "#")
            If CtrlPtr > 0 Then
                LastCtrlPtr = InStr(CtrlPtr, tmp, "(")
                If LastCtrlPtr > 0 Then
                    tmpStr = LCase(Mid(tmp, CtrlPtr, LastCtrlPtr - CtrlPtr + 1))
                    tmpExtractedDirectives = ""
                    Select Case tmpStr
                        Case "#input(" 'input
                            UseBool = True
                            HandleSpecialDirectives = HandleDirectiveInput(tmp, tmpExtractedDirectives, ProtectedVars)
                            'Need a way for input to save for multiple uses.
                        Case "#inputreplace("
                            UseBool = True
                            HandleSpecialDirectives = HandleDirectiveInputReplace(tmp, tmpExtractedDirectives, ProtectedVars)
                        Case "#inputtotag("
                            UseBool = True
                            HandleSpecialDirectives = HandleDirectiveInputToTag(tmp, tmpExtractedDirectives, ProtectedVars)
                        Case "#inputtotagreplace("
                            UseBool = True
                            HandleSpecialDirectives = HandleDirectiveInputToTagReplace(tmp, tmpExtractedDirectives, ProtectedVars)
                        ' "#(" keeps the loop going without a handler. LastCtrlPtr stays at the
                        ' "(", so the next search starts past this marker.
                        Case "#("
                            UseBool = True
                            firstBool = True
                    End Select
                    If firstBool = False Then
                        ' After a handler runs, an empty result restarts the scan at position 1 of
                        ' the possibly rewritten tmp and clears the unprocessed list. Otherwise
                        ' the handler's output is appended after a comma.
                        If tmpExtractedDirectives = "" Then
                            LastCtrlPtr = 1
                            UnprocessedDirectives = ""
                        Else
                            UnprocessedDirectives = UnprocessedDirectives & "," & tmpExtractedDirectives
                        End If
                    End If
                    If HandleSpecialDirectives = True Then Exit Do
                End If
            End If
        Loop While UseBool = True

    End Function


    'Handle specific directives.
    Public Function HandleDirectives(ByRef tmp As String, ByRef UnprocessedDirectives As String, _
    ByVal ProtectedVars() As String) As Boolean
        Dim UseBool As Boolean, firstBool As Boolean
        Dim CtrlPtr As Integer, LastCtrlPtr As Integer
        Dim tmpStr As String
        Dim tmpExtractedDirectives As String

        HandleDirectives = False
        If tmp = "" Then Exit Function
        UnprocessedDirectives = ""
        LastCtrlPtr = 1
        'New extraction method.  This should clean up a lot of this so-called code.
        Do
            UseBool = False
            firstBool = False
            CtrlPtr = InStr(LastCtrlPtr, tmp, "#")
            If CtrlPtr > 0 Then
                LastCtrlPtr = InStr(CtrlPtr, tmp, "(")
                If LastCtrlPtr > 0 Then
                    tmpStr = LCase(Mid(tmp, CtrlPtr, LastCtrlPtr - CtrlPtr + 1))
                    tmpExtractedDirectives = ""
                    Select Case tmpStr
                        Case "#buildlist("
                            UseBool = True
                            HandleDirectives = HandleDirectiveBuildList(tmp, tmpExtractedDirectives, ProtectedVars)
                        Case "#choice("
                            UseBool = True
                            HandleDirectives = HandleDirectiveChoice(tmp, tmpExtractedDirectives, ProtectedVars)
                        Case "#choicelist("
                            UseBool = True
                            HandleDirectives = HandleDirectiveChoiceList(tmp, tmpExtractedDirectives, ProtectedVars)
                        Case "#grouplist("
                            UseBool = True
                            HandleDirectives = HandleDirectiveGroupList(tmp, tmpExtractedDirectives, ProtectedVars)
                        Case "#list("
                            UseBool = True
                            HandleDirectives = HandleDirectiveList(tmp, tmpExtractedDirectives, ProtectedVars)
                        Case "#message("
                            UseBool = True
                            HandleDirectives = HandleDirectiveMessage(tmp, tmpExtractedDirectives, ProtectedVars)
                        Case "#buildcharitemlist("
                            UseBool = True
                            HandleDirectives = HandleDirectiveBuildCharItemList(tmp, tmpExtractedDirectives, ProtectedVars)
                        Case "#buildlibraryitemlist("
                            UseBool = True
                            HandleDirectives = HandleDirectiveBuildLibraryItemList(tmp, tmpExtractedDirectives, ProtectedVars)
                        Case "#get("
                            UseBool = True
                            HandleDirectives = HandleDirectiveGet(tmp, tmpExtractedDirectives, ProtectedVars)
                        Case "#("
                            UseBool = True
                            firstBool = True
                        ' Unknown markers, like "#(", leave LastCtrlPtr at their "(", so later
                        ' directives in the same text are still reached.
                        Case Else
                            UseBool = True
                            firstBool = True
                    End Select
                    If firstBool = False Then
                        If tmpExtractedDirectives = "" Then
                            LastCtrlPtr = 1
                            UnprocessedDirectives = ""
                        Else
                            UnprocessedDirectives = UnprocessedDirectives & "," & tmpExtractedDirectives
                        End If
                    End If
                    ' The first handler that reports an abort stops the scan, and True is returned
                    ' to the caller.
                    If HandleDirectives = True Then Exit Do
                End If
            End If
        Loop While UseBool = True

    End Function
    ''' <summary>
    ''' Replaces the first %AddedItemsList% in Text with a comma-separated list of entries in the
    ''' form prefix:FullName. It assumes the caller has already confirmed that the placeholder is
    ''' present.
    ''' </summary>
    Public Sub HandleAddedItemsList(ByRef Text As String, ByVal newItem As GCATrait)
        Dim ListEntry As String
        Dim NewIndex As Integer
        Dim NewTrait As GCATrait
        Dim Directives() As String
        Dim preText As String, nullTmp As String, postText As String
        Dim tmp As String
        Dim sepAddStr As String
        Dim aPos As Integer

        tmp = Text
        aPos = InStr(1, LCase(tmp), "%addeditemslist%")
        preText = Left(tmp, aPos - 1)

        ' 16 is the length of "%addeditemslist%", so postText starts just after the placeholder.
        postText = Mid(tmp, aPos + 16)

        nullTmp = Trim(newItem.TagItem("pkids"))
        ' With no pkids, the placeholder is simply removed.
        If nullTmp = "" Then
            Text = preText & postText
            Return
        End If

        'build the csv list of names.
        ReDim Directives(0)
        Directives = modTools.ParseArray(nullTmp, ",", ParserMatch.None)
        tmp = ""


        For NewIndex = 1 To UBound(Directives)
            ' IDs of "0" or empty are skipped. Each remaining ID must name an existing item under
            ' key "k" plus ID. For example, pkids "12,0,15" gives two entries joined by ", ".
            If Not Directives(NewIndex) = "0" And Not Directives(NewIndex) = "" Then
                nullTmp = "k" & Directives(NewIndex)
                NewTrait = Items(nullTmp)
                'Get the list prefix for the item type of that entry.
                sepAddStr = ""
                sepAddStr = modHelperFunctions.ReturnListPrefix(NewTrait.ItemType)
                sepAddStr = sepAddStr & ":"
                sepAddStr = sepAddStr & NewTrait.FullName
                If tmp = "" Then
                    tmp = sepAddStr
                Else
                    tmp = tmp & ", " & sepAddStr
                End If
            End If
        Next NewIndex

        Text = preText & tmp & postText

    End Sub
End Class
