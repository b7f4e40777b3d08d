Option Strict Off
Option Explicit On


Partial Public Class GCATrait
#Region "  Variables  "
    ' ConditionalApplicableSysBonus and ConditionalApplicableSysPoints find any system
    ' generated BONUSes (as opposed to USER generated ones) and add them to the
    ' ConditionalListCollection list.

#End Region

#Region " Class Properties "

    Public Function DamageModesCount() As Integer
        Return Modes.Count()
    End Function

    Public Function DamageModeTagItem(ByVal Index As Integer, ByVal Tag As String) As String
        Return Modes.TagItem(Index, Tag)
    End Function

    Public Function DamageModeTagItemAt(ByVal Tag As String, Optional StartIndex As Integer = 0) As Integer
        Return Modes.TagItemAt(Tag, StartIndex)
    End Function

    Public Function DamageModeTagItemCount(ByVal Tag As String) As Integer
        Return Modes.TagItemCount(Tag)
    End Function

    Public Sub DamageModeTagItemSet(ByVal Index As Integer, ByVal Tag As String, ByVal NewValue As String)
        Modes.TagItemSet(Index, Tag, NewValue)
    End Sub

    Public Function DamageModeType(Index As Integer) As String
        Return Modes.TagItem(Index, "chardamtype")
    End Function

