' Copies saved settings into the options dialog's controls and copies the dialog's global default
' controls into the selected character's options. RefreshForm fills the global tabs from UIConfig
' and EngineConfig and then rebuilds the character list. RefreshCurrentCharacterOptions fills the
' current-character tab from MySelectedCharOptions. ResetCurCharOptions works the other way: it
' overwrites MySelectedCharOptions with the values shown in the global default controls and then
' calls RefreshCurrentCharacterOptions so the character tab shows the result. Both refresh methods
' raise the shared Refreshing flag while they set controls.
#Region " Option Statements "

Option Strict On
Option Explicit On
Option Infer Off

#End Region

#Region " Imports "

Imports GCA5Engine

#End Region

Partial Public Class frmOptions
	Inherits Form

#Region " Private Methods "

	''' <summary>
	''' Loads every global option control from the two config objects and then rebuilds the party
	''' character list. Refreshing is set on entry and cleared at the end without saving its earlier
	''' value, unlike RefreshCurrentCharacterOptions, which restores it.
	''' </summary>
	Private Sub RefreshForm()
		Refreshing = True

		'First, set all the switch bid radio buttons and checkboxes to false
		optStartupEmpty.Checked = False
		optStartupNew.Checked = False
		optStartupPrevious.Checked = False

		With UIConfig
			'Check all the checkboxes and radio buttons for values that match
			Select Case .StartupMode
				Case StartupModes.NewChar
					optStartupNew.Checked = True

				Case StartupModes.Previous
					optStartupPrevious.Checked = True

				' Any startup mode other than NewChar or Previous, including an unexpected value,
				' shows as the empty-startup choice.
				Case Else
					optStartupEmpty.Checked = True

			End Select
		End With

		With EngineConfig
			chkAlwaysAskForLibraryOnNewCharacter.Checked = False
			If .AlwaysAskForLibraryOnNewCharacter Then
				chkAlwaysAskForLibraryOnNewCharacter.Checked = True
			End If
		End With

		With UIConfig
			' The two numeric settings are shown as plain text, so the text boxes hold whatever
			' CStr gives for the stored integers.
			txtMaxMRUSize.Text = CStr(.MaxMRUSize)
		End With

		With EngineConfig
			txtCheckForUpdatesPeriod.Text = CStr(.CheckForUpdatesPeriod)
		End With

		With UIConfig
			' Boxes are cleared first, so that only settings that are true end up checked by the
			' If lines below.
			chkExplainHideAdvancedEdit.Checked = False
			chkExplainHideCombos.Checked = False
			chkExplainHideLayers.Checked = False
			chkExplainHideLibrary.Checked = False
			chkExplainHideLibraryAdd.Checked = False
			chkExplainHideLoadouts.Checked = False
			chkExplainHideTransforms.Checked = False
			chkExplainHideProtectDoll.Checked = False
			chkExplainHideSelect.Checked = False
			chkExplainHideRandomCharacter.Checked = False
			chkExplainHidePartyLog.Checked = False
			chkExplainHideBuildCampaignBook.Checked = False
			chkExplainHideExport.Checked = False
			chkExplainHidePartyConsoleDesigner.Checked = False
			chkExplainHideConsole.Checked = False
			chkExplainHideEditModes.Checked = False

			If .HideAdvancedEditExplainer Then chkExplainHideAdvancedEdit.Checked = True
			If .HideCombosExplainer Then chkExplainHideCombos.Checked = True
			If .HideLayersExplainer Then chkExplainHideLayers.Checked = True
			If .HideLibraryExplainer Then chkExplainHideLibrary.Checked = True
			If .HideAddExplainer Then chkExplainHideLibraryAdd.Checked = True
			If .HideLoadOutsExplainer Then chkExplainHideLoadouts.Checked = True
			If .HideTransformsExplainer Then chkExplainHideTransforms.Checked = True
			If .HideSelectExplainer Then chkExplainHideSelect.Checked = True
			If .HideRandomCharacterExplainer Then chkExplainHideRandomCharacter.Checked = True
			If .HidePartyLogExplainer Then chkExplainHidePartyLog.Checked = True
			If .HideBuildCampaignBookExplainer Then chkExplainHideBuildCampaignBook.Checked = True
			If .HideExportExplainer Then chkExplainHideExport.Checked = True
			If .HidePartyConsoleDesignerExplainer Then chkExplainHidePartyConsoleDesigner.Checked = True
			If .HideConsoleExplainer Then chkExplainHideConsole.Checked = True
			If .HideResyncExplainer Then chkExplainHideResync.Checked = True
			If .HideHitLocationsExplainer Then chkExplainHideHitLocations.Checked = True
			If .HideEditModesExplainer Then chkExplainHideEditModes.Checked = True
			If .HideProtectDollExplainer Then chkExplainHideProtectDoll.Checked = True
			If .HideProtectOptionsExplainer Then chkExplainHideProtectOptions.Checked = True
		End With

		' Duplicate refusal is kept per trait type, so each checkbox reads the RefuseDupes entry
		' for its own TraitTypes value.
		With EngineConfig
			chkRefuseCultures.Checked = False
			chkRefuseLanguages.Checked = False
			chkRefuseFeatures.Checked = False
			chkRefuseAds.Checked = False
			chkRefusePerks.Checked = False
			chkRefuseDisads.Checked = False
			chkRefuseQuirks.Checked = False
			chkRefuseSkills.Checked = False
			chkRefuseSpells.Checked = False
			chkRefuseEquipment.Checked = False
			chkRefuseTemplates.Checked = False

			If .RefuseDupes(TraitTypes.Culture) Then chkRefuseCultures.Checked = True
			If .RefuseDupes(TraitTypes.Language) Then chkRefuseLanguages.Checked = True
			If .RefuseDupes(TraitTypes.Feature) Then chkRefuseFeatures.Checked = True
			If .RefuseDupes(TraitTypes.ADV) Then chkRefuseAds.Checked = True
			If .RefuseDupes(TraitTypes.Perk) Then chkRefusePerks.Checked = True
			If .RefuseDupes(TraitTypes.Disadvantage) Then chkRefuseDisads.Checked = True
			If .RefuseDupes(TraitTypes.Quirk) Then chkRefuseQuirks.Checked = True
			If .RefuseDupes(TraitTypes.Skill) Then chkRefuseSkills.Checked = True
			If .RefuseDupes(TraitTypes.Spell) Then chkRefuseSpells.Checked = True
			If .RefuseDupes(TraitTypes.Equipment) Then chkRefuseEquipment.Checked = True
			If .RefuseDupes(TraitTypes.Template) Then chkRefuseTemplates.Checked = True
		End With

		With UIConfig
			If .SysNeedsFilter Then
				chkFilterLibraryListingsByNeeds.Checked = True
			Else
				chkFilterLibraryListingsByNeeds.Checked = False
			End If
		End With

		With EngineConfig
			If .StorePortraitsInCharacterFiles Then
				chkStorePortraits.Checked = True
			Else
				chkStorePortraits.Checked = False
			End If
			If .AllowMiniModes Then
				chkAllowMiniModes.Checked = True
			Else
				chkAllowMiniModes.Checked = False
			End If
			If .ShowEquipmentDisplayNameTL Then
				chkShowEquipmentDisplayNameTL.Checked = True
			Else
				chkShowEquipmentDisplayNameTL.Checked = False
			End If
		End With

		With UIConfig
			txtMinFontSize.Text = .PreferredRTFMinimumFontSize.ToString
			If .ShowAllSystemModifiers Then
				chkShowAllSystemMods.Checked = True
			Else
				chkShowAllSystemMods.Checked = False
			End If
			If .AllowMultiLineTraitDisplay Then
				chkAllowMultiLineTraitDisplay.Checked = True
			Else
				chkAllowMultiLineTraitDisplay.Checked = False
			End If
			If .ShowSystemTraitSymbols Then
				chkShowSystemTraitSymbols.Checked = True
			Else
				chkShowSystemTraitSymbols.Checked = False
			End If
			If .ShowLibraryEQLC Then
				chkShowLibraryEQLC.Checked = True
			Else
				chkShowLibraryEQLC.Checked = False
			End If
			' The stored level is banded into four radios. For example, 80 or any negative value
			' gives Heavy, 120 gives Moderate, 200 gives Minor, and 201 or higher gives None.
			Select Case .HiddenItemTransparencyLevel
				Case Is <= 100
					radTransparencyHeavy.Checked = True
				Case 101 To 150
					radTransparencyModerate.Checked = True
				Case 151 To 200
					radTransparencyMinor.Checked = True
				Case Else
					radTransparencyNone.Checked = True
			End Select
			' Sizes the panel so that its bottom edge sits the panel's own bottom padding below
			' the Heavy radio button.
			pnlHiddenTraitTranparency.Height = radTransparencyHeavy.Bottom + pnlHiddenTraitTranparency.Padding.Bottom
			If .AllowAutoTabletMode Then
				chkAllowAutoTablet.Checked = True
			Else
				chkAllowAutoTablet.Checked = False
			End If
			If .AllowMultiRowTraitTabs Then '20080817
				chkAllowMultiRowTraitTabs.Checked = True
			Else
				chkAllowMultiRowTraitTabs.Checked = False
			End If
			If .ShowEnhancedMoveInMoveBox Then
				chkShowEnhancedMoveInMoveBox.Checked = True
			Else
				chkShowEnhancedMoveInMoveBox.Checked = False
			End If
			' The checkboxes and the format strings are loaded separately, so a format string is
			' still shown when its checkbox is off.
			If .FormatWeights Then chkFormatWeights.Checked = True Else chkFormatWeights.Checked = False
			If .FormatDollarCosts Then chkFormatDollars.Checked = True Else chkFormatDollars.Checked = False
			txtFormatWeights.Text = .WeightFormat
			txtFormatDollars.Text = .DollarCostFormat
			If .ApplyFormatsToLibraryLists Then chkApplyFormatsToLibraryLists.Checked = True Else chkApplyFormatsToLibraryLists.Checked = False

			' A stored empty value is shown as "no" and a stored "yes" as "any color". The result
			' is then matched against the combo's item text.
			Dim tmpText As String = .OverrideCategoryDisplayWhenHighlighted
			If tmpText = vbNullString Then tmpText = "no"
			If tmpText = "yes" Then tmpText = "any color"
			Dim pos As Integer = 0
			' The first item whose text equals tmpText is chosen. If none matches, pos stays 0 and
			' the first item is selected.
			For i As Integer = 0 To cmbHighlightCatOverride.Items.Count - 1
				If cmbHighlightCatOverride.Items(i).ToString = tmpText Then
					pos = i
					Exit For
				End If
			Next i
			cmbHighlightCatOverride.SelectedIndex = pos
		End With

		With EngineConfig
			' The combo index is the stored sort order plus one. For example, a sort order of 0
			' selects item 1 and disables the sort options panel, and a sort order of -1 selects
			' item 0.
			cmbChildrenSortOrder.SelectedIndex = MySelectedChildrenSortOrder + 1
			If MySelectedChildrenSortOrder = 0 Then
				pnlChildrenSortOptions.Enabled = False
			Else
				pnlChildrenSortOptions.Enabled = True
			End If
			' Sorting by points takes precedence over sorting by tag. If neither flag is set, the
			' name radio is chosen.
			If .ChildrenSortByPoints Then
				radChildrenSortByPoints.Checked = True
			ElseIf .ChildrenSortByTag Then
				radChildrenSortByTag.Checked = True
			Else
				radChildrenSortByName.Checked = True
			End If
			txtChildrenTagForSorting.Text = .ChildrenTagForSorting
			If .ChildrenGroupByType Then chkChildrenGroupByType.Checked = True Else chkChildrenGroupByType.Checked = False


		End With

		With EngineConfig
			If .ModifierGroupByType Then chkGroupTraitMods.Checked = True Else chkGroupTraitMods.Checked = False
		End With

		With EngineConfig
			If .VerboseBookProcessing Then chkVerboseBookProcessing.Checked = True Else chkVerboseBookProcessing.Checked = False
			If .TrackBookTouches Then chkTrackBookTouches.Checked = True Else chkTrackBookTouches.Checked = False
			If .VerboseTemplateProcessing Then chkVerboseTemplateProcessing.Checked = True Else chkVerboseTemplateProcessing.Checked = False
		End With

		With EngineConfig
			txtPDFApp.Text = .PDFLaunchApp
			txtPDFArgs.Text = .PDFLaunchArgs
			clrPDFLinkColor.Color = .PDFLinkColor
			If .PDFUnderlineLinks Then chkPDFUnderlineLinks.Checked = True Else chkPDFUnderlineLinks.Checked = False
			If .PDFBoldLinks Then chkPDFBoldLinks.Checked = True Else chkPDFBoldLinks.Checked = False
			If .PDFLaunchWithDoubleClick Then chkPDFDoubleClick.Checked = True Else chkPDFDoubleClick.Checked = False
		End With

		With UIConfig
			If .UnHandMyMouse Then chkPDFNoHand.Checked = True Else chkPDFNoHand.Checked = False
		End With

		With EngineConfig
			txtDefaultPlayerName.Text = .DefaultPlayerName
		End With

		With EngineConfig
			' IndexOf looks for the stored sheet name among the combo items. If the name is
			' missing, the first sheet is selected instead.
			If cmbDefaultCharSheet.Items.IndexOf(.DefaultPrintSheet) >= 0 Then
				cmbDefaultCharSheet.SelectedIndex = cmbDefaultCharSheet.Items.IndexOf(.DefaultPrintSheet)
			Else
				' Setting SelectedIndex to 0 on an empty combo throws an exception. Catching it
				' leaves the combo with nothing selected.
				Try
					cmbDefaultCharSheet.SelectedIndex = 0
				Catch ex As Exception
					'No default defined
				End Try
			End If

			' Uses the same lookup-and-fallback rule as the print sheet, but without the Try
			' block.
			If cmbDefaultExportSheet.Items.IndexOf(.DefaultExportSheet) >= 0 Then
				cmbDefaultExportSheet.SelectedIndex = cmbDefaultExportSheet.Items.IndexOf(.DefaultExportSheet)
			Else
				cmbDefaultExportSheet.SelectedIndex = 0
			End If
		End With

		With EngineConfig
			' The limits are shown as text here. Whether each limit applies is held separately in
			' the two checkboxes.
			txtTL.Text = .DefaultTL
			txtBasePoints.Text = CStr(.BasePoints)
			txtDisadLimit.Text = CStr(.DisadLimit)
			txtQuirkLimit.Text = CStr(.QuirkLimit)
			If .HasDisadLimit Then chkHasDisadLimit.Checked = True Else chkHasDisadLimit.Checked = False
			If .HasQuirkLimit Then chkHasQuirkLimit.Checked = True Else chkHasQuirkLimit.Checked = False
		End With

		With UIConfig
			If .CampaignOnNewChar Then chkCampaignOnNewChar.Checked = True Else chkCampaignOnNewChar.Checked = False
		End With

		With EngineConfig
			' This global new-character ordering setting is also the source that
			' ResetCurCharOptions copies into a character's options.
			If .AllowUserTraitOrdering Then
				chkNewCharSetUserOrdering.Checked = True
			Else
				chkNewCharSetUserOrdering.Checked = False
			End If
		End With

		With EngineConfig
			' These global rule checkboxes mirror the per-character ones that
			' RefreshCurrentCharacterOptions fills, and ResetCurCharOptions reads them as the
			' defaults.
			txtRuleOf.Text = CStr(.RuleOf)
			If .GlobalRuleOf Then chkGlobalRuleOf.Checked = True Else chkGlobalRuleOf.Checked = False
			If .UseDiceAddsConversion Then chkUseDiceAddsConversion.Checked = True Else chkUseDiceAddsConversion.Checked = False
			If .ModMultPercents Then chkModMultPercents.Checked = True Else chkModMultPercents.Checked = False
			If .AllowNonIQOptSpecs Then chkAllowNonIQOptSpecs.Checked = True Else chkAllowNonIQOptSpecs.Checked = False
			If .AllowStackingDeflect Then chkAllowStackingDeflect.Checked = True Else chkAllowStackingDeflect.Checked = False
			If .AllowStackingFortify Then chkAllowStackingFortify.Checked = True Else chkAllowStackingFortify.Checked = False
			If .NoDefaultLevelDiscount Then chkNoDefaultLevelDiscount.Checked = True Else chkNoDefaultLevelDiscount.Checked = False
			If .FlagOverspentSkills Then chkFlagOverspentSkills.Checked = True Else chkFlagOverspentSkills.Checked = False
			If .ApplyDBToActiveDefenses Then chkApplyDBToActiveDefenses.Checked = True Else chkApplyDBToActiveDefenses.Checked = False
			If .ShowBreak Then chkShowBreak.Checked = True Else chkShowBreak.Checked = False
			If .ShowMalf Then chkShowMalf.Checked = True Else chkShowMalf.Checked = False
			If .ShowLC Then chkShowLC.Checked = True Else chkShowLC.Checked = False
		End With

		With EngineConfig
			If .ShowCharacterTraitSymbols Then chkShowCharacterTraitSymbols.Checked = True Else chkShowCharacterTraitSymbols.Checked = False
		End With

		With EngineConfig
			If .RenderNonLoadoutItemsInactive Then chkRenderNonLoadoutItemsInactive.Checked = True Else chkRenderNonLoadoutItemsInactive.Checked = False
			If .GrayOutInactiveItems Then chkGrayOutInactiveItems.Checked = True Else chkGrayOutInactiveItems.Checked = False
			If .IncludeUnassignedItemsInCurrentLoadout Then chkIncludeUnassignedItemsInCurrentLoadout.Checked = True Else chkIncludeUnassignedItemsInCurrentLoadout.Checked = False
		End With

		'20081223 Set the combo before changing
		'Then use BeginUpdate and EndUpdate
		'Change to ComboBox
		Dim curCharCntr As Integer = 0
		' BeginUpdate and EndUpdate hold off repainting while the list is cleared and refilled
		' from the party.
		With lstChars
			.BeginUpdate()
			.Items.Clear()
			' The party's character collection is indexed from 1 here. curCharCntr keeps the
			' 1-based position of the character whose key matches the current one.
			For charCounter As Integer = 1 To MyParty.Characters.Count
				Dim tmpChar As GCACharacter = CType(MyParty.Characters(charCounter), GCACharacter)
				.Items.Add(tmpChar.FullName)
				If tmpChar.CollectionKey = MyParty.Current.CollectionKey Then
					curCharCntr = charCounter
				End If
			Next charCounter
			.EndUpdate()
			.Refresh()

			If .Items.Count > 0 Then
				' Converts the 1-based position to the list's 0-based index. For example, with
				' three characters and the second one current, curCharCntr is 2 and SelectedIndex
				' is 1. If no key matches, curCharCntr stays 0 and the index becomes -1, which
				' clears the selection.
				.SelectedIndex = curCharCntr - 1
			Else
				' With no characters in the party there is nothing to edit, so the
				' current-character tab is disabled.
				tabCurChar.Enabled = False
			End If
		End With

		Refreshing = False
	End Sub

	''' <summary>
	''' Fills the current-character tab from MySelectedCharOptions. The prior Refreshing value is
	''' saved so the method can run inside another refresh without clearing the flag early.
	''' </summary>
	Private Sub RefreshCurrentCharacterOptions()
		Dim oldRefData As Boolean = Refreshing
		' With no selected character the tab is disabled and the method returns before touching
		' Refreshing.
		If MySelectedChar Is Nothing Then
			tabCurChar.Enabled = False
			Exit Sub
		End If
		Refreshing = True

		' The group combo is rebuilt each time with the twelve names from ReturnLongListName for 1
		' through 12, and the first one is selected.
		With cmbGroupTraitTypes
			.BeginUpdate()
			.Items.Clear()
			For groupCounter As Integer = 1 To 12
				.Items.Add(ReturnLongListName(groupCounter))
			Next groupCounter
			.EndUpdate()
			.Refresh()
			.SelectedIndex = 0
		End With


		With MySelectedCharOptions
			' An unknown or empty stored sheet name falls back to the first combo item, the same
			' way the global defaults do.
			If cmbCharSheet.Items.IndexOf(.CharSheet) >= 0 Then
				cmbCharSheet.SelectedIndex = cmbCharSheet.Items.IndexOf(.CharSheet)
			Else
				cmbCharSheet.SelectedIndex = 0
			End If

			If cmbExportSheet.Items.IndexOf(.ExportSheet) >= 0 Then
				cmbExportSheet.SelectedIndex = cmbExportSheet.Items.IndexOf(.ExportSheet)
			Else
				cmbExportSheet.SelectedIndex = 0
			End If

			BuildCurCharAltSheets()

			txtCharRuleOf.Text = CStr(.RuleOf)
			' Each box is cleared and then checked only when its option is true, so a stale check
			' from a previously selected character does not carry over.
			chkCharGlobalRuleOf.Checked = False
			If .GlobalRuleOf Then chkCharGlobalRuleOf.Checked = True
			chkCharUseDiceAddsConversion.Checked = False
			If .UseDiceAddsConversion Then chkCharUseDiceAddsConversion.Checked = True
			chkCharModMultPercents.Checked = False
			If .ModMultPercents Then chkCharModMultPercents.Checked = True
			chkCharAllowNonIQOptSpecs.Checked = False
			If .AllowNonIQOptSpecs Then chkCharAllowNonIQOptSpecs.Checked = True
			chkCharAllowStackingDeflect.Checked = False
			If .AllowStackingDeflect Then chkCharAllowStackingDeflect.Checked = True
			chkCharAllowStackingFortify.Checked = False
			If .AllowStackingFortify Then chkCharAllowStackingFortify.Checked = True
			chkCharNoDefaultLevelDiscount.Checked = False
			If .NoDefaultLevelDiscount Then chkCharNoDefaultLevelDiscount.Checked = True
			chkCharFlagOverspent.Checked = False
			If .FlagOverspentSkills Then chkCharFlagOverspent.Checked = True
			chkCharApplyDBToActiveDefenses.Checked = False
			If .ApplyDBToActiveDefenses Then chkCharApplyDBToActiveDefenses.Checked = True

			chkCharShowBreak.Checked = False
			If .ShowBreak Then chkCharShowBreak.Checked = True
			chkCharShowMalf.Checked = False
			If .ShowMalf Then chkCharShowMalf.Checked = True
			chkCharShowLC.Checked = False
			If .ShowLC Then chkCharShowLC.Checked = True

			chkCharShowCharacterTraitSymbols.Checked = False
			If .ShowCharacterTraitSymbols Then chkCharShowCharacterTraitSymbols.Checked = True

			chkCharRenderNonLoadoutItemsInactive.Checked = False
			If .RenderNonLoadoutItemsInactive Then chkCharRenderNonLoadoutItemsInactive.Checked = True
			chkCharGrayOutInactiveItems.Checked = False
			If .GrayOutInactiveItems Then chkCharGrayOutInactiveItems.Checked = True
			chkCharIncludeUnassignedItemsInCurrentLoadout.Checked = False
			If .IncludeUnassignedItemsInCurrentLoadout Then chkCharIncludeUnassignedItemsInCurrentLoadout.Checked = True
		End With

		' Unlike the global tab, this checkbox reflects the character's own AllowUserTraitOrdering
		' value.
		chkAllowUserTraitOrdering.Checked = False
		If MySelectedCharOptions.AllowUserTraitOrdering Then chkAllowUserTraitOrdering.Checked = True

		' The text boxes map to tab-name slots 1 to 12, but their numbering does not follow the
		' slot order: TextBox12 holds slot 8 and TextBox8 to TextBox11 hold slots 9 to 12.
		TextBox1.Text = MySelectedCharOptions.UserTraitTabNames(1)
		TextBox2.Text = MySelectedCharOptions.UserTraitTabNames(2)
		TextBox3.Text = MySelectedCharOptions.UserTraitTabNames(3)
		TextBox4.Text = MySelectedCharOptions.UserTraitTabNames(4)
		TextBox5.Text = MySelectedCharOptions.UserTraitTabNames(5)
		TextBox6.Text = MySelectedCharOptions.UserTraitTabNames(6)
		TextBox7.Text = MySelectedCharOptions.UserTraitTabNames(7)
		TextBox12.Text = MySelectedCharOptions.UserTraitTabNames(8)
		TextBox8.Text = MySelectedCharOptions.UserTraitTabNames(9)
		TextBox9.Text = MySelectedCharOptions.UserTraitTabNames(10)
		TextBox10.Text = MySelectedCharOptions.UserTraitTabNames(11)
		TextBox11.Text = MySelectedCharOptions.UserTraitTabNames(12)

		' Restores the flag to the value it had on entry rather than forcing it to false.
		Refreshing = oldRefData

	End Sub

	''' <summary>
	''' Overwrites the selected character's options with the global defaults shown on the form, then
	''' reloads the character tab so it shows those values.
	''' </summary>
	Private Sub ResetCurCharOptions()

		If MySelectedCharOptions Is Nothing Then Exit Sub

		With MySelectedCharOptions
			' The character's sheet is only replaced when a default sheet is selected. Otherwise
			' the character keeps its current sheet.
			If cmbDefaultCharSheet.SelectedIndex >= 0 Then
				.CharSheet = CStr(cmbDefaultCharSheet.Items.Item(cmbDefaultCharSheet.SelectedIndex))
			End If

			' The alternate sheet collection is replaced rather than merged. Each entry is keyed
			' by its text, so two list items with identical text would raise an error on Add.
			.AltSheets = New Collection
			For Each tmpSheet As Object In chkdDefaultAltSheets.CheckedItems
				' CheckedItems also includes items in the Indeterminate state, so this test keeps
				' only items that are fully Checked.
				If chkdDefaultAltSheets.GetItemCheckState(chkdDefaultAltSheets.Items.IndexOf(tmpSheet)) = CheckState.Checked Then
					.AltSheets.Add(tmpSheet, CStr(tmpSheet))
				End If
			Next

			If cmbDefaultExportSheet.SelectedIndex >= 0 Then
				.ExportSheet = CStr(cmbDefaultExportSheet.Items.Item(cmbDefaultExportSheet.SelectedIndex))
			End If

			' Alternate export sheets are rebuilt under the same rules as the alternate print
			' sheets above.
			.AltExportSheets = New Collection
			For Each tmpSheet As Object In chkdDefaultAltExportSheets.CheckedItems
				If chkdDefaultAltExportSheets.GetItemCheckState(chkdDefaultAltExportSheets.Items.IndexOf(tmpSheet)) = CheckState.Checked Then
					.AltExportSheets.Add(tmpSheet, CStr(tmpSheet))
				End If
			Next
		End With

		With MySelectedCharOptions
			' Val reads only the leading numeric part of the text, and CInt then rounds to even.
			' For example, "12x" gives 12, "abc" gives 0 and "2.5" gives 2.
			.RuleOf = CInt(Val(txtRuleOf.Text))
			If chkGlobalRuleOf.Checked Then
				.GlobalRuleOf = True
			Else
				.GlobalRuleOf = False
			End If
			If chkUseDiceAddsConversion.Checked Then
				.UseDiceAddsConversion = True
			Else
				.UseDiceAddsConversion = False
			End If
			If chkModMultPercents.Checked Then
				.ModMultPercents = True
			Else
				.ModMultPercents = False
			End If
			If chkAllowNonIQOptSpecs.Checked Then
				.AllowNonIQOptSpecs = True
			Else
				.AllowNonIQOptSpecs = False
			End If
			If chkAllowStackingDeflect.Checked Then
				.AllowStackingDeflect = True
			Else
				.AllowStackingDeflect = False
			End If
			If chkAllowStackingFortify.Checked Then
				.AllowStackingFortify = True
			Else
				.AllowStackingFortify = False
			End If
			If chkNoDefaultLevelDiscount.Checked Then
				.NoDefaultLevelDiscount = True
			Else
				.NoDefaultLevelDiscount = False
			End If
			If chkFlagOverspentSkills.Checked Then
				.FlagOverspentSkills = True
			Else
				.FlagOverspentSkills = False
			End If
			If chkApplyDBToActiveDefenses.Checked Then
				.ApplyDBToActiveDefenses = True
			Else
				.ApplyDBToActiveDefenses = False
			End If
			If chkShowBreak.Checked Then
				.ShowBreak = True
			Else
				.ShowBreak = False
			End If
			If chkShowMalf.Checked Then
				.ShowMalf = True
			Else
				.ShowMalf = False
			End If
			If chkShowLC.Checked Then
				.ShowLC = True
			Else
				.ShowLC = False
			End If
		End With

		' Trait symbol display comes from the global EngineConfig-backed checkbox, not from the
		' per-character one.
		With MySelectedCharOptions
			If chkShowCharacterTraitSymbols.Checked Then
				.ShowCharacterTraitSymbols = True
			Else
				.ShowCharacterTraitSymbols = False
			End If
		End With

		' The three loadout display options are copied from the global boxes filled in
		' RefreshForm.
		With MySelectedCharOptions
			If chkRenderNonLoadoutItemsInactive.Checked Then .RenderNonLoadoutItemsInactive = True Else .RenderNonLoadoutItemsInactive = False
			If chkGrayOutInactiveItems.Checked Then .GrayOutInactiveItems = True Else .GrayOutInactiveItems = False
			If chkIncludeUnassignedItemsInCurrentLoadout.Checked Then .IncludeUnassignedItemsInCurrentLoadout = True Else .IncludeUnassignedItemsInCurrentLoadout = False
		End With

		With MySelectedCharOptions
			' The value is taken from the global new-character ordering box, not from the
			' character tab's chkAllowUserTraitOrdering.
			If chkNewCharSetUserOrdering.Checked Then .AllowUserTraitOrdering = True Else .AllowUserTraitOrdering = False
		End With

		With MySelectedCharOptions
			' Tab names are reset from the selected character's library CustomTabName values for
			' slots 1 to 12, not from the text boxes on the form.
			For userTabCounter As Integer = 1 To 12
				.UserTraitTabNames(userTabCounter) = MySelectedChar.Library.CustomTabName(userTabCounter)
			Next
		End With

		' Reloads the character tab so its controls show the values just written. The flag
		' handling inside it keeps Refreshing as it was when this method was called.
		RefreshCurrentCharacterOptions()
	End Sub

#End Region

End Class
