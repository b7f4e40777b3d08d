#Region "Imports"
Imports System.Text.RegularExpressions

#End Region

Partial Public Class GCATrait
    Implements ITaggedObject
    Implements ICollectibleObject
    Implements IModifiableObject
#Region "self-contained variables"
    ' Internal reference to the character who owns this GCATrait

    'Modifiers and modes for this trait

#End Region

    ''' <summary>
    ''' This function is used by the UnmarkedBonusApplies when the TargetPrefix parameter matches any pre-defined
    ''' patterns for scope targeting.
    ''' </summary>
    ''' <param name="TargetPrefix"></param>
    ''' <param name="TargetName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function UnmarkedBonusApplies_Cases(ByVal TargetPrefix As String, ByVal TargetName As String) As Boolean
        Dim RetVal As Boolean = False
        Dim tempstring As String = ""
        Dim tempinteger As Integer
        Dim compops As String = ""
        Dim operand As String = ""
        Dim tempresult As String = ""
        Dim listname As String = ""
        Dim suffx As String = ""
        Dim PTArr() As String
        Dim target As String

        RetVal = False

        ' The prefix is uppercased so prefix matching ignores case. TargetName keeps its case and
        ' is compared as given.
        target = UCase(TargetPrefix)

        Select Case target
            Case "CA", "ADCAT"
                Select Case ItemType
                    Case TraitTypes.Ads
                        If InCat(TargetName, TagItem("cat")) Then
                            RetVal = True
                        End If
                End Select
            Case "DICAT", "DISADCAT"
                Select Case ItemType
                    Case TraitTypes.Disads
                        If InCat(TargetName, TagItem("cat")) Then
                            RetVal = True
                        End If
                End Select
            Case "LANGCAT", "LACAT"
                Select Case ItemType
                    Case TraitTypes.Languages
                        If InCat(TargetName, TagItem("cat")) Then
                            RetVal = True
                        End If
                End Select
            Case "CULTCAT", "CUCAT"
                Select Case ItemType
                    Case TraitTypes.Cultures
                        If InCat(TargetName, TagItem("cat")) Then
                            RetVal = True
                        End If
                End Select
            Case "FEATURECAT", "FECAT"
                Select Case ItemType
                    Case TraitTypes.Features
                        If InCat(TargetName, TagItem("cat")) Then
                            RetVal = True
                        End If
                End Select
            Case "PECAT", "PERKCAT"
                Select Case ItemType
                    Case TraitTypes.Perks
                        If InCat(TargetName, TagItem("cat")) Then
                            RetVal = True
                        End If
                End Select
            Case "POCAT", "POWERCAT"
                Select Case ItemType
                    Case TraitTypes.Perks
                        If InCat(TargetName, TagItem("cat")) Then
                            RetVal = True
                        End If
                End Select
            Case "EQCAT", "EQUIPCAT"
                Select Case ItemType
                    Case TraitTypes.Equipment
                        If InCat(TargetName, TagItem("cat")) Then
                            RetVal = True
                        End If
                End Select
            Case "CL", "SKCAT", "SKILLCAT"
                Select Case ItemType
                    Case TraitTypes.Skills
                        If InCat(TargetName, TagItem("cat")) Then
                            RetVal = True
                        End If
                End Select
            Case "CO", "SPCAT", "SPELLCAT"
                Select Case ItemType
                    Case TraitTypes.Spells
                        If InCat(TargetName, TagItem("cat")) Then
                            RetVal = True
                        End If
                End Select
            Case "GR"
                ' CA:Beekeeping@GR:Small Species Farming
                'check for group value in group tag
                'note that in this case an Unmarked bonus, targeting a group (@GR:) to a standard CA: bonus
                'any match of a group trait name to any skill name in the scope of the target trait is valid
                tempstring = TagItem("group")
                ' First tries the trait's own group tag, which may hold several group names
                ' checked by InCat.
                If tempstring <> "" Then
                    'use incat to check for inclusion of this named group
                    If InCat(TargetName, tempstring) Then
                        RetVal = True
                    End If
                End If
                'Now that GCA5.9 has numbers in Group names, we have to consider that a group name might exist as a referenced
                'Skill or Spell, so do the following.
                'check if character has named group
                If Not RetVal Then
                    ' MyOwner must be set here; it is dereferenced without a check. This second
                    ' test only runs when the group tag did not already match.
                    If MyOwner.Groups.Contains(TargetName) Then
                        'check for NameExt on the current trait, to avoid common-name name + hidden NameExt collisions
                        If MyOwner.Groups(TargetName).ContainsByNameAndExtAndType(Name, NameExt, CInt(ItemType)) Then
                            RetVal = True
                        ElseIf MyOwner.Groups(TargetName).ContainsByNameAndTypeWithNoExt(Name, CInt(ItemType)) Then
                            RetVal = True
                        End If
                    End If
                End If
            Case Else
                ' With no recognised prefix, TargetName is matched against fixed lowercase
                ' keywords that select a whole trait type or a skill/spell subset.
                Select Case TargetName
                    Case "skills", "skillpoints"
                        If ItemType = TraitTypes.Skills Then
                            RetVal = True
                        End If
                    Case "spells", "spellpoints"
                        If ItemType = TraitTypes.Spells Then
                            RetVal = True
                        End If
                    Case "cultures", "culture"
                        If (ItemType = TraitTypes.Cultures) Then
                            RetVal = True
                        End If
                    Case "languages", "language"
                        If (ItemType = TraitTypes.Languages) Then
                            RetVal = True
                        End If
                    Case "features", "feature"
                        If ItemType = TraitTypes.Features Then
                            RetVal = True
                        End If
                    Case "mentalskillpoints"
                        If ItemType = TraitTypes.Skills Then
                            ' The type tag is lowercased and only its leading characters are
                            ' checked, so "M/H" and "m/vh" both count as mental.
                            If Left(LCase(TagItem("type")), 2) = "m/" Then
                                RetVal = True
                            End If
                        End If
                    Case "physicalskillpoints"
                        If ItemType = TraitTypes.Skills Then
                            If Left(LCase(TagItem("type")), 2) = "p/" Then
                                RetVal = True
                            End If
                        End If
                    Case "mentalspellpoints"
                        If ItemType = TraitTypes.Spells Then
                            If Left(LCase(TagItem("type")), 2) = "m/" Then
                                RetVal = True
                            End If
                        End If
                    Case "physicalspellpoints"
                        If ItemType = TraitTypes.Spells Then
                            If Left(LCase(TagItem("type")), 2) = "p/" Then
                                RetVal = True
                            End If
                        End If
                    Case "stskillpoints", "stskills"
                        If ItemType = TraitTypes.Skills Then
                            ' Three characters are compared here, so the attribute code must be
                            ' followed directly by "/", as in "IQ/A".
                            If Left(LCase(TagItem("type")), 3) = "st/" Then
                                RetVal = True
                            End If
                        End If
                    Case "dxskillpoints", "dxskills"
                        If ItemType = TraitTypes.Skills Then
                            If Left(LCase(TagItem("type")), 3) = "dx/" Then
                                RetVal = True
                            End If
                        End If
                    Case "iqskillpoints", "iqskills"
                        If ItemType = TraitTypes.Skills Then
                            If Left(LCase(TagItem("type")), 3) = "iq/" Then
                                RetVal = True
                            End If
                        End If
                    Case "htskillpoints", "htskills"
                        If ItemType = TraitTypes.Skills Then
                            If Left(LCase(TagItem("type")), 3) = "ht/" Then
                                RetVal = True
                            End If
                        End If
                    Case "stspellpoints", "stspells"
                        If ItemType = TraitTypes.Spells Then
                            If Left(LCase(TagItem("type")), 3) = "st/" Then
                                RetVal = True
                            End If
                        End If
                    Case "dxspellpoints", "dxspells"
                        If ItemType = TraitTypes.Spells Then
                            If Left(LCase(TagItem("type")), 3) = "dx/" Then
                                RetVal = True
                            End If
                        End If
                    Case "iqspellpoints", "iqspells"
                        If ItemType = TraitTypes.Spells Then
                            If Left(LCase(TagItem("type")), 3) = "iq/" Then
                                RetVal = True
                            End If
                        End If
                    Case "htspellpoints", "htspells"
                        If ItemType = TraitTypes.Spells Then
                            If Left(LCase(TagItem("type")), 3) = "ht/" Then
                                RetVal = True
                            End If
                        End If
                    Case Else
                        ' The "bytag:" prefix is matched case-insensitively, and the rest of the
                        ' target after the sixth character is parsed below.
                        If Left(LCase(TargetName), 6) = "bytag:" Then
                            'check for "is" "isnot" "includes" "excludes"
                            'patterns:  <trait type> where tag <tagname> [ is | isnot | includes | excludes | listincludes | listexcludes ] <tagvalue>
                            listname = Mid(TargetName, 7)
                            'listname is of this form:  <trait type> where tag <tagname> [ is | isnot | includes | excludes  | listincludes | listexcludes ] "<tagvalue>"
                            ReDim PTArr(0)
                            'Parse with at least 5 substrings, process the last 4.
                            PTArr = ParseArray(listname, " ", ParserMatch.BracesParensQuotes)
                            ' The target must split into exactly six tokens (indexes 0 to 5), or
                            ' the bonus is rejected with a notice. Index 1 is read as the trait
                            ' type, 3 as the tag name, 4 as the operator and 5 as the tag value;
                            ' indexes 0 and 2 are never examined.
                            If UBound(PTArr, 1) <> 5 Then
                                'This parse of this BYTAG as an unmarked bonus was incorrect. BYTAG:<trait type> where tag <tagname> [ is | isnot | includes | excludes  | listincludes | listexcludes ] <tagvalue>
                                Notify("Bonuses targeted BYTAG should be in this format: <Bonus> to BYTAG:<Type> where <tag> [ is | isnot | includes | excludes | listincludes | listexcludes ] <tagvalue>", Priority.None)
                                'This bonus was improperly defined, and could not be used: 
                                Notify("This bonus was improperly defined, and could not be used: " & TargetName, Priority.None)
                                RetVal = False
                                Return RetVal
                            End If
                            tempstring = LCase(PTArr(1)) 'trait type
                            RemoveQuotes(tempstring)
                            RemoveBraces(tempstring)
                            tempinteger = GetListToUseFromName(tempstring)
                            tempresult = LCase(PTArr(3)) 'tag name
                            RemoveQuotes(tempresult)
                            RemoveBraces(tempresult)
                            compops = LCase(PTArr(4)) 'comparison operator
                            operand = LCase(PTArr(5)) 'tag value
                            RemoveQuotes(operand)
                            RemoveBraces(operand)
                            ' The tag test runs only when the named trait type resolves to this
                            ' trait's own ItemType; otherwise the bonus does not apply.
                            If ItemType = tempinteger Then
                                tempstring = LCase(TagItem(tempresult))
                                ' Both the tag value and the operand were lowercased, so every
                                ' comparison ignores case. An unknown operator leaves RetVal
                                ' False.
                                Select Case compops
                                    Case "is"
                                        If tempstring = operand Then RetVal = True
                                    Case "isnot"
                                        If tempstring <> operand Then RetVal = True
                                    Case "includes"
                                        ' InStr matches substrings, so "includes" is true for any
                                        ' part of the tag value. An empty operand gives InStr = 1,
                                        ' so "includes" is then always true and "excludes" always
                                        ' false.
                                        If InStr(1, tempstring, operand) > 0 Then RetVal = True
                                    Case "excludes"
                                        If InStr(1, tempstring, operand) = 0 Then RetVal = True
                                    Case "listincludes"
                                        ' The list forms test whole entries through InCat instead
                                        ' of substrings, with the operand as the item and the tag
                                        ' value as the list.
                                        If InCat(operand, tempstring) Then RetVal = True
                                    Case "listexcludes"
                                        If Not InCat(operand, tempstring) Then RetVal = True
                                End Select
                            End If
                        End If
                End Select
        End Select

        Return RetVal
    End Function

