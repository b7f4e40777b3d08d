Imports System.Collections.ObjectModel
Imports System.Collections.Specialized

Partial Public Class GCATrait
    Implements ITaggedObject, ICollectibleObject, IModifiableObject
    'GURPS Character trait class
    '   Holds eigher an attribute (in players case), disadvantage/advantage, perk, skill, spell, equipment.
    'Temp collection for last modifiers breakdown

    ''' <summary>
    ''' Recalculate the Ad/Disad points
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub privCalcAdItem()
        'WARNING: This is one of the "oldest" and prone to spaggeti coded functions
        Dim stmp As String
        Dim VS As Parser
        Dim TempSys As Integer, TempUser As Integer, TempLev As Integer
        Dim TempTot As Integer, TempPts As Double, TempBase As Integer, TempMult As Double, TempSolve As Double
        Dim MaxLevel, BaseMaxLevel As Integer
        Dim MinLevel, BaseMinLevel As Integer
        Dim TempCosts() As Double
        Dim steptmp As Double
        Dim c As Integer, c2 As Integer
        Dim TempMax As Integer
        Dim TCM, TCB As Double
        Dim PList() As String
        Dim TempTrait As GCATrait
        Dim xx As Integer
        Dim chprof As Integer, cutkids() As Double, altslots As Integer, baseslots As Integer
        Dim GCost As Double, tcost As Double
        Dim capindex As Integer = -1, cap As Boolean
        Dim PointsType As Integer

        VS = New Parser
        'Reset bonuslist collection
        BonusListCollection.Clear()
        ConditionalListCollection.Clear()
        'Default Level
        Level = 1
        'Default Points:
        Points = 0
        'Base levels, if any
        TempBase = 0
        PointsType = 0
        'Get Max Level
        stmp = TagItem("upto")
        ' InStr is 1-based and returns 0 when the text is absent. The text before "limitingtotal"
        ' is kept as the cap, and PointsType -1 makes it cap base plus user plus system levels
        ' instead of the base level only.
        capindex = InStr(1, LCase(stmp), "limitingtotal")
        If capindex > 0 Then
            stmp = Trim(Left(stmp, capindex - 1))
            PointsType = -1
        End If
        MaxLevel = Solver(stmp, Me)
        stmp = TagItem("control_upto")
        BaseMaxLevel = Solver(stmp, Me)
        ' A control cap only tightens: the smaller of two positive caps wins, and 0 on either side
        ' means no cap.
        If BaseMaxLevel > 0 Then
            If MaxLevel > 0 Then
                If BaseMaxLevel < MaxLevel Then MaxLevel = BaseMaxLevel
            Else
                MaxLevel = BaseMaxLevel
            End If
        End If
        'Get min Level
        stmp = TagItem("downto")
        MinLevel = Solver(stmp, Me)
        stmp = TagItem("control_downto")
        BaseMinLevel = Solver(stmp, Me)
        ' A control minimum only raises: the larger of two positive minimums wins.
        If BaseMinLevel > 0 Then
            If MinLevel > 0 Then
                If BaseMinLevel > MinLevel Then MinLevel = BaseMinLevel
            Else
                MinLevel = BaseMinLevel
            End If
        End If
        'User bonus levels (from character sheet)
        TempUser = GetUserBonusLevels()
        'System bonus levels
        TempSys = CalcApplicableSysBonus()
        TagItem("syslevels") = CStr(TempSys)
        'Level is extra levels + base system/user levels
        TempLev = BaseLevel
        stmp = TagItem("keep")
        If stmp <> "" Then
            stmp = "k" & stmp
            If MyOwner.Items(stmp) IsNot Nothing Then
                If MyOwner.Items(stmp).TagItem("lockstep") <> "" Then
                    'this is a LockStep item
                    TempLev = MyOwner.Items(stmp).Level
                End If
            End If
        End If

        If MaxLevel <> 0 Then
            'Correct base level so that it fits totalmax
            If PointsType <> 0 Then
                TempTot = TempLev + TempUser + TempSys
                ' When the cap limits the total, the base level is whatever is left after user and
                ' system levels. Cap 10, user 2 and system 3 give base 5. A negative result is
                ' clamped to 0 further down.
                If TempTot > MaxLevel Then TempLev = MaxLevel - (TempUser + TempSys)
            Else
                If TempLev > MaxLevel Then TempLev = MaxLevel
            End If
        End If
        'modify base level to account for min(downto)
        If MinLevel <> 0 Then
            ' The minimum is applied after the maximum, so when they conflict the minimum wins.
            If TempLev < MinLevel Then TempLev = MinLevel
        End If
        If TempLev < 0 Then TempLev = 0
        'Bonus:
        'User Bonus (from character sheet)
        BonusPoints = GetUserBonusPoints()
        'System bonus levels
        SysPoints = CalcApplicableSysPoints()
        ExtraPoints = BonusPoints + SysPoints
        'Calculate costs for each level up to max level
        stmp = TagItem("cost")
        VS.ParseWithMatching(stmp, "/", ParserMatch.None) 'Splits stmp using the separation character "/"
        TempMax = VS.NumFields()
        ' ReDim makes indices 0 to TempMax, and the fields fill 1 to TempMax. Index 0 stays 0, so
        ' a level of 0 costs 0 points.
        ReDim TempCosts(TempMax)
        For c = 1 To TempMax
            TempCosts(c) = Val(VS.Field(c))
        Next c
        ' Step is the difference between the last two listed costs. For "5/10/15" it is 5, so
        ' level 5 costs 15 + 2*5 = 25. With a single cost, TempCosts(0) is 0 and the step equals
        ' that cost, but the next check keeps the level at 1 anyway.
        steptmp = TempCosts(TempMax) - TempCosts(TempMax - 1)
        If TempMax = 1 And TempLev > 1 Then TempLev = 1

        'Calculate cost for level BaseLevel, maybe solve formula
        stmp = TagItem("formula")
        If stmp <> "" Then
            ' Str puts a leading space before a non-negative number, so the formula sees " 3"
            ' rather than "3".
            ReplaceAll(stmp, "%level", Str(TempLev))
            TempSolve = Solver(stmp, Me)
        ElseIf TempLev <= TempMax Then
            TempSolve = TempCosts(TempLev)
        Else
            'calculate with step
            TempSolve = TempCosts(TempMax) + (TempLev - TempMax) * steptmp
        End If
        TempPts = TempSolve
        'Add in base system/user bonus levels
        TempTot = TempLev + TempUser + TempSys
        stmp = TagItem("base")
        If stmp <> "" Then
            TempBase = Solver(stmp, Me)
            TempTot = TempTot + TempBase
        End If
        ' Level includes the "base" tag levels, while BaseLevel does not.
        Level = TempTot
        BaseLevel = TempLev
        Points = TempPts
        ' The cost before modifiers is kept in PreModsPoints; the modified cost is read back from
        ' Points after CalcModifiers.
        PreModsPoints = TempPts
        'Subtract Additional Points (special modifiers)
        CalcModifiers(False)
        TempPts = Points
        'Children "Capacity, points"
        stmp = TagItem("childcapacity")
        If stmp <> "" Then
            TempMax = Solver(stmp, Me)
        Else
            DeleteTag("childcapacitylevel")
            DeleteTag("overchildcapacity")
            DeleteTag("overchildcapacityby")
        End If
        'get lost children
        MyOwner.FindLostChildren(Me)

        If Children.Count > 0 Then
            stmp = TagItem("childcapacity")
            'Check capacity of children
            If stmp <> "" Then
                ' Capacity use as a percentage: 3 children with capacity 4 give 75.
                TagItem("childcapacitylevel") = OutNumber(CDbl(Children.Count()) / CDbl(TempMax) * 100.0#)
                If Children.Count() > TempMax Then
                    TagItem("overchildcapacity") = "yes"
                    TagItem("overchildcapacityby") = CStr(Children.Count() - TempMax)
                Else
                    DeleteTag("overchildcapacity")
                    DeleteTag("overchildcapacityby")
                End If
            End If
            c = Children.Count
            TCM = CalcApplicableTargetTagMult("childpoints")
            TCB = CalcApplicableTargetTagBonus("childpoints")
            'Calculate points for child items
            chprof = Val(TagItem("childprofile"))
            cap = False
            If Me.ItemType = TraitTypes.Ads Then
                If chprof = 1 Then cap = True
            End If
            altslots = Val(TagItem("altabilityslots"))
            If altslots = 0 Then altslots = 1
            ' At least one slot always stays a base slot. With 4 children and no altabilityslots
            ' tag, 1 is alternate and 3 are base. With one child there are no alternate slots and
            ' the cut profile is turned off.
            If altslots >= c Then altslots = c - 1
            baseslots = c - altslots
            If altslots < 1 Then cap = False
            If cap Then
                Select Case chprof
                    Case 1 'Cut Profile, children are cut if costs above 5+ each 5 points. So %, and more than 5 is cut to 5*floor(x/5)
                        ReDim cutkids(c)
                        For c2 = 1 To c
                            TempTrait = Children(c2)
                            If TempTrait Is Nothing Then
                                cutkids(c2) = 0
                            Else
                                cutkids(c2) = TempTrait.Points
                            End If
                        Next c2
                        Call SortDoubleArray(cutkids)
                        tcost = 0
                        For xx = 1 To baseslots
                            ' Each base slot costs 1 point per 5, rounded up. 12 points give
                            ' Int(2.4) = 2, plus 1 for the remainder, so 3.
                            GCost = Int(cutkids(xx) / 5)
                            If cutkids(xx) Mod 5 > 0 Then GCost += 1
                            tcost += GCost
                        Next xx
                        ' The remaining slots are charged their full points.
                        For xx = baseslots + 1 To c
                            tcost += cutkids(xx)
                        Next xx
                End Select
            Else
                'Calculate for child items
                tcost = 0
                For c2 = 1 To c
                    TempTrait = Children(c2)
                    If TempTrait IsNot Nothing Then tcost += TempTrait.Points
                Next c2
            End If
            ' The bonus is added before the multiplier: 10 points, bonus 2 and multiplier 1.5 give
            ' 18.
            tcost = (tcost + TCB) * TCM
            TagItem("childpoints") = CStr(tcost)
            ' Child points are added after CalcModifiers, so this trait's modifiers never scale
            ' them.
            TempPts = TempPts + tcost
        Else
            DeleteTag("childpoints")
            DeleteTag("childcapacitylevel")
            DeleteTag("overchildcapacity")
            DeleteTag("overchildcapacityby")
        End If
        If TagItem("owns") = "yes" Then 'owns another item (skill for a perk) and gets the points from there
            VS.ParseWithMatching(TagItem("pkids"), ",", ParserMatch.None) 'separDes pkids by comma
            c = VS.NumFields()
            ReDim PList(c)
            For c2 = 1 To c
                ' Item keys carry a "k" prefix. An empty entry becomes just "k" and is skipped
                ' below.
                PList(c2) = "k" & Trim(VS.Field(c2))
            Next c2

            tcost = 0
            For c2 = 1 To c
                ' Only items whose "owned" tag is set add their points.
                If PList(c2) <> "k" AndAlso MyOwner.Items.Contains(PList(c2)) AndAlso MyOwner.Items(PList(c2)).TagItem("owned") <> "" Then
                    tcost += MyOwner.Items(PList(c2)).Points
                End If
            Next c2
            TempPts += tcost
        End If
        Points = TempPts
        'Conditional Modifiers last breakout
        TempMult = ConditionalApplicableLevelMult()
        TempMult = ConditionalApplicablePointMult()
        TempMult = ConditionalApplicableSysBonus()
        TempMult = ConditionalApplicableSysPoints()
        'finished
    End Sub

    ''' <summary>
    ''' Recalculate the Package item
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub privCalcPackageItem()
        'WARNING: This is one of the "oldest" and prone to spaggeti coded functions
        Dim stmp As String
        Dim VS As Parser
        Dim TempSys As Integer, TempUser As Integer, TempLev As Integer
        Dim TempTot As Integer, TempPts As Double, TempSolve As Double
        Dim MaxLevel As Integer
        Dim MinLevel As Integer
        Dim TempCosts() As Double
        Dim steptmp As Double
        Dim x As Integer, c As Integer, c2 As Integer
        Dim TempMax As Integer
        Dim TempChildPts As Double
        Dim TCM, TCB As Double
        Dim PList() As String
        Dim TempTrait As GCATrait
        Dim PointsType As Integer
        VS = New Parser
        'Reset bonuslist collection
        BonusListCollection.Clear()
        ConditionalListCollection.Clear()
        'Default Level
        Level = 1
        'Default Points:
        Points = 0
        'Get Max Level
        PointsType = 0
        Dim capindex As Integer = -1
        stmp = TagItem("upto")
        capindex = InStr(1, LCase(stmp), "limitingtotal")
        If capindex > 0 Then
            stmp = Trim(Left(stmp, capindex - 1))
            PointsType = -1
        End If
        MaxLevel = Solver(stmp, Me)
        stmp = TagItem("control_upto")
        x = Solver(stmp, Me)
        If x > 0 Then
            If MaxLevel > 0 Then
                If x < MaxLevel Then MaxLevel = x
            Else
                MaxLevel = x
            End If
        End If
        'Get min Level
        stmp = TagItem("control_downto")
        MinLevel = Solver(stmp, Me)
        'User bonus levels (from character sheet)
        TempUser = GetUserBonusLevels()
        'System bonus levels
        TempSys = CalcApplicableSysBonus()
        TagItem("syslevels") = CStr(TempSys)
        'Level is extra levels + base system/user levels
        TempLev = BaseLevel
        If MaxLevel <> 0 Then
            'Correct base level so that it fits totalmax
            If PointsType <> 0 Then
                TempTot = TempLev + TempUser + TempSys
                If TempTot > MaxLevel Then TempLev = MaxLevel - (TempUser + TempSys)
            Else
                If TempLev > MaxLevel Then TempLev = MaxLevel
            End If
        End If

        If MinLevel <> 0 Then
            'Correct base level so that it fits totalmin
            If TempLev < MinLevel Then TempLev = MinLevel
        End If
        If TempLev < 0 Then TempLev = 0
        'Bonus:
        'User Bonus (from character sheet)
        BonusPoints = GetUserBonusPoints()
        'System bonus levels
        SysPoints = CalcApplicableSysPoints()
        ExtraPoints = BonusPoints + SysPoints
        'Calculate costs for each level up to max level
        stmp = TagItem("cost")
        VS.ParseWithMatching(stmp, "/", ParserMatch.None)
        TempMax = VS.NumFields()
        ReDim TempCosts(TempMax)
        For c = 1 To TempMax
            TempCosts(c) = Val(VS.Field(c))
        Next c
        steptmp = TempCosts(TempMax) - TempCosts(TempMax - 1)
        If TempMax = 1 And TempLev > 1 Then TempLev = 1
        'Calculate cost for level BaseLevel, maybe solve the formula
        stmp = TagItem("formula")
        If stmp <> "" Then
            ReplaceAll(stmp, "%level", Str(TempLev))
            TempSolve = Solver(stmp, Me)
        ElseIf TempLev <= TempMax Then
            TempSolve = TempCosts(TempLev)
        Else
            'calculate with step
            TempSolve = TempCosts(TempMax) + (TempLev - TempMax) * steptmp
        End If
        TempPts = TempSolve
        'Add in base system/user bonus levels
        TempTot = TempLev + TempUser + TempSys
        Level = TempTot
        BaseLevel = TempLev
        Points = TempPts
        PreModsPoints = TempPts
        'Subtract Additional Points (special modifiers)
        CalcModifiers(False)
        TempPts = Points
        'get lost children
        MyOwner.FindLostChildren(Me)

        'Children's points
        TCM = CalcApplicableTargetTagMult("childpoints")
        TCB = CalcApplicableTargetTagBonus("childpoints")
        If Children.Count > 0 Then
            TempChildPts = 0
            For Each TempTrait In Children
                TempChildPts += TempTrait.Points
            Next
            TempChildPts = (TempChildPts + TCB) * TCM
            TagItem("childpoints") = CStr(TempChildPts)
            TempPts = TempPts + TempChildPts
        Else
            DeleteTag("childpoints")
        End If
        If TagItem("owns") = "yes" Then 'owns another item and gets the points from there
            ' An empty pkids list adds nothing.
            If TagItem("pkids") <> "" Then
                VS.ParseWithMatching(TagItem("pkids"), ",", ParserMatch.None) 'separDes pkids by comma
                c = VS.NumFields()
                ReDim PList(c)
                For c2 = 1 To c
                    PList(c2) = "k" & Trim(VS.Field(c2))
                Next c2
                TempChildPts = 0
                For c2 = 1 To c
                    If MyOwner.Items(PList(c2)) IsNot Nothing Then
                        If MyOwner.Items(PList(c2)).TagItem("owned") <> "" Then
                            TempChildPts += MyOwner.Items(PList(c2)).Points
                        End If
                    End If
                Next c2
                TempPts = TempPts + TempChildPts
            End If
        End If
        Points = TempPts
        'finished
    End Sub

    ''' <summary>
    ''' Recalculates a skill
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub privCalcSkillItem()
        'WARNING: This is one of the "oldest" and prone to spaggeti coded functions
        Dim VS As Parser
        Dim stmp As String
        Dim MaxLevel, BaseMaxLevel, UserLevels, MinLevel, BaseMinLevel As Integer
        Dim FinalLevel As Integer, SysBonus As Double, TotalLevel As Integer
        Dim BasePts, ExtraPts, BaseAppPts, AppPts, TempMax, MaxPoints, BaseMaxPoints, PtsForDefLevel As Double
        Dim PointMult As Double, TempMult As Double, TempLevelMult As Double, ChildPts As Double
        Dim UserBonusPts As Double, MultPts As Double, Pts As Double
        Dim MinPointsSpent As Double, AbsMaxPoints As Double
        Dim StepLevels As Integer, BonusLevels As Integer, MultLevels As Integer, TempSys As Integer
        Dim deffromid As Long
        Dim FoundDef As Boolean, UpToIsForced As Boolean, useteclev As Boolean
        Dim DefLevel As Integer, TempTotal As Integer
        Dim DefPriority As String
        Dim SpPts As SkillCosts
        Dim SubZeroAdjust As Boolean
        Dim TempTrt1 As GCATrait
        Dim stname As String = "", stpref As String = ""
        Dim EchoMode As Integer

        DefPriority = ""
        deffromid = 0

        VS = New Parser
        'Get Maneuver (old or new scheme) number First
        Call privSetManeuver()
        EchoMode = Maneuver
        ' Maneuver 2 is handled entirely by privCalcSkillComboItem, before any reset of level,
        ' points or bonus lists here.
        If EchoMode = 2 Then
            privCalcSkillComboItem()
            Exit Sub
        End If
        Level = 0
        BaseLevel = 0
        Points = 0
        'Reset bonuslist collection
        BonusListCollection.Clear()
        ConditionalListCollection.Clear()
        'Find Maximum limit for points and levels
        'Get max level in points or as levels?
        UpToIsForced = False
        stmp = TagItem("upto")
        ' Echo solving is on only while the upto tag is solved.
        EngineConfig.EchoSolver = True
        ' A "pts" or "points" suffix makes the limit a point cap instead of a level cap. The match
        ' is case-sensitive.
        If Right(stmp, 3) = "pts" Then
            stmp = Trim(Left(stmp, Len(stmp) - 3))
            UpToIsForced = True
            MaxPoints = Solver(stmp, Me)
        ElseIf Right(stmp, 6) = "points" Then
            stmp = Trim(Left(stmp, Len(stmp) - 6))
            UpToIsForced = True
            MaxPoints = Solver(stmp, Me)
        Else
            MaxLevel = Solver(stmp, Me)
        End If
        EngineConfig.EchoSolver = False
        FoundDef = False
        stmp = TagItem("control_upto")
        If Right(stmp, 3) = "pts" Then
            stmp = Trim(Left(stmp, Len(stmp) - 3))
            FoundDef = True
            BaseMaxPoints = Solver(stmp, Me)
        ElseIf Right(stmp, 6) = "points" Then
            stmp = Trim(Left(stmp, Len(stmp) - 6))
            FoundDef = True
            BaseMaxPoints = Solver(stmp, Me)
        Else
            BaseMaxLevel = Solver(stmp, Me)
        End If

        If BaseMaxPoints > 0 Then
            If MaxPoints > 0 Then
                If BaseMaxPoints < MaxPoints Then
                    MaxPoints = BaseMaxPoints
                    ' The cap is forced only when the tighter cap came from a control_upto given
                    ' in points.
                    UpToIsForced = FoundDef
                End If
            Else
                MaxPoints = BaseMaxPoints
                UpToIsForced = FoundDef
            End If
        End If
        If BaseMaxLevel > 0 Then
            If MaxLevel > 0 Then
                If BaseMaxLevel < MaxLevel Then MaxLevel = BaseMaxLevel
            Else
                MaxLevel = BaseMaxLevel
            End If
        End If
        'Get min Level or min points to spend
        FoundDef = False
        stmp = TagItem("downto")
        If Right(stmp, 3) = "pts" Then
            stmp = Trim(Left(stmp, Len(stmp) - 3))
            FoundDef = True
            MinPointsSpent = Solver(stmp, Me)
        ElseIf Right(stmp, 6) = "points" Then
            stmp = Trim(Left(stmp, Len(stmp) - 6))
            FoundDef = True
            MinPointsSpent = Solver(stmp, Me)
        Else
            MinLevel = Solver(stmp, Me)
        End If

        useteclev = False
        stmp = TagItem("control_downto")
        ' When control_downto is present it replaces both minimums. A level form sets the point
        ' minimum to 0, and a points form sets the level minimum to 0.
        If stmp <> "" Then
            If stmp.EndsWith("pts") Then
                stmp = Trim(RemoveFromEnd(stmp, "pts", True))
                FoundDef = True
                AbsMaxPoints = Solver(stmp, Me)
            ElseIf stmp.EndsWith("points") Then
                stmp = Trim(RemoveFromEnd(stmp, "points", True))
                FoundDef = True
                useteclev = True
                AbsMaxPoints = Solver(stmp, Me)
            Else
                BaseMinLevel = Solver(stmp, Me)
            End If
            MinPointsSpent = AbsMaxPoints
            MinLevel = BaseMinLevel
        End If
        stmp = TagItem("type")
        SpPts = ReturnSkillTypeFromName(stmp)
        ' An unknown type stops here with Level, BaseLevel and Points left at 0.
        If SpPts Is Nothing Then
            Notify("Unknown Skill Type: " & stmp, Priority.Red)
            Exit Sub
        End If

        SubZeroAdjust = SpPts.SubZero
        'Get Bonuses, limits
        SysBonus = CalcApplicableSysPoints()
        UserBonusPts = GetUserBonusPoints()

        'Get Pointmult first, we need it to calculate effect from level (if any)
        'BasePoints (points from levels bought), then Point multiplier is given, then
        'Bonuses and system factors (in points) are added
        PointMult = CalcApplicablePointMult()
        'variable initialization
        DefLevel = 0
        PtsForDefLevel = 0
        TempTotal = 0
        BasePts = BasePoints 'user-defined points spent
        ' The point cap is applied before the minimum, so a minimum above the cap wins.
        If UpToIsForced AndAlso BasePts > MaxPoints Then BasePts = MaxPoints
        ' Only a points-form minimum raises the spent points, and the raised value is written back
        ' to BasePoints.
        If FoundDef AndAlso BasePts < MinPointsSpent Then
            BasePts = MinPointsSpent
            If BasePts < 0 Then BasePts = 0
            BasePoints = BasePts
        End If
        If BasePts < 0 Then BasePts = 0
        ' 4 points spent with multiplier 2 give 8. With user bonus 1 and system bonus 2, the
        ' apparent points are 11.
        MultPts = PointMult * BasePts 'Pts from levels
        ExtraPts = UserBonusPts + SysBonus 'pts from other bonuses and modifiers
        AppPts = MultPts + ExtraPts ' apparent points before substraction interlocking
        BaseAppPts = AppPts

        'end of variable setup
        'NOW we have two points totals that could be affected by the Uptos
        '1) Points for base level, without deflevel, multiplied by pointmult, and added bonus
        '2) Points for base level plus Deflevel (same as above plus pts for deflevel). Multiplied
        'So, we need :
        '   a - skill default level, if any
        '   b - points for said default
        '   c - higher level
        DefLevel = privGetDefaultLevel(IDKey, DefPriority, deffromid)
        FinalLevel = privGetLevel(DefLevel, AppPts)
        If DefLevel > 0 OrElse SubZeroAdjust Then 'defined default level
            PtsForDefLevel = privGetPointsForLevel(DefLevel, DefLevel)
            If PtsForDefLevel < 0 Then PtsForDefLevel = 0
            If EchoMode <> 0 OrElse SubZeroAdjust Then
                'set tmp tags for default
                TagItem("deffrom") = DefPriority
                TagItem("deffromid") = CStr(deffromid)
                TagItem("deflevel") = CStr(DefLevel)
            End If
        End If
        If EchoMode = 0 Then
            'need to check if the default level does not exceed uptos
            If AppPts > 0 AndAlso MyOwner.Settings.NoDefaultLevelDiscount Then
                TagItem("defpoints") = CStr(0)
                TagItem("deflevel") = CStr(0)
                TagItem("deffrom") = ""
                TagItem("deffromid") = ""
                PtsForDefLevel = 0
                DefLevel = 0
                TempTotal = DefLevel
            ElseIf PtsForDefLevel > 0 Then
                'Control points and level for default
                TagItem("defpoints") = CStr(PtsForDefLevel)
                TagItem("deflevel") = CStr(DefLevel)
                TagItem("deffrom") = DefPriority
                TagItem("deffromid") = CStr(deffromid)
            Else
                TagItem("defpoints") = CStr(0)
                TagItem("deflevel") = CStr(0)
                TagItem("deffrom") = ""
                TagItem("deffromid") = ""
                TempTotal = privGetLevel(DefLevel, AppPts + PtsForDefLevel)
                ' If the points buy no level, the default level itself is used.
                If TempTotal <= 0 And DefLevel > 0 Then TempTotal = DefLevel
            End If

        ElseIf SubZeroAdjust Then
            TempTotal = DefLevel
        End If

        'Now get level for the new BasePoints added + PtsForDefLevel, the new apppoints
        ExtraPts = PtsForDefLevel + UserBonusPts + SysBonus
        AppPts = MultPts + ExtraPts
        FinalLevel = privGetLevel(DefLevel, AppPts)
        If TempTotal > FinalLevel Then
            'default level won over this formula
            FinalLevel = TempTotal
            'indicate this is the default we used
            TagItem("deffrom") = DefPriority
            TagItem("deffromid") = CStr(deffromid)
            TagItem("deflevel") = CStr(TempTotal)
        End If

        'Now uptos >> again
        UpToIsForced = False
        ' Points are cut back to the capped level only when UptoAffectsPoints is set; the level
        ' cap itself always applies below.
        If EngineConfig.UptoAffectsPoints AndAlso MaxLevel > 0 Then UpToIsForced = True
        If UpToIsForced AndAlso MaxLevel < FinalLevel Then
            'recalculate points for this level
            BasePts = privGetPointsForLevel(DefLevel, MaxLevel)
            MultPts = BasePts
            If Not PointMult = 0 Then
                ' Converts the capped cost back to points spent before the multiplier. A zero
                ' multiplier leaves it unchanged.
                BasePts = BasePts / PointMult
            End If
            'update value for pts spent
            If BasePts <= SpPts.MinCost Then
                If ItemType = TraitTypes.Spells Then
                    If SpPts.MinCost < 1 Then
                        If MyOwner.Settings.AllowHalfPointSpells Then
                            BasePts = SpPts.MinCost
                        Else
                            BasePts = 1
                        End If
                    Else
                        BasePts = SpPts.MinCost
                    End If
                Else
                    BasePts = SpPts.MinCost
                End If
            End If
            MultPts = BasePts * PointMult
            AppPts = MultPts + ExtraPts
            ' BaseAppPts leaves out the points credited for the default level.
            BaseAppPts = AppPts - PtsForDefLevel

            'Recalculate final level
            FinalLevel = privGetLevel(DefLevel, AppPts)
        End If
        If MaxLevel > 0 AndAlso MaxLevel < FinalLevel Then
            FinalLevel = MaxLevel
        End If
        'Flagging overspent items for being over by a certain amount
        If MyOwner.Settings.FlagOverspentSkills Then
            TempMax = privGetPointsForLevel(DefLevel, FinalLevel)
            ' The item is flagged over when spent points exceed the cost of the final level.
            ' Changed is set only when the flag flips.
            If TempMax > 0 AndAlso BasePts > TempMax Then
                'setting IsPointsOver as True
                If Not IsPointsOver Then
                    Changed = True
                End If
                IsPointsOver = True
            Else
                If IsPointsOver Then Changed = True
                IsPointsOver = False
            End If
        Else
            If IsPointsOver Then Changed = True
            IsPointsOver = False
        End If

        Pts = BasePts
        BaseLevel = FinalLevel
        TotalLevel = FinalLevel

        TagItem("pointmult") = CStr(PointMult)
        If TempMult <> 0 Then
            TagItem("bonusbasepoints") = CStr(TempMult)
        Else
            DeleteTag("bonusbasepoints")
        End If
        MultPoints = MultPts
        BonusPoints = UserBonusPts
        SysPoints = SysBonus
        DefPoints = PtsForDefLevel
        ExtraPoints = ExtraPts
        AppPoints = AppPts
        BaseAppPoints = BaseAppPts
        Points = BasePts
        ' The tag above keeps the real multiplier; 1 is substituted only to avoid dividing by
        ' zero.
        If PointMult = 0 Then PointMult = 1
        BasePoints = (AppPts - ExtraPts) / PointMult

        'Main level calculated, CALCULate remaining BaseLevels, Extralevels and Sys Bonused levels
        TempSys = CalcApplicableSysBonus()
        UserLevels = GetUserBonusLevels()
        TempLevelMult = CalcApplicableLevelMult()
        BonusLevels = TempSys + UserLevels
        ' CInt rounds half to even. Multiplier 1.5 on level 5 gives 7.5, which becomes 8, while
        ' 2.5 would become 2.
        MultLevels = CInt(TempLevelMult * FinalLevel)
        TotalLevel = MultLevels + BonusLevels
        'Set steplevel or STEP item according to step field on GCS files
        stmp = TagItem("stat")
        If stmp = "" Then
            stmp = SpPts.DefaultStat
            stname = SpPts.RelName
            If stname = "" Then
                SepNameAndPrefix(stmp, stpref, stname)
            End If
        Else
            SepNameAndPrefix(stmp, stpref, stname)
        End If
        TagItem("stepoff") = stname
        ' Step is counted from the default level when EchoMode is nonzero, otherwise from the stat
        ' value. A total of 12 against stat 10 gives "+2".
        If EchoMode <> 0 Then
            StepLevels = TotalLevel - DefLevel
        Else
            StepLevels = TotalLevel - CInt(Solver(stmp, Me))
        End If

        If StepLevels >= 0 Then
            ' Zero and positive steps carry a "+" sign.
            TagItem("step") = "+" & CStr(StepLevels)
        Else
            TagItem("step") = CStr(StepLevels)
        End If

        TagItem("levelmult") = CStr(TempLevelMult)
        BaseLevel = FinalLevel
        TagItem("syslevels") = CStr(TempSys)
        TagItem("extralevels") = CStr(BonusLevels)
        Level = TotalLevel
        ' PreModsPoints holds the spent points before modifiers.
        PreModsPoints = Pts
        'Subtract Additional Points (special modifiers)
        CalcModifiers(False)
        Pts = Points

        'recover missing children
        MyOwner.FindLostChildren(Me)
        'Children's points
        If Children.Count > 0 Then
            ChildPts = 0
            For Each TempTrt1 In Children
                ChildPts += TempTrt1.Points
            Next
            TagItem("childpoints") = CStr(ChildPts)
            ' Child points are added after CalcModifiers, so they are not in PreModsPoints and no
            ' modifier scales them.
            Pts = Pts + ChildPts
        Else
            DeleteTag("childpoints")
        End If
        Points = Pts
        'Conditional Modifiers last breakout

        TempMax = ConditionalApplicableLevelMult()
        TempMax = ConditionalApplicablePointMult()
        TempMax = ConditionalApplicableSysBonus()
        TempMax = ConditionalApplicableSysPoints()
        'finished

    End Sub
End Class
