' Removes or rebuilds the bonuses, conditionals, taboos and modifiers tied to a character's
' traits; looks up traits by name; queues auto-response text; applies comparison-driven score
' changes; keeps and restores copies of deleted traits; and renames traits. The removal helpers
' first mark and unlink every matching entry and queue recalculation, then delete the entries in a
' separate reverse pass. RemoveMod and RemoveModsFromOwner walk a modifier tree depth-first and
' run that cleanup on every node. SaveDeletionCopy snapshots a trait and its modifier tree into
' DeletedItems, and RestoreDeletionCopy rebuilds a fresh trait from that snapshot. RenameItem and
' RestoreDeletionCopy both follow the same order: put the trait into Items and ItemsByType, re-add
' its bonuses, taboos and affects links, then calculate and trickle recalculation.
Option Explicit On
Option Infer Off

Imports System.Collections.Generic
Imports System.Collections.Specialized

Partial Public Class GCACharacter
	Implements ITaggedObject

    ' Define all events.

#Region "Bonus Handling"

    ''' <summary>
    ''' Bonuses are matched by the IDKey of their owner. Each match is flagged IgnoreMe, queued for
    ''' recalculation and unlinked. The matches are then deleted in a second pass, because removing
    ''' items inside the For Each would break the enumeration. Conditionals for the same owner are
    ''' always cleared afterwards, even when no bonus matched.
    ''' </summary>
    Public Sub RemoveBonusesFromOwner(BonusOwner As IModifiableObject, Optional AllowRecalc As Boolean = True)
        Dim Temp As Bonus
        Dim TraitToRecalc As GCATrait
        Dim C As Boolean
        Dim I As Integer

        ' Records whether any bonus matched, so the trickle and the delete pass run only when
        ' something changed.
        C = False

        For Each Temp In Bonuses
            If Not BonusOwner.IDKey = Temp.Owner.IDKey Then Continue For

            Temp.IgnoreMe = True
            C = True

            PushRecalcBonus(Temp)
            ClearBonusAffectsLinks(Temp)
        Next

        ' Resolved whether or not anything matched, but used only when C is True and AllowRecalc
        ' is set.
        TraitToRecalc = Me.RootOwnerItem(BonusOwner)

        If C Then
            If AllowRecalc Then PushTrickle(TraitToRecalc)

            ' Walking from Count down to 1 keeps the unvisited indices stable while entries are
            ' removed. For example, with three bonuses where 1 and 3 match, I=3 removes the third,
            ' I=2 is kept, and I=1 removes the first.
            For I = Bonuses.Count() To 1 Step -1
                If BonusOwner.IDKey = Bonuses(I).Owner.IDKey Then Bonuses.Remove(I)
            Next
        End If

        ' AllowRecalc is passed on, so a caller that suppresses the trickle here suppresses it for
        ' the conditionals as well.
        RemoveConditionalsFromOwner(BonusOwner, AllowRecalc)
    End Sub

    ''' <summary>
    ''' Same mark, unlink, then reverse-delete pattern as RemoveBonusesFromOwner, applied to the
    ''' Conditionals collection; it does not chain to any further cleanup.
    ''' </summary>
    Public Sub RemoveConditionalsFromOwner(BonusOwner As IModifiableObject, Optional AllowRecalc As Boolean = True)
        Dim Temp As Bonus
        Dim TraitToRecalc As GCATrait
        Dim C As Boolean
        Dim I As Integer

        C = False

        For Each Temp In Conditionals
            If Not BonusOwner.IDKey = Temp.Owner.IDKey Then Continue For

            Temp.IgnoreMe = True
            C = True

            PushRecalcBonus(Temp)
            ClearConditionalAffectsLinks(Temp)
        Next

        TraitToRecalc = Me.RootOwnerItem(BonusOwner)

        If C Then
            If AllowRecalc Then PushTrickle(TraitToRecalc)

            For I = Conditionals.Count() To 1 Step -1
                If BonusOwner.IDKey = Conditionals(I).Owner.IDKey Then Conditionals.Remove(I)
            Next
        End If
    End Sub

    ''' <summary>
    ''' TabooOwner is typed As Object, so IDKey is resolved late-bound and the argument must expose
    ''' it. Removal runs in reverse index order and queues no recalculation.
    ''' </summary>
    Public Sub RemoveTaboosFromOwner(TabooOwner As Object)
        Dim I As Integer

        For I = Taboos.Count To 1 Step -1
            If TabooOwner.IDKey = Taboos(I).Owner.IDKey Then Taboos.Remove(I)
        Next
    End Sub

#End Region

