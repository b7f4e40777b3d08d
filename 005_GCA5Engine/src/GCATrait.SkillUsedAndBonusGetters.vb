' Works out derived values for a trait from its tags and from the owner's other items, and records
' human-readable bonus notes in BonusListCollection as it goes. privCalcCharSkillUsed reads the
' "skillused" tag, which has one "|"-separated segment per damage mode. For each mode it picks the
' best (or worst) matching skill, spell or stat, then derives a skill score and a parry score, and
' stores these as "|"-joined strings in the charskill* and charparryscore tags. privCalcParryAt
' writes the parrylevel, parryatbonus and parryatmult tags. privCalcCharSkillUsed reads
' parryatbonus and parryatmult from the chosen item, so it sees whatever values that item's last
' parry calculation stored. The remaining functions convert points to levels, toggle
' optional-specialty status, and total the adder, multiplier or string bonuses aimed at a named
' tag.
Imports System.Collections.Specialized

Partial Public Class GCATrait
    Implements ITaggedObject, ICollectibleObject, IModifiableObject

#Region "Public Vars"
#End Region


    ''' <summary>
    ''' Rebuilds charskillscore, charskillused, charskillusedkey and charparryscore, one
    ''' "|"-separated entry per mode, in the same order as the "skillused" segments. Sets Dirty only
    ''' when the skill score or skill-used string differs from the value it had before this run.
    ''' </summary>
    Private Sub privCalcCharSkillUsed()
        Dim CharSkilledModeWithHighScore As Integer
        Dim CharSkilledBy As String
        Dim AllCharSkilledBy() As String
        Dim AllCharSkilledByHighScore() As Double
        Dim AllCharSkilledByKey() As String
        Dim I As Integer
        Dim ItemToParse As String
        Dim SkilledByName As String
        Dim ListInUse As Integer
        Dim ItemFound As Integer

        Dim CharSkilledModeWithHighScoreName As String = ""
        Dim AllCharSkilledByScoreString As String = ""
        Dim AllCharSkilledByScore As String = ""
        Dim CharSkilledByString As String = ""
        Dim AllCharSkilledByKeyString As String = ""
        Dim CharParryWithHighLevel As String = ""

        Dim ErrorString As String
        Dim skiplefty As Boolean
        Dim skiprighty As Boolean
        Dim PrevCharSkillScore As String
        Dim PrevCharSkillUsed As String
        Dim ParsedCharSkilledBy As Parser
        Dim LeftAdjs() As String
        Dim RightAdjs() As String
        Dim CharParryTag As String

        Dim ModeMult As Double
        Dim ModeAdd As Double
        Dim AllCharFencingPenalty() As Integer
        Dim CurCharFencingPenalty As Integer
        Dim CharParryIsUnbalanced As Boolean = False
        Dim CharParryIsFencing As Boolean
        Dim WorstUsed As Boolean
        Dim MinSTTagItem As String
        Dim InstTagItem As String
        Dim ModinST As Integer
        Dim MinST As Double
        Dim MinSTBasedOn As String
        Dim InQuotesPos As Integer
        Dim ParryAdj As Integer
        Dim ParryItemIndex As Integer
        Dim ParryOfSkilledBy As String = ""
        Dim ParryAtBonus As Double
        Dim ParryAtMult As Double
        Dim ThisScore As Double
        Dim ParryAtTxt As String
        Dim ModeScoreAdjString As String = ""
        Dim LeftyModeScore As Double
        Dim AllCharSkilledByScoreNum() As Double
        Dim ModeParryAdjString As String = ""
        Dim LeftyModeParry As Double
        Dim AllCharParryScoreNum() As Double
        Dim RelatedList As String = ""
        Dim CharParrySkillUsed As String
        Dim ParryAtItem As String
        Dim ReachTagItem As String

        CharParryIsFencing = False
        ParsedCharSkilledBy = New Parser
        WorstUsed = False

        ' Keeps the old values so the end of the method can tell whether anything changed.
        PrevCharSkillScore = TagItem("charskillscore")
        PrevCharSkillUsed = TagItem("charskillused")
        skiprighty = False
        skiplefty = False
        ' When no bonus targets skillscore or parryscore, the per-mode bonus lookup is skipped and
        ' the defaults set inside the loop (bonus 0, factor 1) are used.
        If HasBonusAffectingTag("skillscore") Then
            skiprighty = True
        End If
        If HasBonusAffectingTag("parryscore") Then
            skiplefty = True
        End If

        ItemToParse = TagItem("skillused")
        ' With nothing to select from, every derived tag is removed so no stale results are left
        ' behind.
        If ItemToParse = "" Then
            DeleteTag("charskillscore")
            DeleteTag("charskillused")
            DeleteTag("charparryscore")
            Exit Sub
        End If

        ReDim LeftAdjs(0)
        ' Each "|" segment is one mode's list of candidates. The mode loops start at 1, so element
        ' 0 of these arrays is never read here.
        LeftAdjs = ParseArray(ItemToParse, "|", ParserMatch.Quotes)
        ReDim AllCharSkilledBy(UBound(LeftAdjs))
        ReDim AllCharSkilledByKey(UBound(LeftAdjs))
        ReDim AllCharSkilledByHighScore(UBound(LeftAdjs))
        ReDim AllCharSkilledByScoreNum(UBound(LeftAdjs))
        ReDim AllCharParryScoreNum(UBound(LeftAdjs))
        ReDim AllCharFencingPenalty(UBound(LeftAdjs))

        ReDim RightAdjs(0)
        For I = 1 To UBound(LeftAdjs)
            ' The mode name is used only in bonus notes. An unnamed mode is labelled by its
            ' number.
            CharSkilledModeWithHighScoreName = Modes.Mode(I).Name
            If CharSkilledModeWithHighScoreName = "" Then CharSkilledModeWithHighScoreName = I.ToString

            ModeAdd = 1
            LeftyModeScore = 0
            ModeMult = 1
            LeftyModeParry = 0
            If skiprighty = True Then
                ' LeftyModeScore receives the additive bonus and ModeAdd receives the factor. Both
                ' are later passed to CalcTagItemScore in the same positions that privCalcParryAt
                ' uses for bonus and multiplier.
                Call GetApplicableModeTargetTagBonuses(I, "skillscore", LeftyModeScore, ModeAdd, ModeScoreAdjString)
            End If
            If skiplefty = True Then
                Call GetApplicableModeTargetTagBonuses(I, "parryscore", LeftyModeParry, ModeMult, ModeParryAdjString)
            End If
            CharParryIsUnbalanced = False
            CharParryIsFencing = False
            ' Trailing flags are peeled off before the value is used as a number. "U" is tested
            ' first and "F" second, so "12FU" and "12F" both end up as "12", but in "12UF" only
            ' the F is removed.
            CharParryTag = DamageModeTagItem(I, "charparry")
            If UCase(Right(CharParryTag, 1)) = "U" Then
                CharParryIsUnbalanced = True
                CharParryTag = Left(CharParryTag, Len(CharParryTag) - 1)
            End If
            If UCase(Right(CharParryTag, 1)) = "F" Then
                CharParryIsFencing = True
                CharParryTag = Left(CharParryTag, Len(CharParryTag) - 1)
            End If

            CurCharFencingPenalty = 0
            ' The fencing penalty is read only for modes whose charparry carries the F flag.
            ' Otherwise it stays 0.
            If CharParryIsFencing = True Then
                ItemToParse = TagItem("charfencingpenalty")
                If ItemToParse <> "" Then
                    CurCharFencingPenalty = CInt(Val(ItemToParse))
                End If
            End If

            WorstUsed = False
            ' A "#worst" directive inverts the choice below, so the lowest-scoring candidate wins
            ' instead of the highest.
            If InStr(LeftAdjs(I).ToLower, "#worst") > 0 Then
                WorstUsed = True
                ReplaceAll(LeftAdjs(I), "#worst", "")
            End If

            ReDim RightAdjs(0)
            ' The comma-separated entries are the candidates for this mode. J records which entry
            ' won, and 0 means none has won yet.
            RightAdjs = ParseArray(LeftAdjs(I), ",", ParserMatch.Quotes)
            AllCharSkilledByHighScore(I) = 0
            CharSkilledModeWithHighScore = 0

            CharSkilledBy = ""
            CharParrySkillUsed = ""
            Dim J As Integer
            For J = 1 To UBound(RightAdjs)
                ItemToParse = ""
                ListInUse = 0
                ' A fully quoted entry is taken whole as the name, without looking for a trailing
                ' modifier.
                If InQuotes(RightAdjs(J)) = True Then
                    SkilledByName = RightAdjs(J)
                Else
                    ' Unquoted entries are split on + and -. Fields are glued back onto the name
                    ' until the first numeric field, and that field plus everything after it
                    ' becomes the modifier. For example, "Two-Handed Sword-4" gives the name
                    ' "Two-Handed Sword" and the modifier "-4".
                    ParsedCharSkilledBy.ParseWithMatching(RightAdjs(J), "+-", ParserMatch.QuotesParens)
                    SkilledByName = ParsedCharSkilledBy.Field(1)

                    Dim K As Integer
                    For K = 2 To ParsedCharSkilledBy.NumFields
                        If ItemToParse = "" Then
                            If IsNumeric(ParsedCharSkilledBy.Field(K)) = True Then
                                ItemToParse = ItemToParse & ParsedCharSkilledBy.Sep(K - 1) & ParsedCharSkilledBy.Field(K)
                            Else
                                SkilledByName = SkilledByName & ParsedCharSkilledBy.Sep(K - 1) & ParsedCharSkilledBy.Field(K)
                            End If
                        Else
                            ItemToParse = ItemToParse & ParsedCharSkilledBy.Sep(K - 1) & ParsedCharSkilledBy.Field(K)
                        End If
                    Next K
                End If
                RemoveQuotes(SkilledByName)
                ' A prefix such as "SK:" is split off. When it names a list, the search below is
                ' limited to that list.
                SepNameAndPrefix(SkilledByName, RelatedList, SkilledByName)
                If RelatedList <> "" Then
                    ListInUse = ReturnListForPrefix(RelatedList)
                End If

                If ListInUse > 0 Then
                    ItemFound = 0
                    ParryItemIndex = 0

                    Do
                        ' Each pass resumes after the last hit, so every item sharing the name and
                        ' extension is considered. The loop ends when the lookup returns 0.
                        ParryItemIndex = MyOwner.ItemPositionByNameAndExt(SkilledByName, ListInUse, ParryItemIndex + 1)
                        If ParryItemIndex > 0 Then
                            ItemFound = -1
                            ThisScore = 0
                            If ListInUse = TraitTypes.Skills OrElse ListInUse = TraitTypes.Spells Then
                                ' The modifier is appended to the raw level and solved as one
                                ' expression, so level 14 with "-2" becomes "14-2", giving 12.
                                ' Lists other than skills, spells and stats score 0.
                                ThisScore = Solver(MyOwner.Items(ParryItemIndex).Level & ItemToParse, Me)
                            ElseIf ListInUse = TraitTypes.Stats Then
                                ThisScore = Solver(MyOwner.Items(ParryItemIndex).Score & ItemToParse, Me)
                            End If
                            If WorstUsed = True Then
                                If CharSkilledModeWithHighScore = 0 Then
                                    AllCharSkilledByHighScore(I) = ThisScore
                                    CharSkilledModeWithHighScore = J
                                    CharSkilledBy = MyOwner.Items(ParryItemIndex).CollectionKey
                                    CharParrySkillUsed = ItemToParse
                                Else
                                    If ThisScore < AllCharSkilledByHighScore(I) Then
                                        AllCharSkilledByHighScore(I) = ThisScore
                                        CharSkilledModeWithHighScore = J
                                        CharSkilledBy = MyOwner.Items(ParryItemIndex).CollectionKey
                                        CharParrySkillUsed = ItemToParse
                                    End If
                                End If
                            Else
                                ' The running best starts at 0 and only a strictly greater score
                                ' replaces it. A candidate scoring 0 or less is therefore never
                                ' chosen unless "#worst" is in effect, where the first hit is
                                ' always taken.
                                If ThisScore > AllCharSkilledByHighScore(I) Then
                                    AllCharSkilledByHighScore(I) = ThisScore
                                    CharSkilledModeWithHighScore = J
                                    CharSkilledBy = MyOwner.Items(ParryItemIndex).CollectionKey
                                    CharParrySkillUsed = ItemToParse
                                End If
                            End If
                        End If
                    Loop While ParryItemIndex > 0
                Else
                    ' Without a list prefix, the search tries skills first, then stats by name,
                    ' and then stats by symbol. Each fallback runs only if nothing was found yet.
                    ItemFound = 0
                    ParryItemIndex = 0

                    Do
                        ParryItemIndex = MyOwner.ItemPositionByNameAndExt(SkilledByName, TraitTypes.Skills, ParryItemIndex + 1)
                        If ParryItemIndex > 0 Then
                            ItemFound = -1
                            ListInUse = TraitTypes.Skills
                            ThisScore = Solver(MyOwner.Items(ParryItemIndex).Level & ItemToParse, Me)
                            If WorstUsed = True Then
                                If CharSkilledModeWithHighScore = 0 Then
                                    AllCharSkilledByHighScore(I) = ThisScore
                                    CharSkilledModeWithHighScore = J
                                    CharSkilledBy = MyOwner.Items(ParryItemIndex).CollectionKey
                                    CharParrySkillUsed = ItemToParse
                                Else
                                    If ThisScore < AllCharSkilledByHighScore(I) Then
                                        AllCharSkilledByHighScore(I) = ThisScore
                                        CharSkilledModeWithHighScore = J
                                        CharSkilledBy = MyOwner.Items(ParryItemIndex).CollectionKey
                                        CharParrySkillUsed = ItemToParse
                                    End If
                                End If
                            Else
                                If ThisScore > AllCharSkilledByHighScore(I) Then
                                    AllCharSkilledByHighScore(I) = ThisScore
                                    CharSkilledModeWithHighScore = J
                                    CharSkilledBy = MyOwner.Items(ParryItemIndex).CollectionKey
                                    CharParrySkillUsed = ItemToParse
                                End If
                            End If
                        End If
                    Loop While ParryItemIndex > 0

                    ' ItemFound holds 0 or -1, so Not flips it like a Boolean: Not 0 is -1 (True)
                    ' and Not -1 is 0.
                    If Not ItemFound Then
                        ParryItemIndex = MyOwner.ItemPositionByNameAndExt(SkilledByName, TraitTypes.Stats, 0)
                        If ParryItemIndex > 0 Then
                            ItemFound = -1
                            ListInUse = TraitTypes.Stats
                            ThisScore = Solver(MyOwner.Items(ParryItemIndex).Score & ItemToParse, Me)
                            If WorstUsed = True Then
                                If CharSkilledModeWithHighScore = 0 Then
                                    AllCharSkilledByHighScore(I) = ThisScore
                                    CharSkilledModeWithHighScore = J
                                    CharSkilledBy = MyOwner.Items(ParryItemIndex).CollectionKey
                                    CharParrySkillUsed = ItemToParse
                                Else
                                    If ThisScore < AllCharSkilledByHighScore(I) Then
                                        AllCharSkilledByHighScore(I) = ThisScore
                                        CharSkilledModeWithHighScore = J
                                        CharSkilledBy = MyOwner.Items(ParryItemIndex).CollectionKey
                                        CharParrySkillUsed = ItemToParse
                                    End If
                                End If
                            Else
                                If ThisScore > AllCharSkilledByHighScore(I) Then
                                    AllCharSkilledByHighScore(I) = ThisScore
                                    CharSkilledModeWithHighScore = J
                                    CharSkilledBy = MyOwner.Items(ParryItemIndex).CollectionKey
                                    CharParrySkillUsed = ItemToParse
                                End If
                            End If
                        End If
                    End If
                    If Not ItemFound Then
                        ParryItemIndex = MyOwner.ItemPositionBySymbol(SkilledByName, TraitTypes.Stats, 0)
                        If ParryItemIndex > 0 Then
                            ItemFound = -1
                            ListInUse = TraitTypes.Stats
                            ThisScore = Solver(MyOwner.Items(ParryItemIndex).Score & ItemToParse, Me)
                            If WorstUsed = True Then
                                If CharSkilledModeWithHighScore = 0 Then
                                    AllCharSkilledByHighScore(I) = ThisScore
                                    CharSkilledModeWithHighScore = J
                                    CharSkilledBy = MyOwner.Items(ParryItemIndex).CollectionKey
                                    CharParrySkillUsed = ItemToParse
                                Else
                                    If ThisScore < AllCharSkilledByHighScore(I) Then
                                        AllCharSkilledByHighScore(I) = ThisScore
                                        CharSkilledModeWithHighScore = J
                                        CharSkilledBy = MyOwner.Items(ParryItemIndex).CollectionKey
                                        CharParrySkillUsed = ItemToParse
                                    End If
                                End If
                            Else
                                If ThisScore > AllCharSkilledByHighScore(I) Then
                                    AllCharSkilledByHighScore(I) = ThisScore
                                    CharSkilledModeWithHighScore = J
                                    CharSkilledBy = MyOwner.Items(ParryItemIndex).CollectionKey
                                    CharParrySkillUsed = ItemToParse
                                End If
                            End If
                        End If
                    End If
                End If
            Next J
            ' No winner leaves empty entries for this mode, while the "|" positions for the
            ' remaining modes stay aligned.
            If CharSkilledModeWithHighScore = 0 Then
                AllCharSkilledBy(I) = ""
                AllCharSkilledByHighScore(I) = 0
                AllCharSkilledByKey(I) = ""
            Else
                ' The winner is recorded as a quoted "prefix:full name" followed by its modifier.
                ' It is looked up again through its collection key.
                AllCharSkilledBy(I) = Chr(34) & ReturnListPrefix(MyOwner.Items(CharSkilledBy).ItemType) _
                        & ":" & MyOwner.Items(CharSkilledBy).FullName & Chr(34)
                If CharParrySkillUsed <> "" Then
                    AllCharSkilledBy(I) = AllCharSkilledBy(I) & CharParrySkillUsed
                End If
                ' Very large solved scores are capped at 2,000,000,000 before further arithmetic.
                If AllCharSkilledByHighScore(I) > 2000000000 Then
                    AllCharSkilledByHighScore(I) = 2000000000
                End If
                AllCharSkilledByKey(I) = CharSkilledBy
                If WorstUsed = True Then
                    BonusListCollection.Add(AllCharSkilledBy(I) & " was used for charskillscore (mode " _
                            & CharSkilledModeWithHighScoreName & ") due to a #Worst directive.")
                End If
            End If
            ' The winning score goes through the mode's skillscore bonuses. The fencing penalty is
            ' added into the bonus term here.
            AllCharSkilledByScoreNum(I) = CalcTagItemScore(I, Str(AllCharSkilledByHighScore(I)), ModeAdd, _
                                                           LeftyModeScore + CurCharFencingPenalty, _
                                                           ModeScoreAdjString)


            ' The "charminst" value is stored in AllCharFencingPenalty. When its first non-numeric
            ' character is "m" (as in "10m"), the value counts as 0. Otherwise its leading number
            ' is used.
            InstTagItem = DamageModeTagItem(I, "charminst")

            ModinST = FirstNonNumeric(InstTagItem)
            If ModinST > 0 Then
                If LCase(Mid(InstTagItem, ModinST, 1)) = "m" Then
                    AllCharFencingPenalty(I) = 0
                Else
                    AllCharFencingPenalty(I) = CInt(Val(InstTagItem))
                End If
            Else
                AllCharFencingPenalty(I) = CInt(Val(InstTagItem))
            End If

            ' The strength compared against it comes from minstbasedon if present, else from
            ' chareffectivest, else from the owner's striking ST attribute written as "ST:" plus
            ' that attribute.
            MinST = 0
            MinSTTagItem = DamageModeTagItem(I, "minstbasedon")

            If MinSTTagItem <> "" Then
                MinST = Solver(MinSTTagItem, Me)
            Else
                MinSTBasedOn = DamageModeTagItem(I, "chareffectivest")

                If MinSTBasedOn = "" Then
                    MinSTBasedOn = "ST:" & Owner.ActualStrikingSTAttributeUsed()
                End If
                MinST = Solver(MinSTBasedOn, Me)

            End If

            ' Only a shortfall counts. With MinST 10 and a charminst of 12 the difference is -2,
            ' which lowers this mode's skill score by 2. A surplus changes nothing.
            If MinST > 0 Then
                MinST = MinST - AllCharFencingPenalty(I)
                If MinST < 0 Then
                    AllCharSkilledByScoreNum(I) = AllCharSkilledByScoreNum(I) + MinST
                    ' The note names the mode only when there is more than one mode.
                    If UBound(AllCharFencingPenalty) > 1 Then
                        BonusListCollection.Add(MinST & " to charskillscore (mode " & CharSkilledModeWithHighScoreName & ") from MinST")
                    Else
                        BonusListCollection.Add(MinST & " to charskillscore from MinST")
                    End If
                End If
            End If
            ' The results for each mode are appended with "|" separators, and the first mode
            ' starts each string, so entry positions match the mode numbers.
            AllCharSkilledByScoreString = AllCharSkilledByScoreNum(I)
            If I = 1 Then
                AllCharSkilledByScore = AllCharSkilledByScoreString
            Else
                AllCharSkilledByScore = AllCharSkilledByScore & "|" & AllCharSkilledByScoreString
            End If

            ParryOfSkilledBy = AllCharSkilledBy(I)
            If I = 1 Then
                CharSkilledByString = ParryOfSkilledBy
            Else
                CharSkilledByString = CharSkilledByString & "|" & ParryOfSkilledBy
            End If

            ParryOfSkilledBy = AllCharSkilledByKey(I)
            If I = 1 Then
                AllCharSkilledByKeyString = ParryOfSkilledBy
            Else
                AllCharSkilledByKeyString = AllCharSkilledByKeyString & "|" & ParryOfSkilledBy
            End If

            'Store results for parry.

            If TagItem("charparry") <> "" Then
                ' A mode whose charparry is "No" or blank gets the marker -99, which is written
                ' out as "No" below.
                If LCase(DamageModeTagItem(I, "charparry")) = "no" Then
                    AllCharParryScoreNum(I) = -99
                ElseIf DamageModeTagItem(I, "charparry") = "" Then
                    AllCharParryScoreNum(I) = -99
                ElseIf AllCharSkilledByKey(I) <> "" Then
                    ' MinST is reused as scratch space. It holds the skill score with the fencing
                    ' penalty taken back out, because that penalty is applied again by the parry
                    ' CalcTagItemScore call.
                    MinST = AllCharSkilledByScoreNum(I)
                    If CurCharFencingPenalty <> 0 Then MinST = MinST - CurCharFencingPenalty
                    ' The chosen item's own "parryat" formula is used, with its level or score
                    ' reference replaced by the number above. Without such a formula the default
                    ' is half the score, rounded down, plus 3: a score of 12 gives "@int(12/2)+3",
                    ' which is 9.
                    ParryAtTxt = Owner.Items(AllCharSkilledByKey(I)).TagItem("parryat")
                    ErrorString = "" & MinST
                    If ParryAtTxt <> "" Then
                        If Owner.Items(AllCharSkilledByKey(I)).ItemType = TraitTypes.Stats Then
                            ReplaceAll(ParryAtTxt, "me::score", ErrorString)
                        Else
                            ReplaceAll(ParryAtTxt, "me::level", ErrorString)
                            ReplaceAll(ParryAtTxt, "%level", ErrorString)
                        End If
                    Else
                        ParryAtTxt = "@int(" & ErrorString & "/2)+3"
                    End If

                    ReachTagItem = ParryAtTxt
                    If ReachTagItem <> "" Then
                        ' When the formula has text after a top-level "+3" (or "+ 3"), that
                        ' trailing text is appended again after a "-". With the default formula
                        ' nothing follows "+3", so it is left unchanged.
                        InQuotesPos = ParsedCharSkilledBy.InStrWithMatching(ReachTagItem, "+3", ParserMatch.QuotesParens)
                        If InQuotesPos > 0 Then
                            ReachTagItem = Trim(Mid(ReachTagItem, InQuotesPos + 2))
                            If ReachTagItem <> "" Then ParryAtTxt = ParryAtTxt & "-" & ReachTagItem

                        Else
                            InQuotesPos = ParsedCharSkilledBy.InStrWithMatching(ReachTagItem, "+ 3", ParserMatch.QuotesParens)
                            If InQuotesPos > 0 Then
                                ReachTagItem = Trim(Mid(ReachTagItem, InQuotesPos + 3))
                                If ReachTagItem <> "" Then ParryAtTxt = ParryAtTxt & "-" & ReachTagItem
                            End If
                        End If
                    End If
                    ' The formula is solved in the context of the chosen item, not this trait.
                    AllCharSkilledByScoreNum(I) = Solver(ParryAtTxt, Owner.Items(AllCharSkilledByKey(I)))

                    ' These tags are written by privCalcParryAt on the chosen item. A missing or
                    ' zero multiplier is treated as 1, so the result is left unscaled.
                    ParryAtBonus = Val(Owner.Items(AllCharSkilledByKey(I)).TagItem("parryatbonus"))
                    ParryAtMult = Val(Owner.Items(AllCharSkilledByKey(I)).TagItem("parryatmult"))
                    If ParryAtMult = 0 Then ParryAtMult = 1
                    AllCharSkilledByScoreNum(I) = AllCharSkilledByScoreNum(I) + ParryAtBonus
                    AllCharSkilledByScoreNum(I) = AllCharSkilledByScoreNum(I) * ParryAtMult
                    ' A "Parry" stat on the owner adds its score to every mode's parry.
                    ParryAdj = MyOwner.ItemPositionByNameAndExt("Parry", TraitTypes.Stats, 0)
                    If ParryAdj > 0 Then
                        AllCharSkilledByScoreNum(I) = AllCharSkilledByScoreNum(I) + MyOwner.Items(ParryAdj).Score
                    End If

                    ' The charparry value is appended as an adjustment. An unsigned value gets a
                    ' "+", so a base of 9 with "-1" gives "9-1" and with "2" gives "9+2".
                    If Left(CharParryTag, 1) = "-" OrElse Left(CharParryTag, 1) = "+" Then
                        ErrorString = AllCharSkilledByScoreNum(I) & CharParryTag
                    Else
                        ErrorString = AllCharSkilledByScoreNum(I) & "+" & CharParryTag
                    End If
                    If ErrorString <> "" Then
                        AllCharParryScoreNum(I) = CalcTagItemScore(I, ErrorString, ModeMult, _
                                                                   LeftyModeParry + CurCharFencingPenalty, _
                                                                   ModeParryAdjString)
                    Else
                        AllCharParryScoreNum(I) = 0
                    End If
                Else
                    AllCharParryScoreNum(I) = 0
                End If
                ParryAtItem = AllCharParryScoreNum(I)
                ' The -99 marker becomes "No". Any other value gets back the U and F flags
                ' stripped earlier, in that order.
                If CDbl(ParryAtItem) = -99 Then
                    ParryAtItem = "No"
                Else
                    If CharParryIsUnbalanced = True Then
                        ParryAtItem = ParryAtItem & "U"
                    End If
                    If CharParryIsFencing = True Then   'fencing
                        ParryAtItem = ParryAtItem & "F"
                    End If
                End If
                If I = 1 Then
                    CharParryWithHighLevel = ParryAtItem
                Else
                    CharParryWithHighLevel = CharParryWithHighLevel & "|" & ParryAtItem
                End If
            End If
        Next I

        ' All four tags are replaced, including charskillusedkey, which holds the collection keys
        ' of the chosen items.
        TagItem("charskillscore") = AllCharSkilledByScore
        TagItem("charskillused") = CharSkilledByString
        TagItem("charparryscore") = CharParryWithHighLevel
        TagItem("charskillusedkey") = AllCharSkilledByKeyString

        ' Changes to charparryscore alone do not set Dirty.
        If PrevCharSkillScore <> AllCharSkilledByScore Then Dirty = True
        If PrevCharSkillUsed <> CharSkilledByString Then Dirty = True
    End Sub


    ''' <summary>
    ''' Sets parrylevel from the "parryat" tag after bonuses, plus the owner's Parry stat. It also
    ''' keeps the bonus and multiplier aimed at "parryat" as tags, so that items selecting this one
    ''' in their own charparry calculation can apply them.
    ''' </summary>
    Private Sub privCalcParryAt()
        Dim TheBonus As Double
        Dim ErrorString As String = ""
        Dim TheMult As Double
        Dim CheckForAffects As Boolean = False
        If HasBonusAffectingTag("parryat") Then
            CheckForAffects = True
        End If

        Dim ParryAdj As Integer
        Dim ParryItemIndex As Integer
        Dim ParryLevel As Double
        Dim ParryAtItem As String = TagItem("parryat")
        ' No formula means no parry level. Only parrylevel is removed on this path, and any old
        ' parryatbonus or parryatmult tags are left as they are.
        If ParryAtItem = "" Then
            DeleteTag("parrylevel")
            Exit Sub
        Else
            If CheckForAffects = True Then
                GetApplicableTargetTagBonuses("parryat", TheBonus, TheMult, ErrorString)
            Else
                TheMult = 1
                TheBonus = 0
            End If
        End If

        If CheckForAffects = True OrElse ParryAtItem <> "" Then
            ' The formula is scored as mode 1, with the collected bonus and multiplier.
            ParryLevel = CalcTagItemScore(1, ParryAtItem, TheMult, TheBonus, ErrorString)
            ParryItemIndex = MyOwner.ItemPositionByNameAndExt("Parry", TraitTypes.Stats, 0)
            If ParryItemIndex > 0 Then
                ' The Parry stat score is converted with CInt before it is added, so a fractional
                ' score is rounded.
                ParryAdj = CInt(MyOwner.Items(ParryItemIndex).Score)
            Else
                ParryAdj = 0
            End If
            TagItem("parrylevel") = ParryLevel + ParryAdj
            If TheBonus <> 0 Then
                TagItem("parryatbonus") = TheBonus
            Else
                DeleteTag("parryatbonus")
            End If
            ' A multiplier of 1 or 0 is not stored. Readers of parryatmult treat a missing value
            ' as 1.
            If TheMult <> 1 And TheMult <> 0 Then
                TagItem("parryatmult") = TheMult
            Else
                DeleteTag("parryatmult")
            End If
        Else
            DeleteTag("parrylevel")
            DeleteTag("parryatbonus")
            DeleteTag("parryatmult")
        End If
    End Sub


    ''' <summary>
    ''' Stores the total adder bonus aimed at "raiseruleof" in that same tag, or removes the tag
    ''' when no bonus targets it.
    ''' </summary>
    Private Sub privCalcRaiseRuleOf()
        Dim TheBonus As Double
        Dim TheMult As Double
        Dim CheckForAffects As Boolean
        Dim ErrorString As String = ""
        CheckForAffects = False
        If HasBonusAffectingTag("raiseruleof") Then
            CheckForAffects = True
        End If

        If CheckForAffects = True Then
            Call GetApplicableTargetTagBonuses("raiseruleof", TheBonus, TheMult, ErrorString)
            TagItem("raiseruleof") = TheBonus
        Else
            DeleteTag("raiseruleof")
        End If
    End Sub


    ''' <summary>
    ''' Converts a point total into a level. Stats always give 0. Skills and spells use their
    ''' default level through privGetLevel. Types not listed in the Select give 0.
    ''' </summary>
    Function ReturnLevelForPoints(ByVal CurPoints As Double, ByVal UnevenIsUp As Boolean) As Double
        Dim Cost As String
        Dim I As Integer
        Dim Inc As Double
        Dim NumLevs As Integer
        Dim TheParser As New Parser
        Dim DefLevel As Integer
        Select Case ItemType
            Case TraitTypes.Stats
                Return 0
            Case TraitTypes.Ads, TraitTypes.Perks, TraitTypes.Disads, TraitTypes.Quirks, TraitTypes.Packages
                Cost = TagItem("cost")
                ' The "cost" tag lists the cost of each level separated by "/", for example
                ' "5/10/15".
                TheParser.ParseWithMatching(Cost, "/")
                NumLevs = TheParser.NumFields

                Dim ParsedCosts(NumLevs) As Double
                For I = 1 To NumLevs
                    ParsedCosts(I) = Val(TheParser.Field(I))
                Next
                ' The step past the last listed level is the difference between the last two
                ' costs. With a single cost, element 0 is 0, so "10" gives a step of 10.
                Inc = ParsedCosts(NumLevs) - ParsedCosts(NumLevs - 1)

                ' An exact match returns its position: with "5/10/15", 10 points is level 2.
                For I = 1 To NumLevs
                    If ParsedCosts(I) = CurPoints Then
                        ReturnLevelForPoints = I
                        Exit Function
                    End If
                Next

                ' Otherwise the first cost above the points is found. UnevenIsUp keeps that level
                ' and the alternative drops one below it. With "5/10/15", 12 points gives 3 or 2,
                ' and 3 points gives 1 or 0.
                For I = 1 To NumLevs
                    If ParsedCosts(I) > CurPoints Then
                        ReturnLevelForPoints = I
                        Exit For
                    End If
                Next

                ' Past the last cost, levels are extrapolated with the final step. With "5/10/15",
                ' 30 points is (30-15)/5+3, which is 6, and 32 points is 6.4, which rounds to 7 or
                ' 6 depending on UnevenIsUp.
                If ReturnLevelForPoints = 0 Then
                    ReturnLevelForPoints = ((CurPoints - ParsedCosts(NumLevs)) / Inc) + NumLevs
                    If ReturnLevelForPoints <> Int(ReturnLevelForPoints) Then
                        If UnevenIsUp Then
                            ReturnLevelForPoints = Int(ReturnLevelForPoints) + 1
                        Else
                            ReturnLevelForPoints = Int(ReturnLevelForPoints)
                        End If
                    End If
                Else
                    If UnevenIsUp Then
                        ReturnLevelForPoints = ReturnLevelForPoints
                    Else
                        ReturnLevelForPoints = ReturnLevelForPoints - 1
                    End If
                End If

            Case TraitTypes.Skills, TraitTypes.Spells
                DefLevel = CInt(Val(TagItem("deflevel")))
                ReturnLevelForPoints = privGetLevel(DefLevel, CurPoints)
        End Select
    End Function

    ''' <summary>
    ''' Turning the flag on moves the skill's "type" one entry earlier in the owner's SkillTypes
    ''' list and marks "optspec" as "1". This happens only if the current type's base is below -1
    ''' and an earlier entry exists. Turning it off moves the type one entry later and clears the
    ''' mark. Calculate runs in every case.
    ''' </summary>
    Sub SetOptionalSpecialtyStatus(ByVal SetToOptSpec As Boolean)
        Dim NewIndex As Integer
        Dim SkillType As String
        If SetToOptSpec = True Then
            ' An item that is already marked is not shifted again, so repeated calls do not keep
            ' lowering the type.
            If TagItem("optspec") <> "1" Then
                SkillType = TagItem("type")
                NewIndex = ReturnSkillTypeIndexFromName(SkillType)
                If NewIndex >= 0 AndAlso MyOwner.SkillTypes(NewIndex).Base < -1 Then
                    NewIndex = NewIndex - 1
                    If NewIndex >= 0 Then
                        TagItem("type") = MyOwner.SkillTypes(NewIndex).Name
                        TagItem("optspec") = "1"
                    End If
                End If
            End If
        ElseIf TagItem("optspec") = "1" Then
            SkillType = TagItem("type")
            NewIndex = ReturnSkillTypeIndexFromName(SkillType)
            ' The shift back is skipped when it would run past the end of the list, but the mark
            ' is still removed.
            If NewIndex >= 0 Then
                NewIndex = NewIndex + 1
                If NewIndex < MyOwner.SkillTypes.Count Then
                    TagItem("type") = MyOwner.SkillTypes(NewIndex).Name
                End If
            End If
            DeleteTag("optspec")
        End If
        Call Calculate()
    End Sub

    ''' <summary>
    ''' Returns the user-assigned BonusPoints and adds a signed note for any non-zero amount.
    ''' </summary>
    Private Function GetUserBonusPoints() As Double
        Dim TempUserBonus As Double

        TempUserBonus = BonusPoints
        If TempUserBonus > 0 Then
            BonusListCollection.Add("+" & TempUserBonus & "pts from User")
        ElseIf TempUserBonus < 0 Then
            BonusListCollection.Add(TempUserBonus & "pts from User")
        End If
        Return TempUserBonus
    End Function

    Private Function GetUserBonusLevels() As Integer
        Dim TempUserBonus As Integer
        ' The "bonuslevels" expression is solved against this trait and rounded to a whole number
        ' by CInt before being reported and returned.
        TempUserBonus = CInt(Solver(TagItem("bonuslevels"), Me))
        If TempUserBonus > 0 Then
            BonusListCollection.Add("+" & TempUserBonus & " from User")
        ElseIf TempUserBonus < 0 Then
            BonusListCollection.Add(TempUserBonus & " from User")
        End If
        Return TempUserBonus
    End Function

    ''' <summary>
    ''' Returns the stored flag for the tag, or 0 when the tag has no entry.
    ''' </summary>
    Public Function GetBonusAffectsFlag(ByVal TargetTag As String) As Integer
        Dim RetVal As Integer
        RetVal = 0
        If HasTargetTagBonuses.ContainsKey(TargetTag) Then
            RetVal = HasTargetTagBonuses.Item(TargetTag)
        End If
        Return RetVal
    End Function

    ''' <summary>
    ''' Sums every adder or string-adder bonus aimed at this tag (matched in lower case) with
    ''' Affects "other". Bonuses marked IgnoreMe or covered by an exception are skipped. The result
    ''' is 0 when nothing targets the tag.
    ''' </summary>
    Function GetApplicableTargetTagBonusAdders(ByVal TheTargetTag As String) As Double
        Dim BonusNum As Integer
        Dim TotalBonus As Double
        Dim TargetTag As String
        TargetTag = LCase(TheTargetTag)
        If HasBonusAffectingTag(TargetTag) Then
            TotalBonus = 0
            For BonusNum = 1 To AffectedByBonuses.Count
                With AffectedByBonuses.Item(BonusNum)
                    If .BonusType = BonusTypes.Adder OrElse .BonusType = BonusTypes.StringAdder Then
                        If .Affects = "other" Then
                            If .TargetTag = TargetTag Then
                                If .IgnoreMe = False Then
                                    If BonusExceptionApplies(AffectedByBonuses.Item(BonusNum)) = False Then
                                        TotalBonus = TotalBonus + .Value
                                    End If
                                End If
                            End If
                        End If
                    End If
                End With
            Next
            Return TotalBonus
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Multiplies together the matching multiplier bonuses, using the same filters as the adder
    ''' sum. It starts from 1, so the result is 1 when nothing applies.
    ''' </summary>
    Function GetApplicableTargetTagBonusMults(ByVal TheTargetTag As String) As Double
        Dim BonusNum As Integer
        Dim TotalBonus As Double
        Dim TargetTag As String
        TargetTag = LCase(TheTargetTag)
        If HasBonusAffectingTag(TargetTag) Then
            TotalBonus = 1
            For BonusNum = 1 To AffectedByBonuses.Count
                With AffectedByBonuses.Item(BonusNum)
                    If .BonusType = BonusTypes.Multiplier OrElse .BonusType = BonusTypes.StringMultiplier Then
                        If .Affects = "other" Then
                            If .TargetTag = TargetTag Then
                                If .IgnoreMe = False Then
                                    If BonusExceptionApplies(AffectedByBonuses.Item(BonusNum)) = False Then
                                        TotalBonus = TotalBonus * .Value
                                    End If
                                End If
                            End If
                        End If
                    End If
                End With
            Next
            Return TotalBonus
        End If
        Return 1
    End Function

    ''' <summary>
    ''' Joins, in collection order, the StringValue of each matching adder-type bonus whose Affects
    ''' is "otherstring". The result is empty when nothing applies.
    ''' </summary>
    Function GetApplicableTargetTagBonusStrings(ByVal TheTargetTag As String) As String
        Dim BonusNum As Integer
        Dim TotalBonus As String
        Dim TargetTag As String
        TargetTag = LCase(TheTargetTag)
        If HasBonusAffectingTag(TargetTag) Then
            TotalBonus = ""
            For BonusNum = 1 To AffectedByBonuses.Count
                With AffectedByBonuses.Item(BonusNum)
                    If .BonusType = BonusTypes.Adder OrElse .BonusType = BonusTypes.StringAdder Then
                        If .Affects = "otherstring" Then
                            If .TargetTag = TargetTag Then
                                If .IgnoreMe = False Then
                                    If BonusExceptionApplies(AffectedByBonuses.Item(BonusNum)) = False Then
                                        TotalBonus = TotalBonus & .StringValue
                                    End If
                                End If
                            End If
                        End If
                    End If
                End With
            Next
            Return TotalBonus
        End If
        Return ""
    End Function

End Class