#Region "Query Trait Structure"
    '''<remarks></remarks>
    Public Function BonusListItemsCount() As Integer
        Dim RetVal As Integer = 0

        RetVal = BonusListCollection.Count

        Return RetVal
    End Function

    'Bonus List Items:
    ' GCASynthesizer will sum all bonuses with matching 
    ' CMD name when MULTIPLEMODS tag equals is "yes", otherwise the maximum value
    ' is taken. This is done under the possible command names
    ' BONUS or BONUSLIST.
    '''<remarks></remarks>
    Public Function BonusListItems(ByVal Index As Integer) As String
        Dim RetVal As String = ""

        ' Valid indexes run from 1 to Count; anything outside that returns an empty string instead
        ' of failing.
        If Index > BonusListCollection.Count Then Return ""
        If Index <= 0 Then Return ""

        RetVal = BonusListCollection(Index)

        Return RetVal
    End Function

#End Region

#Region "Modify Trait Structure"
    '''<remarks></remarks>
    Public Sub DeleteTag(ByVal Tag As String)
        ' Tag names are stored lowercased in Tags, so removal works whatever case the caller
        ' passes.
        Dim loctag As String = Tag.ToLower

        'Special Cases:
        Select Case loctag
            Case "needscheck"
                NeedsCheck = False 'boolean
            Case "taboofailed"
                TabooFailed = False 'boolean
            Case "adds"
                Adds = ""
            Case "creates"
                Creates = ""
            Case "description"
                Description = ""
            Case "drnotes"
                ' Replaced with a new, empty collection rather than Nothing, so later readers
                ' still find a collection.
                DRNotes = New Collection 'a collection of strings
            Case Else
                'First, check the list of owner-defined Mode names:
                If Not (MyOwner Is Nothing) Then
                    ' Owner-defined mode tags are checked before general tags. A mode name is
                    ' removed from every mode and is never looked up in Tags.
                    If MyOwner.ModeTags.Contains(Tag) = True Then
                        'This is a Mode name defined by the character owner. The manager will handle this request.
                        Modes.AllModesDeleteTag(loctag)
                        Exit Sub
                    End If
                End If

                'OK, if not a special case and not a Mode name, then this is a general case, stored in TagStructure
                If Tags.ContainsKey(loctag) = True Then
                    Tags.Remove(loctag)
                End If

        End Select
    End Sub


#End Region
    '''<remarks></remarks>
    Public Function UpdateMyBonuses() As Boolean
        Dim RetVal As Boolean = False
        RetVal = False

        ' Returns True if any bonus owned by this trait or by one of its modifiers changed value.
        ' Each changed bonus is passed to PushRecalcBonus so dependants can be recalculated.
        For Each objBonus As Bonus In MyOwner.Bonuses
            'process first-level bonuses (those bonuses added directly to the character owner)

            If objBonus.Owner.IDKey = Me.IDKey Then
                'process this bonus with this trait as the owner
                objBonus.Calculate()
                If objBonus.ValueChanged = True Then
                    RetVal = True
                    MyOwner.PushRecalcBonus(objBonus)
                End If
            End If

            'Process any bonus targeted at this trait, 
            'regardless of whether it is owned by this trait
            For Each objMod As GCAModifier In Me.Mods
                ' Bonuses owned by this trait's modifiers are recalculated here too, since they
                ' belong to the trait through those modifiers.
                If objBonus.Owner.IDKey = objMod.IDKey Then
                    objBonus.Calculate()
                    If objBonus.ValueChanged = True Then
                        RetVal = True
                        MyOwner.PushRecalcBonus(objBonus)
                    End If
                End If
            Next
        Next

        Return RetVal
    End Function
    '''<remarks></remarks>
    Public Function UpdateMyConditionals() As Boolean
        Dim RetVal As Boolean = False
        RetVal = False

        ' Same rules as UpdateMyBonuses, applied to the owner's conditional bonuses.
        For Each objBonus As Bonus In MyOwner.Conditionals
            'process first-level bonuses (those bonuses added directly to the character owner)

            If objBonus.Owner.IDKey = Me.IDKey Then
                'process this bonus with this trait as the owner
                objBonus.Calculate()
                If objBonus.ValueChanged = True Then
                    RetVal = True
                    MyOwner.PushRecalcBonus(objBonus)
                End If
            End If

            'Process any bonus targeted at this trait, 
            'regardless of whether it is owned by this trait
            For Each objMod As GCAModifier In Me.Mods
                If objBonus.Owner.IDKey = objMod.IDKey Then
                    objBonus.Calculate()
                    If objBonus.ValueChanged = True Then
                        RetVal = True
                        MyOwner.PushRecalcBonus(objBonus)
                    End If
                End If
            Next
        Next

        Return RetVal

    End Function

    '''<remarks></remarks>
    Private Sub CalcHideMe()
        Dim Expression As String
        Dim Solution As Double

        Expression = TagItem("hideme")

        ' An empty or missing hideme expression leaves any existing hide tag untouched.
        If Expression = "" Then Exit Sub

        Solution = Solver(Expression, Me)

        ' Any nonzero result hides the trait. Zero removes the tag instead of storing "no".
        If Solution = 0 Then
            Me.DeleteTag("hide")
        Else
            TagItem("hide") = "yes"
        End If
    End Sub
    '''<remarks></remarks>
    Private Sub CalcHighlightMe()
        Dim Expression As String
        Dim TextSolution As String

        Expression = TagItem("highlightme")

        If Expression = "" Then Exit Sub

        TextSolution = TextFunctionSolver(Expression, Me)

        ' An empty text result removes the highlight tag; any other text becomes its value.
        If TextSolution = "" Then
            Me.DeleteTag("highlight")
        Else
            TagItem("highlight") = TextSolution
        End If
    End Sub
    '''<remarks></remarks>
    Private Sub CalcCollapseMe()
        Dim Expression As String
        Dim TextSolution As String

        Expression = TagItem("collapseme")

        If Expression = "" Then Exit Sub

        TextSolution = TextFunctionSolver(Expression, Me)

        If TextSolution = "" Then
            Me.DeleteTag("collapse")
        Else
            TagItem("collapse") = TextSolution
        End If
    End Sub

    '''<remarks></remarks>
    Private Sub privCalcStatItem()
        Dim scores As Double
        Dim cost, Score_Total As Double
        Dim clevel As Integer
        Dim step_Renamed, basevalue As Double
        Dim Score_Max, Score_Min As Double
        Dim limitval As Integer
        Dim excessBonuses, excessPoints As Double
        Dim excess, ExcessLimit As Integer     'keeps track of any bonused levels not yet applied because of DownTo-UpTo restrictions
        Dim ValueString As String
        Dim FrozenVal As Integer
        Dim FrozenCost As Double
        Dim IsFrozen As Boolean = False
        Dim Score_Round As Integer
        Dim CondResult As Double

        ' Both lists are emptied first so they only reflect this calculation.
        BonusListCollection.Clear()
        ConditionalListCollection.Clear()

        'a modifier to level would only be used if step is nonzero

        'Level = 0, is saying calculate this level automatically
        'this can be referred to as 'clevel', while level refers to the maximized level
        clevel = Level

        'Step
        step_Renamed = Solver(TagItem("step"), Me)
        'BaseValue
        basevalue = Solver(TagItem("basevalue"), Me)

        'Check for any FROZENLEVEL tags
        If TagItem("frozenlevel") = "" Then
        Else
            'A trait that has been purchased at a Freeze cost can't fall below its purchased level
            IsFrozen = True
            'Get the level and the cost from the tags
            FrozenVal = CInt(Val(TagItem("frozenlevel")))
            FrozenCost = Val(TagItem("frozencost"))
        End If

        'SysBonusLevels
        excessBonuses = CalcApplicableSysBonus()
        TagItem("syslevels") = excessBonuses
        'BonusLevels
        excessPoints = Val(TagItem("bonuslevels"))

        'MaxScore
        ExcessLimit = 0
        ValueString = TagItem("maxscore")
        ' A "limitingtotal" suffix in maxscore makes the cap cover base score plus bonus levels.
        ' For example, "20 limitingtotal" is solved as "20" with ExcessLimit set.
        limitval = InStr(1, LCase(ValueString), "limitingtotal")
        If limitval > 0 Then
            'Remove the limitingtotal command from this value string.
            ValueString = Trim(Left(ValueString, limitval - 1))
            'Mode enabled excess bonus checking
            ExcessLimit = -1
        End If
        Score_Max = Solver(ValueString, Me)


        'MinScore
        ValueString = TagItem("minscore")
        Score_Min = Solver(ValueString, Me)

        '*******************************
        'Preempt maxscore and minscore if a Mode is active
        'UpTo
        ValueString = TagItem("control_upto")
        ' When set, control_upto and control_downto replace maxscore and minscore. ExcessLimit
        ' from maxscore still applies to the UpTo value.
        If ValueString <> "" Then Score_Max = Solver(ValueString, Me)

        'DownTo
        ValueString = TagItem("control_downto")
        If ValueString <> "" Then Score_Min = Solver(ValueString, Me)
        '*******************************

        If step_Renamed <> 0 Then
            'BaseScore
            scores = basevalue + (clevel * step_Renamed)
            If ExcessLimit Then
                ' The level is cut so that the total including bonuses fits under the cap. For
                ' base 10, step 1, level 8 and 3 bonus levels, 21 > 20 gives clevel = Int((20 - 10
                ' - 3) / 1) = 7. A Score_Max of 0 or less means no cap.
                If scores + excessBonuses + excessPoints > Score_Max And Score_Max > 0 Then
                    clevel = CInt(Int((Score_Max - basevalue - (excessBonuses + excessPoints)) / step_Renamed))
                End If
            ElseIf scores > Score_Max And Score_Max > 0 Then
                ' Without limitingtotal only the base score is capped. For base 10, step 2, level
                ' 6, 22 > 20 gives clevel = Int(10 / 2) = 5.
                clevel = CInt(Int((Score_Max - basevalue) / step_Renamed))
            End If
            scores = basevalue + (clevel * step_Renamed)
            If scores < Score_Min Then
                ' The minimum is applied after the cap, so it wins when both conflict. For base
                ' 10, step 1, min 12 at level 0, clevel becomes 2.
                clevel = CInt(Int((Score_Min - basevalue) / step_Renamed))
            End If
            ' The frozen level is applied last and overrides both the cap and the minimum.
            If IsFrozen Then
                If clevel < FrozenVal Then clevel = FrozenVal
            End If

            scores = basevalue + (clevel * step_Renamed)
        Else
            ' With a step of 0 the level has no effect on score, and cost is 0 below.
            scores = basevalue
        End If
        TagItem("basescore") = scores

        ' Bonus levels are added after basescore is stored, so basescore never includes them.
        Score_Total = scores + excessBonuses + excessPoints

        'round
        ValueString = TagItem("round").Trim()
        Select Case ValueString.ToLower
            Case "up", "yes", "1"
                Score_Round = 1
            Case "down", "-1"
                Score_Round = -1
            Case "no", "0", "none"
                Score_Round = 0
            Case Else
                Score_Round = CInt(Solver(ValueString, Me))
        End Select

        ' Negative rounds down, positive rounds half up, and 0 leaves fractions alone. 12.5
        ' becomes 12 or 13 respectively.
        If Score_Round < 0 Then
            Score_Total = Int(Score_Total)
        ElseIf Score_Round > 0 Then
            Score_Total = Int(Score_Total + 0.5)
        End If

        'Now, calculate basepoints
        If step_Renamed <> 0 Then
            ' Cost is worked out from the final clamped and frozen level, not the requested one.
            cost = CalcStatPoints(clevel, True)
        Else
            cost = 0
        End If

        'set values
        Level = clevel
        Score = Score_Total
        BasePoints = cost
        Points = cost
        PreModsPoints = cost

        CondResult = ConditionalApplicableLevelMult()
        CondResult = ConditionalApplicablePointMult()
        CondResult = ConditionalApplicableSysBonus()
        CondResult = ConditionalApplicableSysPoints()
    End Sub

End Class