#Region "Item Search Functions"

    ''' <summary>
    ''' Matching is case-insensitive because the target is lowercased and compared with LCaseName.
    ''' With a positive TypeWanted, only that type's list is searched, and then substitutions keyed
    ''' "prefix:name" are merged in, skipping any trait whose CollectionKey is already in the
    ''' results. With a TypeWanted of 0 or less, every item is searched and no substitutions are
    ''' consulted. Results are keyed by CollectionKey.
    ''' </summary>
    Public Function ItemsByName(TargetName As String, Optional TypeWanted As Integer = 0) As Microsoft.VisualBasic.Collection
        Dim I As Integer
        Dim Results As New Collection
        Dim Temp As GCATrait

        TargetName = LCase(TargetName)

        If TypeWanted > 0 Then
            For I = 1 To ItemsByType(TypeWanted).Count()
                Temp = ItemsByType(TypeWanted)(I)

                If Temp.LCaseName = TargetName Then Results.Add(Temp, Temp.CollectionKey)
            Next

            Dim ListString As String
            ListString = ReturnListPrefix(TypeWanted) & ":"

            ' When ReturnListPrefix gives nothing for the type, ListString is just ":" and the
            ' substitution lookup is skipped. Otherwise a prefix P and the name "Foo" form the key
            ' "p:foo".
            If Not ListString = ":" Then
                ListString &= TargetName
                ListString = ListString.ToLower()

                If Substitutions.ContainsKey(ListString) Then
                    Dim ListSubs As Collection
                    ListSubs = Substitutions(ListString)

                    For Each SubItem As GCATrait In ListSubs
                        If Not Results.Contains(SubItem.CollectionKey) Then Results.Add(SubItem, SubItem.CollectionKey)
                    Next
                End If
            End If
        Else
            For I = 1 To Items.Count()
                Temp = Items(I)

                If Temp.LCaseName = TargetName Then Results.Add(Temp, Temp.CollectionKey)
            Next
        End If

        ItemsByName = Results
    End Function

    ''' <summary>
    ''' Same search as ItemsByName, but both the lowercased name and the extension must match. Here
    ''' the substitution key is built from CombinedName of the two parts.
    ''' </summary>
    Public Function ItemsByNameAndExt(TargetName As String, TargetExt As String, Optional TypeWanted As Integer = 0) As Microsoft.VisualBasic.Collection
        Dim I As Integer
        Dim Results As New Collection
        Dim Temp As GCATrait

        TargetName = LCase(TargetName)
        TargetExt = LCase(TargetExt)

        If TypeWanted > 0 Then
            For I = 1 To ItemsByType(TypeWanted).Count()
                Temp = ItemsByType(TypeWanted)(I)

                If (Temp.LCaseName = TargetName AndAlso
                    Temp.LCaseNameExt = TargetExt) Then Results.Add(Temp, Temp.CollectionKey)
            Next

            Dim ListString As String
            ListString = ReturnListPrefix(TypeWanted) & ":"

            If Not ListString = ":" Then
                ListString &= CombinedName(TargetName, TargetExt)
                ListString = ListString.ToLower()

                If Substitutions.ContainsKey(ListString) Then
                    Dim ListSubs As Collection
                    ListSubs = Substitutions(ListString)

                    For Each SubItem As GCATrait In ListSubs
                        If Not Results.Contains(SubItem.CollectionKey) Then Results.Add(SubItem, SubItem.CollectionKey)
                    Next
                End If
            End If
        Else
            For I = 1 To Items.Count()
                Temp = Items(I)

                If (Temp.LCaseName = TargetName AndAlso
                    Temp.LCaseNameExt = TargetExt) Then Results.Add(Temp, Temp.CollectionKey)
            Next
        End If

        ItemsByNameAndExt = Results
    End Function

    ''' <summary>
    ''' Splits the combined text into name and extension with SepNameAndExt, then defers to the
    ''' two-part overload.
    ''' </summary>
    Public Function ItemsByNameAndExt(ItemNameAndExt As String, Optional TypeWanted As Integer = 0) As Microsoft.VisualBasic.Collection
        Dim TempName As String = ""
        Dim TempExt As String = ""

        SepNameAndExt(ItemNameAndExt, TempName, TempExt)

        ItemsByNameAndExt = ItemsByNameAndExt(TempName, TempExt, TypeWanted)
    End Function

    ''' <summary>
    ''' Returns collection keys rather than traits and never consults Substitutions. The keys are
    ''' added without a collection key of their own, so the result is simply an ordered list. The
    ''' inputs are lowercased on each comparison instead of once up front.
    ''' </summary>
    Public Function ItemKeysByNameAndExt(TargetName As String, TargetExt As String, Optional TypeWanted As Integer = 0) As Microsoft.VisualBasic.Collection
        Dim I As Integer
        Dim Results As New Collection
        Dim Temp As GCATrait

        If TypeWanted > 0 Then
            For I = 1 To ItemsByType(TypeWanted).Count()
                Temp = ItemsByType(TypeWanted)(I)

                If (Temp.LCaseName = LCase(TargetName) AndAlso
                    Temp.LCaseNameExt = LCase(TargetExt)) Then Results.Add(Temp.CollectionKey)
            Next
        Else
            For I = 1 To Items.Count()
                Temp = Items(I)

                If (Temp.LCaseName = LCase(TargetName) AndAlso
                    Temp.LCaseNameExt = LCase(TargetExt)) Then Results.Add(Temp.CollectionKey)
            Next
        End If

        ItemKeysByNameAndExt = Results
    End Function

    ''' <summary>
    ''' Splits the text with SepNameAndExt, then defers to the two-part key search.
    ''' </summary>
    Public Function ItemKeysByNameAndExt(ItemNameAndExt As String, Optional TypeWanted As Integer = 0) As Microsoft.VisualBasic.Collection
        Dim TempName As String = ""
        Dim TempExt As String = ""

        SepNameAndExt(ItemNameAndExt, TempName, TempExt)

        ItemKeysByNameAndExt = ItemKeysByNameAndExt(TempName, TempExt, TypeWanted)
    End Function

#End Region

#Region "AutoResponses Collection Handling"

    ''' <summary>
    ''' Appends to the end of AutoResponses; PopResponse takes from the front, so responses come out
    ''' first-in, first-out.
    ''' </summary>
    Public Sub PushResponse(Response As String)
        AutoResponses.Add(Response)
    End Sub

    Public Sub ClearResponses()
        AutoResponses.Clear()
    End Sub

#End Region

    ''' <summary>
    ''' Totals the bonuses on this character that target TheTargetTag. Additive "other" values are
    ''' summed, starting from 0. "otherstring" string values are concatenated, starting from "", but
    ''' only when their numeric Value is nonzero. Multiplicative "other" values are multiplied,
    ''' starting from 1. For example, +2 and +3 with multipliers 1.5 and 2 give Add=5 and Mult=3.
    ''' Only the incoming tag is lowercased, so a bonus matches only if its stored TargetTag is
    ''' already lowercase.
    ''' </summary>
    Private Sub GetApplicableCharTargetTagBonuses(TheTargetTag As String, ByRef TotalAddBonuses As Double, ByRef TotalMultBonuses As Double, ByRef TotalStringBonuses As String)
        Dim I As Integer
        Dim Temp As Bonus
        Dim TempAddBonuses As Double
        Dim TempMultBonuses As Double
        Dim TempStringBonuses As String
        Dim LCaseTargetTag As String

        LCaseTargetTag = LCase(TheTargetTag)

        TempAddBonuses = 0
        TempMultBonuses = 1
        TempStringBonuses = ""

        For I = 1 To AffectedByBonuses.Count()
            Temp = AffectedByBonuses(I)

            If Temp.BonusType = BonusType.Modifier OrElse Temp.BonusType = BonusType.Leveled Then
                If Temp.Affects = "other" Then
                    If Temp.TargetTag = LCaseTargetTag Then
                        If (Temp.Value <> 0) Then TempAddBonuses += Temp.Value
                    End If
                ElseIf Temp.Affects = "otherstring" Then
                    If Temp.TargetTag = LCaseTargetTag Then
                        If (Temp.Value <> 0) Then TempStringBonuses &= Temp.StringValue
                    End If
                End If
            ElseIf Temp.BonusType = BonusType.MultModifier OrElse Temp.BonusType = BonusType.MultLeveled Then
                ' Zero multipliers are skipped, so a bonus with value 0 leaves the product
                ' unchanged instead of zeroing it.
                If Temp.Affects = "other" AndAlso Temp.TargetTag = LCaseTargetTag AndAlso Not Temp.Value = 0 Then TempMultBonuses *= Temp.Value
            End If
        Next

        TotalAddBonuses = TempAddBonuses
        TotalMultBonuses = TempMultBonuses
        TotalStringBonuses = TempStringBonuses
    End Sub

    ''' <summary>
    ''' Splits an expression at its first recognised comparison operator and returns that operator's
    ''' index in the table as CompareType. Operators are tried in table order, not by position in
    ''' the string.
    ''' </summary>
    Public Sub GetCompareParts(StringToBreak As String, ByRef PreCompare As String, ByRef PostCompare As String, ByRef CompareType As Integer)
        Dim CompareStrings() As String
        Dim I As Integer
        Dim TestLoc As Integer
        Dim TempParser As New Parser()

        ReDim CompareStrings(7)

        ' Two-character operators come before ">", "<" and "=" so they are not split in half. For
        ' example, "ST >= 12" gives Pre "ST", Post "12" and CompareType 2, and "a == b" gives type
        ' 4 rather than 7.
        CompareStrings(1) = "<>"
        CompareStrings(2) = ">="
        CompareStrings(3) = "<="
        CompareStrings(4) = "=="
        CompareStrings(5) = ">"
        CompareStrings(6) = "<"
        CompareStrings(7) = "="

        CompareType = 0

        For I = 1 To UBound(CompareStrings)
            TestLoc = TempParser.InStrWithMatching(StringToBreak, CompareStrings(I), ParserMatch.BracesParensQuotes, 1)

            If TestLoc > 0 Then
                PreCompare = Trim(Left(StringToBreak, TestLoc - 1))
                PostCompare = Trim(Mid(StringToBreak, TestLoc + Len(CompareStrings(I))))
                CompareType = I

                Exit For
            End If
        Next

        ' When no operator is found, the whole string becomes PreCompare and PostCompare keeps
        ' whatever value the caller passed in.
        If CompareType = 0 Then
            PreCompare = StringToBreak
        End If
    End Sub

    ''' <summary>
    ''' Raises a trait's score or points toward the value of WantedAt. CompareType uses the
    ''' numbering from GetCompareParts: 2 and 7 only raise, 4 sets when different, 5 makes the score
    ''' exceed the target, and any other type does nothing.
    ''' </summary>
    Public Sub SetExistingItemToValue(CollectionKey As String, WantedAt As String, Wanted As String, CompareType As Integer, Optional WantedTag As String = "")
        Dim CompareStrings() As String
        Dim TempScore As Double
        Dim TempLevel As Double
        Dim TempLong As Long
        Dim ChangedCount As Integer
        Dim WantedScore As Double
        Dim prefixIndex As Integer
        Dim TestValue As String

        ReDim CompareStrings(7)

        CompareStrings(1) = "<>"
        CompareStrings(2) = ">="
        CompareStrings(3) = "<="
        CompareStrings(4) = "=="
        CompareStrings(5) = ">"
        CompareStrings(6) = "<"
        CompareStrings(7) = "="

        TempLong = CLng(Mid(CollectionKey, 2))

        ' WantedAt is solved in the context of the item, and anything above 2,000,000,000 is
        ' clamped to exactly that.
        TempScore = Solver(WantedAt, Items(CollectionKey))
        If TempScore > 2000000000.0 Then TempScore = 2000000000.0

        ' The current value comes from WantedTag when one is given. Otherwise the default tag is
        ' found by matching the item's type against prefixListRef and taking the same index from
        ' prefixDefValue. If no type matches, WantedScore stays 0.
        If Not WantedTag = "" Then
            TestValue = Items(CollectionKey).TagItem(WantedTag)
            WantedScore = Solver(TestValue, Items(CollectionKey))
        Else
            prefixIndex = CInt(Items(CollectionKey).ItemType)

            For I As Integer = 1 To UBound(prefixName)
                If Not prefixIndex = prefixListRef(I) Then Continue For

                TestValue = prefixDefValue(I)

                TestValue = Items(CollectionKey).TagItem(TestValue)
                WantedScore = Solver(TestValue, Items(CollectionKey))

                Exit For
            Next
        End If

        ' For ">=" and "=", a target below the current value exits, so this never lowers anything.
        ' For example, with current 12, a target of 14 sets 14, a target of 12 re-sets 12, and a
        ' target of 10 changes nothing.
        Select Case CompareType
            Case 2, 7
                'If at least that
                'Check if at least equal

                If TempScore < WantedScore Then Exit Sub

                'Do change

                Select Case WantedTag
                    Case "points", "basepoints", "baseapppoints"
                        ' Skills and spells take the value directly as BasePoints and are
                        ' recalculated. Other types first convert the points into a level with
                        ' ReturnLevelForPoints and then set that level.
                        If Items(CollectionKey).ItemType = TraitTypes.Skills OrElse
                            Items(CollectionKey).ItemType = TraitTypes.Spells Then
                            Items(CollectionKey).BasePoints = TempScore
                            Items(CollectionKey).Calculate()
                        Else
                            TempLevel = Items(CollectionKey).ReturnLevelForPoints(TempScore, True)
                            ChangedCount = Items(CollectionKey).SetScoreTo(TempLevel)
                        End If
                    Case ""
                        ChangedCount = Items(CollectionKey).SetScoreTo(TempScore)
                    Case Else
                        ChangedCount = Items(CollectionKey).SetScoreTo(TempScore)
                End Select
            ' This equality test uses the item's Score() rather than WantedScore, even when
            ' WantedTag names a points tag.
            Case 4
                'Check if equal

                If Items(CollectionKey).Score() = TempScore Then Exit Sub

                'Do change

                Select Case WantedTag
                    Case "points", "basepoints", "baseapppoints"
                        If Items(CollectionKey).ItemType = TraitTypes.Skills OrElse
                            Items(CollectionKey).ItemType = TraitTypes.Spells Then
                            Items(CollectionKey).BasePoints = TempScore
                            Items(CollectionKey).Calculate()
                        Else
                            TempLevel = Items(CollectionKey).ReturnLevelForPoints(TempScore, True)
                            ChangedCount = Items(CollectionKey).SetScoreTo(TempLevel)
                        End If
                    Case ""
                        ChangedCount = Items(CollectionKey).SetScoreTo(TempScore)
                    Case Else
                        ChangedCount = Items(CollectionKey).SetScoreTo(TempScore)
                End Select
            ' Acts only when Score() is not already above the target. A score-based set uses
            ' TempScore + 1, so a target of 10 with a score of 10 becomes 11. The points path sets
            ' TempScore itself, without the +1.
            Case 5
                'If greater than

                If Items(CollectionKey).Score() <= TempScore Then

                    Select Case WantedTag
                        Case "points", "basepoints", "baseapppoints"
                            If Items(CollectionKey).ItemType = TraitTypes.Skills OrElse
                                Items(CollectionKey).ItemType = TraitTypes.Spells Then
                                Items(CollectionKey).BasePoints = TempScore
                                Items(CollectionKey).Calculate()
                            Else
                                TempLevel = Items(CollectionKey).ReturnLevelForPoints(TempScore, True)
                                ChangedCount = Items(CollectionKey).SetScoreTo(TempLevel)
                            End If
                        Case ""
                            ChangedCount = Items(CollectionKey).SetScoreTo(TempScore + 1)
                        Case Else
                            ChangedCount = Items(CollectionKey).SetScoreTo(TempScore + 1)
                    End Select
                End If
            Case Else
                Exit Sub
        End Select
    End Sub

    ''' <summary>
    ''' Splits ListOfMods on " and " and creates each listed modifier as a "Package" modifier under
    ''' Owner. Entries are 1-based, so index 0 is never used.
    ''' </summary>
    Public Sub AddModsFromAndList(ListOfMods As String, Owner As IModifiableObject)
        '/// RULE: A character can only gain benefits from a package if the package is not disabled in some way.
        '/// If by some crazy thing, that's not true... a character will still get part or all of their benefits.

        Dim AddsList() As String = New String(0) {}
        Dim Index As Integer
        Dim Item As Long
        Dim TempTag As String

        ' Compares against a string made of two double-quote characters, which marks an empty
        ' adds() list; an entirely empty string is also ignored.
        If ListOfMods = """""" Then
            '/// No adds() tag on this modifier
            Exit Sub
        ElseIf ListOfMods = "" Then
            '/// I gotta admit... this shouldn't happen.
            Exit Sub
        End If

        Dim TempString As String
        TempString = ListOfMods
        AddsList = ParseArrayLong(TempString, " and ", ParserMatch.BracesParensQuotes)

        For Index = 1 To UBound(AddsList)
            RemoveQuotes(AddsList(Index))
            RemoveBraces(AddsList(Index))
            Dim ModName As String = AddsList(Index).Trim()

            ' For a "#ref" entry, Mid from 5 drops the four-character marker, so "#ref Foo" looks
            ' up "Foo" among the library modifiers named by the owner's "mods" tag. A failed
            ' lookup only raises a red notification, and the remaining entries are still
            ' processed.
            If ModName.ToLower().StartsWith("#ref") Then
                Dim RefString As String = Mid(ModName, 5).Trim()
                Dim TempModifier As GCAModifier
                TempModifier = MyLibrary.GetModifier(RefString, Owner("mods"))

                If TempModifier Is Nothing Then
                    Notify("Handling adds() for '" & Owner.FullNameTL & "' which asked for a modifier that couldn't be found: '" & ModName & "'.", Priority.Red)
                Else
                    RefString = TempModifier.TagList
                    Item = CreateNewMod(RefString, "Package", Owner)
                End If
            Else
                ' Non-reference entries pass the array element, already stripped in place, to the
                ' library to build the tag list.
                TempTag = MyLibrary.ReturnModTagList(AddsList(Index))
                Item = CreateNewMod(TempTag, "Package", Owner)
            End If
        Next

        ' Recalculates the owner once after all entries, whenever the list had at least one entry,
        ' even if every lookup failed.
        If UBound(AddsList) > 0 Then Owner.Calculate()
    End Sub

    Public Function ResponseCount() As Integer
        Return AutoResponses.Count()
    End Function

    ''' <summary>
    ''' Returns "" when the queue is empty. Because an empty string could also have been pushed,
    ''' check ResponseCount to tell the two cases apart.
    ''' </summary>
    Public Function PopResponse() As String
        If AutoResponses.Count() = 0 Then Return ""

        PopResponse = AutoResponses(1)
        AutoResponses.Remove(1)
    End Function

    ''' <summary>
    ''' Does nothing if the key is absent. The modifier's bonuses, conditionals, taboos and nested
    ''' modifiers are cleared while it can still be fetched by key, and only then is it removed from
    ''' the owner.
    ''' </summary>
    Public Sub RemoveMod(Owner As IModifiableObject, CollectionKey As String)
        If Not Owner.Mods.Contains(CollectionKey) Then Exit Sub

        RemoveBonusesFromOwner(Owner.Mods(CollectionKey))
        RemoveTaboosFromOwner(Owner.Mods(CollectionKey))
        RemoveModsFromOwner(Owner.Mods(CollectionKey))

        Owner.Mods.Remove(CollectionKey)
    End Sub

    ''' <summary>
    ''' Recurses depth-first through every nested modifier. Nothing is removed during the loop, so
    ''' forward indexing is fine. The whole collection is then replaced with a new empty
    ''' MultiSortedModCollection.
    ''' </summary>
    Public Sub RemoveModsFromOwner(Owner As IModifiableObject)
        Dim Index As Integer
        For Index = 1 To Owner.Mods.Count()
            RemoveBonusesFromOwner(Owner.Mods(Index))
            RemoveTaboosFromOwner(Owner.Mods(Index))
            RemoveModsFromOwner(Owner.Mods(Index))
        Next Index
        Owner.Mods = New MultiSortedModCollection
    End Sub

    ''' <summary>
    ''' Only CompareType 2 does anything, and it sets the value from WantedAt without comparing it
    ''' to the current value. Unlike SetExistingItemToValue, TempScore is not clamped, and only the
    ''' "points" tag takes the points path.
    ''' </summary>
    Public Sub ForceExistingItemToValue(CollectionKey As String, WantedAt As String, Wanted As String, CompareType As Integer, Optional WantedTag As String = "")
        Dim CompareStrings() As String
        Dim TempScore As Double
        Dim WantedScore As Double
        Dim TempLevel As Double
        Dim ChangedCount As Integer

        ReDim CompareStrings(7)

        CompareStrings(1) = "<>"
        CompareStrings(2) = ">="
        CompareStrings(3) = "<="
        CompareStrings(4) = "=="
        CompareStrings(5) = ">"
        CompareStrings(6) = "<"
        CompareStrings(7) = "="

        TempScore = Solver(WantedAt, Items(CollectionKey))

        If Not WantedTag = "" Then
            WantedScore = Solver(Wanted & "::" & WantedTag, Items(CollectionKey))
        Else
            WantedScore = Solver(Wanted, Items(CollectionKey))
        End If

        Select Case CompareType
            ' ==============================================================================
            '          SET EXISTING, REGARDLESS, to predetermined value.
            ' ==============================================================================

            Case 2
                'If at least that
                'Set.

                Select Case WantedTag
                    Case "points"
                        If Items(CollectionKey).ItemType = TraitTypes.Skills OrElse
                            Items(CollectionKey).ItemType = TraitTypes.Spells Then
                            Items(CollectionKey).BasePoints = TempScore
                            Items(CollectionKey).Calculate()
                        Else
                            TempLevel = Items(CollectionKey).ReturnLevelForPoints(TempScore, True)
                            ChangedCount = Items(CollectionKey).SetScoreTo(TempLevel)
                        End If
                    Case Else
                        ChangedCount = Items(CollectionKey).SetScoreTo(TempScore)
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' Writes the sheet to TempBackupFileName. Any exception is reported both in a message box and
    ''' through Notify, and is then swallowed, so callers never see a failure.
    ''' </summary>
    Public Sub SaveTempBackup()
        Try
            '(Temporarily backup the character sheet with the base name plus a modifier.)
            FileWriteGCA5(TempBackupFileName, False)
        Catch E As Exception
            MsgBox("GCACharacter.SaveTempBackup: " & Err.Number & ": " & E.Message & vbCrLf & "Stack Trace: " & vbCrLf & E.StackTrace)
            Notify("GCACharacter.SaveTempBackup: " & Err.Number & ": " & E.Message & vbCrLf & "Stack Trace: " & vbCrLf & E.StackTrace, Priority.None)
        End Try
    End Sub

