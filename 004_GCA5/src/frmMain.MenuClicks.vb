Imports GCA5Engine

' The Click handlers of the menu and toolbar items whose routine takes arguments, toggles a
' setting or has none of its own. The items that run one routine as it stands are joined by
' Handles on that routine (Show*, Character*, the trait actions of frmMain.TraitCommands.vb ...).
Partial Public Class frmMain

    ''' <summary>
    ''' One handler serves the New menu item, the New toolbar button and its default entry, and both
    ''' "Choose" entries. Only the sender decides what is passed on.
    ''' </summary>
    Private Sub menuFileNew_Click(sender As Object, e As EventArgs) Handles menuFileNew.Click, toolbitNew.ButtonClick, toolbitNewDefault.Click, mnuFileNewChoose.Click, toolbitNewChoose.Click
        ' True only when the click came from mnuFileNewChoose or toolbitNewChoose; every other
        ' sender passes False. For example, clicking toolbitNew's button part or toolbitNewDefault
        ' passes False.
        CharacterNew(sender Is mnuFileNewChoose OrElse sender Is toolbitNewChoose)
    End Sub

    Private Sub menuFileClose_Click(sender As Object, e As EventArgs) Handles menuFileClose.Click, toolbitClose.Click
        CharacterClose()
    End Sub

    Private Sub menuFileExit_Click(sender As Object, e As EventArgs) Handles menuFileExit.Click
        ' Close goes through the form's normal closing sequence, so FormClosing handling runs
        ' instead of the process ending outright.
        Me.Close()
    End Sub

    ''' <summary>Prints or previews the current character on its own print sheet.</summary>
    Private Sub menuFilePrint_Click(sender As Object, e As EventArgs) Handles menuFilePrint.Click, toolbitPrint.ButtonClick, menuFilePreview.Click, toolbitPreview.ButtonClick
        ' With no current character there is no print sheet to read, so the click does nothing.
        If CurChar Is Nothing Then Exit Sub
        ' Preview is chosen by sender: menuFilePreview and toolbitPreview pass True, menuFilePrint
        ' and toolbitPrint pass False. Both use the sheet held in the character's PrintSheet.
        CharacterPrint(CurChar.PrintSheet, sender Is menuFilePreview OrElse sender Is toolbitPreview)
    End Sub

    ''' <summary>Chooses the printer; its page settings become the ones the sheets print with.</summary>
    Private Sub PrintSetupToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PrintSetupToolStripMenuItem.Click
        Dim NewFrm As New PrintDialog
        ' A new PrinterSettings object starts the dialog on the system's default printer.
        NewFrm.PrinterSettings = New System.Drawing.Printing.PrinterSettings
        ' With no printer installed there are no printer page settings to take.
        If NewFrm.ShowDialog(Me) = Windows.Forms.DialogResult.OK AndAlso NewFrm.PrinterSettings.IsValid Then
            ' Only the chosen printer's default page settings are copied into ActivePageSettings.
            ' Cancel, or an invalid printer, leaves them as they were.
            ActivePageSettings.AssignFrom(NewFrm.PrinterSettings.DefaultPageSettings)
            ' Only in Sheet mode is the view rebuilt here; other modes are not redrawn by this
            ' handler.
            If DisplayConfig.UserDisplayMode = DisplayModes.Sheet Then UpdateUISheetView(False)
        End If
    End Sub

    Private Sub menuFileLibrary_Click(sender As Object, e As EventArgs) Handles menuFileLibrary.Click, toolbitLibrary.ButtonClick, toolbitLibrary2.Click
        ShowLibrary()
    End Sub

    Private Sub menuCharacterLibrary_Click(sender As Object, e As EventArgs) Handles menuCharacterLibrary.Click, toolbitCharLibrary.Click
        ShowCharLibrary()
    End Sub

    Private Sub toolbitReloadLibrary_Click(sender As Object, e As EventArgs) Handles toolbitReloadLibrary.Click
        ReloadCurCharLibrary()
    End Sub

