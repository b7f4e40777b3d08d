' Gathers the bonuses that target a named tag on this trait and turns them into per-mode values
' and display text. Each collector walks AffectedByBonuses and filters by bonus type, by Affects
' ("other" or "otherstring"), by target tag, by IgnoreMe and by BonusExceptionApplies. The mode
' variants also test a ByMode selector against one Mode. Results come back as sums or products
' through ByRef arguments, and each counted bonus can add a line to the shared
' BonusListCollection. privBuildCharVersionTagString splits a pipe-separated tag into one part per
' mode, gets each mode's multiplier, bonus and string bonus, rebuilds each part with
' BuildCharVersionTagString, and stores the joined result under a "char"-prefixed tag; the Do*
' helpers strip keyword flags from a string bonus in place.
Option Strict Off
Option Explicit On
Imports System.Xml.Serialization

Partial Public Class GCATrait
    Implements ITaggedObject
    Implements ICollectibleObject
    Implements IModifiableObject


    ''' <summary>
    ''' Works like GetApplicableTargetTagBonuses, but every additive bonus is folded into the
    ''' product. TotalAddBonuses is always returned as 0, and each "otherstring" value becomes its
    ''' own entry in the returned collection rather than being concatenated. Descriptive lines are
    ''' appended to BonusListCollection, which none of these methods clears, so a caller wanting a
    ''' fresh list must empty it first.
    ''' </summary>
    Public Function GetApplicableTargetTagBonuses_ButAddersAsMults(ByVal TheTargetTag As String, ByRef TotalAddBonuses As Double, ByRef TotalMultBonuses As Double) As StringCollection
        'instead of returning sum of add bonuses, return all adds as multipliers

		'returns a stringcollection of bonustexts  via BonusListCollection

        Dim NewAddBonuses As Double
        Dim NewMultBonuses As Double
        Dim i As Integer
        Dim CurTrait As GCATrait
        Dim BonusText As String
        Dim AllStringBonuses As New StringCollection

        Dim LowTargetTag As String

        ' The requested tag is lowercased once, and each bonus's TargetTag is then compared to it
        ' with plain string equality.
        LowTargetTag = LCase(TheTargetTag)
        NewAddBonuses = 0.0#
        ' The product starts at 1 so that a tag with no matching bonuses comes back unchanged
        ' (x1).
        NewMultBonuses = 1.0#
        With AffectedByBonuses
            For i = 1 To .Count
                With .Item(i)
                    ' Temporary and permanent additive bonuses are handled identically here.
                    If .BonusType = Bonus.BonusTypeConstants.BTAdditiveBonus Or .BonusType = Bonus.BonusTypeConstants.BTTempAdditiveBonus Then
                        If .Affects = "other" Then
                            If .TargetTag = LowTargetTag Then
                                If .IgnoreMe = False Then
                                    ' The exception check runs before anything is accumulated or
                                    ' listed, so an excepted bonus contributes neither value nor
                                    ' text.
                                    If BonusExceptionApplies(AffectedByBonuses.Item(i)) Then
                                        Continue For
                                    End If
                                    ' Adders are turned into factors: +3 multiplies by 3, -2
                                    ' divides by 2 (x0.5), and 0 leaves the product as it is
                                    ' instead of zeroing it.
                                    If .Value = 0 Then
                                        NewMultBonuses = NewMultBonuses * 1
                                    ElseIf .Value >= 0 Then
                                        NewMultBonuses = NewMultBonuses * .Value
                                    Else
                                        NewMultBonuses = NewMultBonuses / Math.Abs(.Value)
                                    End If
                                    ' Display text names the root owner of the granting item, not
                                    ' the item itself.
                                    CurTrait = RootOwnerItem(.Owner)
                                    ' An empty ListAs gets generated text; otherwise the bonus's
                                    ' own ListAs text is used after BonusListAsSpecialCaseSubs
                                    ' processes it.
                                    If .ListAs = "" Then
                                        ' The value has already been applied at this point, so
                                        ' IncludeBonusText only controls whether the source is
                                        ' listed, never whether the bonus counts.
                                        If IncludeBonusText(CurTrait) Then
                                            ' A value of 2 on tag "damage" gives "+2 damage from
                                            ' 'Name'"; negative values already carry their own
                                            ' minus sign, so only non-negative ones get a "+".
                                            BonusText = "" & .Value & " " & .TargetTag & " from '" & CurTrait.DisplayName & "'"
                                            If .Value >= 0 Then
                                                BonusText = "+" & BonusText
                                            End If
                                            BonusListCollection.Add(BonusText, "")
                                        End If
                                    Else
                                        If IncludeBonusText(CurTrait) Then
                                            BonusText = AffectedByBonuses.Item(i).ListAs
                                            BonusText = BonusListAsSpecialCaseSubs(BonusText, AffectedByBonuses.Item(i))
                                            BonusListCollection.Add(BonusText, "")
                                        End If
                                    End If
                                End If
                            End If
                        ElseIf .Affects = "otherstring" Then
                            If .TargetTag = LowTargetTag Then
                                If .IgnoreMe = False Then
                                    If BonusExceptionApplies(AffectedByBonuses.Item(i)) Then
                                        Continue For
                                    End If
                                    ' String bonuses are not combined; each one is kept as a
                                    ' separate entry, in bonus order, for the caller.
                                    AllStringBonuses.Add(.StringValue, "")
                                    CurTrait = RootOwnerItem(.Owner)
                                    If .ListAs = "" Then
                                        If IncludeBonusText(CurTrait) Then
                                            BonusText = "" & .StringValue & " " & .TargetTag & " from '" & CurTrait.DisplayName & "'"
                                            BonusListCollection.Add(BonusText, "")
                                        End If
                                    Else
                                        If IncludeBonusText(CurTrait) Then
                                            BonusText = AffectedByBonuses.Item(i).ListAs
                                            BonusText = BonusListAsSpecialCaseSubs(BonusText, AffectedByBonuses.Item(i))
                                            BonusListCollection.Add(BonusText, "")
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    ' Only "other" multiplicative bonuses are handled; "otherstring" is not
                    ' checked in this branch.
                    ElseIf .BonusType = Bonus.BonusTypeConstants.BTMultiplicativeBonus Or .BonusType = Bonus.BonusTypeConstants.BTTempMultiplicativeBonus Then
                        If .Affects = "other" Then
                            If .TargetTag = LowTargetTag Then
                                If .IgnoreMe = False Then
                                    If BonusExceptionApplies(AffectedByBonuses.Item(i)) Then
                                        Continue For
                                    End If
                                    ' Multipliers chain, so x2 and x1.5 give a product of 3.
                                    NewMultBonuses = NewMultBonuses * .Value
                                    CurTrait = RootOwnerItem(.Owner)
                                    If .ListAs = "" Then
                                        If IncludeBonusText(CurTrait) Then
                                            BonusText = "" & .Value & " " & .TargetTag & " from '" & CurTrait.DisplayName & "'"
                                            ' Multiplicative lines are prefixed with "x", for
                                            ' example "x1.5 damage from 'Name'".
                                            BonusListCollection.Add("x" & BonusText, "")
                                        End If
                                    Else
                                        If IncludeBonusText(CurTrait) Then
                                            BonusText = AffectedByBonuses.Item(i).ListAs
                                            BonusText = BonusListAsSpecialCaseSubs(BonusText, AffectedByBonuses.Item(i))
                                            BonusListCollection.Add(BonusText, "")
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End With
            Next i
        End With
        ' NewAddBonuses is never changed above, so the caller always receives 0 here.
        TotalAddBonuses = NewAddBonuses
        TotalMultBonuses = NewMultBonuses
        Return AllStringBonuses
    End Function

    ''' <summary>
    ''' Sums additive bonuses, multiplies multiplicative ones and concatenates string bonuses for
    ''' one tag, counting only bonuses whose ByMode selector (if any) matches the given mode.
    ''' Bonuses with an empty ByMode apply to every mode.
    ''' </summary>
    Public Sub GetApplicableModeTargetTagBonuses(ByVal CurMode As Mode, ByVal TheTargetTag As String, ByRef TotalAddBonuses As Double, ByRef TotalMultBonuses As Double, ByRef TotalStringBonuses As String)
		'returns a stringcollection of bonustexts  via BonusListCollection

        Dim NewAddBonuses As Double
        Dim NewMultBonuses As Double
        Dim NewStringBonuses As String
        Dim i As Integer
        Dim CurTrait As GCATrait
        Dim BonusText As String

        Dim LowTargetTag As String
        LowTargetTag = LCase(TheTargetTag)
        NewAddBonuses = 0.0#
        NewMultBonuses = 1.0#
        NewStringBonuses = ""
        With AffectedByBonuses
            For i = 1 To .Count
                With .Item(i)
                    ' A fresh TraitSelector is built per bonus, and its criteria are tested
                    ' against this single Mode object.
                    If .ByMode <> "" Then
                        Dim CriteriaChecker As TraitSelector
                        CriteriaChecker = New TraitSelector
                        ' A ByMode value of "where x" becomes "Modes where x"; any other text,
                        ' such as "x", gets "where" inserted so both forms produce the same
                        ' selector.
                        If .ByMode.StartsWith("where") Then
                            Call CriteriaChecker.SetSelectors("Modes " & .ByMode)
                        Else
                            Call CriteriaChecker.SetSelectors("Modes where " & .ByMode)
                        End If
                        ' A mode that fails the criteria skips the bonus entirely, before type,
                        ' tag or exception checks.
                        If CriteriaChecker.ItemSatisfiesCriteria(CurMode) Then
                            'we don't need to do anything
                        Else
                            Continue For
                        End If
                    End If
                    If .BonusType = Bonus.BonusTypeConstants.BTAdditiveBonus Or .BonusType = Bonus.BonusTypeConstants.BTTempAdditiveBonus Then
                        If .Affects = "other" Then
                            If .TargetTag = LowTargetTag Then
                                If .IgnoreMe = False Then
                                    If BonusExceptionApplies(AffectedByBonuses.Item(i)) Then
                                        Continue For
                                    End If
                                    ' Additive bonuses are summed: +2 and -1 give a total of 1.
                                    NewAddBonuses = NewAddBonuses + .Value
                                    CurTrait = RootOwnerItem(.Owner)
                                    If .ListAs = "" Then
                                        If IncludeBonusText(CurTrait) Then
                                            BonusText = "" & .Value & " " & .TargetTag & " from '" & CurTrait.DisplayName & "'"
                                            If .Value >= 0 Then
                                                BonusText = "+" & BonusText
                                            End If

                                            BonusListCollection.Add(BonusText, "")
                                        End If
                                    Else
                                        If IncludeBonusText(CurTrait) Then
                                            BonusText = AffectedByBonuses.Item(i).ListAs
                                            BonusText = BonusListAsSpecialCaseSubs(BonusText, AffectedByBonuses.Item(i))
                                            BonusListCollection.Add(BonusText, "")
                                        End If
                                    End If
                                End If
                            End If
                        ElseIf .Affects = "otherstring" Then
                            If .TargetTag = LowTargetTag Then
                                If .IgnoreMe = False Then
                                    If BonusExceptionApplies(AffectedByBonuses.Item(i)) Then
                                        Continue For
                                    End If
                                    ' String bonuses are joined with no separator in bonus order,
                                    ' so "+1" then "+nobase" give "+1+nobase"; separators or
                                    ' keywords must be part of each StringValue.
                                    NewStringBonuses = NewStringBonuses & .StringValue
                                    CurTrait = RootOwnerItem(.Owner)
                                    If .ListAs = "" Then
                                        If IncludeBonusText(CurTrait) Then
                                            BonusText = "" & .StringValue & " " & .TargetTag & " from '" & CurTrait.DisplayName & "'"
                                            BonusListCollection.Add(BonusText, "")
                                        End If
                                    Else
                                        If IncludeBonusText(CurTrait) Then
                                            BonusText = AffectedByBonuses.Item(i).ListAs
                                            BonusText = BonusListAsSpecialCaseSubs(BonusText, AffectedByBonuses.Item(i))
                                            BonusListCollection.Add(BonusText, "")
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    ElseIf .BonusType = Bonus.BonusTypeConstants.BTMultiplicativeBonus Or .BonusType = Bonus.BonusTypeConstants.BTTempMultiplicativeBonus Then
                        If .Affects = "other" Then
                            If .TargetTag = LowTargetTag Then
                                If .IgnoreMe = False Then
                                    If BonusExceptionApplies(AffectedByBonuses.Item(i)) Then
                                        Continue For
                                    End If
                                    ' Multipliers chain from a starting value of 1, so x2 and x0.5
                                    ' cancel to 1.
                                    NewMultBonuses = NewMultBonuses * .Value
                                    CurTrait = RootOwnerItem(.Owner)
                                    If .ListAs = "" Then
                                        If IncludeBonusText(CurTrait) Then
                                            BonusText = "" & .Value & " " & .TargetTag & " from '" & CurTrait.DisplayName & "'"
                                            BonusListCollection.Add("x" & BonusText, "")
                                        End If
                                    Else
                                        If IncludeBonusText(CurTrait) Then
                                            BonusText = AffectedByBonuses.Item(i).ListAs
                                            BonusText = BonusListAsSpecialCaseSubs(BonusText, AffectedByBonuses.Item(i))
                                            BonusListCollection.Add(BonusText, "")
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End With
            Next i
        End With
        ' The ByRef outputs are written only at the end, so the caller's variables are untouched
        ' until the loop completes.
        TotalAddBonuses = NewAddBonuses
        TotalMultBonuses = NewMultBonuses
        TotalStringBonuses = NewStringBonuses
    End Sub

	''' <summary>
	''' Integer overload that looks up the mode by index in Modes and delegates to the Mode-based
	''' version, so both give identical results.
	''' </summary>
	Public Sub GetApplicableModeTargetTagBonuses(ByVal CurMode As Integer, ByVal TheTargetTag As String, ByRef TotalAddBonuses As Double, ByRef TotalMultBonuses As Double, ByRef TotalStringBonuses As String)
        'adding this right now just so as to not explicitly modify other functions yet again
        Call GetApplicableModeTargetTagBonuses(Modes.Mode(CurMode), TheTargetTag, TotalAddBonuses, TotalMultBonuses, TotalStringBonuses)
    End Sub

    ''' <summary>
    ''' Mode-filtered counterpart of GetApplicableTargetTagBonuses_ButAddersAsMults. Bonuses whose
    ''' ByMode selector rejects CurMode are skipped, adders are folded into the product,
    ''' TotalAddBonuses always comes back 0, and each string bonus is returned as a separate
    ''' collection entry.
    ''' </summary>
    Public Function GetApplicableModeTargetTagBonuses_ButAddersAsMults(ByVal CurMode As Mode, ByVal TheTargetTag As String, ByRef TotalAddBonuses As Double, ByRef TotalMultBonuses As Double) As StringCollection
		'returns a stringcollection of bonustexts  via BonusListCollection
		
        Dim NewAddBonuses As Double
        Dim NewMultBonuses As Double
        Dim i As Integer
        Dim CurTrait As GCATrait
        Dim BonusText As String
        Dim AllStringBonuses As New StringCollection

        Dim LowTargetTag As String
        LowTargetTag = LCase(TheTargetTag)
        NewAddBonuses = 0.0#
        NewMultBonuses = 1.0#
        With AffectedByBonuses
            For i = 1 To .Count
                With .Item(i)
                    ' Same mode filter as the additive-sum version: an empty ByMode applies to
                    ' every mode, and a failed match skips the bonus before any other test.
                    If .ByMode <> "" Then
                        Dim CriteriaChecker As TraitSelector
                        CriteriaChecker = New TraitSelector
                        If .ByMode.StartsWith("where") Then
                            Call CriteriaChecker.SetSelectors("Modes " & .ByMode)
                        Else
                            Call CriteriaChecker.SetSelectors("Modes where " & .ByMode)
                        End If
                        If CriteriaChecker.ItemSatisfiesCriteria(CurMode) Then
                            'we don't need to do anything
                        Else
                            Continue For
                        End If
                    End If
                    If .BonusType = Bonus.BonusTypeConstants.BTAdditiveBonus Or .BonusType = Bonus.BonusTypeConstants.BTTempAdditiveBonus Then
                        If .Affects = "other" Then
                            If .TargetTag = LowTargetTag Then
                                If .IgnoreMe = False Then
                                    If BonusExceptionApplies(AffectedByBonuses.Item(i)) Then
                                        Continue For
                                    End If
                                    ' Folds an adder into the product: 0 is ignored, a positive
                                    ' value multiplies, and a negative value divides by its
                                    ' magnitude, so -4 yields x0.25.
                                    If .Value = 0 Then
                                        NewMultBonuses = NewMultBonuses * 1
                                    ElseIf .Value >= 0 Then
                                        NewMultBonuses = NewMultBonuses * .Value
                                    Else
                                        NewMultBonuses = NewMultBonuses / Math.Abs(.Value)
                                    End If
                                    CurTrait = RootOwnerItem(.Owner)
                                    If .ListAs = "" Then
                                        If IncludeBonusText(CurTrait) Then
                                            BonusText = "" & .Value & " " & .TargetTag & " from '" & CurTrait.DisplayName & "'"
                                            If .Value >= 0 Then
                                                BonusText = "+" & BonusText
                                            End If
                                            Call BonusListCollection.Add(BonusText, "")
                                        End If
                                    Else
                                        If IncludeBonusText(CurTrait) Then
                                            BonusText = AffectedByBonuses.Item(i).ListAs
                                            BonusText = BonusListAsSpecialCaseSubs(BonusText, AffectedByBonuses.Item(i))
                                            Call BonusListCollection.Add(BonusText, "")
                                        End If
                                    End If
                                End If
                            End If
                        ElseIf .Affects = "otherstring" Then
                            If .TargetTag = LowTargetTag Then
                                If .IgnoreMe = False Then
                                    If BonusExceptionApplies(AffectedByBonuses.Item(i)) Then
                                        Continue For
                                    End If
                                    ' Each matching string bonus is appended as its own entry,
                                    ' preserving bonus order.
                                    Call AllStringBonuses.Add(.StringValue, "")
                                    CurTrait = RootOwnerItem(.Owner)
                                    If .ListAs = "" Then
                                        If IncludeBonusText(CurTrait) Then
                                            BonusText = "" & .StringValue & " " & .TargetTag & " from '" & CurTrait.DisplayName & "'"
                                            Call BonusListCollection.Add(BonusText, "")
                                        End If
                                    Else
                                        If IncludeBonusText(CurTrait) Then
                                            BonusText = AffectedByBonuses.Item(i).ListAs
                                            BonusText = BonusListAsSpecialCaseSubs(BonusText, AffectedByBonuses.Item(i))
                                            Call BonusListCollection.Add(BonusText, "")
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    ElseIf .BonusType = Bonus.BonusTypeConstants.BTMultiplicativeBonus Or .BonusType = Bonus.BonusTypeConstants.BTTempMultiplicativeBonus Then
                        If .Affects = "other" Then
                            If .TargetTag = LowTargetTag Then
                                If .IgnoreMe = False Then
                                    If BonusExceptionApplies(AffectedByBonuses.Item(i)) Then
                                        Continue For
                                    End If
                                    ' True multipliers are applied after or between adder factors
                                    ' in list order; since multiplication is commutative, the
                                    ' order does not change the product.
                                    NewMultBonuses = NewMultBonuses * .Value
                                    CurTrait = RootOwnerItem(.Owner)
                                    If .ListAs = "" Then
                                        If IncludeBonusText(CurTrait) Then
                                            BonusText = "" & .Value & " " & .TargetTag & " from '" & CurTrait.DisplayName & "'"
                                            Call BonusListCollection.Add("x" & BonusText, "")
                                        End If
                                    Else
                                        If IncludeBonusText(CurTrait) Then
                                            BonusText = AffectedByBonuses.Item(i).ListAs
                                            BonusText = BonusListAsSpecialCaseSubs(BonusText, AffectedByBonuses.Item(i))
                                            Call BonusListCollection.Add(BonusText, "")
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End With
            Next i
        End With
        ' NewAddBonuses stays 0 throughout, so callers relying on TotalAddBonuses from this method
        ' always get 0.
        TotalAddBonuses = NewAddBonuses
        TotalMultBonuses = NewMultBonuses
        Return AllStringBonuses
    End Function

    ''' <summary>
    ''' Integer overload that resolves the mode index through Modes.Mode and returns the Mode-based
    ''' result unchanged.
    ''' </summary>
    Public Function GetApplicableModeTargetTagBonuses_ButAddersAsMults(ByVal CurMode As Integer, ByVal TheTargetTag As String, ByRef TotalAddBonuses As Double, ByRef TotalMultBonuses As Double) As StringCollection
		'adding this right now just so as to not explicitly modify other functions yet again
		Return GetApplicableModeTargetTagBonuses_ButAddersAsMults(Modes.Mode(CurMode),TheTargetTag,TotalAddBonuses,TotalMultBonuses)
	End Function

    ''' <summary>
    ''' Mode-independent collector: sums adders, multiplies multipliers and concatenates string
    ''' bonuses for one tag across all bonuses, ignoring ByMode. The display text for each counted
    ''' bonus goes to BonusListCollection.
    ''' </summary>
    Public Sub GetApplicableTargetTagBonuses(ByVal TheTargetTag As String, ByRef TotalAddBonuses As Double, ByRef TotalMultBonuses As Double, ByRef TotalStringBonuses As String)
		'returns a stringcollection of bonustexts  via BonusListCollection
		
        Dim NewAddBonuses As Double
        Dim NewMultBonuses As Double
        Dim NewStringBonuses As String
        Dim i As Integer
        Dim CurTrait As GCATrait
        Dim BonusText As String

        Dim LowTargetTag As String
        LowTargetTag = LCase(TheTargetTag)
        NewAddBonuses = 0.0#
        NewMultBonuses = 1.0#
        NewStringBonuses = ""
        With AffectedByBonuses
            For i = 1 To .Count
                With .Item(i)
                    If .BonusType = Bonus.BonusTypeConstants.BTAdditiveBonus Or .BonusType = Bonus.BonusTypeConstants.BTTempAdditiveBonus Then
                        If .Affects = "other" Then
                            If .TargetTag = LowTargetTag Then
                                If .IgnoreMe = False Then
                                    If BonusExceptionApplies(AffectedByBonuses.Item(i)) Then
                                        Continue For
                                    End If
                                    ' Unlike the _ButAddersAsMults variants, additive values are
                                    ' summed here, not turned into factors.
                                    NewAddBonuses = NewAddBonuses + .Value
                                    CurTrait = RootOwnerItem(.Owner)
                                    If .ListAs = "" Then
                                        If IncludeBonusText(CurTrait) Then
                                            BonusText = "" & .Value & " " & .TargetTag & " from '" & CurTrait.DisplayName & "'"
                                            If .Value >= 0 Then
                                                BonusText = "+" & BonusText
                                            End If

                                            BonusListCollection.Add(BonusText, "")
                                        End If
                                    Else
                                        If IncludeBonusText(CurTrait) Then
                                            BonusText = AffectedByBonuses.Item(i).ListAs
                                            BonusText = BonusListAsSpecialCaseSubs(BonusText, AffectedByBonuses.Item(i))
                                            BonusListCollection.Add(BonusText, "")
                                        End If
                                    End If
                                End If
                            End If
                        ElseIf .Affects = "otherstring" Then
                            If .TargetTag = LowTargetTag Then
                                If .IgnoreMe = False Then
                                    If BonusExceptionApplies(AffectedByBonuses.Item(i)) Then
                                        Continue For
                                    End If
                                    ' Concatenated with no delimiter, so each StringValue must
                                    ' carry its own leading operator or keyword.
                                    NewStringBonuses = NewStringBonuses & .StringValue
                                    CurTrait = RootOwnerItem(.Owner)
                                    If .ListAs = "" Then
                                        If IncludeBonusText(CurTrait) Then
                                            BonusText = "" & .StringValue & " " & .TargetTag & " from '" & CurTrait.DisplayName & "'"
                                            BonusListCollection.Add(BonusText, "")
                                        End If
                                    Else
                                        If IncludeBonusText(CurTrait) Then
                                            BonusText = AffectedByBonuses.Item(i).ListAs
                                            BonusText = BonusListAsSpecialCaseSubs(BonusText, AffectedByBonuses.Item(i))
                                            BonusListCollection.Add(BonusText, "")
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    ElseIf .BonusType = Bonus.BonusTypeConstants.BTMultiplicativeBonus Or .BonusType = Bonus.BonusTypeConstants.BTTempMultiplicativeBonus Then
                        If .Affects = "other" Then
                            If .TargetTag = LowTargetTag Then
                                If .IgnoreMe = False Then
                                    If BonusExceptionApplies(AffectedByBonuses.Item(i)) Then
                                        Continue For
                                    End If
                                    ' Starts from 1, so a lone x0 multiplier drives the whole
                                    ' product to 0.
                                    NewMultBonuses = NewMultBonuses * .Value
                                    CurTrait = RootOwnerItem(.Owner)
                                    If .ListAs = "" Then
                                        If IncludeBonusText(CurTrait) Then
                                            BonusText = "" & .Value & " " & .TargetTag & " from '" & CurTrait.DisplayName & "'"
                                            BonusListCollection.Add("x" & BonusText, "")
                                        End If
                                    Else
                                        If IncludeBonusText(CurTrait) Then
                                            BonusText = AffectedByBonuses.Item(i).ListAs
                                            BonusText = BonusListAsSpecialCaseSubs(BonusText, AffectedByBonuses.Item(i))
                                            BonusListCollection.Add(BonusText, "")
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End With
            Next i
        End With
        TotalAddBonuses = NewAddBonuses
        TotalMultBonuses = NewMultBonuses
        TotalStringBonuses = NewStringBonuses
    End Sub

	''' <summary>
	''' Decides whether a bonus's source is listed in BonusListCollection. With ShowBonusesToMyself
	''' on, every source is listed. Otherwise, bonuses whose root owner has this trait's IDKey are
	''' left out. CurOwner is typed Object, and IDKey is resolved late-bound under Option Strict
	''' Off.
	''' </summary>
	Private Function IncludeBonusText(ByVal CurOwner As Object) As Boolean
		Dim AddText As Boolean = False
		If EngineConfig.ShowBonusesToMyself = True Then
			AddText = True
		Else
			' Self-granted bonuses are still counted by the callers; only their text line is
			' suppressed.
			If IDKey = CurOwner.IDKey Then
				AddText = False
			Else
				AddText = True
			End If
		End If
		Return AddText
	End Function

    ''' <summary>
    ''' Rebuilds the "char" version of a tag from the base tag of the same name. It splits the base
    ''' value on "|" into per-mode parts, applies each mode's bonus multiplier, numeric bonus and
    ''' string bonus, and writes the rejoined list back to this trait.
    ''' </summary>
    Private Sub privBuildCharVersionTagString(ByVal BaseTagVersion As String)
        Dim CurMode As Integer
        Dim CurModeMult As Double
        Dim TotalBonus As Double
        Dim CurModeMultString As String
        Dim CharVersion As String
        Dim BaseTagString As String
        Dim NewTagString As String
        Dim OrigTagString As String
        Dim DoAlterations As Boolean

        CurModeMultString = ""
        ' The base tag, for example "damage", is read from this trait and the result is stored
        ' under "chardamage".
        OrigTagString = TagItem(BaseTagVersion)
        CharVersion = "char" & BaseTagVersion

        DoAlterations = False
        If CurModeMult <> 1 Or TotalBonus <> 0 Or CurModeMultString <> "" Then
            GoTo DoTheMode
        End If

        GoTo NoMode

