''' <summary>
''' Skill level and cost rules, equipment cost and weight, and the per-mode block, accuracy and
''' value tags.
''' </summary>
Partial Public Class GCATrait

    ''' <summary>
    ''' The same list as ChildKeyList; the flag orders it by the current ordering.
    ''' </summary>
    Public Property ChildKeys(Optional ByVal ForceByOrderBy As Boolean = False) As String
        Get
            Return ChildKeyList(ForceByOrderBy)
        End Get
        Set(ByVal value As String)
            ChildKeyList(ForceByOrderBy) = value
        End Set
    End Property

#Region "Skill levels and points"
    ''' <summary>
    ''' Sets Maneuver: 2 for a combination (a "combo" tag), 1 for a technique (a "tech" tag, or a
    ''' skill type that defaults to "%default"), otherwise 0.
    ''' </summary>
    Private Sub privSetManeuver()
        If TagItem("combo") <> "" Then
            Maneuver = 2
        ElseIf TagItem("tech") <> "" OrElse TagItem("technique") <> "" Then
            Maneuver = 1
        Else
            Dim SkillCost As SkillCosts = ReturnSkillTypeFromName(TagItem("type"))
            If SkillCost IsNot Nothing AndAlso LCase(SkillCost.DefaultStat) = "%default" Then Maneuver = 1 Else Maneuver = 0
        End If
    End Sub

    ''' <summary>
    ''' The level a step of the skill type counts from: the default level for techniques and
    ''' combinations, otherwise the "stat" tag or the type's default stat, solved.
    ''' </summary>
    Private Function privSkillBaseValue(ByVal SkillCost As SkillCosts, ByVal DefLevel As Integer) As Integer
        If Maneuver <> 0 OrElse LCase(SkillCost.DefaultStat) = "%default" Then Return DefLevel
        Dim Stat As String = TagItem("stat")
        If Stat = "" Then Stat = SkillCost.DefaultStat
        Return CInt(Int(Solver(Stat, Me)))
    End Function

    ''' <summary>
    ''' The level the points buy: base value, plus the type's base adjustment (the level of its
    ''' first step), plus what the adds grow by from the first step to the step the points pay
    ''' for. No points give no level, except for types where zero points are allowed.
    ''' </summary>
    Private Function privGetLevel(ByVal DefLevel As Integer, ByVal Points As Double) As Integer
        Dim SkillCost As SkillCosts = ReturnSkillTypeFromName(TagItem("type"))
        If SkillCost Is Nothing Then Return 0
        Dim StepNum As Integer = SkillCost.ReturnStepForCost(Points)
        If StepNum <= 0 AndAlso Not SkillCost.ZeroPointsOkay Then Return 0
        Return privSkillBaseValue(SkillCost, DefLevel) + SkillCost.BaseAdj + SkillCost.LevelAdds(Math.Max(StepNum, 0)) - SkillCost.LevelAdds(1)
    End Function

    ''' <summary>
    ''' What the level costs: the cost of the first step that reaches it. A level below the first
    ''' step costs nothing.
    ''' </summary>
    Private Function privGetPointsForLevel(ByVal DefLevel As Integer, ByVal Level As Integer) As Double
        Dim SkillCost As SkillCosts = ReturnSkillTypeFromName(TagItem("type"))
        If SkillCost Is Nothing Then Return 0
        Dim Relative As Integer = Level - privSkillBaseValue(SkillCost, DefLevel) - SkillCost.BaseAdj + SkillCost.LevelAdds(1)
        If Relative < SkillCost.LevelAdds(1) Then Return 0
        For StepNum As Integer = 1 To 1000
            If SkillCost.LevelAdds(StepNum) >= Relative Then Return SkillCost.LevelCost(StepNum)
        Next
        Return SkillCost.LevelCost(1000)
    End Function

    ''' <summary>
    ''' The best level among the entries of the "default" tag (such as "ST:DX-5, SK:Broadsword-2").
    ''' An entry naming a trait of the character is solved through that trait, so the rule-of
    ''' limits apply; DefPriority and DefFromID tell which entry and trait won. Traits that default
    ''' from this one, and this one itself, are not used.
    ''' </summary>
    Private Function privGetDefaultLevel(ByVal MyKey As Long, ByRef DefPriority As String, ByRef DefFromID As Long) As Integer
        Dim Best As Double = 0
        Dim Found As Boolean = False
        DefPriority = ""
        DefFromID = 0
        If MyOwner Is Nothing Then Return 0
        For Each Entry As String In ParseArray(TagItem("default"), ",", ParserMatch.BracesParensQuotes)
            If Entry = "" Then Continue For
            Dim Fields As New Parser
            Fields.ParseWithMatching(Entry, "()+-/*=><&|^\", ParserMatch.QuotesBraces)
            Dim Source As String = Trim(Fields.Field(1))
            Dim Rest As String = Mid(Entry, InStr(Entry, Source) + Len(Source))
            Dim TraitName As String = Source, Prefix As String = "", TagName As String = ""
            RemoveQuotes(TraitName)
            RemoveBraces(TraitName)
            SepNameAndPrefix(TraitName, Prefix, TraitName)
            If InStr(TraitName, "::") > 0 Then
                TagName = Mid(TraitName, InStr(TraitName, "::") + 2)
                TraitName = Left(TraitName, InStr(TraitName, "::") - 1)
            End If
            Dim ListNum As Integer = ReturnListForPrefix(Prefix)
            If ListNum = 0 AndAlso Prefix = "" AndAlso MyOwner.ItemPositionByNameAndExt(Trim(TraitName), Stats, 0) > 0 Then ListNum = Stats
            Dim Value As Double
            Dim FromName As String = Entry
            Dim FromKey As Long = 0
            If ListNum > 0 Then
                Dim Position As Integer = MyOwner.ItemPositionByNameAndExt(Trim(TraitName), ListNum, 0)
                If Position <= 0 Then Continue For
                Dim Source2 As GCATrait = MyOwner.Items(Position)
                If Source2.IDKey = MyKey OrElse Source2.TagItem("deffromid") = CStr(MyKey) Then Continue For
                Value = SolverForDefaults(Source2.IDKey & "??" & TagName & Rest, FromName, FromKey, Me)
            Else
                Value = Solver(Entry, Me)
            End If
            If Not Found OrElse Value > Best Then
                Found = True
                Best = Value
                DefPriority = FromName
                DefFromID = FromKey
            End If
        Next
        If Best < 0 Then Best = 0
        Return CInt(Int(Best))
    End Function

    ''' <summary>
    ''' A combination: its default level is the lowest level of the skills in the "combo" tag,
    ''' points raise it as for a technique, and combolevel lists each skill's level so raised.
    ''' </summary>
    Private Sub privCalcSkillComboItem()
        Dim Components() As String = ParseArray(TagItem("combo"), ",", ParserMatch.BracesParensQuotes)
        Dim Levels As New List(Of Integer)
        For i As Integer = 1 To UBound(Components)
            If Components(i) <> "" Then Levels.Add(CInt(Int(Solver(Components(i), Me))))
        Next
        Dim DefLevel As Integer = 0
        If Levels.Count > 0 Then DefLevel = Levels.Min
        Dim Raise As Integer = privGetLevel(DefLevel, BasePoints * CalcApplicablePointMult()) - DefLevel
        If Raise < 0 Then Raise = 0
        BaseLevel = DefLevel + Raise
        Level = BaseLevel + CalcApplicableSysBonus() + GetUserBonusLevels()
        Points = BasePoints
        TagItem("combolevel") = String.Join("/", Levels.Select(Function(l) CStr(l + Level - DefLevel)))
    End Sub
#End Region

#Region "Equipment"
    ''' <summary>
    ''' Cost and weight: the base cost goes through the modifiers, then both are multiplied by
    ''' the count (blank counts as 1), and with the childrencosts or childrenweights tag the
    ''' children's totals are added. The stages are kept in the pre... tags.
    ''' </summary>
    Private Sub privCalcEquipmentItem()
        BonusListCollection.Clear()
        ConditionalListCollection.Clear()
        Dim Count As Double = 1
        If Trim(TagItem("count")) <> "" Then Count = Val(TagItem("count"))
        Dim BaseCost As Double = Solver(TagItem("basecost"), Me)
        Dim BaseWeight As Double = Solver(TagItem("baseweight"), Me)

        ' Without modifiers CalcModifiers leaves the cost as it is, so it starts as the base cost.
        TagItem("premodscost") = CStr(BaseCost)
        TagItem("cost") = CStr(BaseCost)
        CalcModifiers(False)
        Dim Cost As Double = Val(TagItem("cost"))
        TagItem("precountcost") = CStr(Cost)
        TagItem("precountweight") = CStr(BaseWeight)
        Cost *= Count
        Dim Weight As Double = BaseWeight * Count
        TagItem("prechildrencost") = CStr(Cost)
        TagItem("prechildrenweight") = CStr(Weight)
        If MyOwner IsNot Nothing Then MyOwner.FindLostChildren(Me)
        If TagItem("childrencosts") <> "" Then
            For Each Child As GCATrait In Children
                Cost += Val(Child.TagItem("cost"))
            Next
        End If
        If TagItem("childrenweights") <> "" Then
            For Each Child As GCATrait In Children
                Weight += Val(Child.TagItem("weight"))
            Next
        End If
        TagItem("cost") = CStr(Cost)
        TagItem("weight") = CStr(Weight)
    End Sub
#End Region

#Region "Per-mode tags"
    ''' <summary>
    ''' Works out blocklevel from the blockat tag plus the Block attribute, keeping the bonus and
    ''' multiplier aimed at blockat in blockatbonus and blockatmult, as parryat does for parry.
    ''' </summary>
    Private Sub privCalcBlockAt()
        Dim TheBonus As Double = 0, TheMult As Double = 1, BonusText As String = ""
        Dim BlockAtItem As String = TagItem("blockat")
        If BlockAtItem = "" Then
            DeleteTag("blocklevel")
            DeleteTag("blockatbonus")
            DeleteTag("blockatmult")
            Exit Sub
        End If
        If HasBonusAffectingTag("blockat") Then GetApplicableTargetTagBonuses("blockat", TheBonus, TheMult, BonusText)
        Dim BlockLevel As Double = CalcTagItemScore(1, BlockAtItem, TheMult, TheBonus, BonusText)
        Dim BlockIndex As Integer = MyOwner.ItemPositionByNameAndExt("Block", TraitTypes.Stats, 0)
        If BlockIndex > 0 Then BlockLevel += CInt(MyOwner.Items(BlockIndex).Score)
        TagItem("blocklevel") = CStr(BlockLevel)
        If TheBonus <> 0 Then TagItem("blockatbonus") = CStr(TheBonus) Else DeleteTag("blockatbonus")
        If TheMult <> 1 AndAlso TheMult <> 0 Then TagItem("blockatmult") = CStr(TheMult) Else DeleteTag("blockatmult")
    End Sub

    ''' <summary>
    ''' For each mode, "char" plus Tag holds the mode's Tag value with the bonuses aimed at Tag.
    ''' </summary>
    Private Sub privCalcCharTag_ValueMethod(ByVal Tag As String)
        Dim Flat As Double, Mult As Double, BonusText As String = ""
        Dim DoBonuses As Boolean = HasBonusAffectingTag(Tag)
        For i As Integer = 1 To Modes.Count
            Dim CurMode As Mode = Modes.Mode(i)
            If CurMode Is Nothing Then Continue For
            Dim Value As String = CurMode.TagItem(Tag)
            If DoBonuses AndAlso Value <> "" Then
                GetApplicableModeTargetTagBonuses(i, Tag, Flat, Mult, BonusText)
                Value = CalcTagValueWithBonuses(i, Value, Mult, Flat, BonusText)
            End If
            If Value <> "" Then CurMode.TagItem("char" & Tag) = Value Else CurMode.DeleteTag("char" & Tag)
        Next
    End Sub

    ''' <summary>
    ''' characc is acc with its bonuses, followed by "+" and the scope bonus (charscopeacc) when
    ''' the mode has one.
    ''' </summary>
    Private Sub privCalcCharAcc()
        privCalcCharTag_ValueMethod("acc")
        For i As Integer = 1 To Modes.Count
            Dim CurMode As Mode = Modes.Mode(i)
            If CurMode Is Nothing Then Continue For
            Dim Scope As String = CurMode.TagItem("charscopeacc")
            If CurMode.TagItem("characc") <> "" AndAlso Val(Scope) <> 0 Then
                CurMode.TagItem("characc") = CurMode.TagItem("characc") & "+" & CStr(Val(Scope))
            End If
        Next
    End Sub

    ''' <summary>
    ''' An infinite value ("∞" or "infinity") in either text makes the result infinite; the
    ''' markers are removed from the bonus text.
    ''' </summary>
    Private Function DoInfinity(ByRef TagBonusString As String, ByRef TagString As String) As Boolean
        Dim Found As Boolean = False
        For Each Marker As String In {"infinity", "∞"}
            If InStr(LCase(TagString), Marker) > 0 Then Found = True
            Dim p As Integer = InStr(LCase(TagBonusString), Marker)
            Do While p > 0
                Found = True
                TagBonusString = Left(TagBonusString, p - 1) & Mid(TagBonusString, p + Len(Marker))
                p = InStr(LCase(TagBonusString), Marker)
            Loop
        Next
        Return Found
    End Function
#End Region

End Class
