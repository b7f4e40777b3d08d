' Keeps a character's traits and bonuses current, and finds traits by name. A saved
' conditional-bonus line is rebuilt into a Bonus, linked to the traits it changes, and those
' traits are queued. Text tests with word-boundary matching decide whether one trait's name
' appears in another trait's tags, modes, modifiers or bonus text. The Push* methods fill the
' shared RecalcItems queue, and TrickleRecalcItems drains it, calling Calculate on each trait and
' then on the character. The position lookups binary-search Items, so Items must stay sorted by
' lowercase name, then extension, then item type.
Partial Public Class GCACharacter
    Implements ITaggedObject

    ''' <summary>
    ''' Rebuilds one conditional bonus from a saved tag line. The bonus is kept only if its owner ID
    ''' resolves to a live object; otherwise it is silently dropped. It is given a temporary key,
    ''' linked to the traits it affects, and those traits are queued. PushRecalcBonus queues
    ''' whatever ItemsIAffect holds at that moment, so it has to run after
    ''' CreateConditionalAffectsLinks.
    ''' </summary>
    Public Sub AddConditionalFromSaved(ByVal tmpLine As String)
        Dim TagName() As String = New String(0) {}
        Dim TagValue() As String = New String(0) {}
        Dim tmpMod As Bonus
        Dim X As Integer
        Dim RootOwner As Object = Nothing
        Dim tmpOwnerID As Long
        Dim PrepOK As Boolean

        ReturnTagItems(tmpLine, TagName, TagValue)
        tmpMod = New Bonus

        ' Slot 0 of the tag arrays is never read. Tag names not listed below are ignored.
        For X = 1 To UBound(TagName)
            Select Case TagName(X)
                Case "ownerid"
                    Dim tmpTag As String = TagValue(X)
                    ' A saved owner ID may carry the collection-key prefix, e.g. "k42" becomes 42.
                    ' CLng raises an error if the rest is not numeric.
                    If Left(tmpTag, 1) = "k" Then
                        tmpTag = Mid(tmpTag, 2)
                    End If
                    tmpOwnerID = CLng(tmpTag)
                Case "targetprefix"
                    tmpMod.TargetPrefix = TagValue(X)
                Case "targetname"
                    tmpMod.TargetName = TagValue(X)
                Case "targetext"
                    tmpMod.TargetExt = TagValue(X)
                Case "targettag"
                    tmpMod.TargetTag = TagValue(X)
                Case "targettype"
                    ' The saved value is an old list number, mapped to the current trait type.
                    tmpMod.TargetType = ReturnGCA5TypeFromGCA4ListNum(CInt(Val(TagValue(X))))
                Case "bonus", "bonuspart"
                    tmpMod.BonusPart = TagValue(X)
                Case "affects"
                    tmpMod.Affects = TagValue(X)
                Case "upto"
                    tmpMod.Upto = TagValue(X)
                Case "value"
                    ' Val yields 0 for non-numeric text, so a bad value becomes a zero bonus
                    ' rather than an error.
                    tmpMod.Value = Val(TagValue(X))
                Case "stringvaluetext"
                    tmpMod.StringValueText = TagValue(X)
                Case "stringvalue"
                    tmpMod.StringValue = TagValue(X)
                Case "bonustype"
                    tmpMod.BonusType = CInt(Val(TagValue(X)))
                Case "notes"
                    tmpMod.Notes = TagValue(X)
                Case "listas"
                    tmpMod.ListAs = TagValue(X)
                Case "fullbonustext"
                    tmpMod.FullBonusText = TagValue(X)
            End Select
        Next

        PrepOK = False
        ' With no ownerid tag, tmpOwnerID stays 0 and the lookup decides whether that is accepted.
        PrepOK = GetObjectFromIDKey(tmpOwnerID, RootOwner)

        If PrepOK Then
            tmpMod.Owner = RootOwner
            tmpMod.IDKey = NewKeyTemp()
            Conditionals.Add(tmpMod)
            CreateConditionalAffectsLinks(tmpMod)
            PushRecalcBonus(tmpMod)
        End If
    End Sub

    Public Function NewKey() As Long
        ' pLastKey stores the result, so the next call continues from the newest key.
        pLastKey = MyOwner.NextTraitKey(pLastKey)
        Return pLastKey
    End Function

    Public Function NewKeyTemp() As Long
        Return NewTempKey()
    End Function

    ''' <summary>
    ''' Returns the 1-based position of the first match of LookForThisText at or after StartingAt
    ''' that has no letter directly before or after it. Digits, punctuation and whitespace count as
    ''' boundaries. Returns 0 when there is none. Example: "st" in "cost+st" first matches at 3,
    ''' which is rejected because "o" precedes it. The search resumes at 4 and finds 6, preceded by
    ''' "+", so the result is 6.
    ''' </summary>
    Private Function ThisIsUniqueInThatAt(ByVal StartingAt As Integer, ByVal LookForThisText As String, ByVal InThatText As String) As Integer
        Dim BeforeChar As String
        Dim AfterChar As String
        Dim LastPosOfLocalLook As Integer
        Dim LastPosInThat As Integer
        Dim InStrThat As Integer

        LastPosOfLocalLook = Len(LookForThisText)
        LastPosInThat = Len(InThatText)

        ' A start past the end, or an empty text or pattern, means no match.
        If StartingAt > LastPosInThat Then Return 0
        If InThatText = "" OrElse LookForThisText = "" Then Return 0
        InStrThat = InStr(StartingAt, InThatText, LookForThisText)
        Do Until InStrThat <= 0
            ' The after-character check applies only when text follows the match. A match ending
            ' the string passes this check.
            If InStrThat + LastPosOfLocalLook <= LastPosInThat Then
                AfterChar = Mid(InThatText, InStrThat + LastPosOfLocalLook, 1)
                ' The empty branch lets whitespace fall through as a valid boundary.
                If String.IsNullOrWhiteSpace(AfterChar) Then
                ElseIf Char.IsLetter(CChar(AfterChar)) Then
                    InStrThat = InStr(InStrThat + 1, InThatText, LookForThisText)
                    Continue Do
                End If
            End If
            ' A match at position 1 has no preceding character to test.
            If InStrThat - 1 > 0 Then
                BeforeChar = Mid(InThatText, InStrThat - 1, 1)
                If String.IsNullOrWhiteSpace(BeforeChar) Then
                ElseIf Char.IsLetter(CChar(BeforeChar)) Then
                    InStrThat = InStr(InStrThat + 1, InThatText, LookForThisText)
                    Continue Do
                End If
            End If
            Exit Do
        Loop
        Return InStrThat
    End Function

    ''' <summary>
    ''' Decides whether ThatItem depends on ThisItem. Fixed cases come first: an equal name, and the
    ''' named combat values matched against damage, block or parry tags. Next, every tag value and
    ''' mode tag is searched for ThisItem's name, or for a stat's symbol. For a stat, a skill or
    ''' spell type whose default stat prefix equals the stat's name also counts. Last come
    ''' ThatItem's modifiers. The first hit returns True at once.
    ''' </summary>
    Public Function ThisItemAffectsThatItem(ByVal ThisItem As GCATrait, ByVal ThatItem As GCATrait) As Boolean
        Dim Result As Boolean
        Dim LookHere As Integer
        Dim InThatTagList As Dictionary(Of String, String)
        Dim ThisItemName As String = ""
        Dim ThisItemOtherName As String = ""
        Dim ThisModName As String
        Dim ModDone As Boolean

        ThisItemName = ThisItem.LCaseName
        If ThisItemName = ThatItem.LCaseName Then Return True
        If ThisItemName = "damage base" AndAlso ThatItem.TagDict_ContainsTag("damage") Then Return True
        If ThisItemName = "block" AndAlso ThatItem.TagItem("blockat") <> "" Then Return True
        If ThisItemName = "parry" AndAlso ThatItem.TagItem("parryat") <> "" Then Return True
        If ThisItemName = "striking st" Then
            If ThatItem.TagItem("damage") <> "" Then Return True
            If ThatItem.TagItem("parry") <> "" Then Return True
        End If
        If ThisItem.ItemType = TraitTypes.Stats Then
            ' A stat may also be referred to by its symbol tag. The symbol is left blank when it
            ' equals the name, so the same search is not run twice.
            ThisItemOtherName = ThisItem.TagItem("symbol").ToLower
            If ThisItemOtherName = ThisItemName Then ThisItemOtherName = ""
        End If
        Result = False
        InThatTagList = ThatItem.TagDictionary
        ' Each mode tag name is added with its value gathered across all modes, so mode-specific
        ' text is searched as well.
        If ThatItem.Modes.Count > 0 Then
            For Each ModeName As String In ModeTags
                Dim TmpTagList As String = ThatItem.Modes.AllModesGetTag(ModeName)
                InThatTagList.Add(ModeName, TmpTagList)
            Next
        End If
        For Each TagName As KeyValuePair(Of String, String) In InThatTagList
            ' Only tag values are searched, lowercased, never tag names.
            ThisModName = TagName.Value.ToLower
            If ThisItem.ItemType = TraitTypes.Stats Then
                If ThisItemName = "st" Then
                    LookHere = ThisIsUniqueInThatAt(1, ThisItemName, ThisModName)
                    Do Until LookHere <= 0
                        ' An "st:" occurrence is treated as a prefix, not a reference to the stat,
                        ' so the search moves past it. The phrases below are skipped the same way.
                        If Mid(ThisModName, LookHere, 3) = "st:" Then
                            LookHere = ThisIsUniqueInThatAt(LookHere + 1, ThisItemName, ThisModName)
                        ElseIf LookHere > 4 AndAlso Mid(ThisModName, LookHere - 4, 6) = "ing st" Then
                            LookHere = ThisIsUniqueInThatAt(LookHere + 1, ThisItemName, ThisModName)
                        ElseIf LookHere > 4 AndAlso Mid(ThisModName, LookHere - 4, 6) = "arm st" Then
                            LookHere = ThisIsUniqueInThatAt(LookHere + 1, ThisItemName, ThisModName)
                        ElseIf LookHere > 7 AndAlso Mid(ThisModName, LookHere - 7, 9) = " to st:st" Then
                            LookHere = ThisIsUniqueInThatAt(LookHere + 1, ThisItemName, ThisModName)
                        ElseIf LookHere > 3 AndAlso Mid(ThisModName, LookHere - 3, 5) = "tk st" Then
                            LookHere = ThisIsUniqueInThatAt(LookHere + 1, ThisItemName, ThisModName)
                        Else
                            ModDone = True
                            Return ModDone
                        End If
                    Loop
                ElseIf ThisItemName = "ht" Then
                    LookHere = ThisIsUniqueInThatAt(1, ThisItemName, ThisModName)
                    Do Until LookHere <= 0
                        ' For "ht", only the " to st:ht" phrase is excluded.
                        If LookHere > 7 AndAlso Mid(ThisModName, LookHere - 7, 9) = " to st:ht" Then
                            LookHere = ThisIsUniqueInThatAt(LookHere + 1, ThisItemName, ThisModName)
                        Else
                            ModDone = True
                            Return ModDone
                        End If
                    Loop
                Else
                    If ThisIsUniqueInThatAt(1, ThisItemName, ThisModName) > 0 Then
                        ModDone = True
                        Return ModDone
                    End If
                End If
            Else
                If ThisIsUniqueInThatAt(1, ThisItemName, ThisModName) > 0 Then
                    ModDone = True
                    Return ModDone
                End If
            End If
            If Not Result AndAlso ThisItemOtherName <> "" Then
                If ThisIsUniqueInThatAt(1, ThisItemOtherName, ThisModName) > 0 Then
                    ModDone = True
                    Return ModDone
                End If
            End If
        Next
        ' A skill or spell depends on a stat when its "type" tag names a SkillTypes entry whose
        ' DefaultStat prefix equals this stat's lowercase name. Only the first entry with a
        ' matching name is checked.
        If Not Result AndAlso ThisItem.ItemType = TraitTypes.Stats Then
            Select Case ThatItem.ItemType
                Case TraitTypes.Skills, TraitTypes.Spells
                    ThisModName = ThatItem.TagItem("type")
                    For Each Scost As SkillCosts In SkillTypes
                        If Scost.Name = ThisModName Then
                            Dim TmpPref As String = ""
                            Dim TmpName As String = ""
                            SepNameAndPrefix(Scost.DefaultStat, TmpName, TmpPref)
                            If ThisItemName <> TmpPref.ToLower Then Exit For
                            ModDone = True
                            Return ModDone
                        End If
                    Next
            End Select
        End If
        ' Falls back to a recursive search of ThatItem's modifiers.
        If Not Result Then Result = TrickleThruModsAffected(ThatItem, ThisItemName)
        Return Result
    End Function

    ''' <summary>
    ''' Applies the same name, symbol and exclusion rules as ThisItemAffectsThatItem to one bonus's
    ''' text. It uses the bonus part, or the full bonus text when the bonus is a "gains" bonus.
    ''' </summary>
    Public Function ThisItemAffectsThatBonus(ByVal ThisItem As GCATrait, ByVal ThatBonus As Bonus) As Boolean
        Dim Result As Boolean
        Dim LookHere As Integer
        Dim ThisItemName As String = ""
        Dim ThisItemOtherName As String = ""
        Dim ThisBonusName As String

        ThisItemName = ThisItem.LCaseName
        If ThisItem.ItemType = TraitTypes.Stats Then
            ThisItemOtherName = LCase(ThisItem.TagItem("symbol"))
            If ThisItemOtherName = ThisItemName Then ThisItemOtherName = ""
        End If
        Result = False
        ' The ten-underscore lead-in makes every match start at position 11 or later. That keeps
        ' LookHere-7 and the other Mid starts positive without the guards the item version needs.
        ' Underscores are not letters, so a name at the real start still passes the boundary test.
        ThisBonusName = "__________" & LCase(ThatBonus.BonusPart)
        If ThatBonus.IsGains Then
            ThisBonusName = "__________" & LCase(ThatBonus.FullBonusText)
        End If
        If ThisItem.ItemType = TraitTypes.Stats Then
            If ThisItemName = "st" Then
                LookHere = ThisIsUniqueInThatAt(1, ThisItemName, ThisBonusName)
                Do Until LookHere <= 0
                    If Mid(ThisBonusName, LookHere, 3) = "st:" Then
                        LookHere = ThisIsUniqueInThatAt(LookHere + 1, ThisItemName, ThisBonusName)
                    ElseIf Mid(ThisBonusName, LookHere - 4, 6) = "ing st" Then
                        LookHere = ThisIsUniqueInThatAt(LookHere + 1, ThisItemName, ThisBonusName)
                    ElseIf Mid(ThisBonusName, LookHere - 4, 6) = "arm st" Then
                        LookHere = ThisIsUniqueInThatAt(LookHere + 1, ThisItemName, ThisBonusName)
                    ElseIf Mid(ThisBonusName, LookHere - 7, 9) = " to st:st" Then
                        LookHere = ThisIsUniqueInThatAt(LookHere + 1, ThisItemName, ThisBonusName)
                    ElseIf Mid(ThisBonusName, LookHere - 3, 5) = "tk st" Then
                        LookHere = ThisIsUniqueInThatAt(LookHere + 1, ThisItemName, ThisBonusName)
                    Else
                        Result = True
                        Exit Do
                    End If
                Loop
            ElseIf ThisItemName = "ht" Then
                LookHere = ThisIsUniqueInThatAt(1, ThisItemName, ThisBonusName)
                Do Until LookHere <= 0
                    If LookHere > 7 AndAlso Mid(ThisBonusName, LookHere - 7, 9) = " to st:ht" Then
                        LookHere = ThisIsUniqueInThatAt(LookHere + 1, ThisItemName, ThisBonusName)
                    Else
                        Result = True
                        Exit Do
                    End If
                Loop
            Else
                If ThisIsUniqueInThatAt(1, ThisItemName, ThisBonusName) > 0 Then
                    Result = True
                End If
            End If
        Else
            If ThisIsUniqueInThatAt(1, ThisItemName, ThisBonusName) > 0 Then
                Result = True
            End If
        End If
        If Not Result AndAlso ThisItemOtherName <> "" Then
            If ThisIsUniqueInThatAt(1, ThisItemOtherName, ThisBonusName) > 0 Then
                Result = True
            End If
        End If
        Return Result
    End Function

    ''' <summary>
    ''' Queues everything that depends on CurOwner, then recalculates the queue at once.
    ''' </summary>
    Public Sub PushTrickle(ByVal CurOwner As GCATrait)

        PushRecalcItems(CurOwner)
        TrickleRecalcItems()

    End Sub

    Public Sub PushRecalcStack(ByVal newItem As GCATrait)
        ' A trait is queued only if RecalcItems does not already report its CollectionKey.
        If Not RecalcItems.Contains(newItem.CollectionKey) Then
            RecalcItems.Add(newItem)
        End If
    End Sub

    Public Sub TrickleRecalcItems()
        ' Static, so it keeps its value between calls for this character. If a Calculate below
        ' starts another trickle, the nested call returns at once, and anything it queued is
        ' handled by this outer loop.
        Static Trickling As Boolean = False
        Dim CurTrait As GCATrait

        If Trickling Then Exit Sub
        Trickling = True
        ' Always takes entry 1, so traits are calculated in the order queued. Traits queued during
        ' a Calculate are picked up by the same loop.
        Do Until RecalcItems.Count = 0
            If RecalcItems.Item(1) Is Nothing Then
                RecalcItems.Remove(1)
            Else
                CurTrait = RecalcItems.Item(1)
                RecalcItems.Remove(1)
                CurTrait.Calculate()
            End If
        Loop
        ' The character-level Calculate runs only after every queued trait is done.
        Calculate()
        Trickling = False
        FirstToucher = Nothing
        ' A pending display change is applied through the DisplayDirty property only after the
        ' whole trickle finishes.
        If pDisplayDirty Then DisplayDirty = True
    End Sub

    ''' <summary>
    ''' Depth-first search: true if ChangedName appears as a word in any modifier's tag list, or in
    ''' those of its nested modifiers. Recursion stops at the first hit.
    ''' </summary>
    Public Function TrickleThruModsAffected(ByVal CurOwner As IModifiableObject, ByVal ChangedName As String) As Boolean
        Dim X As Integer
        Dim Result As Boolean = False
        Dim ModList As String
        Dim LocalLook As String
        If CurOwner.Mods.Count = 0 Then Return False
        LocalLook = LCase(ChangedName)
        For X = 1 To CurOwner.Mods.Count
            ModList = LCase(CurOwner.Mods.Item(X).TagList)
            If ThisIsUniqueInThatAt(1, LocalLook, ModList) > 0 Then
                Return True
            End If
            Result = TrickleThruModsAffected(CurOwner.Mods.Item(X), ChangedName)
            If Result Then Exit For
        Next
        Return Result
    End Function

    ''' <summary>
    ''' Queues every trait this bonus affects, skipping those already queued.
    ''' </summary>
    Public Sub PushRecalcBonus(ByVal newBonus As Bonus)
        Dim BonusItem As Integer

        For BonusItem = 1 To newBonus.ItemsIAffect.Count
            If Not RecalcItems.Contains(newBonus.ItemsIAffect.Item(BonusItem).CollectionKey) Then
                RecalcItems.Add(newBonus.ItemsIAffect.Item(BonusItem))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Collects every trait whose value may change when newItem changes: its direct Affects list,
    ''' the items listed in its pkids tag, its children, the traits changed by bonuses and
    ''' conditionals it owns, and the root owners of bonuses and conditionals it affects. It only
    ''' queues them; TrickleRecalcItems does the calculation.
    ''' </summary>
    Public Sub PushRecalcItems(ByVal newItem As GCATrait)
        Dim X As Integer
        Dim BaseOwner As ICollectibleObject
        Dim TmpItem As GCATrait

        Dim CurBonus As Bonus
        Dim RootOwner As GCATrait
        Dim TmpItemID As String = ""
        Dim TmpAffectsItemCkey As String = ""
        For X = 1 To newItem.Affects.Count
            If Not RecalcItems.Contains(newItem.Affects.Item(X).CollectionKey) Then
                RecalcItems.Add(newItem.Affects.Item(X))
            End If
        Next X
        TmpItemID = newItem.TagItem("pkids")
        If TmpItemID <> "" Then
            Dim ItemArray() As String = New String(0) {}
            ItemArray = ParseArray(TmpItemID, ",", ParserMatch.None)
            For X = 1 To UBound(ItemArray)
                ' Each comma-separated id becomes a collection key by prefixing "k", e.g. "12"
                ' becomes "k12". Ids not in Items are skipped.
                TmpAffectsItemCkey = "k" & ItemArray(X)
                If Items.Contains(TmpAffectsItemCkey) AndAlso Not RecalcItems.Contains(Items.Item(TmpAffectsItemCkey).CollectionKey) Then
                    RecalcItems.Add(Items.Item(TmpAffectsItemCkey))
                End If
            Next
        End If
        For Each TmpItem In newItem.Children
            If Not RecalcItems.Contains(TmpItem.CollectionKey) Then
                RecalcItems.Add(TmpItem)
            End If
        Next
        For Each CurBonus In Bonuses
            BaseOwner = CType(CurBonus.Owner, ICollectibleObject)
            ' Matches a bonus to newItem by owner IDKey. Traits it affects are added here without
            ' the duplicate check used elsewhere.
            If BaseOwner.IDKey = newItem.IDKey Then
                For Each TmpItem In CurBonus.ItemsIAffect
                    RecalcItems.Add(TmpItem)
                Next TmpItem
            End If
        Next CurBonus
        For Each CurBonus In Conditionals
            BaseOwner = CType(CurBonus.Owner, ICollectibleObject)
            If BaseOwner.IDKey = newItem.IDKey Then
                For Each TmpItem In CurBonus.ItemsIAffect
                    RecalcItems.Add(TmpItem)
                Next TmpItem
            End If
        Next CurBonus
        For X = 1 To newItem.AffectsBonuses.Count
            ' When newItem feeds a bonus, the trait at the root of that bonus's ownership is
            ' queued, not the bonus itself.
            RootOwner = RootOwnerItem(newItem.AffectsBonuses.Item(X))
            If Not RecalcItems.Contains(RootOwner.CollectionKey) Then
                RecalcItems.Add(RootOwner)
            End If
        Next X
        For X = 1 To newItem.AffectsConditionals.Count
            RootOwner = RootOwnerItem(newItem.AffectsConditionals.Item(X))
            If Not RecalcItems.Contains(RootOwner.CollectionKey) Then
                RecalcItems.Add(RootOwner)
            End If
        Next X
    End Sub

    ''' <summary>
    ''' Returns Nothing when the position lookup finds no match.
    ''' </summary>
    Public Function ItemByNameAndExt(ByVal ItemNameAndExt As String,
                                     Optional ByVal TypeWanted As Integer = 0,
                                     Optional ByVal StartPos As Integer = 0) As GCATrait
        Dim CurPos As Integer

        CurPos = ItemPositionByNameAndExt(ItemNameAndExt, TypeWanted, StartPos)
        If CurPos > 0 Then
            Return Items.Item(CurPos)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Returns the 1-based position in Items of the first entry, at or after StartPos, whose
    ''' lowercase name and extension match. With a nonzero TypeWanted, the item type must match too.
    ''' Returns 0 when none matches. A binary search finds some match, and a backward walk moves to
    ''' the first of any equal run. For a typed search, an earlier item in that list's substitution
    ''' set may replace the result, or supply one when the search failed.
    ''' </summary>
    Public Function ItemPositionByNameAndExt(  _
                         ByVal ItemNameAndExt As String,
                         Optional ByVal TypeWanted As Integer = 0,
                         Optional ByVal StartPos As Integer = 0) As Integer
        Dim CurName As String
        Dim CurExt As String
        Dim CurType As Integer
        Dim CompRes As Integer
        Dim MidPos As Integer
        Dim EndPos As Integer
        Dim BeginPos As Integer
        Dim LocalSearchName As String = ""
        Dim LocalSearchExt As String = ""
        Dim LocalSearchType As Integer
        Dim ReturnPos As Integer
        Dim ListPrefix As String
        Dim LookPos As Integer
        Dim ParentPos As Integer
        Dim SubList As Collection
        Dim CurItem As GCATrait

        ' StartPos 0 means the whole list; a positive StartPos is also the lower bound of the
        ' search.
        If StartPos = 0 Then StartPos = 1
        BeginPos = StartPos
        EndPos = Items.Count
        If EndPos < BeginPos Then Return 0
        Call SepNameAndExt(ItemNameAndExt, LocalSearchName, LocalSearchExt)
        LocalSearchName = LCase(LocalSearchName)
        LocalSearchExt = LCase(LocalSearchExt)
        LocalSearchType = TypeWanted
        Do
            ' Integer midpoint, e.g. BeginPos 1 and EndPos 10 give 5. It is computed before the
            ' empty-range test, but not used when the range is empty.
            MidPos = (BeginPos + EndPos) \ 2 '½ (BeginPos; EndPos)
            If EndPos < BeginPos Then
                ReturnPos = 0
                Exit Do
            End If
            CurName = Items.Item(MidPos).LCaseName
            CurExt = Items.Item(MidPos).LCaseNameExt
            CurType = Items.Item(MidPos).ItemType
            CompRes = StrComp(LocalSearchName, CurName)
            If CompRes > 0 Then
                BeginPos = MidPos + 1
            ElseIf CompRes < 0 Then
                EndPos = MidPos - 1
            Else
                CompRes = StrComp(LocalSearchExt, CurExt)
                If CompRes > 0 Then
                    BeginPos = MidPos + 1
                ElseIf CompRes < 0 Then
                    EndPos = MidPos - 1
                Else
                    If TypeWanted <> 0 Then
                        ' Type is the third sort key, so it steers the search like name and
                        ' extension do.
                        If LocalSearchType > CurType Then
                            BeginPos = MidPos + 1
                        ElseIf LocalSearchType < CurType Then
                            EndPos = MidPos - 1
                        Else
                            ReturnPos = MidPos
                            Exit Do
                        End If
                    Else
                        ReturnPos = MidPos
                        Exit Do
                    End If
                End If
            End If
        Loop
        If ReturnPos > 0 Then
            With Items
                EndPos = ReturnPos
                ' Equal entries sit together, so stepping back finds the first. E.g. matches at 7,
                ' 8 and 9 with the search landing on 8 return 7. The walk stops at StartPos.
                For MidPos = EndPos To StartPos Step -1
                    CurName = .Item(MidPos).LCaseName
                    CurExt = .Item(MidPos).LCaseNameExt
                    CurType = .Item(MidPos).ItemType
                    If LocalSearchName <> CurName Then
                        Exit For
                    ElseIf LocalSearchExt <> CurExt Then
                        Exit For
                    ElseIf TypeWanted <> 0 AndAlso LocalSearchType <> CurType Then
                        Exit For
                    Else
                        ReturnPos = MidPos
                    End If
                Next
            End With
        End If
        If TypeWanted <> 0 Then
            LookPos = 0
            ' Count+1 stands for "no substitute found".
            ParentPos = Items.Count + 1
            ' A bare ":" means the type has no list prefix, so no substitution lookup is made.
            ListPrefix = ReturnListPrefix(TypeWanted) & ":"
            If ListPrefix <> ":" Then
                ' The key is built from the caller's combined name-and-extension text, lowercased,
                ' not from the split parts.
                ListPrefix = ListPrefix & ItemNameAndExt
                ListPrefix = ListPrefix.ToLower
                If Substitutions.ContainsKey(ListPrefix) Then
                    SubList = Substitutions.Item(ListPrefix)
                    For Each CurItem In SubList
                        LookPos = Items.IndexOf(CurItem.CollectionKey)
                        ' Keeps the earliest substitute at or after StartPos.
                        If LookPos >= StartPos AndAlso LookPos < ParentPos Then ParentPos = LookPos
                    Next
                    If ReturnPos > 0 Then
                        ' E.g. a direct match at 20 and a substitute at 12 return 12.
                        If ParentPos < ReturnPos AndAlso ParentPos > 0 Then ReturnPos = ParentPos
                    ElseIf ParentPos > 0 AndAlso ParentPos <= Items.Count Then
                        ReturnPos = ParentPos
                    End If
                End If
            End If
        End If
        ItemPositionByNameAndExt = ReturnPos
    End Function

    ''' <summary>
    ''' Finds the first position at or after StartPos whose lowercase name matches, ignoring the
    ''' extension entirely. The binary search uses names only. The walk back finds the start of the
    ''' equal run, then a forward scan returns the first entry of the wanted type. TypeWanted 0
    ''' takes any type. Returns 0 when no entry of that name has that type.
    ''' </summary>
    Public Function ItemPositionByNameOnly(  _
                         ByVal ItemNameAndExt As String,
                         Optional ByVal TypeWanted As Integer = 0,
                         Optional ByVal StartPos As Integer = 0 _
                         ) As Integer
        Dim CurName As String
        Dim CurType As Integer
        Dim CompRes As Integer
        Dim MidPos As Integer
        Dim EndPos As Integer
        Dim BeginPos As Integer
        Dim LocalSearchName As String = ""
        Dim LocalSearchExt As String = ""
        Dim LocalSearchType As Integer
        Dim ReturnPos As Integer
        Dim LookPos As Integer
        Dim EndLookPos As Integer

        If StartPos = 0 Then StartPos = 1
        BeginPos = StartPos
        EndPos = Items.Count
        If EndPos < BeginPos Then Return 0
        Call SepNameAndExt(ItemNameAndExt, LocalSearchName, LocalSearchExt)
        LocalSearchName = LocalSearchName.ToLower
        LocalSearchType = TypeWanted
        Do
            MidPos = (BeginPos + EndPos) \ 2 '½ (BeginPos; EndPos)
            If EndPos < BeginPos Then
                ReturnPos = 0
                Exit Do
            End If
            CurName = Items.Item(MidPos).LCaseName
            CurType = Items.Item(MidPos).ItemType
            CompRes = StrComp(LocalSearchName, CurName)
            If CompRes > 0 Then
                BeginPos = MidPos + 1
            ElseIf CompRes < 0 Then
                EndPos = MidPos - 1
            Else
                ReturnPos = MidPos
                Exit Do
            End If
        Loop
        If ReturnPos > 0 Then
            EndLookPos = ReturnPos
            For LookPos = EndLookPos To StartPos Step -1
                CurName = Items.Item(LookPos).LCaseName
                If LocalSearchName <> CurName Then
                    Exit For
                Else
                    ReturnPos = LookPos
                End If
            Next
        End If
        If ReturnPos > 0 Then
            BeginPos = ReturnPos
            EndPos = Items.Count
            ' Cleared so that a name match with the wrong type ends up returning 0.
            ReturnPos = 0
            With Items
                For MidPos = BeginPos To EndPos
                    CurName = .Item(MidPos).LCaseName
                    CurType = .Item(MidPos).ItemType
                    If LocalSearchName = CurName Then
                        If LocalSearchType = CurType OrElse LocalSearchType = 0 Then
                            ReturnPos = MidPos
                            Exit For
                        End If
                    End If
                Next
            End With
        End If
        ItemPositionByNameOnly = ReturnPos
    End Function

    ''' <summary>
    ''' Linear scan, since Items is not sorted by symbol. The type is compared directly, so
    ''' TypeWanted 0 matches only items whose type value is 0. Symbols compare lowercase, and the
    ''' result is 0 when nothing matches.
    ''' </summary>
    Public Function ItemPositionBySymbol(ByVal Symbol As String,
                                         Optional ByVal TypeWanted As Integer = 0,
                                         Optional ByVal StartPos As Integer = 0) As Integer
        Dim CurType As Integer
        Dim EndPos As Integer
        Dim BeginPos As Integer
        Dim LookPos As Integer
        Dim PairPos As Integer
        Dim LocalSymbol As String
        Dim CurSymbol As String

        If StartPos = 0 Then StartPos = 1
        BeginPos = StartPos
        EndPos = Items.Count
        If EndPos < BeginPos Then Return 0
        LocalSymbol = Symbol.ToLower
        With Items
            For LookPos = BeginPos To EndPos
                CurType = .Item(LookPos).ItemType
                If TypeWanted = CurType Then
                    CurSymbol = .Item(LookPos).TagItem("symbol").ToLower
                    If LocalSymbol = CurSymbol Then
                        PairPos = LookPos
                        Exit For
                    End If
                End If
            Next
        End With
        ItemPositionBySymbol = PairPos
    End Function

End Class
