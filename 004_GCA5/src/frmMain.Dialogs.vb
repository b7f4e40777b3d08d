' Turns requests raised by the character engine into modal dialogs and writes the results back. It
' also holds the main form's menu-driven dialogs: recycle bin, recent-file list, libraries,
' options, sheet options and campaign settings. Most methods follow the same order: create the
' dialog, drop its maximize box in tablet mode, configure it while hidden under a wait cursor,
' apply the display font, show it modally owned by this form, check Canceled, dispose it, then
' refresh only what changed. Many methods raise the shared TooBusyForLoadingCharacters flag for
' the life of their dialog and lower it afterwards. ShowOptions snapshots character and UI
' settings before its dialog and compares them afterwards to choose between a full recalculation,
' a re-sort and a plain redraw.
#Region "Imports"

Option Explicit On
Option Strict Off

Imports GCA5.Interfaces
Imports GCA5Engine

Imports C1.Win.C1SuperTooltip
Imports C1.Win.C1Command
Imports C1.Win.C1FlexGrid
Imports Microsoft.Win32

#End Region

Partial Public Class frmMain
	Inherits System.Windows.Forms.Form
	Implements INotify

	Private HiddenRichTextBox As RichTextBox

#Region "Event-handler type methods"

	''' <summary>
	''' Handles the <see cref="GCACharacter.ConfirmationNeeded"/> event of the <see cref="Sys" /> object.
	''' </summary>
	''' <param name="sender">The <see cref="GCACharacter"/> firing the event.</param>
	''' <param name="FormOptions">The Form Options object.</param>
	Private Sub Dialog_ConfirmationNeeded(sender As GCACharacter, FormOptions As DialogOptions_Confirm)

		' The flag is raised before the dialog and lowered only after Dispose, so any early exit
		' added in between must also clear it.
		Dim Filters As New frmConfirmation

		TooBusyForLoadingCharacters = True

		' The wait cursor covers only the setup and is restored before ShowDialog, so the modal
		' dialog never opens under a busy cursor.
		Me.Cursor = Cursors.WaitCursor

		Filters.Hide()
		Filters.Font = DisplayConfig.DisplayFont

		' Nothing is read back from the dialog here, so any answer has to travel through the
		' options object it is handed.
		Filters.Options = FormOptions

		Me.Cursor = Cursors.Default

		Filters.ShowDialog(Me)

		Filters.Dispose()

		TooBusyForLoadingCharacters = False

	End Sub

	''' <summary>
	''' Handles the <see cref="GCACharacter.SysMessage"/> event of the <see cref="Sys"/> object.
	''' </summary>
	''' <param name="sender">The <see cref="GCACharacter"/> firing the event.</param>
	''' <param name="Message">The message to display to the user.</param>
	''' <param name="Prompt">If <paramref name="Prompt" /> is <see cref="String.Empty"/>, the <see cref="GCACharacter"/> is just having us display information in a status region. Otherwise, the <paramref name="Message"/> should be shown to the user with a prompt as to what to do about it.</param>
	Private Sub Dialog_SysMessage(sender As GCACharacter, Message As String, Prompt As String)

		' One Message object is built for both branches and stored in sender.Messages under its
		' CollectionKey. When Message is empty, neither branch runs and nothing is shown or
		' stored.
		Dim CurMessage As New Message

		'If Silent, do nothing. This is a HACK.
		If Prompt = "" AndAlso Message <> "" Then

			' The test is a bitmask check, so other flags set alongside SILENT do not matter.
			If (sender.Flags And GCACHARACTER_FLAGS.SILENT) = GCACHARACTER_FLAGS.SILENT Then
				' Do nothing.
			Else
				MsgBox(Message)
			End If

			CurMessage.Text = Message

			' A VB Collection throws when a key is added twice, so an identical informational
			' message already recorded is skipped rather than re-added.
			If Not sender.Messages.Contains(CurMessage.CollectionKey) Then sender.Messages.Add(CurMessage, CurMessage.CollectionKey)

		ElseIf Prompt <> "" AndAlso Message <> "" Then

			If (sender.Flags And GCACHARACTER_FLAGS.SILENT) = GCACHARACTER_FLAGS.SILENT Then
				' Do nothing.
			Else
				' Uses the frmMessage default instance, so Close after ShowDialog leaves it ready
				' for the next message.
				frmMessage.Message = Message
				frmMessage.Caption = Prompt
				frmMessage.Font = DisplayConfig.DisplayFont
				frmMessage.ShowDialog(Me)
				frmMessage.Close()
			End If

			'Return to user in dbg/Console mode.
			CurMessage.Text = Message
			' The stored copy keeps the prompt as its caption, so callers that read Messages
			' instead of seeing the dialog get both texts.
			CurMessage.Caption = Prompt

			sender.Messages.Add(CurMessage, CurMessage.CollectionKey)
		Else

			' This is bad. Code wants us to do nothing. Fialure.

		End If

	End Sub

	''' <summary>
	''' Handles the <see cref="GCACharacter.EditItemNeeded"/> event of the <see cref="Sys"/> object. Shows a dialog to edit the <see cref="GCATrait"/> provided in <paramref name="curItem"/>.
	''' </summary>
	Public Sub Dialog_EditItem(sender As GCACharacter, curItem As GCATrait)

		'1. Setup changed items collection.
		SaveTempBackups()

		'2. Show Dialog.
		Dim ChangedItems As New Collection

		Dim dlgEditItems As New frmEditItemsSimple
		If DisplayConfig.InTabletMode Then
			dlgEditItems.MaximizeBox = False
		End If

		' Calculate runs first so the dialog opens on current values rather than stale ones.
		curItem.Calculate()
		ChangedItems.Add(curItem)
		' IsEditing stays true only while the dialog is open; the loop below clears it on every
		' trait passed in.
		curItem.IsEditing = True

		'Should only ever have one item.
		If ChangedItems.Count > 0 Then
			Me.Cursor = Cursors.WaitCursor
			dlgEditItems.Items = ChangedItems
			dlgEditItems.Font = DisplayConfig.DisplayFont
			Me.Cursor = Cursors.Default
			dlgEditItems.ShowDialog(Me)

			For Each item As GCATrait In ChangedItems
				' Marks the owning character's list of this trait's type for refresh, whether the
				' dialog was accepted or cancelled.
				item.Owner.RefreshList(item.ItemType) = True
				item.IsEditing = False
			Next
		End If

		dlgEditItems.Dispose()

	End Sub

	''' <summary>
	''' Handles the <see cref="GCACharacter.BuildItemNeeded"/> event of the <see cref="Sys"/> object. Shows a dialog to build the <see cref="GCATrait"/> provided in <paramref name="curItem"/>.
	''' </summary>
	Public Sub Dialog_BuildItem(sender As GCACharacter, curItem As GCATrait)

		Dim dlgBuildItems As New frmMods
		If DisplayConfig.InTabletMode Then
			dlgBuildItems.MaximizeBox = False
		End If

		Dim ItemList As New Collection
		'2. Show Dialog

		ItemList.Add(curItem)
		' frmMods takes a collection even though only the one trait is passed.
		dlgBuildItems.Items = ItemList
		dlgBuildItems.Font = DisplayConfig.DisplayFont

		dlgBuildItems.ShowDialog(Me)
		Dim Canceled As Boolean = dlgBuildItems.Canceled
		dlgBuildItems.Close()
		dlgBuildItems.Dispose()

	End Sub

	''' <summary>
	''' Shows the combo builder for curItem. On cancel, the trait's combokeys and comboattacks tags
	''' are reset to empty and 0, and IsAborting is set so the engine sees the build was abandoned.
	''' </summary>
	Public Sub Dialog_BuildCombo(sender As GCACharacter, curItem As GCATrait)
		Dim frmCombos As New frmCombos
		If DisplayConfig.InTabletMode Then
			frmCombos.MaximizeBox = False
		End If

		frmCombos.Hide()
		frmCombos.Font = DisplayConfig.DisplayFont
		frmCombos.ComboOwner = curItem

		frmCombos.ShowDialog(Me)

		If frmCombos.Canceled Then
			curItem.TagItem("combokeys") = ""
			curItem.TagItem("comboattacks") = 0
			curItem.IsAborting = True
		End If

		frmCombos.Close()
		frmCombos.Dispose()


	End Sub

	''' <summary>
	''' Uses the frmChoose default instance. Assigning back to FormOptions only rebinds this ByVal
	''' parameter; the raiser sees whatever the dialog changed inside the object it was given.
	''' </summary>
	Public Sub Dialog_ChooseItem(sender As GCACharacter, FormOptions As DialogOptions_Choose)
		frmChoose.Options = FormOptions
		frmChoose.Font = DisplayConfig.DisplayFont
		frmChoose.ShowDialog(Me)
		FormOptions = frmChoose.Options
		frmChoose.Close()
	End Sub

	Public Sub Dialog_MultiChoice(sender As GCACharacter, FormOptions As DialogOptions_Choose)
		' When the character is randomizing, DoRandom is set before the dialog opens, so the
		' dialog is told to pick at random.
		If (sender.Flags And GCACHARACTER_FLAGS.RANDOMIZING) = GCACHARACTER_FLAGS.RANDOMIZING Then FormOptions.DoRandom = True

		frmChooseMulti.Options = FormOptions
		frmChooseMulti.Font = DisplayConfig.DisplayFont
		frmChooseMulti.ShowDialog(Me)
		FormOptions = frmChooseMulti.Options
		frmChooseMulti.Close()

	End Sub

	''' <summary>
	''' Same pattern as the choose dialogs, using the frmSelectItems default instance.
	''' </summary>
	Public Sub Dialog_SelectX(sender As GCACharacter, FormOptions As DialogOptions_Select)
		frmSelectItems.Options = FormOptions
		frmSelectItems.Font = DisplayConfig.DisplayFont
		frmSelectItems.ShowDialog(Me)
		FormOptions = frmSelectItems.Options
		frmSelectItems.Close()
	End Sub

