' Collects the bonuses that other traits aim at this trait by target tag and folds them into a
' multiplier, a numeric total, a joined string or a string list, optionally filtered to one mode
' of the trait, and works out the trait's modified cost from its modifiers. Each bonus reader
' walks AffectedByBonuses by 1-based index and keeps entries whose BonusType, Affects, TargetTag
' and IgnoreMe match. It drops those for which BonusExceptionApplies, and as a side effect appends
' a readable description of each applied bonus to BonusListCollection. The mode-aware readers
' first build a TraitSelector from a bonus's ByMode text and skip the bonus when the given mode
' fails it; the Integer overloads look the mode up by index through Modes.Mode. CalcModifiers
' sorts modifiers into six tier slots and carries a running total from slot 0, the unmodified
' cost, through slot 5, then writes the result to Points or, for equipment, to the cost tag.
Partial Public Class GCATrait
	Implements ITaggedObject
	Implements ICollectibleObject
	Implements IModifiableObject

	''' <summary>
	''' Concatenates the StringValue of every applicable string bonus (BonusType 1 or 3, Affects
	''' "otherstring") in list order, with no separator, and returns "" when none match. ByMode is
	''' not consulted here, so mode-restricted bonuses count as well.
	''' </summary>
	Public Function CalcApplicableTargetTagBonusString(ByVal TheTargetTag As String) As String
		Dim i As Integer
		Dim BonusOwner As GCATrait
		Dim BonusText, Result As String
		' TargetTag is compared exactly against this lowercased form, so only bonuses whose stored
		' TargetTag is lower case can match.
		Dim SearchTag As String = LCase(TheTargetTag)
		Result = ""
		For i = 1 To AffectedByBonuses.Count()
			With AffectedByBonuses(i)
				If .BonusType = 1 OrElse .BonusType = 3 Then
					If .Affects = "otherstring" AndAlso .TargetTag = SearchTag AndAlso Not .IgnoreMe Then
						If Not BonusExceptionApplies(AffectedByBonuses(i)) Then
							Result = Result & .StringValue
							' Descriptions name the root owner of the bonus, not the item that
							' granted it directly.
							BonusOwner = RootOwnerItem(.Owner)
							BonusText = .StringValue & " " & .TargetTag & " from '" & BonusOwner.DisplayName & "'"
							' With no ListAs text a default description is built: StringValue
							' "abc", tag "mytag" and an owner shown as "Item" give "abc mytag from
							' 'Item'". Otherwise the ListAs text, after special-case
							' substitutions, is used instead.
							If .ListAs = "" Then
								' IncludeBonusText decides per owner whether the description
								' reaches BonusListCollection; the returned string includes the
								' value either way.
								If IncludeBonusText(BonusOwner) Then
									BonusListCollection.Add(BonusText, "")
								End If
							Else
								BonusText = .ListAs
								BonusText = BonusListAsSpecialCaseSubs(BonusText, AffectedByBonuses(i))
								If IncludeBonusText(BonusOwner) Then
									BonusListCollection.Add(BonusText, "")
								End If
							End If
						End If
					End If
				End If
			End With
		Next
		Return Result
	End Function

	''' <summary>
	''' Looks the mode up by its index through Modes.Mode and defers to the Mode overload.
	''' </summary>
	Public Function CalcApplicableModeTargetTagMult(ByVal CurMode As Integer, ByVal TheTargetTag As String) As Double
		Return CalcApplicableModeTargetTagMult(Modes.Mode(CurMode), TheTargetTag)
	End Function

	''' <summary>
	''' Multiplies together the Value of every applicable multiplier bonus (BonusType 2 or 4,
	''' Affects "other"). It starts at 1, so no match returns 1, and values 1.5 and 2 return 3.
	''' ByMode is ignored.
	''' </summary>
	Public Function CalcApplicableTargetTagMult(ByVal TheTargetTag As String) As Double
		Dim i As Integer
		Dim BonusOwner As GCATrait
		Dim BonusText As String
		Dim Result As Double
		Dim SearchTag As String = LCase(TheTargetTag)
		Result = 1
		For i = 1 To AffectedByBonuses.Count()
			With AffectedByBonuses(i)
				If .BonusType = 2 OrElse .BonusType = 4 Then
					If .Affects = "other" AndAlso .TargetTag = SearchTag AndAlso Not .IgnoreMe Then
						If Not BonusExceptionApplies(AffectedByBonuses(i)) Then
							Result = Result * .Value
							BonusOwner = RootOwnerItem(.Owner)
							BonusText = .Value & " " & .TargetTag & " from '" & BonusOwner.DisplayName & "'"
							If .ListAs = "" Then
								If IncludeBonusText(BonusOwner) Then
									' Multiplier descriptions get an "x" prefix, so Value 2 gives
									' "x2 mytag from 'Item'".
									BonusListCollection.Add("x" & BonusText, "")
								End If
							ElseIf IncludeBonusText(BonusOwner) Then
								BonusText = .ListAs
								BonusText = BonusListAsSpecialCaseSubs(BonusText, AffectedByBonuses(i))
								BonusListCollection.Add(BonusText, "")
							End If
						End If
					End If
				End If
			End With
		Next
		Return Result
	End Function

	''' <summary>
	''' Returns each applicable string bonus as its own entry in a new StringCollection instead of
	''' joining them; an empty collection means no bonus applied.
	''' </summary>
	Public Function CalcApplicableModeTargetTagBonusStringCollection(ByVal CurMode As Mode, ByVal TheTargetTag As String) As StringCollection
		Dim i As Integer
		Dim BonusOwner As GCATrait
		Dim BonusText As String
		Dim Result As New StringCollection()
		Dim SearchTag As String = LCase(TheTargetTag)
		Dim Selector As TraitSelector
		For i = 1 To AffectedByBonuses.Count()
			With AffectedByBonuses(i)
				' A bonus with ByMode text applies only to modes that satisfy it, while an empty
				' ByMode applies to every mode. Text already starting with "where" gets only
				' "Modes " prepended, otherwise "Modes where " is added, so "where X" and "X"
				' build the same selector.
				If .ByMode <> "" Then
					Selector = New TraitSelector()
					If .ByMode.StartsWith("where") Then
						Selector.SetSelectors("Modes " & .ByMode)
					Else
						Selector.SetSelectors("Modes where " & .ByMode)
					End If
					' Continue For skips the rest of this bonus, including its BonusListCollection
					' entry.
					If Not Selector.ItemSatisfiesCriteria(CurMode) Then
						Continue For
					End If
				End If
				If .BonusType = 1 OrElse .BonusType = 3 Then
					If .Affects = "otherstring" AndAlso .TargetTag = SearchTag AndAlso Not .IgnoreMe Then
						If Not BonusExceptionApplies(AffectedByBonuses(i)) Then
							Result.Add(.StringValue, "")
							BonusOwner = RootOwnerItem(.Owner)
							BonusText = .StringValue & " " & .TargetTag & " from '" & BonusOwner.DisplayName & "'"
							If .ListAs = "" Then
								If IncludeBonusText(BonusOwner) Then
									BonusListCollection.Add(BonusText, "")
								End If
							Else
								BonusText = .ListAs
								BonusText = BonusListAsSpecialCaseSubs(BonusText, AffectedByBonuses(i))
								If IncludeBonusText(BonusOwner) Then
									BonusListCollection.Add(BonusText, "")
								End If
							End If
						End If
					End If
				End If
			End With
		Next
		Return Result
	End Function

	''' <summary>
	''' Mode-filtered form of CalcApplicableTargetTagBonusString: the same matching and joining,
	''' applied after the ByMode check.
	''' </summary>
	Public Function CalcApplicableModeTargetTagBonusString(ByVal CurMode As Mode, ByVal TheTargetTag As String) As String
		Dim i As Integer
		Dim BonusOwner As GCATrait
		Dim BonusText, Result As String
		Dim SearchTag As String = LCase(TheTargetTag)
		Dim Selector As TraitSelector
		Result = ""
		For i = 1 To AffectedByBonuses.Count()
			With AffectedByBonuses(i)
				If .ByMode <> "" Then
					Selector = New TraitSelector()
					If .ByMode.StartsWith("where") Then
						Selector.SetSelectors("Modes " & .ByMode)
					Else
						Selector.SetSelectors("Modes where " & .ByMode)
					End If
					If Not Selector.ItemSatisfiesCriteria(CurMode) Then
						Continue For
					End If
				End If
				If .BonusType = 1 OrElse .BonusType = 3 Then
					If .Affects = "otherstring" AndAlso .TargetTag = SearchTag AndAlso Not .IgnoreMe Then
						If Not BonusExceptionApplies(AffectedByBonuses(i)) Then
							Result = Result & .StringValue
							BonusOwner = RootOwnerItem(.Owner)
							BonusText = .StringValue & " " & .TargetTag & " from '" & BonusOwner.DisplayName & "'"
							If .ListAs = "" Then
								If IncludeBonusText(BonusOwner) Then
									BonusListCollection.Add(BonusText, "")
								End If
							Else
								BonusText = .ListAs
								BonusText = BonusListAsSpecialCaseSubs(BonusText, AffectedByBonuses(i))
								If IncludeBonusText(BonusOwner) Then
									BonusListCollection.Add(BonusText, "")
								End If
							End If
						End If
					End If
				End If
			End With
		Next
		Return Result
	End Function

	''' <summary>
	''' Mode-filtered multiplier: the product of matching Values starting from 1, taken after the
	''' ByMode check.
	''' </summary>
	Public Function CalcApplicableModeTargetTagMult(ByVal CurMode As Mode, ByVal TheTargetTag As String) As Double
		Dim i As Integer
		Dim BonusOwner As GCATrait
		Dim BonusText As String
		Dim Result As Double
		Dim SearchTag As String = LCase(TheTargetTag)
		Dim Selector As TraitSelector
		Result = 1
		For i = 1 To AffectedByBonuses.Count()
			With AffectedByBonuses(i)
				If .ByMode <> "" Then
					Selector = New TraitSelector()
					If .ByMode.StartsWith("where") Then
						Selector.SetSelectors("Modes " & .ByMode)
					Else
						Selector.SetSelectors("Modes where " & .ByMode)
					End If
					If Not Selector.ItemSatisfiesCriteria(CurMode) Then
						Continue For
					End If
				End If
				If .BonusType = 2 OrElse .BonusType = 4 Then
					If .Affects = "other" AndAlso .TargetTag = SearchTag AndAlso Not .IgnoreMe Then
						If Not BonusExceptionApplies(AffectedByBonuses(i)) Then
							Result = Result * .Value
							BonusOwner = RootOwnerItem(.Owner)
							BonusText = .Value & " " & .TargetTag & " from '" & BonusOwner.DisplayName & "'"
							If .ListAs = "" Then
								If IncludeBonusText(BonusOwner) Then
									BonusListCollection.Add("x" & BonusText, "")
								End If
							ElseIf IncludeBonusText(BonusOwner) Then
								BonusText = .ListAs
								BonusText = BonusListAsSpecialCaseSubs(BonusText, AffectedByBonuses(i))
								BonusListCollection.Add(BonusText, "")
							End If
						End If
					End If
				End If
			End With
		Next
		Return Result
	End Function

	''' <summary>
	''' Sums the Value of applicable additive bonuses (BonusType 1 or 3, Affects "other") for the
	''' given mode. It starts at 0, so no match returns 0, and values 3 and -1 return 2.
	''' </summary>
	Public Function CalcApplicableModeTargetTagBonus(ByVal CurMode As Mode, ByVal TheTargetTag As String) As Double
		Dim i As Integer
		Dim BonusOwner As GCATrait
		Dim BonusText As String
		Dim Result As Double
		Dim SearchTag As String = LCase(TheTargetTag)
		Dim Selector As TraitSelector
		Result = 0
		For i = 1 To AffectedByBonuses.Count()
			With AffectedByBonuses(i)
				If .ByMode <> "" Then
					Selector = New TraitSelector()
					If .ByMode.StartsWith("where") Then
						Selector.SetSelectors("Modes " & .ByMode)
					Else
						Selector.SetSelectors("Modes where " & .ByMode)
					End If
					If Not Selector.ItemSatisfiesCriteria(CurMode) Then
						Continue For
					End If
				End If
				If .BonusType = 1 OrElse .BonusType = 3 Then
					If .Affects = "other" AndAlso .TargetTag = SearchTag AndAlso Not .IgnoreMe Then
						If Not BonusExceptionApplies(AffectedByBonuses(i)) Then
							Result = Result + .Value
							BonusOwner = RootOwnerItem(.Owner)
							BonusText = .Value & " " & .TargetTag & " from '" & BonusOwner.DisplayName & "'"
							If .ListAs = "" Then
								' Zero and positive values get an explicit "+", giving "+2 mytag
								' from 'Item'", while negatives keep their own sign, as in "-1
								' mytag from 'Item'".
								If .Value >= 0 Then
									BonusText = "+" & BonusText
								End If
								If IncludeBonusText(BonusOwner) Then
									BonusListCollection.Add(BonusText, "")
								End If
							ElseIf IncludeBonusText(BonusOwner) Then
								BonusText = .ListAs
								BonusText = BonusListAsSpecialCaseSubs(BonusText, AffectedByBonuses(i))
								BonusListCollection.Add(BonusText, "")
							End If
						End If
					End If
				End If
			End With
		Next
		Return Result
	End Function

	''' <summary>
	''' Concatenates the StringValue of bonuses with BonusType 2 or 4 and Affects "otherstring" that
	''' pass the mode filter, and returns "" when none apply.
	''' </summary>
	Public Function CalcApplicableModeTargetTagMultString(ByVal CurMode As Mode, ByVal TheTargetTag As String) As String
		Dim i As Integer
		Dim BonusOwner As GCATrait
		Dim BonusText, Result As String
		Dim SearchTag As String = LCase(TheTargetTag)
		Dim Selector As TraitSelector
		Result = ""
		For i = 1 To AffectedByBonuses.Count()
			With AffectedByBonuses(i)
				If .ByMode <> "" Then
					Selector = New TraitSelector()
					If .ByMode.StartsWith("where") Then
						Selector.SetSelectors("Modes " & .ByMode)
					Else
						Selector.SetSelectors("Modes where " & .ByMode)
					End If
					If Not Selector.ItemSatisfiesCriteria(CurMode) Then
						Continue For
					End If
				End If
				If .BonusType = 2 OrElse .BonusType = 4 Then
					If .Affects = "otherstring" AndAlso .TargetTag = SearchTag AndAlso Not .IgnoreMe Then
						If Not BonusExceptionApplies(AffectedByBonuses(i)) Then
							Result = Result & .StringValue
							BonusOwner = RootOwnerItem(.Owner)
							BonusText = .StringValue & " " & .TargetTag & " from '" & BonusOwner.DisplayName & "'"
							If .ListAs = "" Then
								If IncludeBonusText(BonusOwner) Then
									BonusListCollection.Add(BonusText, "")
								End If
							Else
								BonusText = .ListAs
								BonusText = BonusListAsSpecialCaseSubs(BonusText, AffectedByBonuses(i))
								If IncludeBonusText(BonusOwner) Then
									BonusListCollection.Add(BonusText, "")
								End If
							End If
						End If
					End If
				End If
			End With
		Next
		Return Result
	End Function

	''' <summary>
	''' Looks the mode up by its index through Modes.Mode and defers to the Mode overload.
	''' </summary>
	Public Function CalcApplicableModeTargetTagMultString(ByVal CurMode As Integer, ByVal TheTargetTag As String) As String
		Return CalcApplicableModeTargetTagMultString(Modes.Mode(CurMode), TheTargetTag)
	End Function

	''' <summary>
	''' Mode-independent form of CalcApplicableModeTargetTagMultString: it matches BonusType 2 or 4
	''' with Affects "otherstring" and joins their StringValues without a ByMode check.
	''' </summary>
	Public Function CalcApplicableTargetTagMultString(ByVal TheTargetTag As String) As String
		Dim i As Integer
		Dim BonusOwner As GCATrait
		Dim BonusText, Result As String
		Dim SearchTag As String = LCase(TheTargetTag)
		Result = ""
		For i = 1 To AffectedByBonuses.Count()
			With AffectedByBonuses(i)
				If .BonusType = 2 OrElse .BonusType = 4 Then
					If .Affects = "otherstring" AndAlso .TargetTag = SearchTag AndAlso Not .IgnoreMe Then
						If Not BonusExceptionApplies(AffectedByBonuses(i)) Then
							Result = Result & .StringValue
							BonusOwner = RootOwnerItem(.Owner)
							BonusText = .StringValue & " " & .TargetTag & " from '" & BonusOwner.DisplayName & "'"
							If .ListAs = "" Then
								If IncludeBonusText(BonusOwner) Then
									BonusListCollection.Add(BonusText, "")
								End If
							Else
								BonusText = .ListAs
								BonusText = BonusListAsSpecialCaseSubs(BonusText, AffectedByBonuses(i))
								If IncludeBonusText(BonusOwner) Then
									BonusListCollection.Add(BonusText, "")
								End If
							End If
						End If
					End If
				End If
			End With
		Next
		Return Result
	End Function

	''' <summary>
	''' Builds a damage-type string. When there is bonus text, or the base contains "$" or "@", base
	''' and bonus are joined, run through the character-damage special-case substitutions for this
	''' mode and evaluated by TextFunctionSolver; otherwise the base string is returned unchanged.
	''' </summary>
	Private Function CalcDamType(ByVal CurMode As Mode, ByVal ModeNum As Integer, ByVal DamTypeString As String, ByVal DamTypeBonusString As String) As String
		Dim NoBase As Boolean
		Dim Result As String = ""
		If DamTypeBonusString <> "" OrElse InStr(1, DamTypeString, "$") > 0 OrElse InStr(1, DamTypeString, "@") > 0 Then
			NoBase = DoNoBase(DamTypeBonusString, DamTypeString)
			' The bonus text is appended directly after the base with no separator.
			Dim tmp As String = DamTypeString & DamTypeBonusString
			privCalcCharDamageSpecialCaseSubs(tmp, CurMode, ModeNum)
			Result = TextFunctionSolver(tmp, Me)
		Else
			Result = DamTypeString
		End If
		Return Result
	End Function

	''' <summary>
	''' Same as the Mode overload, except that only the mode index is passed to the substitution
	''' routine.
	''' </summary>
	Private Function CalcDamType(ByVal CurMode As Integer, ByVal DamTypeString As String, ByVal DamTypeBonusString As String) As String
		Dim NoBase As Boolean
		Dim Result As String = ""
		If DamTypeBonusString <> "" OrElse InStr(1, DamTypeString, "$") > 0 OrElse InStr(1, DamTypeString, "@") > 0 Then
			NoBase = DoNoBase(DamTypeBonusString, DamTypeString)
			Dim tmp As String = DamTypeString & DamTypeBonusString
			privCalcCharDamageSpecialCaseSubs(tmp, CurMode)
			Result = TextFunctionSolver(tmp, Me)
		Else
			Result = DamTypeString
		End If
		Return Result
	End Function

#Region "IModifiableObject Interface"
	''' <summary>
	''' Recomputes this trait's modified cost from its modifiers and stores it; DoNotUpdateBonuses
	''' is passed on to each modifier's Calculate.
	''' </summary>
	Private Sub CalcModifiers(Optional ByVal DoNotUpdateBonuses As Boolean = False)
		''  All the public calculation routines defer to this one routine
		''  This routine calculates ALL the modifiers due to ranks and/or mods. THIS IS NOT A CrIT's BASE COST!!!!
		''  This _includes_ mods and it includes rank-based modifiers (Talent modifiers for example)

		Dim tmpCollection As MultiSortedModCollection
		tmpCollection = Mods
		' For a child trait whose parent has childprofile 2, a new collection holding this trait's
		' mods followed by the parent's is used, and neither Mods collection is changed. Any other
		' childprofile, or a parent that cannot be found, uses this trait's own mods.
		If ParentKey <> "" Then
			Dim GCS5 As GCAModifier, parTrait As GCATrait, parChildProfile As Integer
			parTrait = MyOwner.Items(ParentKey)
			If Not parTrait Is Nothing Then
				parChildProfile = Val(parTrait.TagItem("childprofile"))
				If parChildProfile = 2 Then
					tmpCollection = New MultiSortedModCollection
					For Each GCS5 In Mods
						tmpCollection.Add(GCS5, GCS5.CollectionKey)
					Next
					For Each GCS5 In parTrait.Mods
						tmpCollection.Add(GCS5, GCS5.CollectionKey)
					Next
				End If
			End If
		End If

		' With no modifiers the routine returns before writing anything, so Points or the cost tag
		' keep whatever value they already had.
		If tmpCollection.Count = 0 Then Exit Sub

		Dim RootChar As GCACharacter
		Dim mmbr As GCAModifier
		Dim i As Integer
		RootChar = RootOwnerChar(Me)

		''***************************************************************************************
		''Used to calculate the "Tiers" of modifiers. The slot range is 0 thru 5.
		Dim StandardModMod As Integer
		Const traitTierBase As Integer = 3	' Tier 0 goes in slot 3

		Dim DoNotRoundAtAll As Boolean
		' Any non-empty roundlastonly tag turns off per-slot rounding, so only the final total is
		' rounded, after the loop.
		If TagItem("roundlastonly") <> "" Then DoNotRoundAtAll = True

		' Decimal places for equipment cost rounding default to 2 and are clamped to 0..4, so a
		' decimalplaces tag of 6 gives 4.
		Dim myDec As Integer = 2
		If TagItem("decimalplaces") <> "" Then
			Try
				myDec = Val(TagItem("decimalplaces"))
			Catch ex As Exception
				myDec = 4
			End Try
		End If
		If myDec < 0 Then myDec = 0
		If myDec > 4 Then myDec = 4

		Dim TotPctRatio As Double

		''***************************************************************************************
		'' We're sorting based on "Tier", from -3 (slot 0) to +2 (slot 5)
		'' Slot 0 starts with the base cost (cost without modifiers)

		Dim nos(5), mults(5), pPcts(5), mPcts(5), pmPcts(5) As Double
		Dim DoesRound(5), NoRound(5) As Boolean
		' Each slot starts neutral: no flat adjustment, multiplier 1, zero percentages, and
		' rounding up.
		For i = 0 To 5
			nos(i) = 0
			mults(i) = 1
			pmPcts(i) = 0
			DoesRound(i) = True
		Next

		' Slot 0 seeds the running total with the unmodified cost, taken from the premodscost tag
		' for equipment and from PreModsPoints for every other type.
		Select Case ItemType
			Case TraitTypes.Equipment
				nos(0) = Val(TagItem("premodscost"))
			Case Else
				nos(0) = PreModsPoints
		End Select

		' Paired with the PopIndent after the slot loop.
		PushIndent()
		For Each mmbr In tmpCollection
			''***************************************************************************************
			''........................................................................................
			'' Figure out that trait's Modifier Mult 
			mmbr.Calculate(DoNotUpdateBonuses)	'' and here we are sending DoNotUpdateBonuses to the child modifier

			' The slot is 3 plus the tier, clamped to 0..5. Tier 0 goes to slot 3, tier -3 to slot
			' 0, tier 2 to slot 5, and tier 4 is clamped to slot 5.
			StandardModMod = traitTierBase + CInt(Val(mmbr.TagItem("tier")))
			If StandardModMod < 0 Then StandardModMod = 0
			If StandardModMod > 5 Then StandardModMod = 5
			i = StandardModMod

			Dim FirstChar, txt, tmpStr As String
			Dim sngConv As Double
			' The first character of the value tag picks the kind of modifier: "+" or "-" for flat
			' or percentage amounts, "x" or "*" to multiply and "/" to divide. An empty value is
			' rewritten on the modifier itself as "+", which adds 0. A value starting with any
			' other character adds nothing to the slot.
			FirstChar = Left(Trim(mmbr.TagItem("value")), 1)
			If FirstChar = "" Then
				FirstChar = "+"
				mmbr.TagItem("value") = "+" & mmbr.TagItem("value")
			End If

			Select Case FirstChar
				Case "+"
					' A trailing "%" marks a percentage, so "+20%" adds 20 to pPcts and pmPcts of
					' the slot. A trailing "cf", in any case, is a fraction scaled by 100, so
					' "+0.5cf" adds 50. Anything else is a flat amount added to nos.
					If Right(mmbr.TagItem("value"), 1) = "%" Then
						tmpStr = mmbr.TagItem("value")
						tmpStr = Left(tmpStr, Len(tmpStr) - 1)
						sngConv = Val(tmpStr)
						pPcts(i) = pPcts(i) + sngConv
						pmPcts(i) = pmPcts(i) + sngConv
					ElseIf LCase(Right(mmbr.TagItem("value"), 2)) = "cf" Then
						tmpStr = mmbr.TagItem("value")
						tmpStr = Left(tmpStr, Len(tmpStr) - 2)
						sngConv = Val(tmpStr) * 100#
						pPcts(i) = pPcts(i) + sngConv
						pmPcts(i) = pmPcts(i) + sngConv
					Else
						nos(i) = nos(i) + Val(mmbr.TagItem("value"))
					End If
				Case "-"
					' Val keeps the minus sign, so "-10%" adds -10 to mPcts and pmPcts, "-0.2cf"
					' adds -20, and a flat "-3" lowers nos by 3.
					If Right(mmbr.TagItem("value"), 1) = "%" Then
						tmpStr = mmbr.TagItem("value")
						tmpStr = Left(tmpStr, Len(tmpStr) - 1)
						sngConv = Val(tmpStr)
						mPcts(i) = mPcts(i) + sngConv
						pmPcts(i) = pmPcts(i) + sngConv
					ElseIf LCase(Right(mmbr.TagItem("value"), 2)) = "cf" Then
						tmpStr = mmbr.TagItem("value")
						tmpStr = Left(tmpStr, Len(tmpStr) - 2)
						sngConv = Val(tmpStr) * 100#
						mPcts(i) = mPcts(i) + sngConv
						pmPcts(i) = pmPcts(i) + sngConv
					Else
						nos(i) = nos(i) + Val(mmbr.TagItem("value"))
					End If
				Case "x", "*"
					' The text after the operator is evaluated by Solver against this trait, so it
					' may be an expression. "x2" doubles the slot's multiplier and "/4" quarters
					' it.
					txt = mmbr.TagItem("value")
					txt = Mid(txt, 2)
					sngConv = Solver(txt, Me)
					mults(i) = mults(i) * sngConv
				Case "/"
					txt = mmbr.TagItem("value")
					txt = Mid(txt, 2)
					sngConv = Solver(txt, Me)
					mults(i) = mults(i) / sngConv
			End Select

			' The rounding mode is kept per slot, and the last modifier in a slot decides it.
			' "up", "yes", "1", empty or unknown round up; "down" or "-1" round down; "no", "0" or
			' "none" keep the fraction.
			tmpStr = mmbr.TagItem("round").Trim
			NoRound(i) = False
			Select Case tmpStr.ToLower
				Case "up", "yes", "1"
					DoesRound(i) = True
				Case "down", "-1"
					DoesRound(i) = False
				Case "no", "0", "none"
					DoesRound(i) = False
					NoRound(i) = True
				Case Else
					DoesRound(i) = True
			End Select

		Next
		Dim TotRunningNos As Double
		TotRunningNos = 0
		' Each slot feeds the next: total = (carry + flat) x multipliers x percentage ratio, then
		' rounded to become the carry. For example, base 10 with "+50%" and "-20%" in slot 3 gives
		' 10 x 1.3 = 13 with ModMultPercents off, and 10 x 1.5 x 0.8 = 12 with it on.
		For i = 0 To 5
			Dim RunningTot As Double

			RunningTot = TotRunningNos + nos(i)
			'' OK, RunningTot contains the numeric modification (from the previous step) PLUS the current step's actual modifications
			RunningTot = RunningTot * mults(i)
			'' OK, RunningTot contains the multiplied values for this step

			'' And now the percentage modifiers -- 
			If RootChar.Settings.ModMultPercents Then
				' Positive and negative percentages are applied here as two separate factors, and
				' only the negative sum is floored at EngineConfig.ModMaxNegPercentLimit.
				TotPctRatio = pPcts(i)
				TotPctRatio = (TotPctRatio + 100) / 100
				RunningTot = RunningTot * TotPctRatio

				TotPctRatio = mPcts(i)
				If TotPctRatio < EngineConfig.ModMaxNegPercentLimit Then TotPctRatio = EngineConfig.ModMaxNegPercentLimit
				TotPctRatio = (TotPctRatio + 100) / 100
				RunningTot = RunningTot * TotPctRatio
			Else
				' Otherwise positives and negatives are netted first, and the net sum is floored
				' at the limit before becoming one factor.
				TotPctRatio = pmPcts(i)
				If TotPctRatio < EngineConfig.ModMaxNegPercentLimit Then TotPctRatio = EngineConfig.ModMaxNegPercentLimit
				TotPctRatio = (TotPctRatio + 100) / 100
				RunningTot = RunningTot * TotPctRatio
			End If

			' Rounding to 4 decimals first removes floating-point noise, so a product such as
			' 12.99999999 becomes 13 before the fraction test instead of being rounded up to 14.
			RunningTot = System.Math.Round(RunningTot, 4, MidpointRounding.AwayFromZero)
			If Not DoNotRoundAtAll Then
				Select Case ItemType
					Case TraitTypes.Equipment
						' Equipment rounds to myDec places, so 12.3456 with 2 places gives 12.35.
						If RunningTot Mod 1 <> 0 Then
							TotRunningNos = System.Math.Round(RunningTot, myDec, MidpointRounding.AwayFromZero)
						Else
							TotRunningNos = Int(RunningTot)
						End If
					Case Else
						' Int floors, so rounding up works as a ceiling: 12.3 gives 13 and -2.5
						' gives -2, while rounding down gives 12 and -3.
						If DoesRound(i) Then
							If RunningTot Mod 1 <> 0 Then
								TotRunningNos = Int(RunningTot) + 1
							Else
								TotRunningNos = Int(RunningTot)
							End If
						ElseIf NoRound(i) Then
							TotRunningNos = RunningTot
						Else
							TotRunningNos = Int(RunningTot)
						End If
				End Select
			Else
				TotRunningNos = RunningTot
			End If
		Next
		PopIndent()

		' With roundlastonly the unrounded chain is rounded once here by the same rules. The
		' difference is that non-equipment always rounds up, whatever the per-slot round tags say.
		If DoNotRoundAtAll Then
			Select Case ItemType
				Case TraitTypes.Equipment
					If TotRunningNos Mod 1 <> 0 Then
						TotRunningNos = System.Math.Round(TotRunningNos, myDec, MidpointRounding.AwayFromZero)
					Else
						TotRunningNos = Int(TotRunningNos)
					End If
				Case Else
					If TotRunningNos Mod 1 <> 0 Then
						TotRunningNos = Int(TotRunningNos) + 1
					Else
						TotRunningNos = Int(TotRunningNos)
					End If
			End Select
		End If

		Select Case ItemType
			Case TraitTypes.Equipment
				' Equipment stores the cost as text in the cost tag, and Str puts a leading space
				' before non-negative numbers; all other types store it in Points.
				TagItem("cost") = Str(TotRunningNos)
			Case Else
				Points = TotRunningNos
		End Select
	End Sub
#End Region

End Class