DoTheMode:
        DoAlterations = True

NoMode:

        If DoAlterations = True Then
            Dim TagStrings(0) As String
            ' The base tag is split on "|" into one element per mode; the ParserMatch.Quotes
            ' option is passed to ParseArray.
            TagStrings = ParseArray(OrigTagString, "|", ParserMatch.Quotes)

            BaseTagString = ""
            ' Elements are read from index 1 upward, and each index is used as the mode number for
            ' the bonus calculations and special-case substitution.
            For CurMode = 1 To UBound(TagStrings)
                ' With no bonuses at all, the per-mode calculators are skipped and neutral values
                ' (x1, +0) are used; the string bonus stays as it was before the loop.
                If Me.AffectedByBonuses.Count() > 0 Then
                    CurModeMult = CalcApplicableModeTargetTagMult(CurMode, BaseTagVersion)
                    TotalBonus = CalcApplicableModeTargetTagBonus(CurMode, BaseTagVersion)
                    CurModeMultString = CalcApplicableModeTargetTagBonusString(CurMode, BaseTagVersion)
                Else 'there are no bonuses
                    CurModeMult = 1
                    TotalBonus = 0
                End If
                ' A part with x1, +0 and no string bonus comes back unchanged, so unaffected modes
                ' keep their original text.
                NewTagString = BuildCharVersionTagString(CurMode, TagStrings(CurMode), CurModeMult, TotalBonus, CurModeMultString)
                ' The first part starts the list, and later parts are joined with "|", so the
                ' result has the same mode count and order as the base tag.
                If CurMode = 1 Then
                    BaseTagString = NewTagString
                Else
                    BaseTagString = BaseTagString & "|" & NewTagString
                End If
            Next CurMode
            ' The joined per-mode list replaces any previous value of the char tag.
            Me.TagItem(CharVersion) = BaseTagString
        Else 'do not do any alterations...just reproduce OrigTagString 
            ' When the base tag is empty, the char tag is deleted rather than stored as an empty
            ' value.
            If OrigTagString <> "" Then
                Me.TagItem(CharVersion) = OrigTagString
            Else
                Call DeleteTag(CharVersion)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds one mode's char-tag text. The string bonus is appended to the base part,
    ''' mode-specific and text-function substitutions are run, and a readable suffix listing the
    ''' numeric bonus and multiplier is added. Within this method the numeric bonus and multiplier
    ''' appear only in that suffix.
    ''' </summary>
    Private Function BuildCharVersionTagString(ByVal CurMode As Integer, TagString As String, ByVal TagMult As Double, ByVal TagBonus As Double, ByVal TagBonusString As String) As String
        Dim DoAlterations As Integer = 0
        Dim NoBase As Integer
        Dim ModeString As String
        Dim NewTagString As String = ""

        ' Only the combination +0, x1 and an empty string bonus leaves the part untouched; any
        ' other value triggers the rebuild.
        If TagBonus = 0 Then
            If TagMult = 1 Then
                If TagBonusString = "" Then
                    GoTo NoMode
                End If
            End If
        End If

        DoAlterations = -1