#End Region

    Public Function ConditionalApplicableLevelMult() As Double
        ' Look to see if there is anything affecting my level.  If so, add it to the list
        Dim CB As Bonus
        Dim x As Integer
        Dim TempString As String
        Dim CAMsg As GCATrait
        Dim TheMult As Double

        ' The product of every matching multiplier, so 2 and 0.5 together give 1. With none, the
        ' result is 1.
        TheMult = 1


        ' AffectedByConditionals is read from 1 to Count.
        For x = 1 To AffectedByConditionals.Count()
            CB = AffectedByConditionals.Item(x)
            If CB.BonusType = BonusSubType.ConditionalMult OrElse CB.BonusType = BonusSubType.ConditionalSysMult Then
                If CB.Affects = "level" AndAlso CB.IgnoreMe = False Then

                    ' Calculate the string returned, and add it to the list of add-on msgs
                    TheMult *= CB.Value
                    CAMsg = RootOwnerItem(CB.Owner)
                    TempString = "" & CB.Value & " from '" & CAMsg.DisplayName & "'"
                    If CB.Notes <> "" Then TempString &= " when " & CB.Notes
                    ' Multiplier entries start with "x", e.g. "x1.5 from 'Foo'". This only
                    ' appends; nothing here clears the list.
                    ConditionalListCollection.Add("x" & TempString)
                End If
            End If
            CB = Nothing
        Next

        Return TheMult
    End Function


    Public Function ConditionalApplicablePointMult() As Double
        ' Look to see if there is anything affecting my # points.  If so, add it to the list
        Dim CB As Bonus
        Dim x As Integer
        Dim TempString As String
        Dim CAMsg As GCATrait
        Dim TheMult As Double

        TheMult = 1

        For x = 1 To AffectedByConditionals.Count
            CB = AffectedByConditionals.Item(x)
            If CB.BonusType = BonusSubType.ConditionalMult OrElse CB.BonusType = BonusSubType.ConditionalSysMult Then
                If CB.Affects = "points" AndAlso CB.IgnoreMe = False Then
                    ' Calculate the string returned, and add it to the list of add-on msgs
                    TheMult *= CB.Value
                    CAMsg = RootOwnerItem(CB.Owner)
                    TempString = "" & CB.Value & "pts from '" & CAMsg.DisplayName & "'"
                    If CB.Notes <> "" Then TempString &= " when " & CB.Notes
                    ConditionalListCollection.Add("x" & TempString)
                End If
            End If
            CB = Nothing
        Next

        Return TheMult
    End Function

    Public Function ConditionalApplicableSysBonus() As Double
        ' Look to see if there is anything affecting my level.  If so, add it to the list

        Dim CB As Bonus
        Dim x As Integer
        Dim TempString As String
        Dim CAMsg As GCATrait
        Dim TheBonus As Double

        TheBonus = 0
        For x = 1 To AffectedByConditionals.Count
            CB = AffectedByConditionals.Item(x)
            If CB.BonusType = BonusSubType.ConditionalPlus OrElse CB.BonusType = BonusSubType.ConditionalSysPlus Then
                If CB.Affects = "level" AndAlso CB.IgnoreMe = False Then
                    ' A skill with no points and no base level gets no bonus
                    If Points = 0 And BaseLevel = 0 And ItemType = TraitTypes.Skills Then
                        ' This discards any bonus already summed and stops the loop. Messages
                        ' added earlier in the loop stay in the list.
                        TheBonus = 0
                        Exit For
                    End If
                    ' Calculate the string returned, and add it to the list of add-on msgs
                    TheBonus += CB.Value
                    CAMsg = RootOwnerItem(CB.Owner)
                    TempString = "" & CB.Value & " from '" & CAMsg.DisplayName & "'"
                    If CB.Notes <> "" Then TempString &= " when " & CB.Notes
                    ' Positive values get "+" and negatives keep their own minus sign. Example:
                    ' "+2 from 'Foo' when mounted".
                    If CB.Value > 0 Then TempString = "+" & TempString
                    ConditionalListCollection.Add(TempString)
                End If
            End If
            CB = Nothing
        Next
        Return TheBonus
    End Function

    Public Function ConditionalApplicableSysPoints() As Double
        ' Look to see if there is anything affecting my # points.  If so, add it to the list
        Dim CB As Bonus
        Dim x As Integer
        Dim TempString As String
        Dim CAMsg As GCATrait
        Dim TheBonus As Double

        TheBonus = 0

        For x = 1 To AffectedByConditionals.Count
            CB = AffectedByConditionals.Item(x)
            If CB.BonusType = BonusSubType.ConditionalPlus OrElse CB.BonusType = BonusSubType.ConditionalSysPlus Then
                If CB.Affects = "points" AndAlso CB.IgnoreMe = False Then
                    ' Calculate the string returned, and add it to the list of add-on msgs
                    CAMsg = RootOwnerItem(CB.Owner)
                    TempString = "" & CB.Value & "pts from '" & CAMsg.DisplayName & "'"
                    If CB.Notes <> "" Then TempString &= " when " & CB.Notes
                    TheBonus += CB.Value
                    ' Points entries are always prefixed "+", whatever the sign of the value.
                    ConditionalListCollection.Add("+" & TempString)
                End If
            End If
            CB = Nothing
        Next

        Return TheBonus
    End Function

    Public Function ConditionalListItems(ByVal Index As Integer) As String
        ' Returns the specified list of the additional conditional qualifiers.
        ' Return "" if Index is out of range.

        If Index > ConditionalListCollection.Count() Then Return ""
        ' Indexes are 1-based, so 0, negatives and anything past Count all give "".
        If Index <= 0 Then Return ""
        Return ConditionalListCollection(Index)
    End Function

    Public Function ConditionalListItemsCount() As Integer
        ' Returns the number of entires in the conditional list
        ConditionalListItemsCount = ConditionalListCollection.Count()
    End Function


    ''' <summary>
    ''' Always solves, unlike CalcTagValueWithBonuses. The bonus text is appended before
    ''' special-case substitution and solving, so both see it.
    ''' </summary>
    Public Function CalcTagItemScore(ByVal CurMode As Integer, ByVal TagItemString As String,
                                     ByVal TagItemMult As Double, ByVal TagItemBonus As Double,
                                     ByVal TagItemBonusString As String) As Double
        ' Basic calculator that needs to do keep appending and solving
        Dim NoBaseUsed As Boolean
        Dim TempStrForCf As String

        Dim alpha As Double

        'Add in the additional string
        NoBaseUsed = DoNoBase(TagItemBonusString, TagItemString)
        TagItemString = TagItemString & TagItemBonusString

        ' Check for special case JET (if the special case is of the form "cf(flying)" then 
        ' convert the string to "(cf(flying))*(cf(airflightfar))" where "airftlightfar"
        ' is a special mode here.
        privCalcCharDamageSpecialCaseSubs(TagItemString, CurMode)

        ' Solve for the string to get a score--
        TempStrForCf = TextFunctionSolver(TagItemString, Me)

        alpha = Solver(TempStrForCf, Me)

        ' The bonus is added before multiplying. Example: text solving to 5, bonus 2, mult 1.5
        ' gives 10.5.
        alpha = (alpha + TagItemBonus) * TagItemMult

        Return alpha
    End Function

    Public Function CalcTagValueWithBonuses(ByVal CurMode As Integer, ByVal TagString As String, ByVal TagMult As Double,
                                            ByVal TagBonus As Double, ByVal TagBonusString As String,
                                            Optional ByVal ForceIt As Boolean = False) As String
        Dim TempString As String
        Dim RawAnswer As Double
        Dim NoBaseUsed As Boolean
        Dim alpha As Integer

        alpha = 0
        If TagMult <> 1 And TagBonus <> 0 And TagBonusString <> "" Then alpha = -1
        ' Any bonus, a multiplier other than 1, bonus text or ForceIt triggers solving. Otherwise
        ' the tag text comes back unsolved.
        If TagBonus <> 0 OrElse TagMult <> 1 Then alpha = -1
        If TagBonusString <> "" Then alpha = -1
        If ForceIt Then alpha = -1

        ' Check to see if we need to do anything
        If alpha <> 0 Then
            'Add in the additional string
            NoBaseUsed = DoNoBase(TagBonusString, TagString)
            TagString = TagString & TagBonusString

            ' Check for special case JET (if the special case is of the form "cf(flying)" then 
            ' convert the string to "(cf(flying))*(cf(airflightfar))" where "airftlightfar"
            ' is a special mode here.
            privCalcCharDamageSpecialCaseSubs(TagString, CurMode)

            ' Solve for the string to get a score...
            TagString = TextFunctionSolver(TagString, Me)
            RawAnswer = Solver(TagString, Me)

            ' multiply by a multiplier
            RawAnswer = (RawAnswer + TagBonus) * TagMult

            ' Convert back to a string and return the answer
            TempString = Trim(Str(RawAnswer))

            ' Str pads non-negative numbers with a space, hence the Trim above. A formula that
            ' solves to empty text and 0 stays "".
            If TagString = "" And RawAnswer = 0 Then TempString = ""

        Else        'oh, just return what you got....
            TempString = TagString

        End If

        Return TempString
    End Function


    ''' <summary>
    ''' Like CalcTagValueWithBonuses, but only the leading integer part is solved and any trailing
    ''' text is kept after the number.
    ''' </summary>
    Public Function CalcTagValueWithBonusesKeepingSuffixText(ByVal TagString As String, ByVal TagMult As Double,
                                                 ByVal TagBonus As Double, ByVal TagBonusString As String,
                                                 Optional ByVal RoundItOff As Integer = 0, Optional ByVal ForceIt As Boolean = False) As String
        Dim TempString As String
        Dim RawAnswer As Double
        Dim NoBaseUsed As Boolean
        Dim FirstChar As Integer
        Dim TempString2 As String
        Dim ReturnString As String
        Dim alpha As Integer

        alpha = 0

        If TagMult <> 1 And TagBonus <> 0 And TagBonusString <> "" Then alpha = -1
        If TagBonus <> 0 OrElse TagMult <> 1 Then alpha = -1
        If TagBonusString <> "" Then alpha = -1

        If ForceIt Then alpha = -1


        ' Check to see if we need to do anything
        If alpha <> 0 Then
            'Add in the additional string
            NoBaseUsed = DoNoBase(TagBonusString, TagString)

            ' With no tag text, no bonus and no multiplier, the bonus text is returned unsolved.
            If TagString = "" AndAlso TagBonus = 0 AndAlso TagMult = 1 Then
                ' Nothing to solve, so just add in the additional string
                ReturnString = TagString & TagBonusString
            Else
                ' OK, to simple string to pull out the initial numeric part but leave the rest
                FirstChar = FirstNonIntegerChar(TagString)
                ' Text before FirstChar is solved with the bonus text added. Everything from
                ' FirstChar on is appended unchanged after the number.
                If FirstChar > 0 Then
                    ' Clumsy, but...
                    ' Split the tagstring into two pieces.
                    TempString = Left(TagString, FirstChar - 1)
                    TempString2 = Mid(TagString, FirstChar)

                    ' Add in the bonus string
                    TempString += TagBonusString

                    RawAnswer = Solver(TempString, Me)

                    ' multiply by a multiplier
                    RawAnswer = (RawAnswer + TagBonus) * TagMult
                    ' Negative rounds down with Int (-2.5 to -3). Positive rounds up (2.1 to 3,
                    ' -2.5 to -2). Zero leaves the value as is.
                    If RoundItOff < 0 Then
                        RawAnswer = Int(RawAnswer)

                    ElseIf RoundItOff > 0 Then
                        If Int(RawAnswer) < RawAnswer Then RawAnswer = Int(RawAnswer) + 1
                    End If
                    ' Convert back to a string and return the answer
                    ReturnString = "" & RawAnswer & TempString2
                Else

                    ' There is not starting numeric part.

                    ' Add in the additional string
                    TagString = TagString & TagBonusString

                    RawAnswer = Solver(TagString, Me)

                    ' multiply by a multiplier
                    RawAnswer = (RawAnswer + TagBonus) * TagMult
                    If RoundItOff < 0 Then
                        RawAnswer = Int(RawAnswer)

                    ElseIf RoundItOff > 0 Then
                        If Int(RawAnswer) < RawAnswer Then RawAnswer = Int(RawAnswer) + 1
                    End If

                    ' Convert back to a string and return the answer
                    ReturnString = Trim(Str(RawAnswer))

                End If

                ' In the no-split branch TagString already includes the bonus text, so "" here
                ' means both were empty.
                If TagString = "" And RawAnswer = 0 Then ReturnString = ""
            End If
        Else
            ' oh, just return what you got....
            ReturnString = TagString
        End If

        Return ReturnString
    End Function

    ''' <summary>
    ''' Point cost of Levels steps, using the up tags for zero or more and the down tags for
    ''' negatives (by absolute value). A formula wins over the "/" table, and 0 comes back when both
    ''' are empty.
    ''' </summary>
    Public Function CalcStatPoints(ByVal Levels As Integer, ByVal MultiplyIt As Boolean) As Double
        Dim i As Integer
        Dim LastInc As Double
        Dim LastNumber As Integer
        Dim TempString As String
        Dim TempScore As Double
        Dim a As Integer
        Dim VArray(0) As String
        Dim UpPoints As String
        Dim UpFormula As String
        Dim tempvar As Double

        ' First check for the existance of Points needed to increment.  If omitted ("") then there
        ' is no need to increment and a zero will be returned.  If the formula exists, calculate it.

        If Levels < 0 Then
            UpPoints = TagItem("down")
            UpFormula = TagItem("downformula")
        Else
            UpPoints = TagItem("up")
            UpFormula = TagItem("upformula")
        End If


        If UpPoints = "" And UpFormula = "" Then Return 0

        If UpFormula = "" Then
            VArray = ParseArray(UpPoints, "/", ParserMatch.None)

            ' Table entries are read from index 1; index 0 is not used.
            LastNumber = UBound(VArray)

            Dim Alpha(LastNumber) As Double

            For i = 1 To LastNumber
                Alpha(i) = Val(VArray(i))
            Next i

            ' How much to increase each incremental step over the first
            LastInc = Alpha(LastNumber) - Alpha(LastNumber - 1)

            ' Set a to the number of steps
            a = Math.Abs(Levels)

            ' Only the last two entries set the step past the end of the table. Example: up
            ' "10/20/30" gives LastInc 10, so 5 levels cost 30 + 10*2 = 50 and 2 levels cost 20.
            ' With a single entry, Alpha(0) is 0 and LastInc equals that entry.
            If a > LastNumber Then
                TempScore = Alpha(LastNumber)
                a = a - LastNumber

                TempScore += LastInc * a
            Else
                TempScore = Alpha(a)
            End If
        Else

            TempScore = Solver(UpFormula, Me)

        End If

        ' If the current trait is part of a character in play, then modify the points cost to the played level
        If MyOwner.InPlay Then
            If MultiplyIt = True Then
                ' Check to see if there is an adjustment for the in play status....
                TempString = TagItem("inplaymult")
                ' Applies only when inplaymult is set: cost is scaled, then frozencost is taken
                ' off. Example: 10 * 2 - 5 = 15.
                If TempString <> "" Then
                    tempvar = Val(TempString)
                    TempScore *= tempvar
                    ' Now check to see if another postive value should be added....
                    TempScore -= Val(TagItem("frozencost"))
                End If
            End If
        End If

        Return TempScore

    End Function

    Public Sub Increment()
        ' increments the RAW level by 1 and calculates the result

        ' Only do this if the item is unlocked.
        If TagItem("locked") <> "" Then Exit Sub

        ' While FirstToucher is empty, the first trait changed scrubs the owner's dirty items and
        ' becomes FirstToucher. Later changes skip the scrub while it stays set.
        If EngineConfig.ShowMeDirty Then
            If MyOwner.FirstToucher Is Nothing Then
                MyOwner.ScrubDirtyItems()
                MyOwner.FirstToucher = Me
            End If
        End If
        Dim i As Integer
        Dim alpha As Double
        Dim OldScore As Double
        Dim NewScore As Double
        Dim ExpectedScore As Double
        Dim OldLevel As Double
        Dim NewLevel As Double
        Dim ExpectedLevel As Double

        ' Each branch tries the change, recalculates, and puts the old value back if the resulting
        ' level did not move. Dirty is set only when something moved, except for skills and
        ' spells.
        Select Case ItemType
            Case TraitTypes.Stats
                OldLevel = Level
                ExpectedLevel = OldLevel + 1
                Level = ExpectedLevel
                Calculate()             ' We do this now so that if something calls for a recalc before the character calls calculate themselves, it will be right
                NewLevel = Level
                If NewLevel = OldLevel Then
                    Level = OldLevel
                Else
                    Dirty = True
                End If
                ' Stats push to the owner even when the level did not change.
                MyOwner.PushTrickle(Me)


            Case TraitTypes.Skills, TraitTypes.Spells
                Dim SkPackage As SkillCosts
                Dim SkType As String

                ' Gets the skill type
                SkType = TagItem("type")
                SkPackage = ReturnSkillTypeFromName(SkType)
                If SkPackage Is Nothing Then Exit Sub

                OldLevel = Me.Level
                OldScore = Me.BasePoints

                ' Increase the cost by 1 level (or whatever the setting is at)
                NewScore = OldLevel + 1

                ' For skills and spells SetScoreTo takes a wanted level, so this asks for one
                ' level higher.
                i = SetScoreTo(NewScore)

                ' -1 means the level fell short. A trait with no points bought is then set to its
                ' type's minimum cost and recalculated.
                If i < 0 Then
                    If Me.BasePoints <= 0 Then
                        Me.BasePoints = SkPackage.MinCost
                        Calculate()
                    End If
                End If
                MyOwner.PushTrickle(Me)

                Dirty = True

            Case TraitTypes.Equipment
                ' ocount keeps the count from before this change.
                TagItem("ocount") = TagItem("count")

                OldLevel = Val(TagItem("count"))
                ExpectedLevel = OldLevel + 1

                TagItem("count") = Str(ExpectedLevel)

                Calculate()             ' We do this now so that if something calls for a recalc before the character calls calculate themselves, it will be right

                NewLevel = Val(TagItem("count"))

                If NewLevel = OldLevel Then
                    TagItem("count") = Str(OldLevel)
                Else
                    MyOwner.PushTrickle(Me)

                    Dirty = True
                End If

            Case TraitTypes.Packages
                ' Increases the Raw level by 1 and lets the system "pick" the best level
                OldLevel = Me.Level
                ' Packages and other types step BaseLevel and keep it only if the calculated Level
                ' changes.
                ExpectedLevel = BaseLevel
                BaseLevel = ExpectedLevel + 1

                'Both Level and BaseLevel have now changed...
                Calculate()
                NewLevel = Level

                If NewLevel = OldLevel Then
                    BaseLevel = ExpectedLevel
                Else
                    MyOwner.PushTrickle(Me)

                    Dirty = True
                End If


            Case Else

                OldLevel = Me.Level
                ExpectedLevel = Me.BaseLevel
                BaseLevel = ExpectedLevel + 1

                'Both Level and BaseLevel have now changed...
                Calculate()

                NewLevel = Me.Level

                If NewLevel = OldLevel Then
                    BaseLevel = ExpectedLevel
                Else
                    MyOwner.PushTrickle(Me)

                    Dirty = True
                End If
        End Select

    End Sub

    Public Sub Decrement()
        ' Decrement the Raw level by 1

        ' Only do this if the item is unlocked.
        If TagItem("locked") <> "" Then Exit Sub

        If EngineConfig.ShowMeDirty Then
            If MyOwner.FirstToucher Is Nothing Then
                MyOwner.ScrubDirtyItems()
                MyOwner.FirstToucher = Me
            End If
        End If

        Dim OrigScore As Double
        Dim OrigLevel As Double
        Dim OldScore As Double
        Dim ExpectedScore As Double
        Dim ScoreAsWanted As Integer
        Dim ExpectedLevel As Double
        Dim NewLevel As Double
        Dim SkillWanted As Integer
        Dim SkPackage As SkillCosts


        Select Case ItemType
            Case TraitTypes.Stats
                OrigLevel = Me.Level
                ExpectedLevel = OrigLevel - 1
                Level = ExpectedLevel

                Calculate()

                NewLevel = Me.Level

                If NewLevel = OrigLevel Then
                    Level = OrigLevel
                Else
                    Dirty = True
                End If
                MyOwner.PushTrickle(Me)

            Case TraitTypes.Skills, TraitTypes.Spells
                Dim TType As String
                TType = TagItem("type")
                SkPackage = ReturnSkillTypeFromName(TType)
                If SkPackage Is Nothing Then Exit Sub

                OrigLevel = Me.Level
                OrigScore = Me.BasePoints

                SkillWanted = CInt(Val(TagItem("deflevel")))

                ' SetScoreTo takes a level here, so this asks for one level lower.
                ExpectedScore = OrigLevel - 1
                ScoreAsWanted = Me.SetScoreTo(ExpectedScore)

                If ScoreAsWanted >= 0 Then
                    ' >0 means the level stopped above the target. Points then drop to the floor:
                    ' 0 for skills and defaulted spells, otherwise the minimum cost (1 if
                    ' half-point spells are off). A -1 result is kept as it is.
                    If ScoreAsWanted > 0 Then

                        If Me.ItemType = TraitTypes.Skills OrElse TagItem("deffrom") <> "" Then

                            ' Go to zero.
                            Me.BasePoints = 0

                        ElseIf SkPackage.MinCost < 1 Then
                            If MyOwner.Settings.AllowHalfPointSpells Then
                                Me.BasePoints = SkPackage.MinCost
                            Else
                                Me.BasePoints = 1
                            End If
                        Else
                            Me.BasePoints = SkPackage.MinCost
                        End If
                        Calculate()
                    End If
                End If

                MyOwner.PushTrickle(Me)
                Dirty = True

            Case TraitTypes.Equipment
                TagItem("ocount") = TagItem("count")
                OrigLevel = Val(TagItem("count"))
                ' Count never goes below 0. At 0 it stays and the change is reverted below.
                If OrigLevel > 0 Then
                    ExpectedLevel = OrigLevel - 1
                    TagItem("count") = Str(ExpectedLevel)
                End If

                Calculate()

                NewLevel = Val(TagItem("count"))
                If NewLevel = OrigLevel Then
                    TagItem("count") = Str(OrigLevel)
                Else
                    MyOwner.PushTrickle(Me)

                    Dirty = True
                End If

            Case TraitTypes.Packages
                ' Decreases the Level by 1 and lets the system "pick" the best level

                OrigLevel = Me.Level

                If EngineConfig.DecrementToZero = False Then
                    ' Unless DecrementToZero is set, a level of 1 or less is never lowered.
                    If OrigLevel - 1 <= 0 Then Exit Sub
                End If

                ExpectedLevel = Me.BaseLevel
                BaseLevel = ExpectedLevel - 1

                'Both Level and BaseLevel have now changed...
                Calculate()

                NewLevel = Me.Level

                If NewLevel = OrigLevel Then
                    BaseLevel = ExpectedLevel
                Else
                    MyOwner.PushTrickle(Me)

                    Dirty = True
                End If


            Case Else
                OrigLevel = Me.Level

                If EngineConfig.DecrementToZero = False Then
                    If OrigLevel - 1 <= 0 Then Exit Sub
                End If

                ExpectedLevel = Me.BaseLevel
                BaseLevel = ExpectedLevel - 1

                'Both Level and BaseLevel have now changed...
                Calculate()

                NewLevel = Me.Level

                If NewLevel = OrigLevel Then
                    BaseLevel = ExpectedLevel
                Else
                    MyOwner.PushTrickle(Me)

                    Dirty = True
                End If
        End Select

    End Sub

    ''' <summary>
    ''' A score over 2,000,000,000 is capped first. Stats compare against Score, and every other
    ''' type against level or count.
    ''' </summary>
    Public Function SetScoreTo(ByVal RequestedScore As Double) As Integer
        ' Sets the score to the desired value.  Returns a -1 if the goal was not achivedable,
        ' a 0 if the value was spot on, and a +1 is the goal was achievable, but we had to pick
        ' a higher point level.

        If RequestedScore > 2000000000 Then
            ' The 2,000,000,000 cap keeps later CInt conversions of the wanted score and level
            ' inside the Integer range.
            RequestedScore = 2000000000
        End If

        If EngineConfig.ShowMeDirty Then
            If MyOwner.FirstToucher Is Nothing Then
                MyOwner.ScrubDirtyItems()
                MyOwner.FirstToucher = Me
            End If
        End If

        Dim OrigScore As Double
        Dim OrigLevel As Integer
        Dim NewLevel As Integer
        Dim ScoreAsWanted As Integer
        Dim CorrectionNeeded As Double
        Dim RawNeeded As Integer
        Dim [MyBase] As Double
        Dim BaseValue As Double
        Dim DefaultLevel As Integer
        Dim EquippedLevel As Double
        Dim BonusRawLevels As Double
        Dim LevelToGet As Double
        Dim rounding As Integer
        Dim ExtraPoints As Double
        Dim CalcAnswer As Double
        Dim PointConv As Double

        Select Case ItemType
            Case TraitTypes.Stats
                ' For likely when the VALID, SCORE, or POINTS tags of a stat change, the
                ' end score does not need to be achievable.  In this case, the LEVEL is the UNUSED
                ' TAG item.

                OrigScore = Score

                If OrigScore = RequestedScore Then
                    Return 0
                End If

                ' For Stats, the generic form of score is
                ' SCORE = level*step + syslevels + bonuslevels + BASEVALUE, as privCalcStatItem adds them

                ' Solve for LEVEL...
                'HEY: I got a case where "" was not a valid increment.
                Dim step_multiplier As Double = Solver(TagItem("step"), Me)
                ' A zero step is taken as 1 so the division below never divides by zero.
                If step_multiplier = 0 Then step_multiplier = 1
                OrigLevel = Level  ' Saved in case all else fails

                ' Note the base value not to be confused with base level displayed.
                BaseValue = Solver(TagItem("basevalue"), Me)

                EquippedLevel = Val(TagItem("syslevels"))
                BonusRawLevels = Val(TagItem("bonuslevels"))

                ' intro3 adds a rounding option to the level bonus.  Check it out.
                Dim roundvalue As String = TagItem("round").Trim()
                Select Case roundvalue.ToLower()
                    Case "up", "yes", "1"
                        rounding = 1
                    Case "down", "-1"
                        rounding = -1
                    Case "no", "0", "none"
                        rounding = 0
                    Case Else
                        ' Other values are solved and stored in an Integer, so fractions round
                        ' half to even.
                        rounding = Solver(roundvalue, Me)
                End Select

                ' Intro4 rounding option for the base level.
                If step_multiplier = 1 Then
                    ' Rounding of the base value applies only at step 1. -1 floors, 1 rounds
                    ' halves up (10.5 to 11, 10.4 to 10), and any other value leaves it as is.
                    If rounding = -1 Then
                        BaseValue = Int(BaseValue)
                    ElseIf rounding = 1 Then
                        BaseValue = Int(BaseValue + 0.5)
                    End If
                End If
                If BaseValue > 2000000000 Then
                    BaseValue = 2000000000
                End If

                ' Syslevels and bonuslevels are taken off in score units before dividing by step.
                ' Example: wanted 14, basevalue 10, syslevels 2, bonuslevels 0, step 2 gives level
                ' (14-10-2)/2 = 1.
                LevelToGet = ((RequestedScore - BaseValue - EquippedLevel - BonusRawLevels) /
                       step_multiplier)

                If LevelToGet > 2000000000 Then
                    LevelToGet = 2000000000
                End If

                ' CInt rounds halves to even, so 2.5 becomes 2 and 3.5 becomes 4. The level can
                ' therefore land on either side of the wanted score, which the -1/0/1 result
                ' reports.
                Level = CInt(LevelToGet)

                ' Level is the *anticipated* level.  Thus, we return to where we were before and go to the new spot.

                Calculate()

                CalcAnswer = Score

                ' The change is pushed to the owner only when the score actually moved.
                If OrigScore <> CalcAnswer Then
                    ' We blew past it so we've got to push those changes through to the total
                    ' listing.
                    MyOwner.PushTrickle(Me)
                End If


                If CalcAnswer < RequestedScore Then
                    Return -1
                ElseIf CalcAnswer > RequestedScore Then
                    Return 1
                Else
                    Return 0
                End If

            Case TraitTypes.Skills, TraitTypes.Spells
                ' The generic formula for the score is
                '  SCORE = (INTEGER)((points + bonuspoints)*basepointmult +
                '  CalcBasedOnPoints(points, Val(TagItem("shareint"))*
                ' (Val(TagItem("sharecostpercent"))/100) + bonuslevels)*pointmult + basepointmult)

                ' OK, then POINTS = (points + CalcBasedOnpoints(BackwardsCalculation of itself)/sharecostpercent... etc.

                ' This really is EXTREMELY complex, so let's just do something resonable.

                ' Return where we start
                OrigLevel = Level

                ' Get res of the data we need for the reverse calculation
                DefaultLevel = CInt(Val(TagItem("deflevel")))
                ExtraPoints = Me.ExtraPoints
                [MyBase] = CInt(Val(TagItem("extralevels")))

                ' Shift for difference in points vs levels
                ScoreAsWanted = CInt(RequestedScore)
                ' Extralevels come free, so only the rest must be paid for in points.
                RawNeeded = ScoreAsWanted - [MyBase]

                'Get the Base's points...

                If MyOwner.Settings.NoDefaultLevelDiscount Then
                    ' With NoDefaultLevelDiscount on, a trait with no base points asks for
                    ' nothing, and otherwise cost is measured from level 0. Without it, cost is
                    ' measured from the default level.
                    If Me.BasePoints = 0 Then
                        CorrectionNeeded = 0
                    Else
                        CorrectionNeeded = privGetPointsForLevel(0, RawNeeded)
                    End If
                Else
                    CorrectionNeeded = privGetPointsForLevel(DefaultLevel, RawNeeded)
                End If


                ' Since we're going to do a comparision against zero, get rid of the minus on adding lost points to a character.
                CorrectionNeeded -= ExtraPoints

                BonusRawLevels = Val(TagItem("bonusbasepoints"))

                CorrectionNeeded -= BonusRawLevels

                ' Here, we need to do some edits to make some fine points come out.....
                '  POINTS SHOULD NOT BE NEGATIVE HERE
                PointConv = Val(TagItem("pointmult"))
                If PointConv = 0 Then PointConv = 1
                ' This converts to the trait's own point units. A missing or zero pointmult counts
                ' as 1.
                CorrectionNeeded /= PointConv

                Dim TType As String
                TType = TagItem("type")
                Dim SkPackage As SkillCosts
                SkPackage = ReturnSkillTypeFromName(TType)
                ' An unknown type returns 0 without changing points, which callers read the same
                ' as an exact hit.
                If SkPackage Is Nothing Then
                    Notify("Unknown Skill Type: " & TType, Priority.Red)
                    Return 0
                End If

                ' From here on BonusRawLevels holds the skill type's minimum cost, not the
                ' bonusbasepoints value.
                BonusRawLevels = SkPackage.MinCost

                ' Negatives are cut to 0 before the minimum-cost check, so the points assigned
                ' below are never negative.
                If CorrectionNeeded < 0 Then CorrectionNeeded = 0

                ' Anything at or below the minimum cost is a floor case. Defaulted traits keep the
                ' computed amount. Skills without a default get MinCost. Spells without a default
                ' get MinCost, or 1 when MinCost is under 1 and half-point spells are not allowed.
                If CorrectionNeeded <= BonusRawLevels Then
                    If Me.ItemType = TraitTypes.Skills Then
                        If TagItem("deffrom") <> "" Then
                            ' A skill is at -4 if the BasePoint is negative
                            Me.BasePoints = CorrectionNeeded
                        Else
                            ' There is no such skill as -4 (BasePoint never goes negative
                            Me.BasePoints = BonusRawLevels
                        End If
                    Else
                        If TagItem("deffrom") <> "" Then
                            ' A spell is at -4 if the BasePoint is negative
                            Me.BasePoints = CorrectionNeeded
                        Else
                            If BonusRawLevels < 1 Then
                                If MyOwner.Settings.AllowHalfPointSpells Then
                                    Me.BasePoints = BonusRawLevels
                                Else
                                    Me.BasePoints = 1
                                End If
                            Else
                                Me.BasePoints = BonusRawLevels
                            End If
                        End If
                    End If
                Else
                    Me.BasePoints = CorrectionNeeded
                End If

                Calculate()

                ' Clean up anything that may not have been calculated earlier
                MyOwner.PushTrickle(Me)

                ' Skills and spells report against the resulting Level, not points.
                LevelToGet = Level

                If LevelToGet < RequestedScore Then
                    Return -1
                ElseIf LevelToGet > RequestedScore Then
                    Return 1
                Else
                    Return 0
                End If

            Case TraitTypes.Equipment
                OrigLevel = CInt(Val(TagItem("count")))

                RawNeeded = CInt(RequestedScore)

                ' Str pads non-negative numbers with a leading space, and Val reads it back the
                ' same.
                TagItem("count") = Str(RawNeeded)

                Calculate()

                NewLevel = CInt(Val(TagItem("count")))

                If NewLevel = OrigLevel Then
                    TagItem("count") = Str(OrigLevel)
                Else
                    MyOwner.PushTrickle(Me)
                End If

                If NewLevel < RawNeeded Then
                    Return -1
                ElseIf NewLevel > RawNeeded Then
                    Return 1
                Else
                    Return 0
                End If

            ' Packages change nothing and fall through to the final return.
            Case TraitTypes.Packages
                ' Do nothing....


            Case Else

                ' else it is an arbitrary cost item other than a skill...

                ' *****  There is no concept of score here.

                OrigLevel = Level

                RawNeeded = CInt(RequestedScore)

                ' We will *anticipate* going to RawPointsNeeded.  The traits will look to PLAYED
                ' to get a better sense of where to finally set the point level

                OrigScore = BaseLevel
                BaseLevel = RawNeeded

                Calculate()

                NewLevel = Level

                If NewLevel = OrigLevel Then
                    BaseLevel = OrigScore
                Else
                    MyOwner.PushTrickle(Me)
                End If

                If NewLevel < RawNeeded Then
                    Return -1
                ElseIf NewLevel > RawNeeded Then
                    Return 1
                Else
                    Return 0
                End If
        End Select
        ' Nothing converts to 0 for an Integer result, so packages report an exact hit.
        Return Nothing
    End Function


    Public Function TagListSegmentInsert(ByVal TagListSegment As String, ByRef OldTagListSegment As String) As Boolean
        Dim i As Integer
        Dim TagItem(0) As String
        Dim TagValue(0) As String
        Dim OldTagListSegmentArray() As String
        Dim OKFlag As Boolean
        Dim TempValue As String

        ' Sets a list of tag OBJECTS ("tag1,tag2(value2),tag3/tag4(v4)" for simple tags; dosen't have to be all strings.
        ' Returns TRUE if everything worked, FALSE if there was an error.
        ' This is an attempt to merge together all the taglist groups so that we only have one if statement that does
        ' the magnificent "select case" shown below.

        ReturnTagItems(TagListSegment, TagItem, TagValue)

        ' Sized to the parsed tags, which are read from index 1.
        ReDim OldTagListSegmentArray(UBound(TagItem))

        OKFlag = True
        For i = 1 To UBound(TagItem)
            ' So we don't get a "type mismatch" error, assume they are all strings and we'll always be able to convert back....
            Select Case LCase(TagItem(i))
                ' Name and NameExt are refused and make the result False, but the remaining tags
                ' are still processed.
                Case "name", "nameext"
                    Notify("Request to insert into Name or NameExt of item '" & FullName & "' refused.", Priority.None)
                    OKFlag = False
                Case "initmods"
                    ' I want to preserve case here.
                    TempValue = Me.TagItem(TagItem(i))
                    OldTagListSegmentArray(i) = TempValue
                    ' Initmods items use "|" as their separator.
                    InsertItemIntoListAlt(TagValue(i), TempValue, "|")
                    Me.TagItem(TagItem(i)) = TempValue
                Case Else
                    TempValue = Me.TagItem(TagItem(i))
                    OldTagListSegmentArray(i) = TempValue
                    InsertItemIntoList(TagValue(i), TempValue)
                    Me.TagItem(TagItem(i)) = TempValue
            End Select
        Next i

        ' Old values come back in the same tag(value) list form as the input. Refused tags appear
        ' with empty parentheses.
        OldTagListSegment = ""
        For i = 1 To UBound(TagItem)
            If OldTagListSegment = "" Then
                OldTagListSegment = TagItem(i) & "(" & OldTagListSegmentArray(i) & ")"
            Else
                OldTagListSegment &= "," & TagItem(i) & "(" & OldTagListSegmentArray(i) & ")"
            End If

        Next i


        Return OKFlag
    End Function

    Public Function TagListSegmentReplace(ByVal TagListSegment As String, ByRef OldTagListSegment As String) As Boolean
        Dim i As Integer
        Dim TagItem(0) As String
        Dim TagValue(0) As String
        Dim OldTagListSegmentArray() As String
        Dim OKFlag As Boolean

        ' Sets a list of tag OBJECTS ("tag1,tag2(value2),tag3/tag4(v4)" for simple tags; dosen't have to be all strings.
        ' Returns TRUE if everything worked, FALSE if there was an error.
        ' This is an attempt to merge together all the taglist groups so that we only have one if statement that does
        ' the magnificent "select case" shown below.

        ReturnTagItems(TagListSegment, TagItem, TagValue)

        ReDim OldTagListSegmentArray(UBound(TagItem))
        OKFlag = True
        For i = 1 To UBound(TagItem)

            ' So we don't get a "type mismatch" error, assume they are all strings and we'll always be able to convert back....
            Select Case LCase(TagItem(i))
                Case "name", "nameext"
                    Notify("Request to replace Name or NameExt of item '" & FullName & "' refused.", Priority.None)
                    OKFlag = False
                Case Else
                    ' The old value is captured before it is overwritten.
                    OldTagListSegmentArray(i) = Me.TagItem(TagItem(i))
                    Me.TagItem(TagItem(i)) = TagValue(i)

            End Select
        Next i

        OldTagListSegment = ""
        For i = 1 To UBound(TagItem)

            If OldTagListSegment = "" Then
                OldTagListSegment = TagItem(i) & "(" & OldTagListSegmentArray(i) & ")"
            Else
                OldTagListSegment &= "," & TagItem(i) & "(" & OldTagListSegmentArray(i) & ")"
            End If

        Next i

        Return OKFlag
    End Function


    Public Sub AppendToTagList(ByVal NewTagData As String)
        Dim i As Integer
        Dim TempTagList As String
        Dim TagItem(0) As String
        Dim TagValue(0) As String

        ReturnTagItems(NewTagData, TagItem, TagValue)

        For i = 1 To UBound(TagItem)
            ' Blank tag names are skipped. Each listed tag's value is replaced, not added to.
            If Not String.IsNullOrWhiteSpace(TagItem(i)) Then
                TempTagList = TagValue(i)
                Me.TagItem(TagItem(i)) = TempTagList
            End If
        Next

    End Sub

End Class