#Region "Edit"
    ''' <summary>The text box that has the focus, looked for down through the nested containers.</summary>
    Private Function FocusedTextBox() As TextBoxBase
        ' The form's ActiveControl may itself be a container, such as a split container or user
        ' control, so it is only the starting point of the search.
        Dim Focused As Control = Me.ActiveControl
        ' The loop descends while the control is a ContainerControl with an active child. For
        ' example, form, then SplitContainer, then UserControl, then TextBox stops at the TextBox,
        ' which is not a ContainerControl.
        Do While TypeOf Focused Is ContainerControl AndAlso DirectCast(Focused, ContainerControl).ActiveControl IsNot Nothing
            Focused = DirectCast(Focused, ContainerControl).ActiveControl
        Loop
        ' Nothing comes back when the deepest focused control is not a TextBoxBase, such as a list
        ' or grid. This is why every Edit handler below calls it with ?.
        Return TryCast(Focused, TextBoxBase)
    End Function

    Private Sub menuEditCut_Click(sender As Object, e As EventArgs) Handles menuEditCut.Click
        ' When no text box has the focus, the null-conditional call makes the command a no-op.
        ' Copy, Paste and Select All behave the same way.
        FocusedTextBox()?.Cut()
    End Sub
    Private Sub menuEditCopy_Click(sender As Object, e As EventArgs) Handles menuEditCopy.Click
        FocusedTextBox()?.Copy()
    End Sub
    Private Sub menuEditPaste_Click(sender As Object, e As EventArgs) Handles menuEditPaste.Click
        FocusedTextBox()?.Paste()
    End Sub
    Private Sub SelectAllToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SelectAllToolStripMenuItem.Click
        FocusedTextBox()?.SelectAll()
    End Sub
#End Region

#Region "Character and Traits"
    Private Sub menuCharacterResync_Click(sender As Object, e As EventArgs) Handles menuCharacterResync.Click
        If CurChar Is Nothing Then Exit Sub
        Resync(CurChar)
    End Sub

    Private Sub menuCharacterTags_Click(sender As Object, e As EventArgs) Handles menuCharacterTags.Click
        ShowCharacterTags()
    End Sub

    Private Sub menuViewCampaignLog_Click(sender As Object, e As EventArgs) Handles menuViewCampaignLog.Click, toolbitCampaignLog.Click
        ShowCampaignLog()
    End Sub

    Private Sub menuViewCampaignSettings_Click(sender As Object, e As EventArgs) Handles menuViewCampaignSettings.Click, toolbitCampaignSettings.Click
        ShowCampaignSettings()
    End Sub

    Private Sub menuToolsRecalcAll_Click(sender As Object, e As EventArgs) Handles menuToolsRecalcAll.Click
        If CurChar Is Nothing Then Exit Sub
        ' The wait cursor covers only RecalculateAll; it is reset before the display refresh.
        Me.Cursor = Cursors.WaitCursor
        CurChar.RecalculateAll(True, True)
        Me.Cursor = Cursors.Default
        ' The display is refreshed once, after the whole recalculation, so it shows the final
        ' values.
        RefreshCharDisplay()
    End Sub

    Private Sub menuToolsRandomCharacter_Click(sender As Object, e As EventArgs) Handles menuToolsRandomCharacter.Click, menuToolsNewRandomCharacter.Click
        ' True only for menuToolsNewRandomCharacter; the other item passes False.
        RandomCharacter(sender Is menuToolsNewRandomCharacter)
    End Sub

    ''' <summary>Adds the selected traits to a loadout the user picks among the character's loadouts.</summary>
    Private Sub mnuRightClickLoadoutAddTo_Click(sender As Object, e As EventArgs) Handles mnuRightClickLoadoutAddTo.Click
        If CurChar Is Nothing Then Exit Sub
        ' Names are added in loadout order from index 1, so entry i of the list names
        ' CurChar.LoadOuts(i).
        Dim Names As New Collection
        For i As Integer = 1 To CurChar.LoadOuts.Count
            Names.Add(CurChar.LoadOuts(i).Name)
        Next
        Dim Pick As Integer = QuickUserSelection("Add To Loadout", "Choose the loadout for the selected traits.", Names)
        ' Any pick under 1, such as 0, leaves the traits untouched. Otherwise Pick is used
        ' directly as the LoadOuts index.
        If Pick < 1 Then Exit Sub
        ' The index was taken from CurChar's loadout list but is applied to c.LoadOuts, where c is
        ' the character ForSelectedTraits passes along with each trait t.
        ForSelectedTraits(Sub(c, t) c.LoadOuts(Pick).AddItem(t))
    End Sub
#End Region