NoMode:

        ' DoAlterations is an Integer holding 0 or -1, and it is read as a Boolean here under
        ' Option Strict Off.
        If DoAlterations Then

            'do NoBase stuff here 

            NoBase = CInt(DoNoBase(TagBonusString, TagString))
            ' DoNoBase has already removed any "nobase" keyword from the string bonus and, if one
            ' was present, cleared TagString. So a base "2d" with string bonus "+nobase3d" becomes
            ' just "3d", while "1d" with "+2" becomes "1d+2".
            NewTagString = TagString & TagBonusString

            'note: CharDamageSpecial case subs does a generic specialcase thing
            ' not just things relataed to chardamage
            Call privCalcCharDamageSpecialCaseSubs(NewTagString, CurMode)

			' Text functions are resolved only after the string bonus is appended and the
			' special-case substitutions are done, so any functions the bonus introduces are
			' solved too.
			NewTagString = TextFunctionSolver(NewTagString,Me)

            ' The annotation is added only when there is a numeric change, not for a string bonus
            ' alone.
            If TagMult <> 1 Or TagBonus <> 0 Then
                ModeString = ""
                If TagBonus <> 0 Then
                    ' The Double is converted to text implicitly, so a bonus of 2 gives "2" and -1
                    ' gives "-1".
                    ModeString = TagBonus
                End If
                ' Only positive bonuses get an explicit "+"; negative values already carry "-".
                If TagBonus > 0 Then
                    ModeString = "+" & ModeString
                End If
                ' With bonus 2 and multiplier 1.5 the suffix is "+2, x1.5"; with the multiplier
                ' alone it is "x1.5".
                If TagMult <> 1 Then
                    If ModeString = "" Then
                        ModeString = "x" & TagMult
                    Else
                        ModeString = ModeString & ", x" & TagMult
                    End If
                End If
                ' The result looks like "1d+2 (+2, x1.5)".
                NewTagString = NewTagString & " (" & ModeString & ")"
            End If
        Else
            ' Unaffected modes return their base text exactly as given.
            NewTagString = TagString
        End If

        Return NewTagString
    End Function

    ''' <summary>
    ''' Reports whether the string bonus contained "noaddcheck" in any letter case and removes every
    ''' occurrence from it in place.
    ''' </summary>
    Private Function DoNoAddcheck(ByRef TagBonusString As String) As Boolean
        Dim TempNoAddcheck As Integer = 0
        Dim TempCount As Integer
        Dim TempString As String

        ' The "+noaddcheck" form is removed first so its plus sign does not remain;
        ' "+2+noaddcheck" becomes "+2".
        TempCount = InStr(1, LCase(TagBonusString), "+noaddcheck")
        Do While TempCount > 0
            TempNoAddcheck = -1
            TempString = Left(TagBonusString, TempCount - 1)
            ' 11 is the length of "+noaddcheck", so the text after the keyword is spliced back
            ' directly onto the text before it.
            TempString = TempString & Mid(TagBonusString, TempCount + 11) ' "+noaddcheck"
            TagBonusString = TempString
            ' The search resumes where the removed keyword started, because everything before it
            ' has already been scanned.
            TempCount = InStr(TempCount, LCase(TagBonusString), "+noaddcheck")
        Loop

        ' A second pass removes any bare "noaddcheck" that had no leading plus.
        TempCount = InStr(1, LCase(TagBonusString), "noaddcheck")
        Do While TempCount > 0
            TempNoAddcheck = -1
            TempString = Left(TagBonusString, TempCount - 1)
            TempString = TempString & Mid(TagBonusString, TempCount + 10) ' "noaddcheck"
            TagBonusString = TempString
            TempCount = InStr(TempCount, LCase(TagBonusString), "noaddcheck")
        Loop

        ' -1 converts to True, so a True result means at least one occurrence was found.
        Return CBool(TempNoAddcheck)
    End Function

    ''' <summary>
    ''' Detects and removes every "nobase" keyword (with or without a leading "+") from the string
    ''' bonus. When one is found it also clears the caller's base TagString, so only the bonus text
    ''' survives.
    ''' </summary>
    Private Function DoNoBase(ByRef TagBonusString As String, ByRef TagString As String) As Boolean
        Dim TempNoBase As Integer = 0
        Dim TempCount As Integer
        Dim TempString As String

        ' The plus-prefixed form is handled first so "+nobase3d" leaves "3d" rather than "+3d".
        TempCount = InStr(1, LCase(TagBonusString), "+nobase")
        Do While TempCount > 0
            TempNoBase = -1
            TempString = Left(TagBonusString, TempCount - 1)
            TempString = TempString & Mid(TagBonusString, TempCount + 7) ' "+nobase"
            TagBonusString = TempString
            ' Clearing TagString through ByRef is what makes a "nobase" bonus replace the base
            ' part instead of appending to it.
            TagString = "" 'this tagstring specificall is for NoBase purposes..so this is fine
            TempCount = InStr(TempCount, LCase(TagBonusString), "+nobase")
        Loop

        ' Any remaining bare "nobase" is removed; 6 is the keyword's length.
        TempCount = InStr(1, LCase(TagBonusString), "nobase")
        Do While TempCount > 0
            TempNoBase = -1
            TempString = Left(TagBonusString, TempCount - 1)
            TempString = TempString & Mid(TagBonusString, TempCount + 6) ' "nobase"
            TagBonusString = TempString
            TagString = "" 'this tagstring specificall is for NoBase purposes..so this is fine
            TempCount = InStr(TempCount, LCase(TagBonusString), "nobase")
        Loop

        Return CBool(TempNoBase)
    End Function

    ''' <summary>
    ''' Removes every "nocalc" from the string bonus in place and reports whether any was found;
    ''' nothing else is changed.
    ''' </summary>
    Private Function DoNoCalc(ByRef TagBonusString As String) As Boolean
        ' The 0 initializer converts to False.
        Dim TempNoCalc As Boolean = 0
        Dim TempCount As Integer
        Dim TempString As String

        ' The search is case-insensitive via LCase, but the removal is applied to the original,
        ' unlowered text at the same positions.
        TempCount = InStr(1, LCase(TagBonusString), "nocalc")
        Do While TempCount > 0
            TempNoCalc = True
            TempString = Left(TagBonusString, TempCount - 1)
            TempString = TempString & Mid(TagBonusString, TempCount + 6) ' "nocalc"
            TagBonusString = TempString
            TempCount = InStr(TempCount, LCase(TagBonusString), "nocalc")
        Loop

        Return TempNoCalc
    End Function

    ''' <summary>
    ''' Same pattern as DoNoBase for the "nosize" keyword: both "+nosize" and bare "nosize" are
    ''' removed from the string bonus, and TagString is cleared when either is found.
    ''' </summary>
    Private Function DoNoSize(ByRef TagBonusString As String, ByRef TagString As String) As Boolean
        Dim TempNoSize As Boolean = 0
        Dim TempCount As Integer
        Dim TempString As String

        ' The plus-prefixed form goes first; 7 is the length of "+nosize".
        TempCount = InStr(1, LCase(TagBonusString), "+nosize")
        Do While TempCount > 0
            TempNoSize = True
            TempString = Left(TagBonusString, TempCount - 1)
            TempString = TempString & Mid(TagBonusString, TempCount + 7) ' "+nosize"
            TagBonusString = TempString
            TagString = "" 'this tagstring specificall is for NoSize purposes..so this is fine
            TempCount = InStr(TempCount, LCase(TagBonusString), "+nosize")
        Loop

        ' Bare "nosize" is removed next; 6 is its length.
        TempCount = InStr(1, LCase(TagBonusString), "nosize")
        Do While TempCount > 0
            TempNoSize = True
            TempString = Left(TagBonusString, TempCount - 1)
            TempString = TempString & Mid(TagBonusString, TempCount + 6) ' "nosize"
            TagBonusString = TempString
            TagString = "" 'this tagstring specificall is for NoSize purposes..so this is fine
            TempCount = InStr(TempCount, LCase(TagBonusString), "nosize")
        Loop

        Return TempNoSize
    End Function

	''' <summary>
	''' Returns the "chardamage" tag of the mode at Index, as stored in Modes.
	''' </summary>
	Public Function DamageModeDamage(Index As Integer) as String
		Return Modes.TagItem(Index,"chardamage")
	End Function
	
	''' <summary>
	''' Returns the "mode" tag of the mode at Index, read through the same Modes lookup.
	''' </summary>
	Public Function DamageModeName(Index As Integer) as String
		Return Modes.TagItem(Index,"mode")
	End Function

	''' <summary>
	''' The number of modes in Modes, giving the range of indexes the accessors above accept.
	''' </summary>
	Public Function DamageModeCount() As Integer
		Return Modes.Count()
	End Function

End Class
