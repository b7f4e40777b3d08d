' Applies the side effects that a newly added trait carries in its tags: attaching modifiers to
' other traits, deleting traits by name or by a tag test, and passing add-or-increase tags on.
' Each one-argument Handle method reads its tag from the new item, deletes that tag and hands the
' text to the two-argument overload, so the tag is acted on once. Tag text is split on top-level
' commas with ParseArray, and the results are walked from index 1. Targets are looked up in the
' character's Items and library modifiers in MyLibrary.Mods, and text comparisons ignore case. The
' removal routines gather their matches into a separate Collection first and call RemoveItem only
' afterwards.
Partial Public Class GCACharacter
    Implements ITaggedObject

    ''' <summary>
    ''' Each comma-separated entry has the form 'modifiers to traits'. Every modifier in the first
    ''' half is created on the first trait found for each name in the second half, with newItem's
    ''' full name passed as the source. A malformed entry stops the whole call, so entries before it
    ''' stay applied and later ones are skipped.
    ''' </summary>
    Public Sub HandleAddMods(ByVal newItem As GCATrait, ByVal TagText As String)
        Dim i As Integer
        Dim j As Integer
        Dim n As Integer
        Dim IsValid As Boolean
        Dim ItemToUse As String
        Dim NameExtToUse As String = ""
        Dim TempString2 As String
        Dim TempString3 As String
        Dim HoldString As String
        Dim ItemToUpdate As GCATrait
        Dim NewModID As Long
        Dim TestModifier As GCAModifier
        Dim ItemPosition As Integer

        TempString3 = ""
        HoldString = ""
        TempString2 = ""
        ItemToUse = ""
        NameExtToUse = ""
        If TagText = "" Then Exit Sub
        Dim RawModList() As String
        ReDim RawModList(0 To 0)
        Dim RawTargetList() As String
        Dim ProcessedModList() As String
        Dim RawRequirementList() As String
        Dim ItemKeys As Collection
        Dim TraitTypes As Integer

        RawModList = ParseArray(TagText, ",", ParserMatch.BracesParensQuotes)
        For i = 1 To UBound(RawModList)
            ReDim RawRequirementList(0 To 0)
            ' Splitting on the word 'to' must give exactly two parts. For example, '(G:Mod) to
            ' (P:Name)' gives '(G:Mod)' and '(P:Name)'. Any other count ends processing, with a
            ' notice only when verbose template processing is on.
            RawRequirementList = ParseArrayLong(RawModList(i), "to", ParserMatch.BracesParensQuotes)
            If UBound(RawRequirementList) <> 2 Then
                If EngineConfig.VerboseTemplateProcessing Then
                    Notify("AddMods() improperly specified in item: " & newItem.FullName & ". AddMods() did not finish processing as a result.", Priority.None)
                End If
                Exit Sub
            End If
            ' Outer parens or braces are stripped from each half so it can be split again on its
            ' own commas.
            Call RemoveParens(RawRequirementList(1))
            Call RemoveBraces(RawRequirementList(1))
            ReDim RawTargetList(0 To 0)
            RawTargetList = ParseArray(RawRequirementList(1), ",", ParserMatch.BracesParensQuotes)
            Call RemoveParens(RawRequirementList(2))
            Call RemoveBraces(RawRequirementList(2))
            ReDim ProcessedModList(0 To 0)
            ProcessedModList = ParseArray(RawRequirementList(2), ",", ParserMatch.BracesParensQuotes)
            For n = 1 To UBound(RawTargetList)
                Call RemoveQuotes(RawTargetList(n))
                Call RemoveBraces(RawTargetList(n))
            Next
            For n = 1 To UBound(ProcessedModList)
                Call RemoveQuotes(ProcessedModList(n))
                Call RemoveBraces(ProcessedModList(n))
            Next

            ' The first pass turns each modifier reference into a tag list that CreateNewMod can
            ' take. References that cannot be resolved become empty strings and are skipped later.
            For j = 1 To UBound(RawTargetList)
                ' '#newmod(' is eight characters, so Mid from 9 keeps what follows it. If PMatch2
                ' reports a position, the text is cut just before that position, and what remains
                ' is handed to MyLibrary.ReturnModTagList.
                If Left(LCase(RawTargetList(j)), 8) = "#newmod(" Then
                    RawTargetList(j) = Mid(RawTargetList(j), 9)
                    ItemPosition = PMatch2(RawTargetList(j), MatchContainers.BracesParensQuotes)
                    If ItemPosition > 0 Then RawTargetList(j) = Left(RawTargetList(j), ItemPosition - 1)
                    TempString2 = ""
                    TempString2 = MyLibrary.ReturnModTagList(RawTargetList(j))
                    RawTargetList(j) = TempString2
                Else
                    ' '#ref' entries depend on which trait receives them, so they are left as
                    ' written here and resolved in the target loop.
                    If RawTargetList(j).ToLower.StartsWith("#ref") Then Continue For
                    ' Any other entry needs a 'Group:Name' form, split at the first colon, and an
                    ' entry with no colon ends the whole call. SepNameAndExt then splits the part
                    ' after the colon into a name and an extension.
                    ItemPosition = InStr(1, RawTargetList(j), ":")
                    If ItemPosition = 0 Then
                        If EngineConfig.VerboseTemplateProcessing Then
                            Notify("AddMods() improperly specified in item: " & newItem.FullName & ". AddMods() did not finish processing as a result.", Priority.None)
                        End If
                        Exit Sub
                    End If
                    TempString3 = Left(RawTargetList(j), ItemPosition - 1)
                    ItemToUse = Mid(RawTargetList(j), ItemPosition + 1)
                    SepNameAndExt(ItemToUse, ItemToUse, NameExtToUse)
                    IsValid = False
                    ' The first library modifier whose group, name and extension all match,
                    ' ignoring case, supplies its TagList. An empty extension matches only a
                    ' modifier whose NameExt is also empty.
                    For Each TestModifier In MyLibrary.Mods
                        If LCase(TestModifier.Group) = LCase(TempString3) Then
                            If LCase(TestModifier.Name) = LCase(ItemToUse) Then
                                If LCase(TestModifier.NameExt) = LCase(NameExtToUse) Then
                                    IsValid = True
                                    RawTargetList(j) = TestModifier.TagList
                                    Exit For
                                End If
                            End If
                        End If
                    Next
                    If IsValid = False Then
                        If EngineConfig.VerboseTemplateProcessing Then
                            Notify("AddMods() unable to find specified modifier: " & RawTargetList(j), Priority.None)
                        End If
                        RawTargetList(j) = ""
                    End If
                End If
            Next

            ' Each trait name may carry a prefix, which ReturnListForPrefix turns into the trait
            ' type to search. When several traits share the name and extension, only the first key
            ' returned is updated.
            For j = 1 To UBound(ProcessedModList)
                Call SepNameAndPrefix(ProcessedModList(j), TempString3, HoldString)
                TraitTypes = ReturnListForPrefix(TempString3)
                ItemKeys = ItemKeysByNameAndExt(HoldString, TraitTypes)
                If ItemKeys.Count > 0 Then
                    ItemToUpdate = Items.Item(ItemKeys.Item(1))
                    For n = 1 To UBound(RawTargetList)
                        ' Mid from 5 drops '#ref', and the remainder is looked up through
                        ' GetModifier along with the target's current 'mods' tag. The TagList
                        ' found is written back into RawTargetList, so later targets in this entry
                        ' receive that same tag list without a fresh lookup.
                        If RawTargetList(n).ToLower.StartsWith("#ref") Then
                            ItemToUse = Mid(RawTargetList(n), 5).Trim
                            TestModifier = MyLibrary.GetModifier(ItemToUse, ItemToUpdate.TagItem("mods"))
                            If TestModifier Is Nothing Then
                                If EngineConfig.VerboseTemplateProcessing Then
                                    Notify("Handling addmods() for '" & newItem.FullName & "' which asked for a modifier that couldn't be found: '" & RawTargetList(n) & "'.", Priority.Red)
                                End If
                                Continue For
                            Else
                                RawTargetList(n) = TestModifier.TagList
                            End If
                        End If
                        ' Skips references that were blanked by a failed library lookup in the
                        ' first pass.
                        If RawTargetList(n) = "" Then Continue For
                        NewModID = CreateNewMod(RawTargetList(n), newItem.FullName, ItemToUpdate)
                    Next
                    ' After all modifiers are attached, links are rebuilt, the target is queued
                    ' for recalculation and calculated, and then the queued recalculations are
                    ' run.
                    CreateAffectsLinks(ItemToUpdate)
                    PushRecalcItems(ItemToUpdate)
                    ItemToUpdate.Calculate()
                    TrickleRecalcItems()
                Else
                    If EngineConfig.VerboseTemplateProcessing Then
                        Notify("AddMods() unable to find specified target: " & HoldString, Priority.None)
                    End If
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Deleting 'addmods' before processing means a second call on the same item finds an empty tag
    ''' and returns at once.
    ''' </summary>
    Public Sub HandleAddMods(ByVal newItem As GCATrait)
        Dim TextToProcess As String
        TextToProcess = newItem.TagItem("addmods")
        If TextToProcess = "" Then Exit Sub
        Call newItem.DeleteTag("addmods")
        Call HandleAddMods(newItem, TextToProcess)
    End Sub

    ''' <summary>
    ''' The 'removesbytag' tag is consumed the same way, so it is applied once per item.
    ''' </summary>
    Public Sub HandleRemovesByTag(ByVal newItem As GCATrait)
        Dim TextToProcess As String
        TextToProcess = newItem.TagItem("removesbytag")
        If TextToProcess = "" Then Exit Sub
        Call newItem.DeleteTag("removesbytag")
        Call HandleRemovesByTag(newItem, TextToProcess)
    End Sub

    ''' <summary>
    ''' Each comma-separated selector must be five space-separated words: a trait type, a second
    ''' word that is never read, a tag name, a condition and a comparison value. For example, 'T x
    ''' cat is foo' compares each trait's 'cat' tag against 'foo'.
    ''' </summary>
    Public Sub HandleRemovesByTag(ByVal newItem As GCATrait, ByVal TagText As String)
        Dim IsValid As Boolean, Condition As String, ItemToTest As GCATrait
        Dim TempString As String = ""
        Dim RawItemList As String(), ItemList As Microsoft.VisualBasic.Collection, SelectorList() As String
        Dim ItemKeys2 As Microsoft.VisualBasic.Collection
        Dim idxRemove As GCATrait
        Dim i As Integer
        Dim TestString As String, TestItem As String, TestKey As String
        Dim TargetTraitTypes As Integer

        If TagText = "" Then Exit Sub
        ItemKeys2 = New Collection
        RawItemList = New String(0) {}
        RawItemList = ParseArray(TagText, ",", ParserMatch.BracesParensQuotes)
        ItemList = New Collection
        For i = 1 To UBound(RawItemList)
            SelectorList = New String(0) {}
            SelectorList = ParseArray(RawItemList(i), " ", ParserMatch.BracesParensQuotes)
            ' A bad selector ends the call before the removal step, so matches already gathered
            ' from earlier selectors are not removed either.
            If UBound(SelectorList) <> 5 Then
                If EngineConfig.VerboseTemplateProcessing = True Then
                    Notify("RemovesByTag() incorrectly specified in item: " & newItem.FullName & ": Bad selection specification '" & RawItemList(i) & "'. No more removals will be processed.", Priority.None)
                End If
                Exit Sub
            End If
            TempString = LCase$(SelectorList(1))
            Call RemoveQuotes(TempString)
            Call RemoveBraces(TempString)
            TargetTraitTypes = GetListToUseFromName(TempString)
            TestItem = LCase$(SelectorList(3))
            Call RemoveQuotes(TestItem)
            Call RemoveBraces(TestItem)
            Condition = LCase$(SelectorList(4))
            TestKey = LCase$(SelectorList(5))
            Call RemoveQuotes(TestKey)
            Call RemoveBraces(TestKey)
            ' A type of 0 from GetListToUseFromName matches traits of every type. Both the tag
            ' text and the key are lower-cased, so every condition ignores case, and a condition
            ' word outside the six cases matches nothing.
            For Each ItemToTest In Me.Items
                IsValid = False
                If ItemToTest.ItemType = TargetTraitTypes OrElse TargetTraitTypes = 0 Then
                    TestString = LCase$(ItemToTest.TagItem(TestItem))
                    Select Case Condition
                        Case "is"
                            If TestString = TestKey Then IsValid = True
                        Case "isnot"
                            If TestString <> TestKey Then IsValid = True
                        Case "includes"
                            ' 'includes' and 'excludes' test a plain substring, while the two list
                            ' forms test membership with InCat.
                            If InStr(1, TestString, TestKey) > 0 Then IsValid = True
                        Case "excludes"
                            If InStr(1, TestString, TestKey) = 0 Then IsValid = True
                        Case "listincludes"
                            If InCat(TestKey, TestString) = True Then IsValid = True
                        Case "listexcludes"
                            If InCat(TestKey, TestString) = False Then IsValid = True
                    End Select
                End If
                If IsValid = True Then
                    ' A trait matched by several selectors is kept only once, because adding the
                    ' same CollectionKey a second time would raise an error.
                    If ItemKeys2.Contains(ItemToTest.CollectionKey) Then
                        Continue For
                    End If
                    ItemKeys2.Add(ItemToTest, ItemToTest.CollectionKey)
                End If
            Next
        Next
        ' Removal waits until every selector has been tested, so Me.Items is not changed while the
        ' For Each above is enumerating it.
        If ItemKeys2.Count > 0 Then
            For Each idxRemove In ItemKeys2
                ItemList.Add(idxRemove, idxRemove.CollectionKey)
                Me.RemoveItem(idxRemove.CollectionKey)
            Next
        End If
    End Sub

    Public Sub HandleRemoves(ByVal newItem As GCATrait)
        Dim TextToProcess As String
        TextToProcess = newItem.TagItem("removes")
        If TextToProcess = "" Then Exit Sub
        Call newItem.DeleteTag("removes")
        Call HandleRemoves(newItem, TextToProcess)
    End Sub

    ''' <summary>
    ''' Each comma-separated target is 'Prefix:Name', with an optional extension and an optional
    ''' leading 'all '. Without 'all' one matching trait is removed; with it every match is removed.
    ''' </summary>
    Public Sub HandleRemoves(ByVal newItem As GCATrait, ByVal TagText As String)
        Dim ItemToRemove As GCATrait
        Dim TempString As String = ""
        Dim TempString2 = ""
        Dim TempString3 = ""
        Dim TempString4 = ""
        Dim NameOnly As String = ""
        Dim j As Integer, TargetTipe As Integer
        Dim RawItemList() As String, RemoveAllOfName As Boolean
        Dim AllRemoves As Microsoft.VisualBasic.Collection
        Dim ItemKeysToRemove As Microsoft.VisualBasic.Collection

        If TagText = "" Then Exit Sub
        Dim ItemPosition As Integer

        RawItemList = New String(0) {}
        RawItemList = ParseArray(TagText, ",", ParserMatch.BracesParensQuotes)
        AllRemoves = New Microsoft.VisualBasic.Collection
        For j = 1 To UBound(RawItemList)
            ItemKeysToRemove = New Microsoft.VisualBasic.Collection
            TempString2 = RawItemList(j)
            RemoveAllOfName = False
            ' Mid from 4 starts at the space after 'all', and Trim drops that space, so 'all
            ' P:Foo' becomes 'P:Foo'.
            If TempString2.ToLower.StartsWith("all ") Then
                RemoveAllOfName = True
                TempString2 = Mid(TempString2, 4).Trim
            End If
            Call RemoveQuotes(TempString2)
            Call RemoveBraces(TempString2)
            ' TempString gets the prefix and TempString3 the name with any extension.
            ' SepNameAndExt then puts the extension alone into TempString4, and that value chooses
            ' which search runs below.
            Call SepNameAndPrefix(TempString2, TempString, TempString3)
            Call SepNameAndExt(TempString3, NameOnly, TempString4)
            If TempString = "" Then
                If EngineConfig.VerboseTemplateProcessing = True Then
                    Notify("Removes() incorrectly specified in item: " & newItem.FullName & ": Missing prefix tag for target '" & TempString2 & "'. Target will not be removed.", Priority.None)
                End If
                Continue For
            End If
            ' A prefix that maps to no trait type returns 0, and that target is skipped.
            TargetTipe = ReturnListForPrefix(TempString)
            If TargetTipe = 0 Then
                If EngineConfig.VerboseTemplateProcessing = True Then
                    Notify("Removes() incorrectly specified in item: " & newItem.FullName & ": Prefix '" & TempString & "' does not correspond to a trait type. Target will not be removed.", Priority.None)
                End If
                Continue For
            End If
            If TargetTipe = TraitTypes.Attribute Then
                If EngineConfig.VerboseTemplateProcessing Then
                    Notify("Removes() incorrectly specified in item: " & newItem.FullName & ": You may not remove attributes. Target will not be removed.", Priority.None)
                End If
                Continue For
            End If
            ' With no extension, a plain removal takes the first trait of that name whose NameExt
            ' is empty, passing over extended ones and searching on; with 'all', every trait of
            ' that name is taken whatever its extension. For example, given 'Foo' and 'Foo (A)',
            ' 'P:Foo' removes only 'Foo', while 'all P:Foo' removes both.
            If TempString4 = "" Then
                Dim RemoveFound As Boolean
                RemoveFound = False
                ItemPosition = ItemPositionByNameOnly(TempString3, TargetTipe, 0)
                Do While ItemPosition > 0
                    If RemoveAllOfName = False Then
                        If Me.Items(ItemPosition).NameExt = "" Then
                            RemoveFound = True
                            ItemKeysToRemove.Add(Me.Items(ItemPosition), Me.Items(ItemPosition).CollectionKey)
                        End If
                    Else
                        RemoveFound = True
                        ItemKeysToRemove.Add(Me.Items(ItemPosition), Me.Items(ItemPosition).CollectionKey)
                    End If
                    If RemoveAllOfName = False AndAlso RemoveFound <> False Then Exit Do
                    ' Searching resumes one past the last hit, and the loop ends once no position
                    ' above 0 is returned.
                    ItemPosition = ItemPositionByNameOnly(TempString3, TargetTipe, ItemPosition + 1)
                Loop
            Else
                ' With an extension, both name and extension must match, and 'all' keeps
                ' collecting further matches from the next position on.
                ItemPosition = ItemPositionByNameAndExt(TempString3, TargetTipe, 0)
                While ItemPosition > 0
                    ItemKeysToRemove.Add(Me.Items(ItemPosition), Me.Items(ItemPosition).CollectionKey)
                    If RemoveAllOfName = False Then Exit While
                    ItemPosition = ItemPositionByNameAndExt(TempString3, TargetTipe, ItemPosition + 1)
                End While
            End If
            ' Matches are collected for each target and removed only afterwards, so removals do
            ' not shift the positions the search is still using.
            If ItemKeysToRemove.Count > 0 Then
                For Each ItemToRemove In ItemKeysToRemove
                    AllRemoves.Add(ItemToRemove, ItemToRemove.CollectionKey)
                    Call Me.RemoveItem(ItemToRemove.CollectionKey)
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Four tag spellings are each consumed in turn and passed to the two-argument overload, so an
    ''' item carrying several of them has each one processed, in the order shown.
    ''' </summary>
    Public Sub HandleAddOrIncrease(ByVal newItem As GCATrait)

        Dim TagText As String
        TagText = newItem.TagItem("addorset")
        If TagText = "" Then
            'Do Nothing
        Else
            newItem.DeleteTag("addorset")
            Call HandleAddOrIncrease(newItem, TagText)
        End If
        TagText = newItem.TagItem("addsorsets")
        If TagText = "" Then
            'Do Nothing
        Else
            newItem.DeleteTag("addsorsets")
            Call HandleAddOrIncrease(newItem, TagText)
        End If
        TagText = newItem.TagItem("addsorincreases")
        If TagText = "" Then
            'Do Nothing
        Else
            newItem.DeleteTag("addsorincreases")
            Call HandleAddOrIncrease(newItem, TagText)
        End If
        TagText = newItem.TagItem("addorincrease")
        If TagText = "" Then
            'Do Nothing
        Else
            newItem.DeleteTag("addorincrease")
            Call HandleAddOrIncrease(newItem, TagText)
        End If
    End Sub

End Class
