' Copies what the user set on the options form into the settings objects the program runs on.
' StoreCurCharOptions writes the controls for the currently selected character into the
' MySelectedCharOptions buffer. SaveOptions calls it first so that those last edits are in the
' buffer, then calls SavePDFStuff. It then writes the program-wide controls into UIConfig and
' EngineConfig and saves them through frmMain.SaveProgramSettings. Finally it pushes every
' buffered CharacterOptions entry in MyCharOptions onto the character at the same position in
' MyParty. Along the way it compares the child-sorting values with the Original* snapshot fields
' and raises ChildSortChanged when they differ.
Imports GCA5Engine

Partial Public Class frmOptions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes the per-character controls into the buffer MySelectedCharOptions. Nothing reaches the
    ''' character itself here; SaveOptions later copies the buffer onto the GCACharacter. Any
    ''' character not currently shown keeps whatever was buffered for it earlier.
    ''' </summary>
    Private Sub StoreCurCharOptions()

        ' With no character selected there is no buffer to fill, so the per-character controls are
        ' ignored and no field is touched.
        If MySelectedCharOptions Is Nothing Then Exit Sub


        ' Grouping options are gathered through their own routine before the sheet and rule
        ' controls are read below.
        GetCurrentGroupingOptions()

        Dim TempObj As Object
        Dim TempStr2 As Object

        With MySelectedCharOptions
            ' SelectedIndex is -1 when nothing is selected. In that case the previously stored
            ' CharSheet is kept rather than cleared.
            If cmbCharSheet.SelectedIndex >= 0 Then
                .CharSheet = cmbCharSheet.Items(cmbCharSheet.SelectedIndex)
            End If
            ' The alternate-sheet list is rebuilt from scratch each time, so a sheet the user
            ' unchecked drops out instead of lingering from an earlier save.
            .AltSheets = New Collection
            For Each TempObj In chkdAltSheets.CheckedItems
                ' CheckedItems also returns items in the Indeterminate state, so the explicit
                ' CheckState test keeps only fully checked sheets. IndexOf finds the first equal
                ' item, so duplicate entries in the list are judged by the first one's state.
                If chkdAltSheets.GetItemCheckState(chkdAltSheets.Items.IndexOf(TempObj)) = System.Windows.Forms.CheckState.Checked Then
                    ' The sheet name is both the value and the Collection key. Collection keys
                    ' must be unique (compared without regard to case), and a second Add with the
                    ' same key raises ArgumentException.
                    .AltSheets.Add(TempObj, CStr(TempObj))
                End If
            Next TempObj
            ' Export sheets follow the same rules as print sheets: a missing selection keeps the
            ' old value, and the alternate list is rebuilt from checked items only.
            If cmbExportSheet.SelectedIndex >= 0 Then
                .ExportSheet = cmbExportSheet.Items(cmbExportSheet.SelectedIndex)
            End If
            .AltExportSheets = New Collection
            For Each TempStr2 In chkdAltExportSheets.CheckedItems
                If chkdAltExportSheets.GetItemCheckState(chkdAltExportSheets.Items.IndexOf(TempStr2)) = System.Windows.Forms.CheckState.Checked Then
                    .AltExportSheets.Add(TempStr2, CStr(TempStr2))
                End If
            Next TempStr2
        End With

        ' Val reads the leading numeric part of the text and gives 0 for empty or non-numeric
        ' text. For example, "12abc" gives 12. CInt then rounds half to even, so "10.5" becomes 10
        ' and "11.5" becomes 12. A value beyond the Integer range makes CInt throw
        ' OverflowException.
        MySelectedCharOptions.RuleOf = CInt(Val(txtCharRuleOf.Text))

        ' Each rule checkbox from here on is mirrored one-to-one into a Boolean on the buffer, so
        ' an unchecked box always writes False rather than leaving the old value.
        If chkCharGlobalRuleOf.Checked Then
            MySelectedCharOptions.GlobalRuleOf = True
        Else
            MySelectedCharOptions.GlobalRuleOf = False
        End If
        If chkCharUseDiceAddsConversion.Checked Then
            MySelectedCharOptions.UseDiceAddsConversion = True
        Else
            MySelectedCharOptions.UseDiceAddsConversion = False
        End If
        If chkCharModMultPercents.Checked Then
            MySelectedCharOptions.ModMultPercents = True
        Else
            MySelectedCharOptions.ModMultPercents = False
        End If
        If chkCharAllowNonIQOptSpecs.Checked Then
            MySelectedCharOptions.AllowNonIQOptSpecs = True
        Else
            MySelectedCharOptions.AllowNonIQOptSpecs = False
        End If
        If chkCharAllowStackingDeflect.Checked Then
            MySelectedCharOptions.AllowStackingDeflect = True
        Else
            MySelectedCharOptions.AllowStackingDeflect = False
        End If
        If chkCharAllowStackingFortify.Checked Then
            MySelectedCharOptions.AllowStackingFortify = True
        Else
            MySelectedCharOptions.AllowStackingFortify = False
        End If
        If chkCharNoDefaultLevelDiscount.Checked Then
            MySelectedCharOptions.NoDefaultLevelDiscount = True
        Else
            MySelectedCharOptions.NoDefaultLevelDiscount = False
        End If

        ' The display-related per-character flags use the same one-to-one mirroring as the rule
        ' flags above.
        If chkCharFlagOverspent.Checked Then
            MySelectedCharOptions.FlagOverspentSkills = True
        Else
            MySelectedCharOptions.FlagOverspentSkills = False
        End If
        If chkCharApplyDBToActiveDefenses.Checked Then
            MySelectedCharOptions.ApplyDBToActiveDefenses = True
        Else
            MySelectedCharOptions.ApplyDBToActiveDefenses = False
        End If
        If chkCharShowBreak.Checked Then
            MySelectedCharOptions.ShowBreak = True
        Else
            MySelectedCharOptions.ShowBreak = False
        End If
        If chkCharShowMalf.Checked Then
            MySelectedCharOptions.ShowMalf = True
        Else
            MySelectedCharOptions.ShowMalf = False
        End If
        If chkCharShowLC.Checked Then
            MySelectedCharOptions.ShowLC = True
        Else
            MySelectedCharOptions.ShowLC = False
        End If

        If chkCharShowCharacterTraitSymbols.Checked Then
            MySelectedCharOptions.ShowCharacterTraitSymbols = True
        Else
            MySelectedCharOptions.ShowCharacterTraitSymbols = False
        End If

        If chkCharRenderNonLoadoutItemsInactive.Checked Then
            MySelectedCharOptions.RenderNonLoadoutItemsInactive = True
        Else
            MySelectedCharOptions.RenderNonLoadoutItemsInactive = False
        End If
        If chkCharGrayOutInactiveItems.Checked Then
            MySelectedCharOptions.GrayOutInactiveItems = True
        Else
            MySelectedCharOptions.GrayOutInactiveItems = False
        End If

        If chkCharIncludeUnassignedItemsInCurrentLoadout.Checked Then
            MySelectedCharOptions.IncludeUnassignedItemsInCurrentLoadout = True
        Else
            MySelectedCharOptions.IncludeUnassignedItemsInCurrentLoadout = False
        End If


        ' Whether the user may reorder traits is kept per character. SaveOptions later assigns it
        ' directly onto the GCACharacter, not onto its Settings object.
        If chkAllowUserTraitOrdering.Checked Then
            MySelectedCharOptions.AllowUserTraitOrdering = True
        Else
            MySelectedCharOptions.AllowUserTraitOrdering = False
        End If

        ' Tab-name slots are 1-based, 1 to 12, matching the loop in SaveOptions that copies them
        ' to CustomTabName. The text boxes do not map by number: slot 8 comes from TextBox12, and
        ' slots 9 to 12 come from TextBox8 to TextBox11.
        MySelectedCharOptions.UserTraitTabNames(1) = TextBox1.Text
        MySelectedCharOptions.UserTraitTabNames(2) = TextBox2.Text
        MySelectedCharOptions.UserTraitTabNames(3) = TextBox3.Text
        MySelectedCharOptions.UserTraitTabNames(4) = TextBox4.Text
        MySelectedCharOptions.UserTraitTabNames(5) = TextBox5.Text
        MySelectedCharOptions.UserTraitTabNames(6) = TextBox6.Text
        MySelectedCharOptions.UserTraitTabNames(7) = TextBox7.Text
        MySelectedCharOptions.UserTraitTabNames(8) = TextBox12.Text
        MySelectedCharOptions.UserTraitTabNames(9) = TextBox8.Text
        MySelectedCharOptions.UserTraitTabNames(10) = TextBox9.Text
        MySelectedCharOptions.UserTraitTabNames(11) = TextBox10.Text
        MySelectedCharOptions.UserTraitTabNames(12) = TextBox11.Text
    End Sub


    ''' <summary>
    ''' Applies and saves everything on the form. The order is: per-character buffer, then sheet
    ''' settings, then program-wide UIConfig and EngineConfig fields, then the save of program
    ''' settings, then the push of each buffered CharacterOptions onto its character.
    ''' </summary>
    Private Sub SaveOptions()

        'First we save this characters settings
        StoreCurCharOptions()
        'then we remember what sheets/settings have been set
        SavePDFStuff()
        ' The counter i is shared by the duplicate-refusal loop and the party loop further down.
        Dim i As Integer
        With UIConfig
            ' The three startup options are tested in turn, so if more than one were checked the
            ' last one wins. If none is checked, StartupMode keeps its previous value.
            If optStartupEmpty.Checked Then
                .StartupMode = StartupModes.Empty
            End If
            If optStartupNew.Checked Then
                .StartupMode = StartupModes.NewChar
            End If
            If optStartupPrevious.Checked Then
                .StartupMode = StartupModes.Previous
            End If
        End With


        With EngineConfig
            If chkAlwaysAskForLibraryOnNewCharacter.Checked Then
                .AlwaysAskForLibraryOnNewCharacter = True
            Else
                .AlwaysAskForLibraryOnNewCharacter = False
            End If
        End With

        ' MaxMRUSize follows the same Val and CInt parsing as the rule-of field, so blank text
        ' stores 0.
        With UIConfig
            ' Val gives 0 for empty or non-numeric text, like the Val-based fields below.
            .MaxMRUSize = CInt(Val(txtMaxMRUSize.Text))
        End With

        With EngineConfig
            ' The update-check period is parsed the same way: Val then CInt, with 0 for blank or
            ' non-numeric text.
            .CheckForUpdatesPeriod = CInt(Val(txtCheckForUpdatesPeriod.Text))
        End With

        ' Every explainer flag is reset to False first, so only the boxes checked now end up
        ' hiding their explainer.
        With UIConfig
            .HideAdvancedEditExplainer = False
            .HideCombosExplainer = False
            .HideLayersExplainer = False
            .HideLibraryExplainer = False
            .HideAddExplainer = False
            .HideLoadOutsExplainer = False
            .HideTransformsExplainer = False
            .HideSelectExplainer = False
            .HideRandomCharacterExplainer = False
            .HidePartyLogExplainer = False
            .HideBuildCampaignBookExplainer = False
            .HideExportExplainer = False
            .HidePartyConsoleDesignerExplainer = False
            .HideConsoleExplainer = False
            .HideResyncExplainer = False
            .HideHitLocationsExplainer = False
            .HideEditModesExplainer = False
            .HideProtectDollExplainer = False
            .HideProtectOptionsExplainer = False


            If chkExplainHideAdvancedEdit.Checked Then
                .HideAdvancedEditExplainer = True
            End If
            If chkExplainHideCombos.Checked Then
                .HideCombosExplainer = True
            End If
            If chkExplainHideLayers.Checked Then
                .HideLayersExplainer = True
            End If
            If chkExplainHideLibrary.Checked Then
                .HideLibraryExplainer = True
            End If
            If chkExplainHideLibraryAdd.Checked Then
                ' The library-add checkbox sets HideAddExplainer; its name does not follow the
                ' pattern of the other pairs.
                .HideAddExplainer = True
            End If
            If chkExplainHideLoadouts.Checked Then
                .HideLoadOutsExplainer = True
            End If
            If chkExplainHideTransforms.Checked Then
                .HideTransformsExplainer = True
            End If
            If chkExplainHideSelect.Checked Then
                .HideSelectExplainer = True
            End If
            If chkExplainHideRandomCharacter.Checked Then
                .HideRandomCharacterExplainer = True
            End If
            If chkExplainHidePartyLog.Checked Then
                .HidePartyLogExplainer = True
            End If
            If chkExplainHideBuildCampaignBook.Checked Then
                .HideBuildCampaignBookExplainer = True
            End If
            If chkExplainHideExport.Checked Then
                .HideExportExplainer = True
            End If
            If chkExplainHidePartyConsoleDesigner.Checked Then
                .HidePartyConsoleDesignerExplainer = True
            End If
            If chkExplainHideConsole.Checked Then
                .HideConsoleExplainer = True
            End If
            If chkExplainHideResync.Checked Then
                .HideResyncExplainer = True
            End If
            If chkExplainHideHitLocations.Checked Then
                .HideHitLocationsExplainer = True
            End If
            If chkExplainHideEditModes.Checked Then
                .HideEditModesExplainer = True
            End If
            If chkExplainHideProtectDoll.Checked Then
                .HideProtectDollExplainer = True
            End If
            If chkExplainHideProtectOptions.Checked Then
                .HideProtectOptionsExplainer = True
            End If

        End With

        With EngineConfig
            ' Clears the refusal flag for every index from Traits.Language through
            ' Traits.Templates. The checkboxes below then turn individual trait types back on, so
            ' an unchecked box always ends as False.
            For i = Traits.Language To Traits.Templates
                .RefuseDupes(i) = False
            Next
            If chkRefuseCultures.Checked Then
                .RefuseDupes(Traits.Culture) = True
            End If
            If chkRefuseLanguages.Checked Then
                .RefuseDupes(Traits.Language) = True
            End If
            If chkRefuseFeatures.Checked Then
                .RefuseDupes(Traits.Feature) = True
            End If
            If chkRefuseAds.Checked Then
                .RefuseDupes(Traits.Adv) = True
            End If
            If chkRefusePerks.Checked Then
                .RefuseDupes(Traits.Perk) = True
            End If
            If chkRefuseDisads.Checked Then
                .RefuseDupes(Traits.Disad) = True
            End If
            If chkRefuseQuirks.Checked Then
                .RefuseDupes(Traits.Quirk) = True
            End If
            If chkRefuseSkills.Checked Then
                .RefuseDupes(Traits.Skill) = True
            End If
            If chkRefuseSpells.Checked Then
                .RefuseDupes(Traits.Spell) = True
            End If
            If chkRefuseEquipment.Checked Then
                .RefuseDupes(Traits.Equipment) = True
            End If
            If chkRefuseTemplates.Checked Then
                .RefuseDupes(Traits.Templates) = True
            End If
        End With

        With UIConfig
            ' A checked box sets SysNeedsFilter, the flag for filtering library listings by needs.
            If chkFilterLibraryListingsByNeeds.Checked Then
                .SysNeedsFilter = True
            Else
                .SysNeedsFilter = False
            End If
        End With


        ' These storage and display flags go to EngineConfig, while the neighbouring display
        ' options go to UIConfig.
        With EngineConfig
            If chkStorePortraits.Checked Then
                .StorePortraitsInCharacterFiles = True
            Else
                .StorePortraitsInCharacterFiles = False
            End If

            If chkAllowMiniModes.Checked Then
                .AllowMiniModes = True
            Else
                .AllowMiniModes = False
            End If

            If chkShowEquipmentDisplayNameTL.Checked Then
                .ShowEquipmentDisplayNameTL = True
            Else
                .ShowEquipmentDisplayNameTL = False
            End If

        End With


        With UIConfig
            ' The minimum font size is parsed and clamped. Values above 100 fall back to 8.25, and
            ' values below 8 are raised to 8. For example, blank gives 0 and is stored as 8, "150"
            ' is stored as 8.25, and "12" stays 12. The Catch leaves 0, which then clamps to 8.
            Dim w As String = txtMinFontSize.Text
            Dim d As Single = 0
            Try
                d = CSng(Val(w))
            Catch ex As Exception
                d = 0
            End Try
            If d > 100 Then
                d = 8.25
            End If
            If d < 8 Then
                d = 8
            End If

            .PreferredRTFMinimumFontSize = d

            If chkShowAllSystemMods.Checked Then
                .ShowAllSystemModifiers = True
            Else
                .ShowAllSystemModifiers = False
            End If

            If chkAllowMultiLineTraitDisplay.Checked Then
                .AllowMultiLineTraitDisplay = True
            Else
                .AllowMultiLineTraitDisplay = False
            End If

            If chkShowSystemTraitSymbols.Checked Then
                .ShowSystemTraitSymbols = True
            Else
                .ShowSystemTraitSymbols = False
            End If

            If chkShowLibraryEQLC.Checked Then
                .ShowLibraryEQLC = True
            Else
                .ShowLibraryEQLC = False
            End If

            ' Each transparency radio button maps to a fixed level: 100, 150, 200 or 250. If
            ' several were checked the last one tested wins. If none is checked, the earlier level
            ' stays.
            If radTransparencyHeavy.Checked Then .HiddenItemTransparencyLevel = 100
            If radTransparencyModerate.Checked Then .HiddenItemTransparencyLevel = 150
            If radTransparencyMinor.Checked Then .HiddenItemTransparencyLevel = 200
            If radTransparencyNone.Checked Then .HiddenItemTransparencyLevel = 250

            If chkAllowAutoTablet.Checked Then
                .AllowAutoTabletMode = True
            Else
                .AllowAutoTabletMode = False
            End If

            If chkAllowMultiRowTraitTabs.Checked Then
                .AllowMultiRowTraitTabs = True
            Else
                .AllowMultiRowTraitTabs = False
            End If

            If chkShowEnhancedMoveInMoveBox.Checked Then
                .ShowEnhancedMoveInMoveBox = True
            Else
                .ShowEnhancedMoveInMoveBox = False
            End If


            If chkFormatWeights.Checked Then
                .FormatWeights = True
            Else
                .FormatWeights = False
            End If
            If chkFormatDollars.Checked Then
                .FormatDollarCosts = True
            Else
                .FormatDollarCosts = False
            End If
            ' Both format strings are stored even when their checkbox is off, so the text survives
            ' for when formatting is turned back on.
            .WeightFormat = txtFormatWeights.Text
            .DollarCostFormat = txtFormatDollars.Text

            ' MoneyFormat and WeightFormat hold the format strings in use. With custom formatting
            ' off they get fixed .NET patterns: "#,##0.00" shows 1234.5 as "1,234.50", and "#,0.0"
            ' shows 1234.56 as "1,234.6".
            If .FormatDollarCosts Then
                MoneyFormat = .DollarCostFormat
            Else
                MoneyFormat = "#,##0.00"
            End If
            If .FormatWeights Then
                WeightFormat = .WeightFormat
            Else
                WeightFormat = "#,0.0"
            End If

            If chkApplyFormatsToLibraryLists.Checked Then
                .ApplyFormatsToLibraryLists = True
            Else
                .ApplyFormatsToLibraryLists = False
            End If


            ' The highlight-override combo's display text is translated for storage: "no" becomes
            ' an empty string, "any color" becomes "yes", and any other item text is stored as it
            ' is. Items(TempInd) needs an item to be selected.
            Dim TempHCO As String = ""
            Dim TempInd As Integer
            TempInd = cmbHighlightCatOverride.SelectedIndex
            TempHCO = cmbHighlightCatOverride.Items(TempInd)
            If TempHCO = "no" Then TempHCO = ""
            If TempHCO = "any color" Then TempHCO = "yes"
            .OverrideCategoryDisplayWhenHighlighted = TempHCO
        End With

        With EngineConfig
            If chkChildrenGroupByType.Checked Then
                .ChildrenGroupByType = True
            Else
                .ChildrenGroupByType = False
            End If

            ' The sort order comes from the MySelectedChildrenSortOrder field, not straight from a
            ' control.
            .ChildrenSortOrder = MySelectedChildrenSortOrder

            ' The three sort-key flags are cleared and then set from the radio buttons, so at most
            ' the checked key ends as True.
            .ChildrenSortByName = False
            .ChildrenSortByPoints = False
            .ChildrenSortByTag = False

            If radChildrenSortByName.Checked Then
                .ChildrenSortByName = True
            End If
            If radChildrenSortByPoints.Checked Then
                .ChildrenSortByPoints = True
            End If
            If radChildrenSortByTag.Checked Then
                .ChildrenSortByTag = True
            End If

            .ChildrenTagForSorting = txtChildrenTagForSorting.Text

            ' ChildSortChanged is raised when the new child-sorting values differ from the
            ' Original* snapshot. It is only ever set to True here, never cleared.
            If OriginalChildrenSortOrder <> EngineConfig.ChildrenSortOrder Then
                ChildSortChanged = True
            End If
            ' A change to grouping by type counts only when a sort order other than None is
            ' active.
            If OriginalChildrenGroupByType <> EngineConfig.ChildrenGroupByType Then
                If EngineConfig.ChildrenSortOrder <> ChildrenSortOption.None Then
                    ChildSortChanged = True
                End If
            End If

            If OriginalChildrenSortByName <> EngineConfig.ChildrenSortByName Then
                ChildSortChanged = True
            End If
            If OriginalChildrenSortByPoints <> EngineConfig.ChildrenSortByPoints Then
                ChildSortChanged = True
            End If
            If OriginalChildrenSortByTag <> EngineConfig.ChildrenSortByTag Then
                ChildSortChanged = True
            End If
            ' A new sort tag counts only while sorting by tag. For example, changing the tag from
            ' "cost" to "weight" while sorting by name leaves ChildSortChanged untouched.
            If OriginalChildrenTagForSorting <> EngineConfig.ChildrenTagForSorting Then
                If EngineConfig.ChildrenSortByTag Then
                    ChildSortChanged = True
                End If
            End If


        End With

        With EngineConfig
            If chkGroupTraitMods.Checked Then
                .ModifierGroupByType = True
            Else
                .ModifierGroupByType = False
            End If
        End With

        ' These processing flags are mirrored one-to-one from their checkboxes into EngineConfig.
        With EngineConfig

            If chkVerboseBookProcessing.Checked Then
                .VerboseBookProcessing = True
            Else
                .VerboseBookProcessing = False
            End If

            If chkTrackBookTouches.Checked Then
                .TrackBookTouches = True
            Else
                .TrackBookTouches = False
            End If

            If chkVerboseTemplateProcessing.Checked Then
                .VerboseTemplateProcessing = True
            Else
                .VerboseTemplateProcessing = False
            End If


        End With

        ' The folder paths are copied from the form's values into EngineConfig. DefaultLibrary is
        ' built by plain concatenation, so UserLibraryBin must end with a path separator:
        ' "Libraries\" gives "Libraries\default.gds".
        EngineConfig.BaseMyDocsFolder = BaseMyDocsFolder
        EngineConfig.UserPluginBin = UserPluginBin
        EngineConfig.UserLibraryBin = UserLibraryBin
        EngineConfig.UserBookBin = UserBookBin
        EngineConfig.UserCharacterBin = UserCharacterBin
        EngineConfig.UserImageBin = UserImageBin
        EngineConfig.DefaultLibrary = EngineConfig.UserLibraryBin & "default.gds"


        With EngineConfig
            .DefaultPlayerName = txtDefaultPlayerName.Text
        End With

        With EngineConfig
            ' The program-wide default sheets use the same pattern as the per-character ones. A
            ' missing selection keeps the old default, and the alternate lists are rebuilt from
            ' fully checked items keyed by name.
            Dim TempObj, TempStr2 As Object
            If cmbDefaultCharSheet.SelectedIndex >= 0 Then
                .DefaultPrintSheet = cmbDefaultCharSheet.Items(cmbDefaultCharSheet.SelectedIndex)
            End If
            .AlternatePrintSheets = New Collection
            For Each TempObj In chkdDefaultAltSheets.CheckedItems
                If chkdDefaultAltSheets.GetItemCheckState(chkdDefaultAltSheets.Items.IndexOf(TempObj)) = System.Windows.Forms.CheckState.Checked Then
                    .AlternatePrintSheets.Add(TempObj, CStr(TempObj))
                End If
            Next TempObj
            If cmbDefaultExportSheet.SelectedIndex >= 0 Then
                .DefaultExportSheet = cmbDefaultExportSheet.Items(cmbDefaultExportSheet.SelectedIndex)
            End If
            .AlternateExportSheets = New Collection
            For Each TempStr2 In chkdDefaultAltExportSheets.CheckedItems
                If chkdDefaultAltExportSheets.GetItemCheckState(chkdDefaultAltExportSheets.Items.IndexOf(TempStr2)) = System.Windows.Forms.CheckState.Checked Then
                    .AlternateExportSheets.Add(TempStr2, CStr(TempStr2))
                End If
            Next TempStr2
        End With

        With EngineConfig
            ' The default tech level is stored as raw text without parsing, unlike the numeric
            ' fields that follow.
            .DefaultTL = txtTL.Text
            ' Point totals and limits use Val then CInt, so blank text stores 0.
            .BasePoints = CInt(Val(txtBasePoints.Text))
            .DisadLimit = CInt(Val(txtDisadLimit.Text))
            .QuirkLimit = CInt(Val(txtQuirkLimit.Text))
            ' The disadvantage and quirk limits are stored above whether or not their enabling
            ' flags are on; these flags only record whether each limit applies.
            If chkHasDisadLimit.Checked Then
                .HasDisadLimit = True
            Else
                .HasDisadLimit = False
            End If
            If chkHasQuirkLimit.Checked Then
                .HasQuirkLimit = True
            Else
                .HasQuirkLimit = False
            End If
        End With


        With UIConfig
            ' A checked box sets CampaignOnNewChar in UIConfig.
            If chkCampaignOnNewChar.Checked Then
                .CampaignOnNewChar = True
            Else
                .CampaignOnNewChar = False
            End If
        End With

        With EngineConfig
            ' This EngineConfig default is separate from the per-character AllowUserTraitOrdering
            ' stored in StoreCurCharOptions.
            If chkNewCharSetUserOrdering.Checked Then
                .AllowUserTraitOrdering = True
            Else
                .AllowUserTraitOrdering = False
            End If
        End With

        With EngineConfig
            ' These are the program-wide rule defaults, parallel to the per-character rule
            ' controls. They use the same Val and CInt parsing and the same one-to-one checkbox
            ' mirroring.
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

        With EngineConfig
            ' The trait-symbol flag goes to EngineConfig here. The per-character value goes
            ' directly onto the character, not onto its Settings object.
            If chkShowCharacterTraitSymbols.Checked Then
                .ShowCharacterTraitSymbols = True
            Else
                .ShowCharacterTraitSymbols = False
            End If
        End With

        With EngineConfig
            ' These loadout display defaults mirror their checkboxes the same way as their
            ' per-character counterparts.
            If chkRenderNonLoadoutItemsInactive.Checked Then
                .RenderNonLoadoutItemsInactive = True
            Else
                .RenderNonLoadoutItemsInactive = False
            End If

            If chkGrayOutInactiveItems.Checked Then
                .GrayOutInactiveItems = True
            Else
                .GrayOutInactiveItems = False
            End If

            If chkIncludeUnassignedItemsInCurrentLoadout.Checked Then
                .IncludeUnassignedItemsInCurrentLoadout = True
            Else
                .IncludeUnassignedItemsInCurrentLoadout = False
            End If
        End With


        ' Program-wide settings are saved before the per-character values are applied below.
        frmMain.SaveProgramSettings(False)

        'Next we iterate through the party settings
        For i = 1 To MyParty.Characters.Count
            ' Characters and buffered options are paired by position i. MyCharOptions must
            ' therefore be in the same order as MyParty.Characters and hold at least as many
            ' entries.
            Dim TempChar As GCACharacter
            TempChar = MyParty.Characters.Item(i)
            Dim TempCharOp As CharacterOptions
            TempCharOp = MyCharOptions.Item(i)
            ' Collection is a reference type, so assigning it makes the character and the buffered
            ' options share the same Collection object rather than holding separate copies.
            TempChar.PrintSheet = TempCharOp.CharSheet
            TempChar.AlternatePrintSheets = TempCharOp.AltSheets
            TempChar.ExportSheet = TempCharOp.ExportSheet
            TempChar.AlternateExportSheets = TempCharOp.AltExportSheets
            TempChar.AllowUserTraitOrdering = TempCharOp.AllowUserTraitOrdering
            With TempChar.Settings
                ' Rule values go into the character's Settings object, while the display flags in
                ' the next block go onto the character itself.
                .RuleOf = TempCharOp.RuleOf
                .GlobalRuleOf = TempCharOp.GlobalRuleOf
                .UseDiceAddsConversion = TempCharOp.UseDiceAddsConversion
                .ModMultPercents = TempCharOp.ModMultPercents
                .AllowNonIQOptSpecs = TempCharOp.AllowNonIQOptSpecs
                .AllowStackingDeflect = TempCharOp.AllowStackingDeflect
                .AllowStackingFortify = TempCharOp.AllowStackingFortify
                .NoDefaultLevelDiscount = TempCharOp.NoDefaultLevelDiscount

                .FlagOverspentSkills = TempCharOp.FlagOverspentSkills
                .ApplyDBToActiveDefenses = TempCharOp.ApplyDBToActiveDefenses
                .ShowBreak = TempCharOp.ShowBreak
                .ShowMalf = TempCharOp.ShowMalf
                .ShowLC = TempCharOp.ShowLC
            End With
            With TempChar
                .ShowCharacterTraitSymbols = TempCharOp.ShowCharacterTraitSymbols
                .RenderNonLoadoutItemsInactive = TempCharOp.RenderNonLoadoutItemsInactive
                .GrayOutInactiveItems = TempCharOp.GrayOutInactiveItems
                .IncludeUnassignedItemsInCurrentLoadout = TempCharOp.IncludeUnassignedItemsInCurrentLoadout
            End With
            ' All 12 custom tab names are copied, using the same 1-based slots that
            ' StoreCurCharOptions filled.
            For j As Integer = 1 To 12
                TempChar.CustomTabName(j) = TempCharOp.UserTraitTabNames(j)
            Next
            For j As Integer = 1 To 12
                ' Each of the 12 grouping entries is copied from the buffered options into the
                ' character's existing TraitGrouping object.
                TempCharOp.TraitGrouping(j).CopyTo(TempChar.TraitGrouping(j))
            Next
            ' A character may have no library. When one is present, a low-priority notice names it
            ' before CorrectForSavedDefaultSettings is called on it.
            If TempChar.Library IsNot Nothing Then
                Notify("Checking for changed settings in Library: " & TempChar.Library.ShortName, Priority.Low)
                TempChar.Library.CorrectForSavedDefaultSettings()
            End If
        Next i
    End Sub

End Class