#Region "Tools and View"
    Private Sub menuToolsOptions_Click(sender As Object, e As EventArgs) Handles menuToolsOptions.Click, toolbitOptions.Click
        ShowOptions()
    End Sub

    Private Sub menuToolsSheetOptions_Click(sender As Object, e As EventArgs) Handles menuToolsSheetOptions.Click, toolbitSheetOptions.Click
        ShowSheetOptions()
    End Sub

    Private Sub toolbitDisplayPrefs_Click(sender As Object, e As EventArgs) Handles toolbitDisplayPrefs.Click
        ShowDisplayPrefs()
    End Sub

    ''' <summary>Shows the floater, or hides it and remembers that the user closed it.</summary>
    Private Sub menuToolsFloater_Click(sender As Object, e As EventArgs) Handles menuToolsFloater.Click
        ' Without a floater there is nothing to show or hide.
        If floater Is Nothing Then Exit Sub
        ' The setting is recorded before the flip. A visible floater stores FloaterClosed = True
        ' and is hidden; a hidden one stores False and is shown.
        WindowsConfig.FloaterClosed = floater.Visible
        floater.Visible = Not floater.Visible
    End Sub

    Private Sub menuToolsToolbar_Click(sender As Object, e As EventArgs) Handles menuToolsToolbarFile.Click, menuToolsToolbarCharacter.Click, menuToolsToolbarDisplay.Click
        ' Each item flips only its own toolbar setting. ArrangeInfoPanes then lays the form out
        ' again from all the settings.
        If sender Is menuToolsToolbarFile Then UIConfig.ShowFileToolbar = Not UIConfig.ShowFileToolbar
        If sender Is menuToolsToolbarCharacter Then UIConfig.ShowCharacterToolbar = Not UIConfig.ShowCharacterToolbar
        If sender Is menuToolsToolbarDisplay Then UIConfig.ShowDisplayToolbar = Not UIConfig.ShowDisplayToolbar
        ArrangeInfoPanes()
    End Sub

    Private Sub menuToolsTraitInfoPane_Click(sender As Object, e As EventArgs) Handles menuToolsTraitInfoPane.Click
        UIConfig.InfoPaneClosed = Not UIConfig.InfoPaneClosed
        ' The tick image mirrors the setting: a new tick Bitmap is set while the pane is open, and
        ' the image is cleared when it is closed.
        menuToolsTraitInfoPane.Image = If(UIConfig.InfoPaneClosed, Nothing, New Bitmap(My.Resources.alpha_24_tick))
        ArrangeInfoPanes()
    End Sub

    Private Sub menuToolsLoggingPane_Click(sender As Object, e As EventArgs) Handles menuToolsLoggingPane.Click
        UIConfig.LogPaneClosed = Not UIConfig.LogPaneClosed
        menuToolsLoggingPane.Image = If(UIConfig.LogPaneClosed, Nothing, New Bitmap(My.Resources.alpha_24_tick))
        ArrangeInfoPanes()
    End Sub

    Private Sub menuViewLogging_Click(sender As Object, e As EventArgs) Handles menuViewLoggingBottom.Click, menuViewLoggingRight.Click
        ' Any sender other than menuViewLoggingRight selects the bottom position.
        UIConfig.LoggingPaneMode = If(sender Is menuViewLoggingRight, LoggingPanePosition.FormRight, LoggingPanePosition.FormBottom)
        ArrangeInfoPanes()
    End Sub

    ''' <summary>Collapses or restores the library pane (or the thumbnails pane) beside the view.</summary>
    Private Sub LibraryPane_Click(sender As Object, e As EventArgs) Handles toolbuttonLibraryPane.Click, toolbitPreviewLibraryPane.Click, toolbitPreviewThumbsPane.Click
        ' The default split is the one beside the traits view, used for toolbuttonLibraryPane. The
        ' two preview buttons replace it with splitSheetView or splitPreview.
        Dim Split As SplitContainer = splitSysTraitsAndCharView
        If sender Is toolbitPreviewLibraryPane Then Split = splitSheetView
        If sender Is toolbitPreviewThumbsPane Then Split = splitPreview
        Split.Panel1Collapsed = Not Split.Panel1Collapsed
        ' The button is checked while Panel1 is showing. The DirectCast requires every sender of
        ' this handler to be a ToolStripButton.
        DirectCast(sender, ToolStripButton).Checked = Not Split.Panel1Collapsed
    End Sub

    ''' <summary>The display toolbar's switches: each flips its setting, then the view is rebuilt.</summary>
    Private Sub DisplayOption_Click(sender As Object, e As EventArgs) Handles toolbitShowHidden.Click, toolbitShowComponents.Click, toolbitEasyDrag.Click, toolbitVertFlowOverride.Click, toolbitHorizFlowOverride.Click
        If sender Is toolbitShowHidden Then UIConfig.ShowAllHidden = Not UIConfig.ShowAllHidden
        If sender Is toolbitShowComponents Then UIConfig.ShowAllComponents = Not UIConfig.ShowAllComponents
        If sender Is toolbitEasyDrag Then UIConfig.UseEasyDragging = Not UIConfig.UseEasyDragging
        ' The two flow overrides exclude each other: clicking either flips it and clears the
        ' other. So turning Vertical on and then Horizontal on leaves only Horizontal on.
        If sender Is toolbitVertFlowOverride Then
            DisplayConfig.VerticalFlowOverride = Not DisplayConfig.VerticalFlowOverride
            DisplayConfig.HorizontalFlowOverride = False
        ElseIf sender Is toolbitHorizFlowOverride Then
            DisplayConfig.HorizontalFlowOverride = Not DisplayConfig.HorizontalFlowOverride
            DisplayConfig.VerticalFlowOverride = False
        End If
        ' The tool strips are updated from the new settings before UpdateUI rebuilds the view.
        UpdateToolStrips()
        UpdateUI()
    End Sub

    ''' <summary>Switches among the Unified, Classic, Sheet and Party views (the pages of tabUserView).</summary>
    Private Sub DisplayMode_Click(sender As Object, e As EventArgs) Handles toolbitCompactMode.Click, toolbitClassicMode.Click, toolbitSheetMode.Click, toolbitConsoleMode.Click
        ' The current sheet view position is saved while the old mode is still active, before
        ' UserDisplayMode changes.
        SaveCharSheetViewPosition()
        If sender Is toolbitClassicMode Then
            DisplayConfig.UserDisplayMode = DisplayModes.Classic
        ElseIf sender Is toolbitSheetMode Then
            DisplayConfig.UserDisplayMode = DisplayModes.Sheet
        ElseIf sender Is toolbitConsoleMode Then
            DisplayConfig.UserDisplayMode = DisplayModes.Party
        Else
            ' Any sender not matched above, which here is toolbitCompactMode, selects Compact.
            DisplayConfig.UserDisplayMode = DisplayModes.Compact
        End If
        ' The enum value is used directly as the tab index, so DisplayModes' values must follow
        ' the order of tabUserView's pages.
        tabUserView.SelectedIndex = DisplayConfig.UserDisplayMode
        UpdateToolStrips()
        UpdateUI()
    End Sub