#End Region

#Region "User Interface Extensions"

	''' <summary>
	''' Without a current character, nothing happens. With an empty DeletedItems collection, only a
	''' console notice is sent and the recycle bin is never opened.
	''' </summary>
	Public Sub Undelete() Handles menuToolsUndelete.Click, toolbitUndelete.Click

		If Sys.CurChar Is Nothing Then Exit Sub

		If Sys.CurChar.DeletedItems.Count = 0 Then
			Notify("No deleted items to restore.", Priority.Console)
			Exit Sub
		End If

		Dim Filters As New frmRecycleBin

		If DisplayConfig.InTabletMode Then
			Filters.MaximizeBox = False
		End If

		Filters.Font = DisplayConfig.DisplayFont
		Filters.ShowDialog(Me)

		If Filters.Canceled Then
		End If

		Filters.Dispose()

	End Sub

#End Region

#Region "MRU File List"

	''' <summary>
	''' Moves FileName to the top of the recent-file list and rebuilds both menus. Files inside the
	''' application data folder are never listed.
	''' </summary>
	Public Sub InsertMRUItem(FileName As String) Implements INotify.InsertMRUItem

		Dim i As Integer
		Dim SessionFile As String = EngineConfig.BaseAppDataFolder & "session.gca5party"

		' The session file sits under BaseAppDataFolder, so the next check would reject it as
		' well; both comparisons ignore case.
		If FileName.ToLower = SessionFile.ToLower Then Exit Sub

		If FileName.ToLower.StartsWith(EngineConfig.BaseAppDataFolder.ToLower()) Then Exit Sub

		' Walks backwards so RemoveAt does not shift entries not yet checked; every
		' case-insensitive duplicate is removed. Example: [a.gca5, B.gca5] plus "b.gca5" gives
		' [b.gca5, a.gca5].
		For i = MRUFiles.Count - 1 To 0 Step -1
			If LCase(MRUFiles.Item(i)) = FileName.ToLower Then
				MRUFiles.RemoveAt(i)
			End If
		Next

		MRUFiles.Insert(0, FileName)
		UpdateMRUList()

	End Sub

	''' <summary>
	''' Rebuilds the File menu and toolbar Open drop-downs from MRUFiles, capped at
	''' UIConfig.MaxMRUSize. Example: a cap of 8 with 3 files gives 3 entries in each drop-down.
	''' </summary>
	Public Sub UpdateMRUList() Implements INotify.UpdateMRUFiles

		Dim MaxMRUSize As Integer
		Dim i As Integer

		MaxMRUSize = UIConfig.MaxMRUSize
		i = 0

		' With an empty list this returns before clearing, so existing drop-down entries stay as
		' they are.
		If MRUFiles.Count <= 0 Then Exit Sub

		menuFileMRUItems.DropDownItems.Clear()
		toolbitOpen.DropDownItems.Clear()

		If MRUFiles.Count < MaxMRUSize Then MaxMRUSize = MRUFiles.Count

		Dim item As ToolStripMenuItem

		For i = 0 To MaxMRUSize - 1
			item = New ToolStripMenuItem
			item.Name = "menuFileMRUItem_" & i
			' Only the file name is shown; Tag carries the index into MRUFiles, identical for the
			' menu copy and the toolbar copy.
			item.Text = My.Computer.FileSystem.GetName(CType(MRUFiles(i), String))
			item.Tag = i
			AddHandler item.Click, AddressOf MenuAndToolHandler
			menuFileMRUItems.DropDownItems.Add(item)

			item = New ToolStripMenuItem
			item.Name = "toolbitOpenMRUItem_" & i
			item.Text = My.Computer.FileSystem.GetName(CType(MRUFiles(i), String))
			item.Tag = i
			AddHandler item.Click, AddressOf MenuAndToolHandler
			toolbitOpen.DropDownItems.Add(item)
		Next

		' This enables the menus once entries exist but never disables them.
		If menuFileMRUItems.DropDownItems.Count > 0 Then
			menuFileMRUItems.Enabled = True
			toolbitOpen.DropDown.Enabled = True
		End If

	End Sub

