' Applies template tags from a newly added trait to the character. The tags handled are parentof,
' which moves named traits under the new trait, race, removemods, which strips named modifiers
' from target items, and replacetags, which rewrites tag segments on the character or on items;
' HandleSelect dispatches numbered select tags. The overloads that take only the trait read their
' tag, delete it from the trait, and pass the text to the overload that does the work. Race and
' replacetags changes are written to ChangeLog as ChangeItem entries whose Source is the trait's
' IDKey. HandleReversion replays and then drops exactly those entries, so undoing a trait depends
' on the log being written here. Changed items are recalculated and their dependents queued for
' recalculation.
Imports System.Collections.ObjectModel
Imports System.Security
Imports System.Xml.Linq

Partial Public Class GCACharacter
    Implements ITaggedObject
    'Fields tracking chanes to the character

    Public Sub HandleParentOf(newItem As GCATrait, TagText As String)
        'Handles the parentof tag.
        Dim vList() As String
        Dim vListPos As Integer
        Dim vListID As Long
        Dim vNewPos As Integer
        Dim vOrig() As String
        Dim trackString As String
        Dim vPrefix As String = ""
        ' Empty tag text means there is nothing to adopt. The loop runs from 1 and vOrig is sized
        ' to vList, so the parsed array is used 1-based.
        If TagText = "" Then Exit Sub
        ReDim vList(0)
        ' Splits on top-level commas only, so a name containing commas inside braces, parens or
        ' quotes stays one entry.
        vList = ParseArray(TagText, ",", ParserMatch.BracesParensQuotes)
        ReDim vOrig(UBound(vList))
        For vListPos = 1 To UBound(vList)
            Dim vItemPos As Integer
            Dim test As String
            If InQuotes(vList(vListPos)) Then
                RemoveQuotes(vList(vListPos))
            Else
                RemoveBraces(vList(vListPos))
            End If
            ' Keeps the name as written, prefix included, for the notifications, because the next
            ' line overwrites the entry with the bare name.
            vOrig(vListPos) = vList(vListPos)
            SepNameAndPrefix(vList(vListPos), vPrefix, vList(vListPos))
            ' The prefix picks which item list is searched; a zero position from the lookup means
            ' no trait matched.
            vNewPos = ReturnListForPrefix(vPrefix)
            vItemPos = ItemPositionByNameAndExt(vList(vListPos), vNewPos, 0)
            If vItemPos <> 0 Then
                'OK, add the orphan, but remove its 
                vListID = Items(vItemPos).IDKey
                ' Parent and child links are kept by collection key, so everything below works on
                ' that key rather than the numeric position.
                test = Items(vItemPos).CollectionKey
                ' A trait that already has a parent is detached first: its ParentKey is cleared,
                ' it is removed from the old parent's child list, and the old parent is
                ' recalculated. Without this the trait would be listed under both parents.
                If Items.Item(test).ParentKey <> "" Then
                    trackString = Items.Item(test).ParentKey
                    Notify("Trait " & newItem.FullName &
                           " wanted trait " & vOrig(vListPos) &
                           " as a child, so it was taken from " & Items.Item(trackString).FullName, Priority.Red)
                    Items(test).ParentKey = ""
                    Items.Item(trackString).RemoveChild(test)
                    Items.Item(trackString).Calculate()
                End If
                ' The link is set on both sides, in the new trait's child list and in the child's
                ' ParentKey.
                newItem.AddChild(test)
                Items(test).ParentKey = newItem.CollectionKey
            Else
                If EngineConfig.VerboseTemplateProcessing Then Notify("Trait " & newItem.FullName & " wanted trait " & vOrig(vListPos) &
                           " as a child, but it wasn't found.", Priority.None)
            End If
        Next
    End Sub

    Public Sub HandleRace(newItem As GCATrait)
        ' Deleting the tag before delegating means a later call on the same trait finds it empty
        ' and does nothing.
        Dim TagText As String = newItem.TagItem("race")
        If TagText = "" Then Exit Sub
        newItem.DeleteTag("race")
        HandleRace(newItem, TagText)
    End Sub

    Public Sub HandleRace(newItem As GCATrait, TagText As String)
        'Handle the race issues
        If TagText = "" Then Exit Sub
        Dim ItemChange As ChangeItem
        ' The previous race is kept so the log entry can restore it.
        Dim oldRace As String = Me.Race
        Me.Race = TagText

        ItemChange = New ChangeItem
        ItemChange.Op = "replace"
        ' A Target of -1 marks a character-level change. For such entries HandleReversion writes
        ' OldValue back into the character's own TagItem under the Tag key, here "race".
        ItemChange.Target = -1
        ItemChange.Source = newItem.IDKey
        ItemChange.OldValue = oldRace
        ItemChange.NewValue = TagText
        ItemChange.Tag = "race"

        ChangeLog.Add(ItemChange) 'No key needed for this item.
    End Sub

    Public Sub HandleRemoveMods(newItem As GCATrait)
        ' Same read, delete, delegate pattern as HandleRace, so the mods are removed at most once
        ' per tag text.
        Dim TagText As String = newItem.TagItem("removemods")
        If TagText = "" Then Exit Sub
        newItem.DeleteTag("removemods")
        HandleRemoveMods(newItem, TagText)
    End Sub

    ''' <summary>
    ''' Each top-level comma entry reads "&lt;mods&gt; from &lt;targets&gt;", with each side
    ''' parenthesised when it lists several names. For example, "(Mod One, Mod Two) from
    ''' (sk:Swimming)" removes both mods from the item found for sk:Swimming.
    ''' </summary>
    Public Sub HandleRemoveMods(newItem As GCATrait, TagText As String)
        'RemoveMods(s) from TargetName(e.g. char), TargetModName[, TargetModName[, ..]]
        Dim tarw As Integer, Tary As Integer, tarx As Integer
        Dim ModFound As Boolean
        Dim tarz As Integer
        Dim TargetList() As String
        Dim ModItem As GCAModifier
        Dim name As String
        Dim Prefix As String = ""
        name = ""
        If TagText = "" Then Exit Sub
        ReDim TargetList(0)
        TargetList = ParseArray(TagText, ",", ParserMatch.BracesParensQuotes)
        For Tary = 1 To UBound(TargetList)
            Dim ListPos As Integer
            Dim ModName() As String
            Dim ModList() As String
            Dim TargetName() As String
            Dim TargetListLong As Collection
            'Split into a targetname and the modsname(s).
            ReDim ModList(0)
            ' Splitting on "from" has to give exactly two parts: the mod names and then the target
            ' names.
            ModList = ParseArrayLong(TargetList(Tary), "from", ParserMatch.BracesParensQuotes)
            ' On a malformed entry, non-verbose mode silently leaves the loop, while verbose mode
            ' notifies and exits. Either way any later entries are not processed.
            If UBound(ModList) <> 2 Then
                If EngineConfig.VerboseTemplateProcessing = False Then Exit For
                Notify("RemoveMods() improperly specified in item: " & newItem.FullName & ". RemoveMods() did not finish processing as a result.", Priority.None)
                Exit Sub
            End If

            ' Parens and braces are stripped from each side before it is split on commas into
            ' individual names.
            RemoveParens(ModList(1)) 'Remove the (), showing a list of mods.
            RemoveBraces(ModList(1))
            ReDim ModName(0)
            ModName = ParseArray(ModList(1), ",", ParserMatch.BracesParensQuotes)
            RemoveParens(ModList(2)) 'Remove the (), showing a list of mods.
            RemoveBraces(ModList(2))
            ReDim TargetName(0)
            TargetName = ParseArray(ModList(2), ",", ParserMatch.BracesParensQuotes)
            'Get rid of any braces or quotes on the ModNames.
            For tarz = 1 To UBound(ModName)
                RemoveQuotes(ModName(tarz))
                RemoveBraces(ModName(tarz))
            Next
            For tarz = 1 To UBound(TargetName)
                RemoveQuotes(TargetName(tarz))
                RemoveBraces(TargetName(tarz))
            Next
            For tarx = 1 To UBound(TargetName)
                SepNameAndPrefix(TargetName(tarx), Prefix, name)
                ListPos = ReturnListForPrefix(Prefix)
                ' All keys matching the name are collected, but only the first one,
                ' TargetListLong(1), is ever changed.
                TargetListLong = ItemKeysByNameAndExt(name, ListPos)
                If TargetListLong.Count > 0 Then
                    For tarw = 1 To UBound(ModName)
                        ' Names are compared case-insensitively. Only the first mod whose name
                        ' matches is removed, and the scan stops there.
                        ModFound = False
                        For Each ModItem In Items.Item(TargetListLong(1)).Mods
                            If LCase(ModItem.FullName) = LCase(ModName(tarw)) Then
                                ModFound = True
                                RemoveMod(Items.Item(TargetListLong(1)), ModItem.CollectionKey)
                                Exit For
                            End If
                        Next
                        If ModFound = False Then
                            If EngineConfig.VerboseTemplateProcessing Then Notify("RemoveMods() unable to find and remove specified mod '" & ModName(tarw) & "' from target '" & name & "'", Priority.None)
                        End If
                    Next
                    ' After the removals, affects links are rebuilt and dependents are queued
                    ' before the target itself is recalculated. TrickleRecalcItems then processes
                    ' the queue.
                    Call CreateAffectsLinks(Items.Item(TargetListLong(1)))
                    Call PushRecalcItems(Items.Item(TargetListLong(1)))
                    Items.Item(TargetListLong(1)).Calculate()
                    Call TrickleRecalcItems()
                Else
                    If EngineConfig.VerboseTemplateProcessing Then Notify("RemoveMods() unable to find specified target: " & name, Priority.None)
                End If
            Next
        Next
    End Sub

    Public Sub HandleReplaceTags(newItem As GCATrait)
        Dim TagText As String = newItem.TagItem("replacetags")
        ' Trim here means whitespace-only tag text is ignored without the tag being deleted.
        If Trim(TagText) = "" Then Exit Sub
        newItem.DeleteTag("replacetags")
        HandleReplaceTags(newItem, TagText)
    End Sub

    ''' <summary>
    ''' The text is split on "in ", and each piece must read "&lt;target&gt; with
    ''' &lt;replacement&gt;", for example "in sk:Swimming with {step(2)}, in all sp:Light with
    ''' {cat(Light)}". Pieces that are empty are skipped.
    ''' </summary>
    Public Sub HandleReplaceTags(newItem As GCATrait, TagText As String)
        'handles replacetags.
        '  replace <TargetName1> [in <TargetName2> [,<TargetName2>]]
        Dim replaceall As Boolean, Found As Boolean
        Dim tarz As Integer
        Dim vList() As String
        Dim TargetCommaPos As Integer
        Dim Ext As String, BaseName As String
        Dim TargetItemPos As Integer
        Dim name As String
        Dim ItemChange As ChangeItem
        Dim Success As Boolean
        Dim OrigValue As String
        Dim Prefix As String = ""
        name = ""
        BaseName = ""
        Ext = ""
        OrigValue = ""
        Dim preserve As Boolean = False
        Success = True

        If TagText = "" Then Exit Sub
        ReDim vList(0)
        ' A plain top-level split is not used because the replacement text may itself contain
        ' almost anything.
        vList = ParseArrayLong(TagText, "in ", ParserMatch.BracesParensQuotes) 'Because the New Value can be anything (including a bypassed color, replace long).

        ' Fewer than two pieces means there is no usable clause. The notice and the exit only
        ' happen in verbose mode; otherwise the method simply falls through to its end.
        If UBound(vList) < 2 Then
            If EngineConfig.VerboseTemplateProcessing Then
                Notify("ReplaceTags: Bad ReplaceTags: " & TagText, Priority.None)
                Exit Sub
            End If
        Else
            Dim replacename As String
            Dim tarn As Integer
            Dim targetname As String
            Dim targplit() As String
            Dim targetChar As GCACharacter
            Dim toldList() As String, tnewList() As String, targettag() As String, targetOld() As String
            Dim toldList2() As String, tnewList2() As String, targettag2() As String, targetOld2() As String
            Dim toldList3() As String, tnewList3() As String, targettag3() As String, targetOld3() As String
            For tarz = 1 To UBound(vList)
                'If we get extra commas, get rid of them.
                If Strings.Right(vList(tarz), 1) = "," Then vList(tarz) = Trim(Strings.Left(vList(tarz), Len(vList(tarz)) - 1))
            Next
            For tarz = 1 To UBound(vList)
                replaceall = False
                preserve = False
                If vList(tarz) <> "" Then
                    ReDim targplit(0)
                    targplit = ParseArrayLong(vList(tarz), " with ", ParserMatch.BracesParensQuotes)
                    ' A piece that does not split into exactly target and replacement ends
                    ' processing: silently when not verbose, with a notice when verbose.
                    If UBound(targplit) <> 2 Then
                        If EngineConfig.VerboseTemplateProcessing = False Then Exit For
                        Notify("ReplaceTags: Bad ReplaceTags: " & TagText, Priority.None)
                        Exit Sub
                    End If
                    targetname = targplit(1)
                    replacename = targplit(2)

                    ' "#preserve" is stripped from the replacement and suppresses ChangeLog
                    ' entries. That replacement is applied, but HandleReversion cannot undo it for
                    ' this trait.
                    If InStr(replacename.ToLower, "#preserve") > 0 Then
                        preserve = True
                        modTools.ReplaceAll(replacename, "#preserve", "")
                    End If

                    ' An "all " prefix switches to replacing every item that matches by name only.
                    ' Mid from position 4 keeps the leading space, which Trim removes, so "all
                    ' sp:Light" becomes "sp:Light".
                    If LCase(Strings.Left(targetname, 4)) = "all " Then
                        targetname = Trim(Mid(targetname, 4))
                        replaceall = True
                    End If

                    ' Braces are removed as is. Quotes are removed and doubled quotes inside are
                    ' collapsed to single ones.
                    If InBraces(targetname) Then
                        RemoveBraces(targetname)
                    ElseIf InQuotes(targetname) Then
                        RemoveQuotes(targetname)
                        RemoveDoubledQuotes(targetname)
                    End If
                    If InBraces(replacename) Then
                        RemoveBraces(replacename)
                    ElseIf InQuotes(replacename) Then
                        RemoveQuotes(replacename)
                        RemoveDoubledQuotes(replacename)
                    End If
                    SepNameAndPrefix(targetname, Prefix, name)
                    SepNameAndExt(name, BaseName, Ext)
                    'Replace a tag
                    If targetname.ToLower = "char" OrElse targetname.ToLower = "character" Then
                        targetChar = newItem.Owner
                        If targetChar Is Nothing Then
                            If EngineConfig.VerboseTemplateProcessing = False Then Exit For
                            Notify("ReplaceTags: Target 'char' somehow wasn't found in line: " & TagText, Priority.None)
                            Exit Sub
                        End If

                        ' TagListSegmentReplace reports success and fills OrigValue with the prior
                        ' text of the tags it replaced.
                        Success = targetChar.TagListSegmentReplace(replacename, OrigValue)

                        If Success = False Then
                            If EngineConfig.VerboseTemplateProcessing Then Notify("ReplaceTags: Possible error with line: " & TagText, Priority.None)
                        ElseIf preserve = False Then
                            'Create the replace item.
                            ReDim targettag(0)
                            ReDim targetOld(0)
                            ReDim toldList(0)
                            ReDim tnewList(0)

                            ' The old and new values are paired by index: tag names and old values
                            ' come from OrigValue, and new values from the replacement. This
                            ' relies on both lists naming the same tags in the same order.
                            ReturnTagItems(OrigValue, targettag, targetOld)
                            ReturnTagItems(replacename, toldList, tnewList)
                            For tarn = 1 To UBound(targettag)
                                ItemChange = New ChangeItem
                                ItemChange.Op = "replace"
                                ItemChange.Target = -1
                                ItemChange.Source = newItem.IDKey
                                ItemChange.Tag = targettag(tarn)
                                ItemChange.OldValue = targetOld(tarn)
                                ItemChange.NewValue = tnewList(tarn)

                                ChangeLog.Add(ItemChange) 'No key needed for this item.
                            Next
                        End If
                    Else
                        ' The prefix again selects the item list that ItemPositionByNameOnly and
                        ' ItemPositionByNameAndExt search.
                        TargetItemPos = ReturnListForPrefix(Prefix)
                        If replaceall = True Then
                            Found = False
                            TargetCommaPos = 0
                            Do 'Replace all entries.
                                ' Each search starts one past the previous hit, so every match is
                                ' visited once. For hits at 5 and 9, the searches from 1, 6 and 10
                                ' return 5, 9 and 0, and the loop stops.
                                TargetCommaPos = ItemPositionByNameOnly(name, TargetItemPos, TargetCommaPos + 1)
                                If TargetCommaPos > 0 Then
                                    Found = True
                                    ' Each hit is updated, recalculated, relinked and queued for
                                    ' trickle recalculation whether or not the replace reported
                                    ' success.
                                    Success = Items.Item(TargetCommaPos).TagListSegmentReplace(replacename, OrigValue)
                                    Items.Item(TargetCommaPos).Calculate()
                                    Call CreateAffectsLinks(Items.Item(TargetCommaPos))
                                    Call PushTrickle(Items.Item(TargetCommaPos))
                                    If Success = False Then
                                        If EngineConfig.VerboseTemplateProcessing Then Notify("ReplaceTags: Possible error with line: " & TagText, Priority.None)
                                    ElseIf preserve = False Then
                                        'Create the replace item.
                                        ReDim targettag2(0)
                                        ReDim targetOld2(0)
                                        ReDim toldList2(0)
                                        ReDim tnewList2(0)

                                        ReturnTagItems(OrigValue, targettag2, targetOld2)
                                        ReturnTagItems(replacename, toldList2, tnewList2)
                                        For tarn = 1 To UBound(targettag2)
                                            ItemChange = New ChangeItem
                                            ItemChange.Op = "replace"
                                            ' Target holds the item's IDKey, so HandleReversion
                                            ' can find the item again by the key "k" plus that
                                            ' IDKey.
                                            ItemChange.Target = Items.Item(TargetCommaPos).IDKey
                                            ItemChange.Source = newItem.IDKey
                                            ItemChange.Tag = targettag2(tarn)
                                            ItemChange.OldValue = targetOld2(tarn)
                                            ItemChange.NewValue = tnewList2(tarn)

                                            ChangeLog.Add(ItemChange) 'No key needed for this item.
                                        Next
                                    End If
                                ElseIf Found = False Then
                                    If EngineConfig.VerboseTemplateProcessing Then Notify("ReplaceTags: Target not found: " & TagText, Priority.None)
                                End If
                            Loop Until TargetCommaPos <= 0
                        Else
                            ' Without "all", only the first item matching both name and extension
                            ' is changed.
                            TargetCommaPos = ItemPositionByNameAndExt(name, TargetItemPos, 0)
                            If TargetCommaPos > 0 Then
                                Success = Items.Item(TargetCommaPos).TagListSegmentReplace(replacename, OrigValue)
                                Items.Item(TargetCommaPos).Calculate()
                                Call CreateAffectsLinks(Items.Item(TargetCommaPos))
                                Call PushTrickle(Items.Item(TargetCommaPos))
                                If Success = False Then
                                    If EngineConfig.VerboseTemplateProcessing Then Notify("ReplaceTags: Possible error with line: " & TagText, Priority.None)
                                ElseIf preserve = False Then
                                    'Create the replace item.
                                    ReDim targettag3(0)
                                    ReDim targetOld3(0)
                                    ReDim toldList3(0)
                                    ReDim tnewList3(0)

                                    ReturnTagItems(OrigValue, targettag3, targetOld3)
                                    ReturnTagItems(replacename, toldList3, tnewList3)
                                    For tarn = 1 To UBound(targettag3)
                                        ItemChange = New ChangeItem
                                        ItemChange.Op = "replace"
                                        ItemChange.Target = Items.Item(TargetCommaPos).IDKey
                                        ItemChange.Source = newItem.IDKey
                                        ItemChange.Tag = targettag3(tarn)
                                        ItemChange.OldValue = targetOld3(tarn)
                                        ItemChange.NewValue = tnewList3(tarn)

                                        ChangeLog.Add(ItemChange) 'No key needed for this item.
                                    Next
                                End If
                            Else
                                If EngineConfig.VerboseTemplateProcessing Then Notify("ReplaceTags: Target not found: " & TagText, Priority.None)
                            End If
                        End If

                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Works in two passes over the entries whose Source is this IDKey. The first pass writes each
    ''' entry's OldValue back, in log order; the second pass deletes those entries.
    ''' </summary>
    Public Sub HandleReversion(IDKey As Long)
        'Get rid of anything with target that is a particular IDKey.
        Dim ChangeLine As Integer
        Dim TargetKey As String, OldKey As String, NewKey As String
        Dim tempItem As ChangeItem

        For ChangeLine = 1 To ChangeLog.Count
            tempItem = CType(ChangeLog.Item(ChangeLine), ChangeItem)

            If tempItem.Source = IDKey Then
                'what was there, what is the new value.
                OldKey = tempItem.Tag
                NewKey = tempItem.OldValue
                If tempItem.Target = -1 Then
                    ' A Target of -1 restores a tag on the character itself. This is the
                    ' counterpart of the -1 entries written by HandleRace and HandleReplaceTags.
                    TagItem(OldKey) = NewKey 'set the new value. No need to add a change item because the loop we are in for the reversion is deleting everything that matches the IDKey.
                Else
                    ' Item targets are reached by the collection key "k" plus the stored IDKey,
                    ' then recalculated and relinked so dependents pick up the restored value.
                    TargetKey = "k" & CStr(tempItem.Target)
                    Items(TargetKey).TagItem(OldKey) = NewKey
                    Items(TargetKey).Calculate()
                    Call CreateAffectsLinks(Items(TargetKey))
                    Call PushTrickle(Items(TargetKey))
                End If
            End If
        Next
        ' Deletion runs backwards so each removal only shifts entries already visited. For matches
        ' at 2 and 3, removing 3 and then 2 leaves index 2 valid, whereas a forward pass would
        ' skip the entry that moved into 2.
        For ChangeLine = ChangeLog.Count To 1 Step -1
            tempItem = CType(ChangeLog.Item(ChangeLine), ChangeItem)

            If tempItem.Source = IDKey Then
                ChangeLog.Remove(ChangeLine)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Reads the tag "select" plus the number; for example, CurSelectNumber 3 reads "select3". If
    ''' that tag is empty, it returns False and sets CurSelectNumber to -1, telling the caller no
    ''' select line with that number remains. Otherwise it passes the tag text to the overload that
    ''' does the work.
    ''' </summary>
    Public Function HandleSelect(WorkItem As GCATrait,
                                  ByRef CurSelectNumber As Integer,
                                  ByRef NewItemsAdded As SortedTraitCollection,
                                  ByRef NewExistingItems As SortedTraitCollection,
                                  MaxSelectCount As Integer) As Boolean
        Dim TagName As String
        Dim ReturnResult As Boolean = False
        TagName = "select" & CStr(CurSelectNumber)
        Dim Newtag As String = WorkItem.TagItem(TagName)
        If Newtag = "" Then
            CurSelectNumber = -1 'No select lines with this number. Either this is the first time, or they've already been processed.
            Return ReturnResult
        End If
        Return HandleSelect(WorkItem, CurSelectNumber, NewItemsAdded, NewExistingItems, MaxSelectCount, Newtag)

    End Function

End Class
