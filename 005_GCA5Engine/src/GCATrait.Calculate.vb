' Removes child traits from a trait and recalculates a trait after its data or its modifiers
' change. Calculate first brings the mitigation tag in line with the trait's modifiers, then runs
' the calculation routine for the item type and the secondary feature routines, and compares the
' saved values with the new ones to decide whether the trait changed. It then recalculates related
' items: the keeper, the parent and the items that link to it. When something changed, it marks
' the trait dirty, updates its viewports and, unless auto-recalc is off, queues it through
' PushTrickle. RemoveChild clears the child's parent bond, rebuilds affects links for both traits
' and recalculates both traits and the owner. The two multiplier functions combine level or point
' multiplier bonuses and record each one they apply in BonusListCollection.
Imports System.Text.RegularExpressions
Imports System.Diagnostics
Imports System.Xml.XPath

Partial Public Class GCATrait
    Implements ITaggedObject
    Implements ICollectibleObject
    Implements IModifiableObject





    ''' <summary>
    ''' A Nothing item skips all of the removal work, but MyOwner.Calculate still runs at the end
    ''' because that call sits outside the If. An error from Children.Remove, or a child that is not
    ''' in Children, is only reported. The parent key is cleared and the links are rebuilt anyway,
    ''' so the child is detached even when the collection step failed.
    ''' </summary>
    Public Sub RemoveChild(ByVal refItem As GCATrait)
        If Not refItem Is Nothing Then
            'get and remove the item
            If Children.Contains(refItem.CollectionKey) Then
                Children.Remove(refItem.CollectionKey)
                ' Any nonzero ErrorCode counts as a failure. Only codes 1, 5 and 9 get their own
                ' text; any other code is reported as Unknown.
                If Children.ErrorCode Then
                    Notify("RemoveChild for", Priority.Red)
                    Notify(Indent(1) & FullName, Priority.None)
                    Notify(Indent(1) & "attempted to remove child", Priority.Red)
                    Notify(Indent(1) & refItem.FullName, Priority.None)
                    Notify(Indent(1) & "but encountered this error:", Priority.Red)
                    Select Case Children.ErrorCode
                        Case 1
                            Notify(Indent(1) & "Duplicate Item", Priority.None)
                        Case 5
                            Notify(Indent(1) & "Item Doesn't Exist", Priority.None)
                        Case 9
                            Notify(Indent(1) & "Index out of Bounds", Priority.None)
                        Case Else
                            Notify(Indent(1) & "Unknown", Priority.None)
                    End Select
                    Notify(Indent(1) & "Attempting to finish RemoveChild process.", Priority.Red)
                End If
            Else
                ' During a save-data load, a requested child that is not in Children is not
                ' reported.
                If Not MyOwner.LoadingSaveData Then
                    Notify("RemoveChild for", Priority.Red)
                    Notify(Indent(1) & FullName, Priority.None)
                    Notify(Indent(1) & "was requested for trait", Priority.Red)
                    Notify(Indent(1) & refItem.FullName, Priority.None)
                    Notify(Indent(1) & "but that trait is not my child.", Priority.Red)
                End If
            End If

            'Next we need to remove the parentkey
            refItem.ParentKey = ""

            'remake the affectslinks in case the child got added again instead of replacing this one
            Owner.CreateAffectsLinks(Me)
            ' Links are rebuilt for both traits because the child no longer has a parent and may
            ' have been added again elsewhere.
            Owner.CreateAffectsLinks(refItem)
            ' During a save-data load the child is not recalculated here, but both traits are
            ' still flagged dirty and their item types are flagged on the owner.
            If Not MyOwner.LoadingSaveData Then refItem.Calculate()
            refItem.Dirty = True
            Dirty = True
            MyOwner(refItem.ItemType) = True
            MyOwner(ItemType) = True


            If Not MyOwner.LoadingSaveData Then Calculate()
        End If
        MyOwner.Calculate()
    End Sub

    ''' <summary>
    ''' Looks the key up among all of the character's items, not only this trait's children. A key
    ''' with no item is reported and the method exits, so the owner is not recalculated. A key that
    ''' exists but is not a child is handled by the other overload.
    ''' </summary>
    Public Sub RemoveChild(ByVal ChildKey As String)
        Dim cTrait As GCATrait

        cTrait = MyOwner.Items(ChildKey)
        If cTrait Is Nothing Then
            Notify("RemoveChild for", Priority.Red)
            Notify(Indent(1) & FullName, Priority.None)
            Notify(Indent(1) & "was requested for child key", Priority.Red)
            Notify(Indent(1) & ChildKey, Priority.None)
            Notify(Indent(1) & "but the character has no traits with that key.", Priority.Red)
            Exit Sub
        End If

        RemoveChild(cTrait)
    End Sub

    Public Sub Calculate() Implements IModifiableObject.Calculate
        'a routine for recalculating the trait

        Dim I As Integer
        Dim OCount As Integer
        Dim oLevel As Integer
        Dim nLevel As Integer
        Dim oPoints As Double
        Dim nPoints As Double
        Dim OCombo As String
        Dim nCombo As String

        Dim CheckError As String
        CheckError = ""

        OCombo = ""
        nCombo = ""

        Changed = False

        Dim oScore As Double
        Dim nScore As Double

        'The big question is, do we really need to recalculate
        'this thing?  Check to see if the mitigation status has changed

        Dim CurMitigator As Integer
        Dim NewMitigator As Integer
        CurMitigator = 0
        Dim parnode As String
        Dim mitigator As String

        Dim SplitTbt As String()
        Dim TurnNode As String

        ' Encodes the stored mitigation state: 0 means no tag, 1 means gives, 2 means taboo and 3
        ' means any other value. The "yes" written in Case 3 below also decodes to 3, so a trait
        ' whose state has not changed compares equal on the next call.
        Select Case LCase(TagItem("mitigated"))
            Case "gives"
                CurMitigator = 1
            Case "taboo"
                CurMitigator = 2
            Case ""
                CurMitigator = 0
            Case Else
                CurMitigator = 3
        End Select
        NewMitigator = 0

        ' Each modifier with a mitigator tag overwrites NewMitigator, so the last such modifier in
        ' Mods decides the new state. A modifier without the tag leaves the state as it was.
        For I = 1 To Mods.Count
            Select Case LCase(Mods(I).TagItem("mitigator"))
                Case "gives"
                    NewMitigator = 1
                Case "taboo"
                    NewMitigator = 2
                Case ""
                    'no mitigator here, keep what an earlier modifier set
                Case Else
                    NewMitigator = 3
            End Select
        Next I

        ' Bonuses are taken off the owner before the tag changes and put back afterwards, so the
        ' owner's bonus records follow the new mitigation state. Moving to taboo or to the other
        ' state clears tabootext and resets TabooFailed; with no mitigator the tag is deleted.
        If NewMitigator <> CurMitigator Then
            Changed = True

            MyOwner.RemoveBonusesFromOwner(Me, False)

            Select Case NewMitigator
                Case 1
                    TagItem("mitigated") = "gives"
                Case 2
                    TagItem("mitigated") = "taboo"
                    DeleteTag("tabootext")
                    TabooFailed = False
                Case 3
                    TagItem("mitigated") = "yes"
                    DeleteTag("tabootext")
                    TabooFailed = False
                Case Else
                    DeleteTag("mitigated")
            End Select

            MyOwner.AddBonusesFromOwner(Me)
        End If

        'save the old character tags, then
        'calculate everything from scratch
        'this runs itself depending on the node type
        Select Case ItemType
            ' Before recalculating, each branch saves the values it compares afterwards. Stats
            ' save Score and Points; skills and spells save Level, Points and, when Maneuver is 2,
            ' combolevel. Equipment saves its cost and weight tags in oPoints and oScore.
            Case TraitTypes.Stats
                oScore = Score
                oPoints = Points
                privCalcStatItem()
                CalcModifiers(False)
            Case TraitTypes.Skills, TraitTypes.Spells
                oLevel = Level
                oPoints = Points
                If Maneuver = 2 Then OCombo = TagItem("combolevel")
                privCalcSkillItem()
            Case TraitTypes.Equipment
                oPoints = Val(TagItem("cost"))
                oScore = Val(TagItem("weight"))
                privCalcEquipmentItem()
            Case TraitTypes.Packages
                oLevel = Level
                oPoints = Points
                privCalcPackageItem()
            Case Else
                'must be a generic Ad-type, stock vanilla setup
                'save the old character tags
                oLevel = Level
                oPoints = Points
                privCalcAdItem()
        End Select

        'do the RaiseRuleOf calculation
        OCount = CInt(Val(TagItem("raiseruleof")))
        ' OCount holds the raiseruleof value read before this routine runs, and it is compared
        ' with the new value after the secondary features are calculated.
        privCalcRaiseRuleOf()

        ' All secondary feature work is skipped when NoCalcSecondaryFeatures is set. HasMiniModes
        ' is reset before the mini-mode start routine, so when AllowMiniModes is off the
        ' non-mini-mode versions of damage, damage type, armor divisor and radius are used.
        If Not EngineConfig.NoCalcSecondaryFeatures Then
            privCalcParryAt()
            privCalcBlockAt()
            privCalcCharParry()
            privCalcCharEffectiveST()
            privCalcCharMinST()
            privCalcFencingPenalties()
            privCalcCharSkillUsed()
            privCalcCharBlockScore()
            HasMiniModes = False
            If EngineConfig.AllowMiniModes Then privCalcChar_NEW_MiniMode_Start()
            If HasMiniModes Then privCalcCharDamage_NEW_MiniModes() Else privCalcCharDamage()
            If HasMiniModes Then privCalcCharDamType_NEW_MiniModes() Else privCalcCharDamType()
            privCalcCharRange()
            privCalcCharReach()
            privCalcCharFortify()
            privCalcCharDeflect()
            privCalcCharDR()
            privCalcCharDB()
            privCalcCharTag_ValueMethod("scopeacc")
            privCalcCharAcc()
            If HasMiniModes Then privCalcCharArmorDivisor_NEW_MiniModes() Else privCalcCharArmorDivisor()
            If HasMiniModes Then privCalcCharRadius_NEW_MiniModes() Else privCalcCharRadius()
            privCalcCharShots()
            privCalcCharTag_ValueMethod("break")
            privCalcCharMalf()
            privCalcCharTag_ValueMethod("bulk")
            privCalcFixLocation()
            privCalcCharLocation()
            privCalcLocationCoverage()
            privBuildCharVersionTagString("rof")
            privBuildCharVersionTagString("rcl")
        End If

        'has the RAISERULEOF status changed?
        If OCount <> Val(TagItem("raiseruleof")) Then
            Changed = True
        End If

        'figure out if the conditional mods need updating
        If CalcVariables() Then
            Changed = True
        End If

        'check for change in unmet prerequisites
        If NeedsCheck <> MyOwner.ItemNeedsCheck(CollectionKey, CheckError, True, False, False) Then
            ' A change in the unmet-prerequisite result flags the list for this item type to be
            ' refreshed, and the trait counts as changed.
            MyOwner.RefreshList(ItemType) = True
            Changed = True
        End If

        ' The taboo check runs only when this call's modifiers give no mitigator or give "gives".
        ' States 2 and 3 skip it; those states already reset TabooFailed above when they were
        ' entered.
        Select Case NewMitigator
            Case 3
            Case 2
            Case Else
                If TabooFailed <> MyOwner.ItemTabooCheck(CollectionKey, CheckError, True, False) Then
                    MyOwner.RefreshList(ItemType) = True
                    Changed = True
                End If
        End Select

        'check for change in essential parameter
        Select Case ItemType
            ' Stats count as changed when score or points moved, and skills and spells when level
            ' or points moved, or when combolevel moved while Maneuver is 2.
            Case TraitTypes.Stats
                nScore = Score
                nPoints = Points
                If nScore <> oScore OrElse nPoints <> oPoints Then
                    Changed = True
                End If
            Case TraitTypes.Skills, TraitTypes.Spells
                nLevel = Level
                nPoints = Points
                If Maneuver = 2 Then
                    nCombo = TagItem("combolevel")
                End If
                If nLevel <> oLevel OrElse nPoints <> oPoints Then
                    Changed = True
                End If
                If Maneuver = 2 Then
                    If nCombo <> OCombo Then Changed = True
                End If
            Case TraitTypes.Equipment
                nPoints = Val(TagItem("cost"))
                nScore = Val(TagItem("weight"))
                ' Equipment with a zero basecost and IsChanged set counts as changed even when
                ' cost and weight are the same.
                If Val(TagItem("basecost")) = 0 AndAlso IsChanged = True Then
                    Changed = True
                End If
                If nPoints <> oPoints Then
                    Changed = True
                End If
                If nScore <> oScore Then
                    Changed = True
                End If
                ' ocount remembers the last count seen, so a count change is reported once. For
                ' example, when count goes from 1 to 3, ocount "1" differs, Changed is set and
                ' ocount becomes "3"; the next call finds them equal.
                If TagItem("ocount") <> TagItem("count") Then
                    Changed = True
                    TagItem("ocount") = TagItem("count")
                End If
            Case TraitTypes.Packages
                nLevel = Level
                nPoints = Points
                If nLevel <> oLevel OrElse nPoints <> oPoints Then
                    Changed = True
                End If
            Case Else
                'must be generic Ad-type, stock vanilla setup
                nLevel = Level
                nPoints = Points
                If nLevel <> oLevel OrElse nPoints <> oPoints Then
                    Changed = True
                End If
        End Select

        'recalculate miscellaneous bonuses
        If UpdateMyBonuses() Then Changed = True
        'recalculate miscellaneous conditional mods
        If UpdateMyConditionals() Then Changed = True

        'secure parent and children bonds
        MyOwner.SecureFamilyBonds(Me)
        ' An owned item recalculates the item whose key is "k" followed by its keep tag, if that
        ' item exists.
        If TagItem("owned") = "yes" Then
            parnode = "k" & TagItem("keep")
            If MyOwner.Items(parnode) IsNot Nothing Then
                MyOwner.Items(parnode).Calculate()
            End If
        End If
        'recalculate parent node
        If ParentKey <> "" Then
            MyOwner.Items(ParentKey).Calculate()
        End If

        'Start 'link' code
        Dim BrokenLinks As String
        ' The link tags are deleted first and rebuilt from scratch, so names from links that were
        ' removed do not remain.
        BrokenLinks = ""
        DeleteTag("brokenlinks")
        DeleteTag("linkedname")
        If TagItem("linked") <> "" Then
            ' The linked tag holds one id. When "k" plus that id is not an item, the id is
            ' recorded in brokenlinks instead of linkedname.
            mitigator = TagItem("linked")
            parnode = "k" & mitigator

            'primary key created with "k" & identity_column
            If MyOwner.Items(parnode) IsNot Nothing Then
                TagItem("linkedname") = MyOwner.Items(parnode).FullName
            Else
                If BrokenLinks = "" Then
                    BrokenLinks = mitigator
                Else
                    BrokenLinks = BrokenLinks & "," & mitigator
                End If
            End If
        End If
        DeleteTag("linkedfromnames")
        Dim LinkedFromNames As String
        LinkedFromNames = ""
        If TagItem("linkedfrom") <> "" Then
            ' For example, linkedfrom "12,,40", where k12 exists and k40 does not, gives
            ' linkedfromnames equal to k12's FullName and brokenlinks "40". The empty entry is
            ' skipped, and only k12 is recalculated.
            SplitTbt = ParseArray(TagItem("linkedfrom"), ",", ParserMatch.None)
            For Each TurnNode In SplitTbt
                If TurnNode <> "" Then
                    parnode = "k" & TurnNode
                    'primary key created with "k" & identity_column
                    If MyOwner.Items(parnode) IsNot Nothing Then
                        If LinkedFromNames = "" Then
                            LinkedFromNames = MyOwner.Items(parnode).FullName
                        Else
                            LinkedFromNames = LinkedFromNames & "," & MyOwner.Items(parnode).FullName
                        End If
                        MyOwner.Items(parnode).Calculate()
                    Else
                        If BrokenLinks = "" Then
                            BrokenLinks = TurnNode
                        Else
                            BrokenLinks = BrokenLinks & "," & TurnNode
                        End If
                    End If
                End If
            Next
        End If
        If LinkedFromNames <> "" Then
            TagItem("linkedfromnames") = LinkedFromNames
        End If
        If BrokenLinks <> "" Then
            TagItem("brokenlinks") = BrokenLinks
        End If
        'end 'link' code

        'recalculate my hidden state
        CalcHideMe()

        'recalculate my highlight state
        CalcHighlightMe()

        'recalculate my collapse state
        CalcCollapseMe()

        'clear the tokens cache for this item
        'because it may have changed them
        If Changed Then MyOwner.CachedTokens.ClearTokensForItem(Me)
        'The item has been changed and the theoretical state of
        'it in the database and its non-theoretical state in
        'the character no longer match and it will need to be
        'written again
        If Changed Then Dirty = True

        'now determine if anything changed

        If Changed Then
            ' Every step above can set Changed. Only a change clears the cached tokens, sets Dirty
            ' and updates the item's viewports.
            MyOwner.Viewports.UpdateItemViewports(Me)
        End If

        ' IsChanged is cleared only inside this branch. When NoAutoRecalc is set, it stays set,
        ' and an equipment item with a zero basecost keeps counting as changed.
        If Not EngineConfig.NoAutoRecalc AndAlso Changed Then
            MyOwner.RefreshList(ItemType) = True
            MyOwner.PushTrickle(Me)
            If IsChanged Then
                IsChanged = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Re-solves each variable's Value against this trait and stores it in SolvedValue. It returns
    ''' True when any solved text differs from the previous one, and False when there are no
    ''' variables.
    ''' </summary>
    Private Function CalcVariables() As Boolean
        Dim retvalue As Boolean
        Dim tstring As String
        Dim CurVar As Variable

        retvalue = False

        If Vars.Count Then
            For Each CurVar In Vars
                tstring = CurVar.SolvedValue
                CurVar.SolvedValue = TextFunctionSolver(CurVar.Value, Me)
                If tstring <> CurVar.SolvedValue Then retvalue = True
            Next CurVar
        End If

        Return retvalue
    End Function

    ''' <summary>
    ''' Returns the product of all bonuses of type 2 or 4 that affect "level", are not ignored and
    ''' have no exception. It starts at 1, so with no matching bonus the result is 1, and bonuses of
    ''' 2 and 0.5 give 1.
    ''' </summary>
    Function CalcApplicableLevelMult() As Double
        Dim I As Integer
        Dim TempTrait As GCATrait
        Dim tstring As String
        Dim tmult As Double

        tmult = 1

        For I = 1 To AffectedByBonuses.Count
            With AffectedByBonuses(I)
                If .BonusType = 2 OrElse .BonusType = 4 Then
                    If .Affects = "level" AndAlso Not (.IgnoreMe) Then
                        If BonusExceptionApplies(AffectedByBonuses(I)) Then Continue For
                        tmult *= .Value

                        ' Each bonus that is applied adds one list entry. Without ListAs the entry
                        ' is "x" plus the value and the display name of the root owner, or the
                        ' combined gains-from name when IsGains is set. Otherwise ListAs is used
                        ' after the special-case substitutions.
                        If .ListAs = "" Then
                            TempTrait = RootOwnerItem(.Owner)
                            'combine word score strings (single stattype single scorename)
                            tstring = "" & .Value & " from '" & TempTrait.DisplayName & "'"

                            If .IsGains Then
                                tstring = "" & .Value & " from '" & CombinedName(.FromName, .FromExt) & "'"
                            End If

                            BonusListCollection.Add("x" & tstring, "")
                        Else
                            tstring = .ListAs

                            tstring = BonusListAsSpecialCaseSubs(tstring, AffectedByBonuses(I))

                            BonusListCollection.Add(tstring, "")
                        End If ' ".Listas=''"
                    End If ' "affects level"
                End If ' "group, trait, modlevel, modpoints"
            End With
        Next I

        Return tmult
    End Function

    ''' <summary>
    ''' Works like CalcApplicableLevelMult but matches bonuses that affect "points", and the default
    ''' list text puts "pts" after the value.
    ''' </summary>
    Function CalcApplicablePointMult() As Double
        Dim I As Integer
        Dim TempTrait As GCATrait
        Dim tstring As String
        Dim tmult As Double

        tmult = 1

        For I = 1 To AffectedByBonuses.Count
            With AffectedByBonuses(I)
                If .BonusType = 2 OrElse .BonusType = 4 Then
                    If .Affects = "points" AndAlso Not (.IgnoreMe) Then
                        If BonusExceptionApplies(AffectedByBonuses(I)) Then Continue For
                        tmult *= .Value

                        ' For example, a bonus of 0.5 from a root owner displayed as Foo, with no
                        ' ListAs, adds the entry "x0.5pts from 'Foo'".
                        If .ListAs = "" Then
                            TempTrait = RootOwnerItem(.Owner)
                            'combine word score strings (single stattype single scorename)
                            tstring = "" & .Value & "pts from '" & TempTrait.DisplayName & "'"

                            If .IsGains Then
                                tstring = "" & .Value & "pts from '" & CombinedName(.FromName, .FromExt) & "'"
                            End If

                            BonusListCollection.Add("x" & tstring, "")
                        Else
                            tstring = .ListAs

                            tstring = BonusListAsSpecialCaseSubs(tstring, AffectedByBonuses(I))

                            BonusListCollection.Add(tstring, "")
                        End If ' ".Listas=''"
                    End If ' "affects points"
                End If ' "group, trait, modlevel, modpoints"
            End With
        Next I

        CalcApplicablePointMult = tmult
    End Function
End Class