#Region "Copy and Restore Deleted Item"

    ''' <summary>
    ''' Builds a detached trait with the same IDKey, Owner, ItemType and tag list, and copies the
    ''' modifier tree without creating links. The copy is stored in DeletedItems under its
    ''' CollectionKey, so if a copy with the same key is already there, Collection.Add throws.
    ''' </summary>
    Public Sub SaveDeletionCopy(curItem As GCATrait)
        Dim CopyTrait As GCATrait
        Dim NewTag As String

        CopyTrait = New GCATrait
        NewTag = curItem.TagList
        CopyTrait.IDKey = curItem.IDKey
        CopyTrait.Owner = curItem.Owner
        CopyTrait.ItemType = curItem.ItemType
        CopyTrait.NewTagList(NewTag)

        If curItem.Mods.Count() > 0 Then
            SaveDeletionCopyMods(curItem, CopyTrait)
        End If

        DeletedItems.Add(CopyTrait, CopyTrait.CollectionKey)
    End Sub

    ''' <summary>
    ''' Copies the modifier tree depth-first, giving each new modifier the source's tag list and
    ''' IDKey and reparenting it to TargetObject. When ActuallyRestoring is set, affects links are
    ''' rebuilt for the root trait after each modifier is attached; Owner is set beforehand so
    ''' RootOwnerItem can resolve that trait.
    ''' </summary>
    Public Sub SaveDeletionCopyMods(ModOwningObject As IModifiableObject, TargetObject As IModifiableObject, Optional ActuallyRestoring As Boolean = False)
        Dim relevantTrait As GCATrait
        Dim curMod As GCAModifier
        Dim NewMod As GCAModifier

        For Index As Integer = 1 To ModOwningObject.Mods.Count()
            curMod = ModOwningObject.Mods(Index)

            NewMod = New GCAModifier()
            NewMod.NewTagList(curMod.TagList, "")
            NewMod.IDKey = curMod.IDKey
            NewMod.Owner = TargetObject
            TargetObject.Mods.Add(NewMod, NewMod.CollectionKey)

            If ActuallyRestoring Then
                relevantTrait = RootOwnerItem(NewMod)
                CreateAffectsLinks(relevantTrait)
            End If

            If curMod.Mods.Count() > 0 Then SaveDeletionCopyMods(curMod, NewMod, ActuallyRestoring)
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds a new trait from the stored copy instead of reusing the stored object. The rebuilt
    ''' trait goes back into Items and ItemsByType, and its modifiers are re-linked.
    ''' </summary>
    Public Sub RestoreDeletionCopy(DeletedItem As GCATrait)
        Dim RestoredTrait As GCATrait
        Dim KeepItem As String
        Dim KeepList As String

        RestoredTrait = New GCATrait
        RestoredTrait.IDKey = DeletedItem.IDKey
        RestoredTrait.Owner = DeletedItem.Owner
        RestoredTrait.ItemType = DeletedItem.ItemType
        RestoredTrait.NewTagList(DeletedItem.TagList)

        If DeletedItem.Mods.Count() > 0 Then
            SaveDeletionCopyMods(DeletedItem, RestoredTrait, True)
        End If

        Items.Add(RestoredTrait)
        ItemsByType(RestoredTrait.ItemType).Add(RestoredTrait)

        ' A child is reattached through its parent's AddChild only if the parent still exists;
        ' otherwise the trait is restored as a top-level item and a red notice is raised.
        If Not RestoredTrait.ParentKey = "" Then
            If Items.Contains(RestoredTrait.ParentKey) Then
                'add the sucker back in..
                Items(RestoredTrait.ParentKey).AddChild(RestoredTrait.CollectionKey)
                RefreshList(Items(RestoredTrait.ParentKey).ItemType) = True
                Dirty(Items(RestoredTrait.ParentKey).ItemType) = True
            Else
                Notify("I was unable to restore " & RestoredTrait.FullNameTL & " as a child item, because I could not find the old parent item.", Priority.Red)
            End If
        End If

        ' The keep tag is prefixed with "k" to form the owner's key, so a keep value of 42 looks
        ' up "k42". An empty tag yields just "k", and that step is skipped.
        KeepItem = "k" & RestoredTrait.TagItem("keep")

        If Not KeepItem = "k" Then
            If Items.Contains(KeepItem) Then
                KeepList = Items(KeepItem).TagItem("pkids")
                ' The IDKey is inserted into the owning item's "pkids" list, and the edited list
                ' is written back to the tag.
                InsertItemIntoList("" & RestoredTrait.IDKey, KeepList)
                Items(KeepItem).TagItem("pkids") = KeepList
                RefreshList(Items(KeepItem).ItemType) = True
                Dirty(Items(KeepItem).ItemType) = True
            Else
                Notify("I was unable to restore " & RestoredTrait.FullNameTL & " as a component item, because I could not find the owner item.", Priority.Red)
            End If
        End If

        ' Bonuses, taboos and links are re-added before calculating, so the restored trait and the
        ' traits it affects are recalculated with its effects in place.
        AddBonusesFromOwner(RestoredTrait)
        AddTaboosFromOwner(RestoredTrait)
        CreateAffectsLinks(RestoredTrait)
        PushRecalcItems(RestoredTrait)
        RestoredTrait.Calculate()
        TrickleRecalcItems()

        ' The stored copy is removed only after the restore has finished, using the stored copy's
        ' own key.
        DeletedItems.Remove(DeletedItem.CollectionKey)

        RefreshList(RestoredTrait.ItemType) = True
        Dirty(RestoredTrait.ItemType) = True
        RaiseEvent ItemsChanged(Me)
    End Sub

#End Region

    ''' <summary>
    ''' Renames a trait and rebuilds everything derived from it. "basedon" is filled only when
    ''' empty, so repeated renames keep the first full name. The composite "Name (ext)" is checked
    ''' against the owner's items of the same type. A clash with a different IDKey only warns, and
    ''' the rename still goes ahead.
    ''' </summary>
    Public Sub RenameItem(TargetItem As GCATrait, NewName As String, newExt As String, Optional SuppressWarning As Boolean = False, Optional SuppressChangeEvent As Boolean = False)
        Dim Type As Integer
        Dim OldName As String
        Dim NameAndExt As String
        Dim ExistingKey As Integer

        Type = CInt(TargetItem.ItemType)
        OldName = TargetItem.Name

        If TargetItem.TagItem("basedon") = "" Then
            TargetItem.TagItem("basedon") = TargetItem.FullName
        End If

        NameAndExt = NewName

        If Not newExt = "" Then NameAndExt &= " (" & newExt & ")"

        ExistingKey = TargetItem.Owner.ItemPositionByNameAndExt(NameAndExt, Type, 0)

        If Not ExistingKey = 0 AndAlso TargetItem.Owner.Items(ExistingKey).IDKey <> TargetItem.IDKey AndAlso Not SuppressWarning Then
            Notify("Name '" & NameAndExt & "' was already in use. A duplicate might now exist.", Priority.None)
        End If

        '(Clear bonuses, bonus affects links...)
        PushRecalcItems(TargetItem)
        ClearAffectsLinks(TargetItem)
        RemoveBonusesFromOwner(TargetItem)
        RemoveBonusesFromOwnerMods(TargetItem)
        RemoveTaboosFromOwner(TargetItem)

        CachedTokens.ClearTokensForItem(TargetItem)

        ' The trait is taken out of both collections before its name changes and added back
        ' afterwards, so the collections see it under its new name.
        Items.Remove(TargetItem.CollectionKey)
        ItemsByType(TargetItem.ItemType).Remove(TargetItem.CollectionKey)

        TargetItem.Name = NewName
        TargetItem.NameExt = newExt

        Items.Add(TargetItem)
        ItemsByType(TargetItem.ItemType).Add(TargetItem)

        TargetItem.Dirty = True

        RefreshList(TargetItem.ItemType) = True
        Dirty(TargetItem.ItemType) = True

        ' Tokens are cleared a second time after the rename, and only then are bonuses, taboos and
        ' links rebuilt, followed by Calculate and a trickle to dependent traits.
        CachedTokens.ClearTokensForItem(TargetItem)

        AddBonusesFromOwner(TargetItem)
        AddBonusesFromOwnerMods(TargetItem)
        AddTaboosFromOwner(TargetItem)
        CreateAffectsLinks(TargetItem)
        TargetItem.Calculate()
        PushTrickle(TargetItem)

        If Not SuppressChangeEvent Then RaiseEvent ItemsChanged(Me)
    End Sub

    ''' <summary>
    ''' Looks up the trait by collection key and defers to the trait overload; the key must exist in
    ''' Items.
    ''' </summary>
    Public Sub RenameItem(CollectionKey As String, NewName As String, newExt As String, Optional SuppressWarning As Boolean = False, Optional SuppressChangeEvent As Boolean = False)
        RenameItem(Items(CollectionKey), NewName, newExt, SuppressWarning, SuppressChangeEvent)
    End Sub
End Class