#End Region

#Region "Library"

	''' <summary>
	''' Lets the user pick a new library for the current character and returns its full path.
	''' Returns "" when there is no character, the dialog is cancelled or the chosen file does not
	''' exist.
	''' </summary>
	Public Function ShowCharLibrary() As String Implements INotify.ShowCharLibrary

		Dim Filters As New frmManageLibrary
		Dim LibraryPath As String = ""

		If DisplayConfig.InTabletMode Then
			Filters.MaximizeBox = False
		End If

		If Sys.CurChar Is Nothing Then
			Return ""
		Else
			TooBusyForLoadingCharacters = True
			Me.Cursor = Cursors.WaitCursor
			Filters.Hide()
			Filters.Font = DisplayConfig.DisplayFont
			Filters.CurrentLibrary = Sys.CurChar.Library.ShortName
			Filters.CurrentLibraryFolder = Sys.CurChar.Library.LibraryPath
			Me.Cursor = Cursors.Default

			Filters.ShowDialog(Me)

			If Filters.Canceled = False Then
				' The path is folder plus file name, joined by plain concatenation.
				LibraryPath = Filters.CurrentLibraryFolder & Filters.CurrentLibrary
				If modTools.FileExists(LibraryPath) = False Then
					LibraryPath = ""
					MsgBox("You did not select a library, so the character's library was not changed.", MsgBoxStyle.Information, "Change not made")
				End If
			End If

			Filters.Dispose()

			If LibraryPath <> "" Then
				Me.Cursor = Cursors.WaitCursor
				frmWorking.Font = DisplayConfig.DisplayFont
				frmWorking.Show(Me)

				' The library is added to the system set first, then the character is switched to
				' it, with frmWorking shown during both steps.
				Dim NewLib As GCALibrary = Sys.AddLibrary(LibraryPath)
				Sys.CurChar.ChangeLibrary(NewLib)
				frmWorking.Close()
				Me.Cursor = Cursors.Default

				'Need to redisplay the screen.
				UpdateUI()
			End If

			TooBusyForLoadingCharacters = False
		End If

		Return LibraryPath

	End Function

#End Region

#Region "Options and Display Preferences"

	''' <summary>
	''' Display preferences are currently just the system colours dialog.
	''' </summary>
	Public Sub ShowDisplayPrefs() Implements INotify.ShowDisplayPrefs

		ShowSystemColors()

	End Sub

	Public Sub ShowSystemColors() Implements INotify.ShowSystemColors

		Dim Filters As New frmColors

		If DisplayConfig.InTabletMode Then
			Filters.MaximizeBox = False
		End If

		Filters.Hide()
		Filters.Font = DisplayConfig.DisplayFont

		'Copy over settings from engine config
		Filters.ColorSettings = EngineConfig.SystemBoxColors

		Filters.ShowDialog(Me)

		UpdateUIColors()

		Filters.Dispose()

	End Sub

	Public Sub ShowUnifiedLayout() Implements INotify.ShowUnifiedLayout

		Dim Filters As New frmUnifiedLayout

		If DisplayConfig.InTabletMode Then
			Filters.MaximizeBox = False
		End If

		Filters.Hide()
		Filters.Font = DisplayConfig.DisplayFont

		Filters.ActiveControlPlugins = ActiveControlPlugins
		Filters.ShowDialog(Me)
		' The plugin list is copied back even on cancel, but the unified view is only resized,
		' redrawn and reordered when the dialog was accepted.
		ActiveControlPlugins = Filters.ActiveControlPlugins

		If Filters.Canceled = False Then
			UpdateUIUnifiedBoxSizes()
			UpdateUIUnifiedView()
			ResetUnifiedPluginOrder()
		End If

		Filters.Dispose()

	End Sub

	''' <summary>
	''' Shows the options dialog, then works out what changed. Changed triggers UpdateUI,
	''' sortChanged triggers Calculate, and recalcNeeded triggers RecalculateAll, which takes the
	''' place of Calculate.
	''' </summary>
	Public Sub ShowOptions() Implements INotify.ShowOptions

		Dim Filters As frmOptions
		Dim Changed As Boolean = False
		Dim TraitGroupingLevel As Integer
		Dim sortChanged As Boolean = False
		Dim recalcNeeded As Boolean = False
		Dim userListReordering As Boolean
		Dim i As Integer
		' Bounds of 12 give indices 0 to 12; only 1 to 12 are used, matching the TraitGrouping
		' levels.
		Dim oldGrouping(12) As TraitListGroupingOptions
		Dim HiddenItemsLvl As Integer = UIConfig.HiddenItemTransparencyLevel
		Dim oldInactiveItemAction As Boolean = False
		Dim oldGrayOutInactiveItems As Boolean = False
		Dim oldUnassignedHandling As Boolean = False
		Dim oldRES As Boolean = False
		Dim oldROF As Boolean = False
		Dim oldBreak As Boolean = False, oldDBRecalc As Boolean = False
		Dim oldEQLC As Boolean = UIConfig.ShowLibraryEQLC
		Dim oldEquipNameTL As Boolean = EngineConfig.ShowEquipmentDisplayNameTL
		Dim oldMultiLine As Boolean = False

		For i = 1 To 12
			oldGrouping(i) = New TraitListGroupingOptions
		Next

		If Sys.CurChar IsNot Nothing Then
			For i = 1 To 12
				' CopyTo fills separate objects, so the later Matches check compares against a
				' real snapshot and not the live grouping the dialog edits.
				Sys.CurChar.TraitGrouping(i).CopyTo(oldGrouping(i))
			Next
			oldInactiveItemAction = Sys.CurChar.RenderNonLoadoutItemsInactive
			oldGrayOutInactiveItems = Sys.CurChar.GrayOutInactiveItems
			oldUnassignedHandling = Sys.CurChar.IncludeUnassignedItemsInCurrentLoadout

			oldROF = Sys.CurChar.Settings.ShowMalf
			oldRES = Sys.CurChar.Settings.ShowLC
			oldBreak = Sys.CurChar.Settings.ShowBreak
			oldDBRecalc = Sys.CurChar.Settings.ApplyDBToActiveDefenses
		End If

		If Sys.CurChar IsNot Nothing Then
			userListReordering = Sys.CurChar.AllowUserTraitOrdering
		End If

		oldMultiLine = UIConfig.AllowMultiLineTraitDisplay

		Filters = New frmOptions
		If DisplayConfig.InTabletMode Then Filters.MaximizeBox = False

		Me.Cursor = Cursors.WaitCursor
		Filters.Hide()
		Filters.PrinterSheetProfiles = PrinterSheetProfiles
		Filters.ExportSheetProfiles = ExportSheetProfiles
		Filters.Font = DisplayConfig.DisplayFont
		Me.Cursor = Cursors.Default

		Filters.ShowDialog(Me)
		' A change in child sort order alone is enough to force a redraw.
		If Filters.ChildSortChanged Then Changed = True

		Filters.Dispose()

		' Multi-row tabs are applied even when no character is loaded; everything after this needs
		' one.
		If tabTraits.MultiLine <> UIConfig.AllowMultiRowTraitTabs Then tabTraits.MultiLine = UIConfig.AllowMultiRowTraitTabs

		If Sys.CurChar Is Nothing Then Exit Sub

		If userListReordering = Sys.CurChar.AllowUserTraitOrdering Then

		Else
			Changed = True
		End If

		If oldMultiLine <> UIConfig.AllowMultiLineTraitDisplay Then Changed = True

		If HiddenItemsLvl <> UIConfig.HiddenItemTransparencyLevel Then Changed = True

		' The grouping comparison is skipped once Changed is already set, because it can only set
		' Changed.
		If Not Changed Then
			For TraitGroupingLevel = 1 To 12
				If Not Sys.CurChar.TraitGrouping(TraitGroupingLevel).Matches(oldGrouping(TraitGroupingLevel)) Then
					Changed = True
					Exit For
				End If
			Next
		End If

		If oldEQLC <> UIConfig.ShowLibraryEQLC Then Changed = True

		If oldEquipNameTL <> EngineConfig.ShowEquipmentDisplayNameTL Then Changed = True

		If oldGrayOutInactiveItems <> Sys.CurChar.GrayOutInactiveItems Then Changed = True

		' Turning non-loadout rendering off reactivates equipment whose "inactive" tag names a
		' loadout that still exists. Either direction of the switch forces a re-sort and redraw.
		If oldInactiveItemAction <> Sys.CurChar.RenderNonLoadoutItemsInactive Then

			'1. If we are changing to not render inactive items, always deactivate them all.
			'2. If we are changing to treat them as inactive, and it was the other one, reactivate them all.

			If oldInactiveItemAction Then
				'Reactivate
				Dim tmpGUID As String = ""

				For Each itm As GCATrait In Sys.CurChar.Items
					If itm.ItemType = TraitTypes.Equipment Then
						tmpGUID = itm.TagItem("inactive")

						If tmpGUID <> "" Then
							If Sys.CurChar.LoadOuts.Contains(tmpGUID) Then
								Sys.CurChar.ReActivateItem(itm.CollectionKey)
							End If
						End If
					End If
				Next

				sortChanged = True
				Changed = True            'Redraw after sort in UpdateUI.

			Else
				'Deactivate
				sortChanged = True
				Changed = True

			End If

		End If

		If oldUnassignedHandling <> Sys.CurChar.IncludeUnassignedItemsInCurrentLoadout Then
			Changed = True
			sortChanged = True
		End If

		If oldROF <> Sys.CurChar.Settings.ShowMalf Then Changed = True
		If oldRES <> Sys.CurChar.Settings.ShowLC Then Changed = True
		If oldBreak <> Sys.CurChar.Settings.ShowBreak Then Changed = True
		If oldDBRecalc <> Sys.CurChar.Settings.ApplyDBToActiveDefenses Then
			Changed = True
			recalcNeeded = True
		End If

		' Any of the 12 tab names differing from its default long list name forces a redraw.
		For i = 1 To 12
			If Sys.CurChar.CustomTraitTabName(CType(i, TraitTypes)) <> modHelperFunctions.ReturnLongListName(i) Then
				Changed = True
				Exit For
			End If
		Next

		' A full recalculation already covers the re-sort, so sortChanged is cleared to avoid a
		' second Calculate.
		If recalcNeeded Then
			Sys.CurChar.RecalculateAll(False, False)
			sortChanged = False
			Changed = True
		End If

		If sortChanged Then Sys.CurChar.Calculate()
		If Changed Then UpdateUI()

	End Sub

#End Region

#Region "Sheet Options"

	Public Sub ShowSheetOptions() Implements INotify.ShowSheetOptions

		Dim Filters As New frmSheetOptions

		If DisplayConfig.InTabletMode Then
			Filters.MaximizeBox = False
		End If

		Me.Cursor = Cursors.WaitCursor

		Dim PS As New Collection

		' Only export and print sheet plugins are offered, keyed by class name, so two plugins
		' sharing a class name would make Collection.Add throw.
		For Each p As PluginReference In Plugins
			If p.IsExportSheet OrElse p.IsPrintSheet Then
				PS.Add(p, p.PluginClassInfo.ClassName)
			End If
		Next

		Filters.Hide()
		Filters.Plugins = PS
		Filters.Font = DisplayConfig.DisplayFont

		Me.Cursor = Cursors.Default
		' The dialog opens on the preview sheet's profile when one is set.
		If UIConfig.PreviewSheetName <> "" Then Filters.StartupProfile = UIConfig.PreviewSheetName
		Filters.ShowDialog(Me)

		Filters.Dispose()

		' Sheet profiles are rebuilt and the sheet view redrawn only while the user is in sheet
		' display mode.
		If DisplayConfig.UserDisplayMode = DisplayModes.Sheet Then
			InitSheetProfiles()
			UpdateUISheetView(False)
		End If

	End Sub

#End Region

#Region "Character Libraries"

	''' <summary>
	''' Opens the library manager and returns the selected library path, or "" on cancel. Edited
	''' libraries that are currently loaded are cleared and reloaded from disk.
	''' </summary>
	Public Function ShowLibrary(Optional AsDialog As Boolean = False) As String Implements INotify.ShowLibrary

		TooBusyForLoadingCharacters = True
		Dim Filters As New frmManageLibrary
		Dim LibraryPath As String = ""

		If DisplayConfig.InTabletMode Then
			Filters.MaximizeBox = False
		End If

		Filters.Hide()
		Filters.Font = DisplayConfig.DisplayFont

		If AsDialog Then
			Filters.AsDialog = True
		End If

		Filters.ShowDialog(Me)

		If Filters.Canceled = False Then
			LibraryPath = Filters.CurrentLibraryFolder & Filters.CurrentLibrary

			If Filters.NumberOfLibrariesChanged > 0 Then
				Dim LibrariesToReload As New Collection
				Dim tmpLibraries As New Collection
				Dim s As String = ""
				Dim LibraryStatusHere As Boolean
				tmpLibraries = Filters.LibrariesChanged

				' Changed libraries that are not loaded in Sys.Libraries are ignored; each key
				' doubles as the file passed to LoadLibrary.
				For Each s In tmpLibraries
					If Sys.Libraries.Contains(s) Then
						LibrariesToReload.Add(s, s)
					End If
				Next

				LibraryStatusHere = False

				' If a caller already has frmWorking open, it is neither reopened nor closed here,
				' so the caller's status window survives.
				If frmWorking.Visible Then LibraryStatusHere = True

				If LibrariesToReload.Count > 0 Then
					If Not LibraryStatusHere Then
						Me.Cursor = Cursors.WaitCursor
						frmWorking.Font = DisplayConfig.DisplayFont
						frmWorking.Show(Me)
					End If

					' Picks singular or plural wording. Example: one changed library gives
					' "Reloading 1 changed library . . .".
					If LibrariesToReload.Count = 1 Then
						WorkPrint("Reloading " & LibrariesToReload.Count & " changed library . . .", Priority.Console)
					Else
						WorkPrint("Reloading " & LibrariesToReload.Count & " changed libraries . . .", Priority.Console)
					End If

					Dim CurLibrary As GCALibrary

					For Each s In LibrariesToReload
						CurLibrary = Sys.Libraries(s)
						CurLibrary.Clear()
						CurLibrary.LoadLibrary(s)
					Next

					UpdateUI()

					WorkPrint(". . . Done.", Priority.Normal)

					If Not LibraryStatusHere Then
						frmWorking.Close()
						Me.Cursor = Cursors.Default
					End If
				End If
			End If
		End If

		Filters.Dispose()
		TooBusyForLoadingCharacters = False

		Return LibraryPath

	End Function

	''' <summary>
	''' Exits quietly when there is no system, character or library. Otherwise the character's
	''' library is cleared and reloaded from its file, and the UI is redrawn.
	''' </summary>
	Public Sub ReloadCurCharLibrary() Implements INotify.ReloadCurCharLibrary

		If Sys Is Nothing Then Exit Sub
		If Sys.CurChar Is Nothing Then Exit Sub
		If Sys.CurChar.Library Is Nothing Then Exit Sub

		Dim CurLibrary As GCALibrary
		Dim s As String = ""

		TooBusyForLoadingCharacters = True

		Me.Cursor = Cursors.WaitCursor
		frmWorking.Font = DisplayConfig.DisplayFont
		frmWorking.Show(Me)

		CurLibrary = Sys.CurChar.Library

		WorkPrint("Reloading library '" & CurLibrary.Name & "' . . .", Priority.Console)

		' The file name is read before Clear is called, and the reload uses that saved value.
		s = CurLibrary.LibraryFile

		CurLibrary.Clear()
		CurLibrary.LoadLibrary(s)

		UpdateUI()

		WorkPrint(". . . Done.", Priority.Normal)

		frmWorking.Close()
		Me.Cursor = Cursors.Default

		TooBusyForLoadingCharacters = False

	End Sub

#End Region

#Region "Character level stuff"

	Public Sub ShowCharacterTags() Implements INotify.ShowCharacterTags

		Dim Filters As New frmCharTags
		If DisplayConfig.InTabletMode Then
			Filters.MaximizeBox = False
		End If

		TooBusyForLoadingCharacters = True

		Me.Cursor = Cursors.WaitCursor
		Filters.Hide()
		Filters.Character = Sys.CurChar
		Filters.Font = DisplayConfig.DisplayFont
		Me.Cursor = Cursors.Default

		Filters.ShowDialog(Me)

		' The character is marked updated only on accept, but the display is refreshed either way.
		If Filters.Canceled = False Then
			Sys.CurChar.Updated()
		End If

		Filters.Dispose()

		RefreshCharDisplay()

		TooBusyForLoadingCharacters = False

	End Sub

	Public Sub ShowCampaignSettings() Implements INotify.ShowCampaignSettings

		Dim Filters As New frmCampaignSettings
		Dim itm As GCATrait = Nothing
		Dim tmp As String = ""
		Dim i As Integer
		Dim CurList As Collection
		Dim MoneyTrait As GCATrait

		TooBusyForLoadingCharacters = True
		Me.Cursor = Cursors.WaitCursor
		Filters.Hide()
		Filters.CampaignInfo = Sys.CurChar.Campaign

		CurList = New Collection
		' A position above 0 means the trait was found. When Tech Level is missing, a temporary
		' trait scored from the campaign's BaseTL is shown instead, and itm stays Nothing.
		i = Sys.CurChar.ItemPositionByNameAndExt("Tech Level", 1, 0)
		If i > 0 Then
			itm = Sys.CurChar.Items.Item(i)
			' The old displayed TL is kept so a change can be detected after the dialog closes.
			tmp = itm.DisplayScore
			CurList.Add(itm)
		Else
			MoneyTrait = New GCATrait
			MoneyTrait.Name = "Tech Level"
			' Val reads the leading number of BaseTL and gives 0 when there is none.
			MoneyTrait.Score = Val(Sys.CurChar.Campaign.BaseTL)
			CurList.Add(MoneyTrait)
		End If

		i = Sys.CurChar.ItemPositionByNameAndExt("Money", 1, 0)
		If i > 0 Then
			CurList.Add(Sys.CurChar.Items.Item(i))
		End If
		Filters.Items = CurList

		Filters.Font = DisplayConfig.DisplayFont
		Me.Cursor = Cursors.Default

		Filters.ShowDialog(Me)
		If Filters.Canceled = False Then
			Sys.CurChar.Calculate()
			Sys.CurChar.Updated()
		End If

		Filters.Dispose()

		RefreshCharDisplay()

		TooBusyForLoadingCharacters = False
		' The follow-up runs only for a real Tech Level trait whose displayed score changed.
		' Example: TL 8 to 9 offers every trait with a "tl" tag to be moved to 9.
		If itm IsNot Nothing Then
			Dim newTL As String = itm.DisplayScore
			If tmp <> newTL Then
				Dim ChangeTLDialog As frmQuickPick
				Dim ListItems As Collection
				Dim ListItem As frmQuickPick.QuickPickItem

				ListItems = New Collection
				For Each XitemTmp As GCATrait In Sys.CurChar.Items
					If XitemTmp.TagItem("tl") <> "" Then
						ListItem = New frmQuickPick.QuickPickItem
						ListItem.DisplayText = modHelperFunctions.ReturnListPrefix(XitemTmp.ItemType) & ":" & XitemTmp.FullNameTL
						ListItem.UserData = XitemTmp
						ListItems.Add(ListItem)
					End If
				Next

				' TooBusyForLoadingCharacters was already lowered above, so this early exit leaves
				' it clear.
				If ListItems.Count = 0 Then Exit Sub

				ChangeTLDialog = New frmQuickPick
				If DisplayConfig.InTabletMode Then
					ChangeTLDialog.MaximizeBox = False
				End If
				TooBusyForLoadingCharacters = True
				Me.Cursor = Cursors.WaitCursor
				ChangeTLDialog.Hide()
				ChangeTLDialog.Font = DisplayConfig.DisplayFont
				ChangeTLDialog.ListItems = ListItems
				ChangeTLDialog.Caption = String.Format(My.Resources.TLChangedDialogNotice, newTL)
				Me.Cursor = Cursors.Default
				ChangeTLDialog.ShowDialog(Me)

				If Not ChangeTLDialog.Canceled Then
					For Each chg As frmQuickPick.QuickPickItem In ListItems
						If chg.IsSelected Then
							itm = CType(chg.UserData, GCATrait)
							' Each selected trait gets the new TL, is queued for recalculation and
							' has its list marked changed; TrickleRecalcItems then processes the
							' queue once.
							itm.TagItem("tl") = newTL
							Sys.CurChar.PushRecalcItems(itm)
							Sys.CurChar.ListChanged(itm.ItemType) = True
						End If
					Next

					Sys.CurChar.TrickleRecalcItems()
				End If

				ChangeTLDialog.Dispose()

				RefreshCharDisplay()
				TooBusyForLoadingCharacters = False
			End If
		End If

	End Sub

	Public Sub ShowCampaignLog() Implements INotify.ShowCampaignLog

		Dim Filters As New frmCampaignLog

		If DisplayConfig.InTabletMode Then
			Filters.MaximizeBox = False
		End If

		TooBusyForLoadingCharacters = True
		Me.Cursor = Cursors.WaitCursor
		Filters.Hide()
		Filters.CampaignInfo = Sys.CurChar.Campaign
		Filters.Font = DisplayConfig.DisplayFont
		Me.Cursor = Cursors.Default

		Filters.ShowDialog(Me)

		' On accept, the character is recalculated, its effects on other traits are pushed with
		' AffectWhatIAffect, and it is marked updated; the display refreshes in either case.
		If Filters.Canceled = False Then
			Sys.CurChar.Calculate()
			Sys.CurChar.AffectWhatIAffect()
			Sys.CurChar.Updated()
		End If

		Filters.Dispose()

		RefreshCharDisplay()

		TooBusyForLoadingCharacters = False

	End Sub

#End Region

End Class
