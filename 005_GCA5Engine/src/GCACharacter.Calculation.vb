Partial Public Class GCACharacter
	Implements ITaggedObject

	Public Sub ClearBonusAffectsLinks(ByVal newBonus As Bonus) 'This procedure clears the links between a bonus affecting items, as defined in the Bonus.ItemsAffectingMe and me.AffectedByBonuses
		Dim tmpStr As String, testPos As Long
		Dim tmpTrait As GCATrait 'temp traits

		' A character-targeted bonus is only removed from the character's own list when its full
		' text refers to char::base. The text is lowercased first, so this match ignores case.
		If AffectedByBonuses.Count <> 0 AndAlso newBonus.TargetType = TraitTypes.None Then 'If the global character bonuses collection is not empty and the bonus targets the char then 
			tmpStr = LCase(newBonus.FullBonusText)
			testPos = InStr(1, tmpStr, "char::base", CompareMethod.Binary)
			If testPos > 0 Then
				AffectedByBonuses.Remove(newBonus.CollectionKey) 'Remove the bonus from the list of bonuses affecting me
				pRefreshList(1) = True
			End If
		End If

		' Links are removed from both sides before the lists are cleared, so no trait in either
		' list still holds this bonus's key.
		For Each tmpTrait In newBonus.ItemsAffectingMe 'remove the TargetTrait from the collection of affectedByBonuses of the traits this bonus affects
			tmpTrait.AffectsBonuses.Remove(newBonus.CollectionKey)
		Next
		newBonus.ItemsAffectingMe.Clear()

		For Each tmpTrait In newBonus.ItemsIAffect
			tmpTrait.AffectedByBonuses.Remove(newBonus.CollectionKey)
			tmpTrait.ClearBonusAffectsFlag(newBonus.TargetTag) 'clear all bonus flags in case there are multiple bonuses to affect a user with the same bonus name (ie. variable magery)
		Next
		newBonus.ItemsIAffect.Clear()
	End Sub

	Public Sub ClearConditionalAffectsLinks(ByVal newBonus As Bonus) 'This procedure clears the links between a Bonus that does conditionals affecting items, as defined in the Bonus.ItemsAffectingMe and me.AffectedByConditionals
		Dim tmpTrait As GCATrait 'temp traits

		For Each tmpTrait In newBonus.ItemsAffectingMe 'remove the TargetTrait from the collection of affectedByBonuses of the traits this bonus affects
			tmpTrait.AffectsConditionals.Remove(newBonus.CollectionKey)
		Next
		newBonus.ItemsAffectingMe.Clear()

		For Each tmpTrait In newBonus.ItemsIAffect
			tmpTrait.AffectedByConditionals.Remove(newBonus.CollectionKey)
		Next
		newBonus.ItemsIAffect.Clear() 'clear all links to the items I affect
	End Sub

	''' <summary>
	''' Depth-first search: each top-level item is checked, then its mods recursively, and the first
	''' match wins. When nothing matches, WantedObject is left unchanged and False is returned.
	''' </summary>
	Public Function GetObjectFromIDKey(ByVal WantedIDKey As Long, ByRef WantedObject As Object) As Boolean
		Dim found As Boolean, tmpCnt As Integer
		found = False
		For tmpCnt = 1 To Items.Count
			If Items.Item(tmpCnt).IDKey = WantedIDKey Then
				WantedObject = Items.Item(tmpCnt)
				found = True
			ElseIf Items.Item(tmpCnt).Mods.Count > 0 Then
				found = GetModFromIDKey(Items.Item(tmpCnt), WantedIDKey, WantedObject)
			End If
			If found = True Then
				Exit For
			End If
		Next
		Return (found)
	End Function

	Private Function GetModFromIDKey(ByVal CurObject As IModifiableObject, ByVal WantedIDKey As Long, ByRef WantedObject As Object) As Boolean
		Dim tmpCnt As Integer, found As Boolean
		found = False
		If CurObject.Mods.Count > 0 Then
			For tmpCnt = 1 To CurObject.Mods.Count
				If CurObject.Mods.Item(tmpCnt).IDKey = WantedIDKey Then
					WantedObject = CurObject.Mods.Item(tmpCnt)
					found = True
				Else
					found = GetModFromIDKey(CurObject.Mods.Item(tmpCnt), WantedIDKey, WantedObject)
				End If
				If found = True Then
					Exit For
				End If
			Next
		End If
		Return (found)
	End Function

	Public Sub Calculate()
		Dim tmpString As String = "Striking ST"
		' Striking ST is preferred, then One Arm Striking ST, then plain ST:ST. The chosen name is
		' stored before point costs are calculated.
		If ItemPositionByNameAndExt(tmpString, 1, 0) = 0 Then
			tmpString = "One Arm Striking ST"
			If ItemPositionByNameAndExt(tmpString, 1, 0) = 0 Then
				tmpString = "ST:ST"
			End If
		End If
		pActualStrikingSTAttributeUsed = tmpString

		CalcPointCosts()

	End Sub

	Public Sub CalcPointCosts()
		Dim tmpTrait As GCATrait
		Dim tmpCost As Double
		Dim tmpInt As Integer
		Dim tmpLo As LoadOut
		Dim tmpTr As Transform
		Dim tmpRec(12) As Double

		Dim doShowDiff As Boolean
		Dim prevDBBonus As Integer

		Dim tmpTotalCost As Double
		Dim tmpTotalWeight As Double
		Dim tmpPtAdjust As Double
		Dim tmpMoney As Double
		Dim tmpPoints As Double

		' Snapshot the previous totals before they are reset, so the comparisons after
		' recalculation can tell whether anything changed. tmpRec holds the old per-category costs
		' and tmpPtAdjust the old CurrentLoad.
		tmpTotalCost = TotalCost
		tmpTotalWeight = TotalWeight

		For tmpInt = 1 To 12
			tmpRec(tmpInt) = pCost(tmpInt)
		Next

		tmpPtAdjust = CurrentLoad

		' ReDim discards the old values. Slots 1 to 12 are trait types, and slot 0 is not used.
		ReDim pCount(12)
		ReDim pCost(12)
		TotalWeight = 0
		CurrentLoad = 0
		AgainstDisadLimit = 0 'reset what this is against
		tmpLo = Nothing

		Dim tmpLoadOut As LoadOut = Nothing
		' The unassigned-items loadout is always built and calculated, even when loadouts are not
		' rendered, because its weight is needed for CurrentLoad below.
		tmpLoadOut = LoadOuts.UnassignedItemsAsLoadoutWithProtection(Me)
		tmpLoadOut.Body = DefaultBody 'This insures that the loadout exists, etc. 
		tmpLoadOut.Calculate()

		Dim tmpStr As String = "_empty_"
		If CurrentLoadout <> "" Then
			tmpStr = CurrentLoadout
		End If

		Dim doLos As Boolean = True
		If LoadOuts Is Nothing Then
			doLos = False
		End If

		If RenderNonLoadoutItemsInactive = True Then
			If LoadOuts.Contains(CurrentLoadout) = True Then
				tmpLo = LoadOuts.CreateLoadout(CurrentLoadout)
			Else
				tmpLo = tmpLoadOut
			End If
		Else
			doLos = False
		End If

		tmpTr = Nothing
		Dim tmpTransform As Transform = Nothing
		Dim tmpStr2 As String = "_empty_"
		If CurrentTransform <> "" Then
			tmpStr2 = CurrentTransform
		End If

		Dim doTran As Boolean = True
		If Transforms Is Nothing Then
			doTran = False
		End If

		If doTran = True Then
			If Transforms.Count > 0 Then
				tmpTransform = Transforms.UnassignedItemsAsTransform(Me)
				If Transforms.Contains(CurrentTransform) = True Then
					tmpTr = Transforms.CreateTransform(CurrentTransform)
				Else
					tmpTr = tmpTransform
				End If
			End If
		End If
		If tmpTr Is Nothing Then
			doTran = False
		End If

		For Each tmpTrait In Items
			tmpInt = tmpTrait.ItemType
			pCount(tmpInt) = pCount(tmpInt) + 1
			If doLos = True Then 'if we are doing the loadout transition stuff
				If RenderNonLoadoutItemsInactive = True AndAlso tmpInt = 11 Then 'if we are rendering items not owned as inactive AND The item is equipment
					If tmpLo.ContainsItemOrParent(tmpTrait) Then 'If the loadout contains the trait or its parent
						' Only traits whose inactive tag holds something other than "yes" are
						' reactivated; a trait tagged "yes" is left as is.
						If tmpTrait.TagItem("inactive") <> "" AndAlso tmpTrait.TagItem("inactive") <> "yes" Then 'if the trait is inactive and it's not explicitly set as inactive
							ReActivateItem(tmpTrait.CollectionKey)
						End If
					Else 'The loadout does not contain the trait
						If IncludeUnassignedItemsInCurrentLoadout AndAlso tmpLoadOut.ContainsItemOrParent(tmpTrait) Then 'Check to see if the trait/its parent was unassigned and is to be counted
							If tmpTrait.TagItem("inactive") <> "" AndAlso tmpTrait.TagItem("inactive") <> "yes" Then 'if the trait is inactive and it's not explicitly set as inactive
								ReActivateItem(tmpTrait.CollectionKey)
							End If
						ElseIf tmpTrait.TagItem("inactive") = "" Then 'the trait isn't in the active loadout, isn't listed as inactive
							' The name passed is the current loadout, or "_empty_" when none is
							' selected.
							DeActivateItem(tmpTrait.CollectionKey, tmpStr)
						End If
					End If
				End If
			End If

			If doTran = True AndAlso Transforms.Count > 0 Then 'if there are transforms, check if the trait is part of it
				Select Case tmpInt
					' Attributes (1) and equipment (11) are never switched by transforms.
					Case 2, 3, 4, 5, 6, 7, 8, 9, 10, 12 'if it's the kind of trait that can be transformed for or declined to render for
						If tmpTr.ContainsItemOrParent(tmpTrait) Then 'if the trait is in the Transform
							If tmpTrait.TagItem("inactive") <> "" AndAlso tmpTrait.TagItem("inactive") <> "yes" Then 'if the trait is inactive and it's not explicitly set as inactive
								ReActivateItem(tmpTrait.CollectionKey)
							End If
						Else 'am I explicitly unassigned? If so, don't do anything
							' Traits in the unassigned transform keep whatever active state they
							' already have.
							If tmpTransform.ContainsItemOrParent(tmpTrait) = True Then
								'do nothing
							ElseIf tmpTrait.TagItem("inactive") = "" Then 'the trait isn't in the active transform, isn't listed as inactive
								DeActivateItem(tmpTrait.CollectionKey, tmpStr2)
							End If
						End If
				End Select
			End If

			' Only top-level traits not tagged as owned add cost; child traits and owned items
			' contribute nothing here.
			If tmpTrait.ParentKey = "" AndAlso tmpTrait.TagItem("owned") <> "yes" Then 'If the trait is top level and the item is not owned 
				If tmpInt <> 11 Then 'if it is not an item then get its current point value
					tmpCost = tmpTrait.Points
					If tmpInt = 12 Then 'if it's a package
						If EngineConfig.SeparatePackageCosts = True Then 'if the engine is configured to separate package costs then add all to packages
							pCost(tmpInt) += tmpCost
						ElseIf tmpCost < 0 Then 'if it's less than zero, it's a disad with an ndl of 0, go in disads
							pCost(6) += tmpCost
						Else
							pCost(4) += tmpCost
						End If
					Else
						'Is this a disad, cost less than 0?
						If tmpCost < 0 Then ' Then determine if it should be counted toward the ndl check...
							' A negative-cost trait counts toward AgainstDisadLimit only when its
							' ndl tag solves to 0.
							If Solver(tmpTrait.TagItem("ndl"), tmpTrait) = 0 Then 'only disads whose ndl solves to 0 count toward the disad limit
								AgainstDisadLimit += tmpCost
							End If
						End If
						If tmpInt = 1 Then 'Attributes
							If LCase(tmpTrait.FullName) = "tech level" Then
								pCost(4) += tmpCost 'Tech level is counted as an advantage
							Else
								pCost(tmpInt) += tmpCost 'This is important for racial measures where someone has "TL" with levels. 
							End If
						Else
							pCost(tmpInt) += tmpCost
						End If
					End If

				Else
					' Val returns 0 for a missing or non-numeric tag, so such equipment adds no
					' cost or weight.
					tmpCost = Val(tmpTrait.TagItem("cost"))
					pCost(tmpInt) += tmpCost
					tmpCost = Val(tmpTrait.TagItem("weight"))
					TotalWeight += tmpCost
					If InCat(CurrentLoadout, tmpTrait.TagItem("load")) = True Then
						CurrentLoad += tmpCost
					End If
				End If
			End If
		Next


		' Equipment cost in slot 11 is kept out of the point total.
		TotalCost = 0
		For tmpInt = 1 To 12
			If tmpInt <> 11 Then TotalCost += pCost(tmpInt)
		Next

		' The named loadout's weight replaces the per-item sum. An unknown loadout name is
		' cleared, and the unassigned items' weight is used instead.
		If LoadOuts.Contains(CurrentLoadout) Then
			LoadOuts.Item(CurrentLoadout).Calculate()
			CurrentLoad = LoadOuts.Item(CurrentLoadout).Weight
			If IncludeUnassignedItemsInCurrentLoadout = True Then CurrentLoad += tmpLoadOut.Weight 'Include unassigned items as part of current loadout if the engineconfig says so
		Else
			CurrentLoadout = ""
			CurrentLoad = tmpLoadOut.Weight
		End If

		EncumbranceLevel = GetEncLevel(CurrentLoad)

		' Worked example: BasePoints 150 plus TotalPoints 25 minus TotalCost 160 leaves 15
		' unspent. A negative result means more was spent than is available.
		UnspentPoints = Campaign.BasePoints + Campaign.TotalPoints - TotalCost

		Dim prevTH As String = BaseTH
		Dim prevSW As String = BaseSW

		CalcBaseDamage()

		CalcParryBlock()

		doShowDiff = False
		If prevTH <> BaseTH OrElse prevSW <> BaseSW Then
			doShowDiff = True
		End If

		If doShowDiff = False Then
			For tmpInt = 1 To 12
				If tmpRec(tmpInt) <> pCost(tmpInt) Then
					doShowDiff = True
					Exit For
				End If
			Next
		End If

		If tmpTotalCost <> TotalCost Then doShowDiff = True
		If tmpTotalWeight <> TotalWeight Then doShowDiff = True
		If tmpPtAdjust <> CurrentLoad Then doShowDiff = True

		tmpMoney = Campaign.TotalMoney
		tmpPoints = Campaign.TotalPoints

		Campaign.Calculate()
		If tmpMoney <> Campaign.TotalMoney Then doShowDiff = True
		If tmpPoints <> Campaign.TotalPoints Then doShowDiff = True

		prevDBBonus = pDefenseBonus
		' The defense bonus applies to active defenses only when this setting is on; otherwise it
		' is 0.
		If Settings.ApplyDBToActiveDefenses = True Then
			If LoadOuts.Contains(CurrentLoadout) Then
				tmpLo = LoadOuts.CreateLoadout(CurrentLoadout)
			Else
				tmpLo = tmpLoadOut
			End If
			pDefenseBonus = tmpLo.ActiveDefenseDBBonus()
		Else
			pDefenseBonus = 0
		End If
		If pDefenseBonus <> prevDBBonus Then
			doShowDiff = True
		End If

		' Dependents are only recalculated when a total, the base damage, the load, campaign money
		' or points, or the defense bonus actually changed, so a call that changes nothing does
		' not cascade through every affected item.
		If doShowDiff = True Then
			AffectWhatIAffect()
		End If
	End Sub

	Public Sub AffectWhatIAffect()
		Dim tmpInt As Integer
		For tmpInt = 1 To Affects.Count
			' Each affected item is pushed before it is calculated, and TrickleRecalcItems then
			' runs once for all of them.
			PushRecalcItems(Affects.Item(tmpInt))
			Affects.Item(tmpInt).Calculate()
		Next
		TrickleRecalcItems()
	End Sub

	Public Sub CalcParryBlock()
		Dim tmpStr As String, tmpInt As Integer, found As Boolean
		' Stored choices are looked up by "k" plus the IDKey. A deleted item clears the choice so
		' that the fallback below can pick a new one.
		If Not ParryIDKey = 0 Then 'If the key has been set, Then 
			tmpStr = "k" & ParryIDKey
			If Items.Contains(tmpStr) Then 'If the item exists still then 
				ParryUsing = Items.Item(tmpStr).FullNameTL 'Set the choice box to reflect the item name
				ParryScore = Val(Items.Item(tmpStr).TagItem("parrylevel"))
			Else 'exists no more
				ParryIDKey = 0
				ParryUsing = ""
				ParryScore = 0
			End If
		End If
		' Fallback order is DX if it has a parryat tag, otherwise the first item that has one. If
		' no item has it, ParryIDKey stays 0 and ParryUsing and ParryScore keep their current
		' values.
		If ParryIDKey = 0 Then 'Then
			found = False 'Assume the DX parry
			tmpInt = ItemPositionByNameAndExt("DX", 1, 0)
			If tmpInt > 0 Then 'if there is a DX
				If Not Items.Item(tmpInt).TagItem("parryat") = "" Then 'if it is a parry type
					ParryUsing = Items.Item(tmpInt).FullNameTL 'set the choice box to that
					ParryIDKey = Items.Item(tmpInt).IDKey
					ParryScore = Val(Items.Item(tmpInt).TagItem("parrylevel"))
					found = True
				End If
			End If
			If found = False Then
				For tmpInt = 1 To Items.Count
					If Not Items.Item(tmpInt).TagItem("parryat") = "" Then 'if it is a parry type
						ParryUsing = Items.Item(tmpInt).FullNameTL 'set the choice box to that
						ParryIDKey = Items.Item(tmpInt).IDKey
						ParryScore = Val(Items.Item(tmpInt).TagItem("parrylevel"))
						Exit For
					End If
				Next
			End If
		End If
		If Not BlockIDKey = 0 Then 'If the key has been set, Then 
			tmpStr = "k" & BlockIDKey
			If Items.Contains(tmpStr) Then 'If the item exists still then 
				BlockUsing = Items.Item(tmpStr).FullNameTL 'Set the choice box to reflect the item name
				BlockScore = Val(Items.Item(tmpStr).TagItem("blocklevel"))
			Else 'exists no more
				BlockIDKey = 0
				BlockUsing = ""
				BlockScore = 0
			End If
		End If
		' Same fallback order as for parry, using the blockat tag.
		If BlockIDKey = 0 Then 'Then
			found = False 'Assume the DX Block
			tmpInt = ItemPositionByNameAndExt("DX", 1, 0)
			If tmpInt > 0 Then 'if there is a DX
				If Not Items.Item(tmpInt).TagItem("blockat") = "" Then 'if it is a Block type
					BlockUsing = Items.Item(tmpInt).FullNameTL 'set the choice box to that
					BlockIDKey = Items.Item(tmpInt).IDKey
					BlockScore = Val(Items.Item(tmpInt).TagItem("blocklevel"))
					found = True
				End If
			End If
			If found = False Then
				For tmpInt = 1 To Items.Count
					If Not Items.Item(tmpInt).TagItem("blockat") = "" Then 'if it is a Block type
						BlockUsing = Items.Item(tmpInt).FullNameTL 'set the choice box to that
						BlockIDKey = Items.Item(tmpInt).IDKey
						BlockScore = Val(Items.Item(tmpInt).TagItem("blocklevel"))
						Exit For
					End If
				Next
			End If
		End If
	End Sub

	Public Sub CalcBaseDamage()
		Dim targetST As Integer
		Dim tmpStr As String = ""
		Dim tmpDbl1 As Double, tmpDbl2 As Double
		Dim useBDSAN As Integer, tmpCnt As Integer
		Dim tmpActualTHST As String
		Dim tmpActualSWST As String, tmpStr1 As String, tmpStr2 As String
		Dim tmpItem As Integer
		tmpActualTHST = BaseTH
		tmpActualSWST = BaseSW
		tmpItem = ItemPositionByNameAndExt("Damage Base", 1, 0)
		If tmpItem > 0 Then
			targetST = Items.Item(tmpItem).TagItem("score")
		End If
		If tmpItem = 0 Then Exit Sub
		useBDSAN = -1
		' The last row is never tested here. It is only reached through the fallback below, for
		' any ST above the second-to-last row's limit. Rows must be in ascending ST order, because
		' the first row whose ST is at least targetST wins.
		For tmpCnt = 0 To BasicDamageList.Count - 2 'Apply the ST to the table and get the base damage result from the row below it's upper limit
			If targetST <= BasicDamageList.Item(tmpCnt).ST Then
				useBDSAN = tmpCnt 'specified st;s use above
				Exit For 'We found it...
			End If
		Next
		If useBDSAN = -1 Then 'If it's larger than the table covers use the last row
			useBDSAN = BasicDamageList.Count - 1
		End If
		If Not useBDSAN = -1 Then

			BaseTHDice = Solver(BasicDamageList(useBDSAN).THBase, Items.Item(tmpItem))
			BaseTHAdds = Solver(BasicDamageList(useBDSAN).THAdd, Items.Item(tmpItem))

			'Apply bonuses
			GetApplicableCharTargetTagBonuses("basethdice", tmpDbl1, tmpDbl2, tmpStr)
			' The bonus is added first and the result is then multiplied, so 1d with a +1 bonus
			' and a x2 multiplier gives 4d, not 3d.
			BaseTHDice = BaseTHDice + tmpDbl1
			BaseTHDice = BaseTHDice * tmpDbl2
			GetApplicableCharTargetTagBonuses("baseth", tmpDbl1, tmpDbl2, tmpStr)
			BaseTHAdds = BaseTHAdds + tmpDbl1
			BaseTHAdds = BaseTHAdds * tmpDbl2
			' Str puts a leading space before non-negative numbers, hence Trim. A negative value
			' already carries its sign, and zero adds are left out, giving forms like 1d+2, 2d-1
			' and 3d.
			tmpStr1 = Trim(Str(BaseTHDice)) & "d"
			If BaseTHAdds > 0 Then
				tmpStr1 = tmpStr1 & "+" & Trim(Str(BaseTHAdds))
			ElseIf BaseTHAdds < 0 Then
				tmpStr1 = tmpStr1 & Trim(Str(BaseTHAdds))
			End If
			BaseSwDice = Solver(BasicDamageList(useBDSAN).SWBase, Items.Item(tmpItem))
			BaseSwAdds = Solver(BasicDamageList(useBDSAN).SWAdd, Items.Item(tmpItem))
			'Apply bonuses
			GetApplicableCharTargetTagBonuses("baseswdice", tmpDbl1, tmpDbl2, tmpStr)
			BaseSwDice = BaseSwDice + tmpDbl1
			BaseSwDice = BaseSwDice * tmpDbl2
			GetApplicableCharTargetTagBonuses("basesw", tmpDbl1, tmpDbl2, tmpStr)
			BaseSwAdds = BaseSwAdds + tmpDbl1
			BaseSwAdds = BaseSwAdds * tmpDbl2
			tmpStr2 = Trim(Str(BaseSwDice)) & "d"
			If BaseSwAdds > 0 Then
				tmpStr2 = tmpStr2 & "+" & Trim(Str(BaseSwAdds))
			ElseIf BaseSwAdds < 0 Then
				tmpStr2 = tmpStr2 & Trim(Str(BaseSwAdds))
			End If
			BaseTH = tmpStr1
			BaseSW = tmpStr2
		End If

	End Sub

	Public Function GetEncLevel(ByVal CurrentLoad As Double) As Integer 'Check to see which level a character is in: GetEncLevel = 0-No Encumbrance, 1-Light, 2-Medium, 3-Heavy, 4-X-Heavy
		Dim tmpStr(4) As String, tmpInt As Integer, tmpDbl As Double
		Dim tmpLng As Integer, tmpLevel As Integer
		tmpStr(0) = "No Encumbrance"
		tmpStr(1) = "Light Encumbrance"
		tmpStr(2) = "Medium Encumbrance"
		tmpStr(3) = "Heavy Encumbrance"
		tmpStr(4) = "X-Heavy Encumbrance"
		' 5 means the load exceeds every threshold found, or that no encumbrance traits exist.
		' Missing levels are skipped. A load equal to a threshold still counts as that level, so a
		' load of 40 with Light at 40 gives 1.
		tmpLevel = 5
		For tmpInt = 0 To 4
			tmpLng = ItemPositionByNameAndExt(tmpStr(tmpInt), 1, 0)
			If tmpLng > 0 Then
				tmpDbl = Val(Items.Item(tmpLng).TagItem("score"))
				If CurrentLoad <= tmpDbl Then
					tmpLevel = tmpInt
					Exit For
				End If
			End If
		Next
		Return (tmpLevel)
	End Function

	Public Sub RecalculateAll(Optional ByVal ForceTrickle As Boolean = False, Optional ByVal RebuildBonuses As Boolean = False)
		'Starts with char only
		Dim tmpItem As GCATrait 'temp variable for items
		Dim sw As New Stopwatch()
		sw.Start()
		' Progress is only started when nothing else is in progress, and is only stepped and ended
		' when it belongs to RecalcAll, so an outer task's progress is left alone.
		If EngineConfig.WorkingInProgress = "" Then EngineConfig.WorkingStart("RecalcAll", Items.Count * 2, "Recalculating " & FullName & "...")

		CachedTokens.Clear()
		' Restored at the end, so a call made outside startup leaves the caller's setting intact.
		Dim tmpNoSkip As Boolean = EngineConfig.NoCalcSecondaryFeatures 'grab the flag so as to restore it later (in case calc all is called in a non-startup state)
		EngineConfig.NoCalcSecondaryFeatures = False 'speed optimization to prevent features (clicky buttons on traits, derived trait calcs, levels calcs, slot building) that can be done later

		' Runs before the trait loop and again after TrickleRecalcItems, since recalculated traits
		' can change their point values.
		CalcPointCosts() 'Generally speaking the PCs are not as computationally intense as the rest... get them out of the way.

		For Each tmpItem In Items
			If RebuildBonuses = True Then
				'Rebuild bonuses
				RemoveBonusesFromOwner(tmpItem, False) 'Remove existing bonuses
				RemoveBonusesFromOwnerMods(tmpItem)
				AddBonusesFromOwner(tmpItem) 'Add existing bonuses
				AddBonusesFromOwnerMods(tmpItem)
			End If
			'Recalculate all traits
			PushRecalcStack(tmpItem) 'When the char is changed recalc everything since it is uncertain what is affected
			PushRecalcItems(tmpItem) 'When the char is changed recalc everything since it is uncertain what is affected
			BuildTraitSymbols(tmpItem)
			Viewports.UpdateItemViewports(tmpItem)

			If EngineConfig.WorkingInProgress = "RecalcAll" Then EngineConfig.WorkingNextStep()
		Next

		TrickleRecalcItems() 'Now, recalc the ones needing it... (no longer pushes onto the stack... calcs items)
		'-----SPEED HACK: DO AFTER CALC ITEMS NOT PRIOR-----
		CalcPointCosts()
		'---------------------------------------------------
		EngineConfig.NoCalcSecondaryFeatures = tmpNoSkip 'restore speed optimization flag

		If EngineConfig.WorkingInProgress = "RecalcAll" Then EngineConfig.WorkingEnd()
		sw.Stop()
		If MyOwner.JustShutUp = False Then
			Notify("RecalcAll took " & sw.ElapsedMilliseconds / 1000 & " seconds.", Priority.None)
		End If
	End Sub

	Public Sub TerminateItems()
		Dim tmpInt As Integer

		For tmpInt = 1 To Items.Count
			' Mods are terminated while the old collection is still reachable, before Items is
			' replaced.
			Items.Item(tmpInt).TerminateMods(Items.Item(tmpInt).Mods)
		Next
		Items = New SortedTraitCollection 'Kill all Items
		Bonuses = Nothing
		Conditionals = Nothing
		charDeleteItemKeys = Nothing
		charAddedItemsStack = Nothing
		ChangeLog = Nothing
		Cats = Nothing
		CombinedCats = Nothing
		Groups = Nothing
		BonusClasses = Nothing
		SkillTypes = Nothing
		BasicDamageList = Nothing
		DamageBreaks = Nothing
		Campaign = Nothing

	End Sub

	''' <summary>
	''' ChildObject must have a GCATrait somewhere up its Owner chain. The type name is matched
	''' case-insensitively.
	''' </summary>
	Public Function RootOwnerItem(ByVal ChildObject As Object) As GCATrait
		Dim tmpObj As Object = ChildObject
		While Not (LCase(TypeName(tmpObj)) = "gcatrait")
			tmpObj = tmpObj.Owner
		End While
		Return (tmpObj)
	End Function

	Public Sub AddBonusFromSaved(ByVal tmpLine As String)
		Dim TagName() As String
		Dim TagItem() As String
		Dim tmpCnt As Integer
		Dim ownerIDKey As Long
		Dim tmpStr As String
		Dim Found As Boolean
		Dim tmpObject As Object
		Dim newBonus As Bonus
		tmpObject = Nothing

		ReDim TagName(0)
		ReDim TagItem(0)
		ReturnTagItemsNoTrim(tmpLine, TagName, TagItem)
		newBonus = New Bonus
		tmpStr = ""
		For tmpCnt = 1 To UBound(TagName)
			' Tag names are matched case-sensitively here, unlike in AddCampaignFromSaved.
			Select Case TagName(tmpCnt)
				Case "ownerid"
					tmpStr = TagItem(tmpCnt)
					' Saved owner IDs may carry a "k" prefix, as used in collection keys. It is
					' stripped before the ID is converted to a number.
					If Left(tmpStr, 1) = "k" Then
						tmpStr = Mid(tmpStr, 2)
					End If
					ownerIDKey = tmpStr
				Case "targetprefix"
					newBonus.TargetPrefix = TagItem(tmpCnt)
				Case "targetname"
					newBonus.TargetName = TagItem(tmpCnt)
				Case "targetext"
					newBonus.TargetExt = TagItem(tmpCnt)
				Case "targettag"
					newBonus.TargetTag = TagItem(tmpCnt)
				Case "targettype" 'Convert from the GCA4 list number
					newBonus.TargetType = ReturnGCA5TypeFromGCA4ListNum(Val(TagItem(tmpCnt)))
				Case "bonus", "bonuspart"
					newBonus.BonusPart = TagItem(tmpCnt)
				Case "affects"
					newBonus.Affects = TagItem(tmpCnt)
				Case "upto"
					newBonus.Upto = TagItem(tmpCnt)
				Case "value"
					newBonus.Value = Val(TagItem(tmpCnt))
				Case "stringvaluetext"
					newBonus.StringValueText = TagItem(tmpCnt)
				Case "stringvalue"
					newBonus.StringValue = TagItem(tmpCnt)
				Case "bonustype"
					newBonus.BonusType = Val(TagItem(tmpCnt))
				Case "notes"
					newBonus.Notes = TagItem(tmpCnt)
				Case "listas"
					newBonus.ListAs = TagItem(tmpCnt)
				Case "fullbonustext"
					newBonus.FullBonusText = TagItem(tmpCnt)
				Case Else
					'Probably an error
			End Select
		Next
		Found = False
		Found = Me.GetObjectFromIDKey(ownerIDKey, tmpObject)

		If Found = True Then
			newBonus.Owner = tmpObject
			' The bonus gets a fresh key rather than a saved one. It is added to Bonuses before
			' its links are created, and is then queued for recalculation.
			newBonus.IDKey = NewKeyTemp()
			Me.Bonuses.Add(newBonus)
			CreateBonusAffectsLinks(newBonus)
			Me.PushRecalcBonus(newBonus)
		Else 'No matching ID key was found
			' A bonus whose owner cannot be found is reported and discarded.
			Notify("GCACharacter.AddBonusFromSaved: Error: Couldn't find owner for Bonus: " & newBonus.FullBonusText, Priority.Red)
			MsgBox("GCACharacter.AddBonusFromSaved: Error: Couldn't find owner for Bonus: " & newBonus.FullBonusText)
		End If

	End Sub

	Public Sub AddCampaignFromSaved(ByVal TagList As String)
		Dim TagName() As String
		Dim TagItem() As String
		Dim tmpCnt As Integer
		ReDim TagName(0)
		ReDim TagItem(0)
		ReturnTagItems(TagList, TagName, TagItem)
		For tmpCnt = 1 To UBound(TagName)
			Select Case LCase(TagName(tmpCnt))
				Case "name"
					Campaign.Name = TagItem(tmpCnt)
				Case "basepoints"
					Campaign.BasePoints = Val(TagItem(tmpCnt))
				Case "disadlimit"
					Campaign.DisadLimit = Val(TagItem(tmpCnt))
				Case "quirklimit"
					Campaign.QuirkLimit = Val(TagItem(tmpCnt))
				Case "basetl"
					Campaign.BaseTL = TagItem(tmpCnt)
				Case "loggedpoints"
					Campaign.LoggedPoints = Val(TagItem(tmpCnt))
				Case "otherpoints"
					Campaign.OtherPoints = Val(TagItem(tmpCnt))
				Case "totalpoints"
					Campaign.TotalPoints = Val(TagItem(tmpCnt))
					'Currently ignores Campaign Bonuses and relies on calculating it.
			End Select
		Next
	End Sub

End Class
