' Builds and links new traits from the creation tags of a freshly added trait (charweight,
' childof, parentof, creates, mergetags) on a GCACharacter. Each tag has a one-argument handler
' that reads the tag, removes it from the item, and passes its text to a two-argument overload
' that does the work. HandleCreates parses a comma list of items to create. It makes each one
' through CreateNewItem, sets its value and modifiers, places equipment into loadouts, applies the
' owner's owns/locks/hides/links tags, and appends the created items to the owner's needs tag.
' HandleMergeTags inserts tag text into matching items, or replaces it on the character, then
' recalculates those items and records ChangeLog entries.
Partial Public Class GCACharacter

#Region "Properties"
#End Region

#Region "Create New Items"

#Region "PartialTagHandlers"
#Region "Handle CharWeight"
	''' <summary>
	''' Deletes the tag before delegating, so the same charweight text is not handled a second time
	''' if the item is processed again; an empty tag leaves the item untouched.
	''' </summary>
	Public Sub HandleCharWeight(newItem As GCATrait)
		Dim TagText As String = newItem.TagItem("charweight")

		If TagText = "" Then Exit Sub

		newItem.DeleteTag("charweight")

		HandleCharWeight(newItem, TagText)
	End Sub
#End Region
#Region "Handle ChildOf"
	''' <summary>
	''' Finds the named parent among existing items and links it both ways: the parent lists the
	''' child's CollectionKey and the child stores the parent's key. If no parent is found, it only
	''' sends a red notification.
	''' </summary>
	Public Sub HandleChildOf(ByVal newItem As GCATrait, ByVal TagText As String)
		Dim n As Integer
		Dim ChildKey As Long
		Dim ParentWordList As Integer
		Dim newNeedString, NameString, ParentNamePrefix As String
		ParentNamePrefix = ""
		NameString = ""

		If TagText = "" Then Exit Sub

		' The parent reference may be written quoted or in braces; only one wrapper kind is
		' stripped, chosen by whether the text is quoted.
		If InQuotes(TagText) = True Then
			RemoveQuotes(TagText)
		Else
			RemoveBraces(TagText)
		End If

		newNeedString = TagText
		SepNameAndPrefix(newNeedString, ParentNamePrefix, NameString)

		ParentWordList = ReturnListForPrefix(ParentNamePrefix)
		' The prefix picks which item list to search. A returned position of 0 means no trait with
		' that name and extension exists.
		n = ItemPositionByNameAndExt(NameString, ParentWordList, 0)

		If n <> 0 Then
			ChildKey = Items(n).IDKey

			Dim ParentKey As String = Items(n).CollectionKey

			Items(ParentKey).AddChild(newItem.CollectionKey)
			newItem.ParentKey = ParentKey

		Else
			Notify("Trait " & newItem.FullName & " wanted to be a child of " & newNeedString & ", but it wasn't found.", Priority.Red)
		End If

	End Sub
#End Region
#Region "Handle ParentOf"
	''' <summary>
	''' Same pattern as the other single-tag handlers: empty text exits, and the tag is deleted
	''' before the overload runs.
	''' </summary>
	Public Sub HandleParentOf(ByVal newItem As GCATrait)
		Dim TagText As String = newItem.TagItem("parentof")
		If TagText = "" Then Exit Sub

		newItem.DeleteTag("parentof")

		HandleParentOf(newItem, TagText)
	End Sub
#End Region
#Region "Handle ChildOf"
	''' <summary>
	''' Removes childof first, so a later pass over the item's tags cannot attach it to the parent
	''' again.
	''' </summary>
	Public Sub HandleChildOf(ByVal newItem As GCATrait)
		Dim TagText As String = newItem.TagItem("childof")

		If TagText = "" Then Exit Sub

		newItem.DeleteTag("childof")

		HandleChildOf(newItem, TagText)
	End Sub
#End Region
#Region "Handle Creates"
	''' <summary>
	''' Reads the creates tag, deletes it, and hands its text to the overload that does the
	''' creation.
	''' </summary>
	Public Sub HandleCreates(ByVal newItem As GCATrait)
		Dim TagText As String = newItem.TagItem("creates")

		If TagText = "" Then Exit Sub

		newItem.DeleteTag("creates")

		HandleCreates(newItem, TagText)
	End Sub
	''' <summary>
	''' Each comma-separated entry names one trait to create, with optional flags (#donotown,
	''' #noneeds, #aschild, #loadout(...)), an optional value after a compare operator, and optional
	''' "with" modifiers. Owning, locking, hiding and linking depend on the owner's
	''' owns/locks/hides/links tags.
	''' </summary>
	Public Sub HandleCreates(newItem As GCATrait, TagText As String)
		If TagText = "" Then Exit Sub

		Dim s, NameString, useName As String
		Dim prefix As Integer
		Dim n As Integer
		Dim newKey As Long
		useName = ""
		s = ""
		Dim startLoadout As LoadOut = Nothing
		' Captured once before the loop so every entry targeting the all-unassigned loadout adds
		' to the same object, which is saved back after the loop.
		startLoadout = LoadOuts.UnassignedItemsAsLoadoutWithProtection(Me)
		Dim SetUnassignedItemsWornAndProtected As Boolean = False

		Dim ForceProtect As Boolean = False
		Dim PreserveCoordinates As Boolean = True

		Dim RawArray(0) As String
		' The parsed array is used from index 1 upward; index 0 is never read here or in
		' CreatesArray.
		RawArray = ParseArray(TagText, ",", ParserMatch.BracesParensQuotes)

		' Sized to match RawArray so CreatesArray(n) holds the needs entry for RawArray(n);
		' entries left empty are skipped when the needs text is built.
		Dim CreatesArray(UBound(RawArray)) As String

		For n = 1 To UBound(RawArray)
			s = RawArray(n)
			If s = "" Then Continue For


			Dim RealTermsArray(0) As String
			' "X with Y" splits into the item (part 1) and a modifier list (part 2). Any such
			' entry switches ForceProtect on for the CreateNewItem calls.
			RealTermsArray = ParseArrayLong(s, " with ", ParserMatch.BracesParensQuotes)

			Dim ModStr As String = ""
			If UBound(RealTermsArray) > 1 Then
				RawArray(n) = RealTermsArray(1)
				ModStr = RealTermsArray(2)
				ForceProtect = True
			End If

			Dim DoNotOwn As Boolean = False
			Dim NoNeeds As Boolean = False
			Dim tPos As Integer
			' Removes the flag by splicing around it. 9 is the length of "#donotown", so Mid
			' starts just past it. Only the first occurrence is removed.
			tPos = InStr(1, LCase(RawArray(n)), "#donotown")
			If tPos > 0 Then
				DoNotOwn = True
				Dim rString, lString As String

				lString = Left(RawArray(n), tPos - 1)
				rString = Mid(RawArray(n), tPos + 9)

				RawArray(n) = lString & rString
			End If
			tPos = InStr(1, LCase(RawArray(n)), "#noneeds")
			If tPos > 0 Then
				NoNeeds = True
				Dim rString, lString As String

				lString = Left(RawArray(n), tPos - 1)
				' Example: "Foo #noneeds" gives tPos 5, Left(…, 4) = "Foo " and Mid(…, 13) = "",
				' leaving "Foo "; 8 is the length of "#noneeds".
				rString = Mid(RawArray(n), tPos + 8)

				RawArray(n) = lString & rString
			End If


			Dim BeChild As Boolean = False
			BeChild = False

			' A child is never owned, so #aschild also sets DoNotOwn, which skips keep(), pkids,
			' locking, hiding and the needs entry.
			tPos = InStr(1, LCase(RawArray(n)), "#aschild")
			If tPos > 0 Then
				BeChild = True
				DoNotOwn = True

				Dim rString, lString As String

				lString = Left(RawArray(n), tPos - 1)
				rString = Mid(RawArray(n), tPos + 8)

				RawArray(n) = lString & rString

			End If

			Dim UnassignedItems As New Collection
			Dim ProtectArmorItems As New Collection
			Dim ShieldArc As New StringCollection
			Dim tmpArc As String = ""
			' The 9 skipped characters are "#loadout(". The text up to the matching close
			' parenthesis is a comma list of loadout names, each possibly carrying #arc(...) or
			' #noarmor.
			tPos = InStr(1, LCase(RawArray(n)), "#loadout(")
			If tPos > 0 Then
				Dim parenCount As Integer = 0
				Dim loadStr As String = ""
				Dim tmpLoad As String = ""
				Dim leftSide As String = Left(RawArray(n), tPos - 1)
				Dim rightSide As String = Mid(RawArray(n), tPos + 9)

				' PMatch2's result is used as the position of the closing parenthesis. Left takes
				' the text inside, Mid keeps what follows, and a result of 0 leaves the entry
				' unchanged.
				parenCount = PMatch2(rightSide)
				If parenCount > 0 Then
					loadStr = Left(rightSide, parenCount - 1)
					rightSide = Mid(rightSide, parenCount + 1)
					Echo("CreateItems(" & n & ") begin = " & RawArray(n), Priority.None)
					Echo(" tmpLoads = " & loadStr, Priority.None)
					Echo(" leftside = " & leftSide, Priority.None)
					Echo("rightside = " & rightSide, Priority.None)
					RawArray(n) = leftSide & rightSide
					Echo("CreateItems(" & n & ") end = " & RawArray(n), Priority.None)

					Dim RealLoadsArray(0) As String
					RealLoadsArray = ParseArray(loadStr, ",", ParserMatch.BracesParensQuotes)

					For y = 1 To UBound(RealLoadsArray)
						tmpArc = ""
						tmpLoad = RealLoadsArray(y).Trim
						RemoveBraces(tmpLoad)
						RemoveQuotes(tmpLoad)
						tmpLoad = tmpLoad.Trim

						' An empty loadout name means the all-unassigned-items loadout.
						If tmpLoad = "" Then tmpLoad = AllUnassignedItemsText

						Echo("tmpLoad = '" & tmpLoad & "'", Priority.None)

						' "#arc(" is 5 characters. Its contents become the shield arc for this
						' loadout, and the flag is removed from the loadout name.
						tPos = InStr(1, LCase(tmpLoad), "#arc(")
						If tPos > 0 Then
							Echo("found #arc()", Priority.None)
							leftSide = Left(tmpLoad, tPos - 1)
							rightSide = Mid(tmpLoad, tPos + 5)

							parenCount = PMatch2(rightSide)
							If parenCount > 0 Then
								tmpArc = Left(rightSide, parenCount - 1).Trim
								rightSide = Mid(rightSide, parenCount + 1)
								Echo("tmpArc = " & tmpArc, Priority.None)

								tmpLoad = leftSide & rightSide
								tmpLoad = tmpLoad.Trim
								RemoveBraces(tmpLoad)
								RemoveQuotes(tmpLoad)
								tmpLoad = tmpLoad.Trim
								If tmpLoad = "" Then tmpLoad = AllUnassignedItemsText

								Echo("tmpLoad = '" & tmpLoad & "'", Priority.None)
							End If
						End If

						' Loadouts listed here still receive the item, but it is not added to
						' their armor even if it has chardr or chardb.
						tPos = InStr(1, LCase(tmpLoad), "#noarmor")
						If tPos > 0 Then
							Echo("found #noarmor", Priority.None)
							ReplaceAll(tmpLoad, "#noarmor", "")
							tmpLoad = tmpLoad.Trim
							RemoveBraces(tmpLoad)
							RemoveQuotes(tmpLoad)
							tmpLoad = tmpLoad.Trim
							If tmpLoad = "" Then tmpLoad = AllUnassignedItemsText

							Echo("tmpLoad = '" & tmpLoad & "'", Priority.None)

							If ProtectArmorItems.Contains(tmpLoad) = False Then
								ProtectArmorItems.Add(tmpLoad, tmpLoad)
							End If
						End If
						If tmpArc <> "" Then
							Echo("adding tmpArc '" & tmpArc & "' for tmpLoad '" & tmpLoad & "'", Priority.None)
							' Keyed by loadout name; if a name repeats, only its first arc is
							' kept.
							If ShieldArc.Contains(tmpLoad) = False Then
								ShieldArc.Add(tmpArc, tmpLoad)
							End If
						End If
						If UnassignedItems.Contains(tmpLoad) = False Then
							UnassignedItems.Add(tmpLoad, tmpLoad)
						End If
					Next
				End If

			End If

			Dim valueString As String = ""
			Dim itemOps As Integer
			Dim RemainingString As String = ""

			' Splits any value and compare operator off the entry, writing the remaining item text
			' back into RawArray(n).
			GetCompareParts(RawArray(n), RawArray(n), valueString, itemOps)

			If InQuotes(RawArray(n)) = True Then
				RemoveQuotes(RawArray(n))
				RemoveDoubledQuotes(RawArray(n))
			Else
				RemoveBraces(RawArray(n))
			End If

			' The first comma outside braces, parentheses or quotes separates the prefixed name
			' from the rest of the tag text, which is passed on unchanged.
			tPos = InStrWithContainers(RawArray(n), ",", MatchContainers.BracesParensQuotes, 1)
			s = Left(RawArray(n), tPos - 1).Trim
			RemainingString = Mid(RawArray(n), tPos).Trim

			If InQuotes(s) = True Then
				RemoveQuotes(s)
			Else
				RemoveBraces(s)
			End If

			SepNameAndPrefix(s, useName, NameString)
			prefix = ReturnListForPrefix(useName)

			' The list number from the prefix picks which library lookup builds the tag list. Both
			' 11 and 12 use the equipment lookup, and unrecognised prefixes fall back to the
			' advantage lookup.
			Select Case prefix
				Case 1
					RawArray(n) = EncloseInQuotes(NameString) & RemainingString
					s = MyLibrary.ReturnStatTagList(RawArray(n))
				Case 9
					RawArray(n) = EncloseInQuotes(NameString) & RemainingString
					s = MyLibrary.ReturnSkillTagList(RawArray(n))
				Case 10
					RawArray(n) = EncloseInQuotes(NameString) & RemainingString
					s = MyLibrary.ReturnSpellTagList(RawArray(n))
				Case 11
					RawArray(n) = EncloseInQuotes(NameString) & RemainingString
					s = MyLibrary.ReturnEquipmentTagList(RawArray(n))
				Case 12
					RawArray(n) = EncloseInQuotes(NameString) & RemainingString
					s = MyLibrary.ReturnEquipmentTagList(RawArray(n))
				Case Else
					RawArray(n) = EncloseInQuotes(NameString) & RemainingString
					s = MyLibrary.ReturnAdTagList(RawArray(n))
			End Select


			' An owning parent adds keep(IDKey) to the tag list of each item it owns.
			If DoNotOwn = True Then
			Else
				If newItem.TagItem("owns") <> "" Then
					s = s & ",keep(" & newItem.IDKey & ")"
				End If
			End If


			' PreNotify is True when the item is a child, or when the owner owns it. Only then is
			' CreateNewItem called straight away with its last argument True.
			Dim PreNotify As Boolean = False
			If BeChild = True Then
				PreNotify = True
			Else
				If newItem.TagItem("owns") <> "" AndAlso DoNotOwn Then
					PreNotify = False
				ElseIf newItem.TagItem("owns") = "" Then
					PreNotify = False
				Else
					PreNotify = True
				End If
			End If

			If PreNotify = False Then
				' A key no greater than the LastKey taken just before the call means an existing
				' item was returned instead of a new one. The event is raised and creation is
				' repeated with the last argument True.
				Dim low As Long = LastKey
				newKey = CreateNewItem(prefix, s, "", "", ForceProtect, PreserveCoordinates, False)
				If newKey <= low And newKey > 0 Then
					RaiseEvent DuplicateItemAdded(Me, newKey)
					newKey = CreateNewItem(prefix, s, "", "", ForceProtect, PreserveCoordinates, True)
				End If
			Else
				newKey = CreateNewItem(prefix, s, "", "", ForceProtect, PreserveCoordinates, True)
			End If

			If newKey > 0 Then
				' Items are indexed by "k" plus the numeric key, e.g. key 42 gives "k42".
				NameString = "k" & newKey
				Dim newItem2 As GCATrait = Items(NameString)

				If valueString <> "" Then
					Dim traitName As String
					traitName = ReturnListPrefix(newItem2.ItemType)
					traitName = traitName & ":" & newItem2.FullName
					' A value such as "10 pts" loses its last three characters and is trimmed to
					' "10", which is set as points. Equipment values set the count; other values
					' are passed with an empty kind.
					If Right(valueString, 3) = "pts" Then
						Dim pointsValue As String = Trim(Left(valueString, Len(valueString) - 3))
						SetExistingItemToValue(NameString, pointsValue, traitName, itemOps, "points")
					ElseIf ReturnListPrefix(Items(NameString).ItemType) = "EQ" Then
						SetExistingItemToValue(NameString, valueString, traitName, itemOps, "count")
					Else
						SetExistingItemToValue(NameString, valueString, traitName, itemOps, "")
					End If

				End If

				' Modifiers from the "with" part of the entry are attached to the new item; ModStr
				' is empty when there were none.
				AddModsFromAndList(ModStr, newItem2)

				If BeChild = True Then
					newItem.AddChild(newItem2)
					newItem2.ParentKey = newItem.CollectionKey
				End If

				Echo("DoNotProtect", Priority.None)
				For Each s In ProtectArmorItems
					Echo("  '" & s & "'", Priority.None)
				Next
				Echo("ShieldArcs", Priority.None)
				For Each s In ShieldArc
					Echo("  '" & s & "'", Priority.None)
				Next

				' When the owner owns the item and #donotown was not given, loadout placement is
				' skipped entirely.
				If BeChild = False Then
					If newItem.TagItem("owns") <> "" AndAlso DoNotOwn Then
					ElseIf newItem.TagItem("owns") <> "" Then
						GoTo noeffect
					End If
					Echo("AddedTrait = " & newItem2.FullName, Priority.None)
					If newItem2.ItemType = TraitTypes.Equipment Then
						Echo("Is Equipment", Priority.None)
						If UnassignedItems.Count > 0 Then
							Dim curLoadOut As LoadOut
							For Each s In UnassignedItems
								' The all-unassigned loadout reuses startLoadout and marks it for
								' saving after the loop. Any other name goes through
								' LoadOuts.CreateLoadout, and a Nothing result skips that name.
								If s = modConstants.AllUnassignedItemsText Then
									curLoadOut = startLoadout
									SetUnassignedItemsWornAndProtected = True
								Else
									curLoadOut = LoadOuts.CreateLoadout(s)
								End If
								If curLoadOut IsNot Nothing Then
									Echo("s = '" & s & "'", Priority.None)
									Echo("curLoadOut = '" & curLoadOut.Name & "'", Priority.None)


									Echo("  AddedTrait '" & newItem2.FullName & "' should get added to this loadout.", Priority.None)
									curLoadOut.AddItem(newItem2)
									' Armor is added only for items carrying chardr or chardb, and
									' only in loadouts not marked #noarmor.
									If ProtectArmorItems.Contains(s) = False Then
										If newItem2.TagItem("chardr") <> "" OrElse newItem2.TagItem("chardb") <> "" Then
											Echo("  AddedTrait '" & newItem2.FullName & "' should add protection to this loadout.", Priority.None)
											curLoadOut.ArmorItemsAdd(newItem2)
										End If
									End If
									If ShieldArc.Contains(s) Then
										Echo("  AddedTrait '" & newItem2.FullName & "' should have shield arc '" & ShieldArc(s) & "'.", Priority.None)
										curLoadOut.ChangeShieldArc(newItem2, ShieldArc(s))
									End If
								End If
							Next

						End If
					End If
				End If
' Ownership, locking and hiding are applied only when #donotown is absent. The item's key is added
' to the owner's pkids list, and owned, locked and hide are set on the new item.
noeffect:
				If newItem.TagItem("owns") <> "" Then
					If DoNotOwn Then
					Else
						Dim kidsList As String = newItem.TagItem("pkids")
						InsertItemIntoList("" & newKey, kidsList)
						newItem.TagItem("pkids") = kidsList
						newItem2.TagItem("owned") = "yes"
					End If
				End If
				If newItem.TagItem("locks") <> "" Then
					If DoNotOwn Then
					Else
						newItem2.TagItem("locked") = "yes"
					End If
				End If
				If newItem.TagItem("hides") <> "" Then
					If DoNotOwn Then
					Else
						newItem2.TagItem("hide") = newItem.TagItem("hides")
					End If
				End If
				' Links are made only when the owner does not own the item. The new item records
				' the owner's IDKey, and the owner adds the new key to linkedfrom.
				If newItem.TagItem("links") <> "" AndAlso newItem.TagItem("owns") = "" Then
					newItem2.TagItem("linked") = newItem.IDKey.ToString
					Dim linkedList As String = newItem.TagItem("linkedfrom")
					InsertItemIntoList(newItem2.IDKey.ToString, linkedList)
					newItem.TagItem("linkedfrom") = linkedList
				End If
				' #noneeds or #donotown keeps the item out of the needs list. The entry has the
				' form {prefix:FullName}, with "=value" added when a value was given.
				If DoNotOwn = False Then
					If NoNeeds = True Then
						Continue For
					End If
					CreatesArray(n) = "{" & useName & ":" & Items(NameString).FullName & "}"

					If valueString <> "" Then CreatesArray(n) &= "=" & valueString
				End If
			End If
		Next
		' Saved once, after all entries are processed, and only if some entry used the
		' all-unassigned loadout.
		If SetUnassignedItemsWornAndProtected Then
			SaveThisLoadoutAsAllUnassignedItems(startLoadout)
		End If


		Dim NewKeys As String = ""
		For n = 1 To UBound(CreatesArray)
			If CreatesArray(n) <> "" Then NewKeys = NewKeys & ", " & CreatesArray(n)
		Next
		If NewKeys <> "" Then
			Dim newNeedString As String
			newNeedString = newItem.TagItem("needs")
			' Example: needs "A|B" plus ", {SK:Foo}" becomes "(A|B), {SK:Foo}", so the
			' alternatives stay grouped. If needs was empty, the leading comma is stripped to give
			' "{SK:Foo}".
			If InStr(1, newNeedString, "|") > 0 Then
				newNeedString = "(" & newNeedString & ")" & NewKeys
			Else
				newNeedString = newNeedString & NewKeys
			End If
			If Left(newNeedString, 1) = "," Then newNeedString = Trim(Mid(newNeedString, 2))
			newItem.TagItem("needs") = newNeedString
		End If

	End Sub
#End Region
#Region "Handle MergeTags"
	''' <summary>
	''' Whitespace-only tag text is treated as empty here. The tag is deleted before the overload
	''' runs.
	''' </summary>
	Public Sub HandleMergeTags(ByVal newItem As GCATrait)
		Dim TagText As String = newItem.TagItem("mergetags")

		If Trim(TagText) = "" Then Exit Sub

		newItem.DeleteTag("mergetags")

		HandleMergeTags(newItem, TagText)
	End Sub
	''' <summary>
	''' Each "in" clause names a target and the tags to merge, as "target with tags". "all " before
	''' the target means every match, and "char" or "character" means the owning character.
	''' #preserve suppresses the ChangeLog records.
	''' </summary>
	Public Sub HandleMergeTags(ByVal newItem As GCATrait, TagText As String)
		Dim useName, prefix, NameString, ExtString, tList As String
		Dim haveAll, foundMatch As Boolean
		Dim n, r As Integer
		Dim itemListPrefix As Integer
		Dim existingChange As ChangeItem
		Dim successfulUpdate As Boolean
		useName = ""
		prefix = ""
		NameString = ""
		ExtString = ""
		tList = ""
		Dim PreserveCoordinates As Boolean = False

		If TagText = "" Then Exit Sub

		successfulUpdate = True

		Dim RawArray(0) As String
		' Fewer than two parsed entries is treated as malformed and nothing is merged. Empty
		' entries are skipped in the loop below.
		RawArray = ParseArrayLong(TagText, "in ", ParserMatch.BracesParensQuotes)

		If UBound(RawArray) < 2 Then
			If EngineConfig.VerboseTemplateProcessing Then
				Notify("Bad MergeTags: " & TagText, Priority.Red)
			End If
			Exit Sub
		End If

		For r = 1 To UBound(RawArray)
			' Strips a trailing comma left between clauses so it does not stay attached to the tag
			' text.
			RawArray(r) = RemoveFromEnd(RawArray(r), ",", True)
		Next


		For n = 1 To UBound(RawArray)
			haveAll = False
			PreserveCoordinates = False
			If RawArray(n) = "" Then Continue For
			Dim FirstTermsArray(0) As String
			' Each clause must split into exactly two parts on " with ". A malformed clause stops
			' processing of all later clauses, not just itself.
			FirstTermsArray = ParseArrayLong(RawArray(n), " with ", ParserMatch.BracesParensQuotes)
			If UBound(FirstTermsArray) <> 2 Then
				If EngineConfig.VerboseTemplateProcessing Then
					Notify("Bad MergeTags: " & TagText, Priority.Red)
				End If
				Exit For
			End If
			Dim srcTerm As String = FirstTermsArray(1)
			Dim dstTerm As String = FirstTermsArray(2)

			' Removing the flag from the tag text keeps it from being merged as a tag.
			If InStr(dstTerm.ToLower, "#preserve") > 0 Then
				PreserveCoordinates = True
				ReplaceAll(dstTerm, "#preserve", "")
			End If

			' Mid from position 4 keeps the space after "all", which Trim then drops.
			If LCase(Left(srcTerm, 4)) = "all " Then
				srcTerm = Trim(Mid(srcTerm, 4))
				haveAll = True
			End If

			If InBraces(srcTerm) Then
				RemoveBraces(srcTerm)
			ElseIf InQuotes(srcTerm) Then
				RemoveQuotes(srcTerm)
				RemoveDoubledQuotes(srcTerm)
			End If
			If InBraces(dstTerm) Then
				RemoveBraces(dstTerm)
			ElseIf InQuotes(dstTerm) Then
				RemoveQuotes(dstTerm)
				RemoveDoubledQuotes(dstTerm)
			End If

			' Here the prefix variable receives the bare item name, which is what the lookups
			' below search on.
			SepNameAndPrefix(srcTerm, useName, prefix)
			SepNameAndExt(prefix, NameString, ExtString)

			' The character target replaces the tag segment on the item's owner instead of
			' inserting into another trait. Its ChangeLog entries use Target -1.
			If srcTerm.ToLower = "char" OrElse srcTerm.ToLower = "character" Then
				Dim curPerson As GCACharacter = newItem.Owner
				If curPerson Is Nothing Then
					If EngineConfig.VerboseTemplateProcessing Then
						Notify("MergeTags: Target 'char' somehow wasn't found in line: " & TagText, Priority.None)
					End If
					Exit For
				Else
					successfulUpdate = curPerson.TagListSegmentReplace(dstTerm, tList)
				End If
				If successfulUpdate = False Then
					If EngineConfig.VerboseTemplateProcessing Then
						Notify("MergeTags: Possible error with line: " & TagText, Priority.None)
					End If
				ElseIf PreserveCoordinates = False Then
					Dim SourceTags As String() = New String(0) {}
					Dim SourceValues As String() = New String(0) {}
					Dim DestTags As String() = New String(0) {}
					Dim DestValues As String() = New String(0) {}

					' Change records pair each returned source tag with the destination value at
					' the same index, one insert record per source tag.
					ReturnTagItems(tList, SourceTags, SourceValues)
					ReturnTagItems(dstTerm, DestTags, DestValues)


					For e = 1 To UBound(SourceTags)
						existingChange = New ChangeItem
						With existingChange
							.Op = "insert"
							.Target = -1
							.Source = newItem.IDKey
							.Tag = SourceTags(e)
							.OldValue = SourceValues(e)
							.NewValue = DestValues(e)
						End With
						ChangeLog.Add(existingChange)
					Next

				End If
			Else
				itemListPrefix = ReturnListForPrefix(useName)

				' Starting from position 1, each search resumes just past the last match, so every
				' matching item is updated once. The loop ends when the search returns 0 or less.
				If haveAll = True Then
					foundMatch = False
					r = 0
					Do
						r = ItemPositionByNameOnly(prefix, itemListPrefix, r + 1)
						If r > 0 Then
							foundMatch = True
							successfulUpdate = Items(r).TagListSegmentInsert(dstTerm, tList)
							' Recalculation, affects links and trickle run for each matched item
							' even when the segment insert reports failure.
							Items(r).Calculate()
							CreateAffectsLinks(Items(r))
							PushTrickle(Items(r))
							If successfulUpdate = False Then
								If EngineConfig.VerboseTemplateProcessing Then
									Notify("MergeTags: Possible error with line: " & TagText, Priority.None)
								End If
							ElseIf PreserveCoordinates = False Then
								Dim SourceTags As String() = New String(0) {}
								Dim SourceValues As String() = New String(0) {}
								Dim DestTags As String() = New String(0) {}
								Dim DestValues As String() = New String(0) {}

								ReturnTagItems(tList, SourceTags, SourceValues)
								ReturnTagItems(dstTerm, DestTags, DestValues)


								For e = 1 To UBound(SourceTags)
									existingChange = New ChangeItem
									With existingChange
										.Op = "insert"
										.Target = Items(r).IDKey
										.Source = newItem.IDKey
										.Tag = SourceTags(e)
										.OldValue = SourceValues(e)
										.NewValue = DestValues(e)
									End With
									ChangeLog.Add(existingChange)
								Next

							End If
						Else
							If foundMatch = False Then
								If EngineConfig.VerboseTemplateProcessing Then
									Notify("MergeTags: Target not found: " & TagText, Priority.None)
								End If
							End If
						End If
					Loop Until r <= 0
				Else
					' Without "all", only the first match by name and extension is updated, in the
					' same way as each match in the loop above.
					r = ItemPositionByNameAndExt(prefix, itemListPrefix, 0)
					If r > 0 Then
						successfulUpdate = Items(r).TagListSegmentInsert(dstTerm, tList)
						Items(r).Calculate()
						CreateAffectsLinks(Items(r))
						PushTrickle(Items(r))
						If successfulUpdate = False Then
							If EngineConfig.VerboseTemplateProcessing Then
								Notify("MergeTags: Possible error with line: " & TagText, Priority.None)
							End If
						ElseIf PreserveCoordinates = False Then
							Dim SourceTags As String() = New String(0) {}
							Dim SourceValues As String() = New String(0) {}
							Dim DestTags As String() = New String(0) {}
							Dim DestValues As String() = New String(0) {}

							ReturnTagItems(tList, SourceTags, SourceValues)
							ReturnTagItems(dstTerm, DestTags, DestValues)


							For e = 1 To UBound(SourceTags)
								existingChange = New ChangeItem
								With existingChange
									.Op = "insert"
									.Target = Items(r).IDKey
									.Source = newItem.IDKey
									.Tag = SourceTags(e)
									.OldValue = SourceValues(e)
									.NewValue = DestValues(e)
								End With
								ChangeLog.Add(existingChange)
							Next

						End If
					Else
						If EngineConfig.VerboseTemplateProcessing Then
							Notify("MergeTags: Target not found: " & TagText, Priority.None)
						End If
					End If
				End If
			End If
		Next

	End Sub
#End Region
#End Region

#Region "Full Line Handlers"
#End Region


#End Region

End Class