#End Region

#Region "Help"
    ''' <summary>Opens the first PDF in the program folder whose name holds "guide".</summary>
    Private Sub menuHelpGuide_Click(sender As Object, e As EventArgs) Handles menuHelpGuide.Click
        ' GetFiles returns names in no guaranteed order, so "first" means first as the file system
        ' lists them.
        For Each FileName As String In IO.Directory.GetFiles(EngineConfig.BaseProgramFolder)
            ' The name is lowercased before the Like test, so "User Guide.pdf" becomes "user
            ' guide.pdf" and matches "*guide*.pdf" whatever the compare option.
            If IO.Path.GetFileName(FileName).ToLower Like "*guide*.pdf" Then
                Try
                    ' Mono's shell execute doesn't hand a document to the desktop's opener (xdg-open): it is started here.
                    If Environment.OSVersion.Platform = PlatformID.Unix Then Process.Start("xdg-open", """" & IO.Path.GetFullPath(FileName) & """") Else Process.Start(FileName)
                Catch ex As Exception
                    ' A failure to start the viewer is reported through Notify. The Exit Sub below
                    ' still ends the search, so the not-found message is not shown as well.
                    Notify("Couldn't open the user guide '" & FileName & "': " & ex.Message, Priority.Med)
                End Try
                Exit Sub
            End If
        Next
        ' Reached only when no file name in the folder matched the pattern.
        MsgBox("The user guide isn't in the program folder (" & Application.StartupPath & ").", MsgBoxStyle.Information, "User Guide")
    End Sub

    Private Sub menuHelpAbout_Click(sender As Object, e As EventArgs) Handles menuHelpAbout.Click
        ' The version shown is the running assembly's version from My.Application.Info.
        MsgBox(modConstants.ProgramName & vbNewLine & "Version " & My.Application.Info.Version.ToString & vbNewLine & vbNewLine &
               My.Resources.ShortCopyrightMessage, MsgBoxStyle.Information, "About " & modConstants.ProgramName)
    End Sub
#End Region

End Class
