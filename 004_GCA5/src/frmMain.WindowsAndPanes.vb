' Opens the main form's secondary windows (appearance, protection, notes, loadouts, transforms,
' portrait, messages, groups, search, party log, build book, traits, page setup) and lays out its
' splitters, information panes and toolbars from saved settings. Most modal openers follow one
' sequence: raise TooBusyForLoadingCharacters, show a wait cursor, keep the new form hidden while
' its font and character are assigned, restore the cursor, run ShowDialog, and then mark or
' recalculate the current character only if the dialog was not canceled. They then dispose the
' form, usually refresh the character display, and clear the busy flag. ArrangeInfoPanes decides
' which panes are collapsed and where the log panel lives, and ArrangeSplitters restores the
' splitter positions those panes use.
Imports GCA5.modFuncs
Imports GCA5Engine
Imports GCA5.modConstants

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form
    Implements INotify

#Region "Form variables"

#End Region

#Region "Form functions"
    ''' <summary>
    ''' Opens the appearance editor for the current character. Unlike most openers here, it does not
    ''' check tablet mode. The display is refreshed whether or not the dialog was canceled, but the
    ''' character is only marked as updated on confirmation.
    ''' </summary>
    Public Sub ShowAppearance() Handles menuViewAppearance.Click, toolbitAppearance.Click
        Dim NewFrm As New frmAppearance
        Me.TooBusyForLoadingCharacters = True
        Me.Cursor = Cursors.WaitCursor
        ' Keeps the form invisible while its properties are set; ShowDialog below is what makes it
        ' visible.
        NewFrm.Hide()
        NewFrm.Character = Me.Sys.CurChar
        NewFrm.Font = Me.DisplayConfig.DisplayFont

        Me.Cursor = Cursors.Default

        NewFrm.ShowDialog(Me)
        If Not NewFrm.Canceled Then
            Me.Sys.CurChar.Updated()
        End If
        NewFrm.Dispose()
        Me.RefreshCharDisplay()
        Me.TooBusyForLoadingCharacters = False
    End Sub

    ''' <summary>
    ''' Toolbar and menu entry point that runs the protection editor against the current character.
    ''' </summary>
    Public Sub ShowProtection() Handles menuViewProtection.Click, toolbitProtection.Click
        Me.ShowProtection(Me.Sys.CurChar)
    End Sub

    ''' <summary>
    ''' Edits body and hit-location data for any character passed in. On confirmation it rebuilds
    ''' the character's default body data, its shared body-image store and its loadout list from the
    ''' dialog's loadouts, then recalculates. It never refreshes the main display itself, so callers
    ''' that need a redraw must do it.
    ''' </summary>
    Public Sub ShowProtection(ByVal Character As GCACharacter)
        Dim NewFrm As New frmProtection
        Dim NewLoadOut As LoadOut
        Dim NewImageRef As ImageReference
        Dim Loadout As LoadOut
        Dim ReturnedLoadOut As LoadOut

        If Me.DisplayConfig.InTabletMode Then
            NewFrm.MaximizeBox = False
        End If
        Me.TooBusyForLoadingCharacters = True
        Me.Cursor = Cursors.WaitCursor
        NewFrm.Hide()
        NewFrm.Font = Me.DisplayConfig.DisplayFont
        NewFrm.Character = Character
        Me.Cursor = Cursors.Default
        NewFrm.ShowDialog(Me)
        If Not NewFrm.Canceled Then
            ' The dialog's unassigned-items loadout supplies the character-wide default body, body
            ' type name and hit table before that loadout is discarded below.
            Character.DefaultBodyImage = NewFrm.CharacterDefaultBodyImage
            Character.DefaultBody = NewFrm.CharacterUnassignedItemsLoadout.Body
            Character.DefaultBodyType = Character.DefaultBody.Name
            NewFrm.CharacterUnassignedItemsLoadout.HitTable.CopyTo(Character.DefaultHitTable)
            ' The store is rebuilt entirely from the returned loadouts, so any image no longer
            ' used by a loadout is dropped.
            Character.BodyImageStore.Clear()
            For Each Loadout In NewFrm.AllMyLoadOuts
                ' Loadouts without a body image add nothing to the store.
                If Loadout.BodyImage.FileName = "" Then Continue For
                ' Images are de-duplicated by CollectionKey and the first one wins. For example,
                ' three loadouts sharing one image file leave a single store entry.
                If Character.BodyImageStore.Contains(Loadout.BodyImage.CollectionKey()) Then Continue For
                NewImageRef = New ImageReference
                Loadout.BodyImage.CopyTo(NewImageRef)
                Character.BodyImageStore.Add(NewImageRef)
            Next

            ' This step must run after the store is rebuilt, because each copied loadout is
            ' re-pointed at a store entry looked up by key.
            Character.LoadOuts.Clear()
            For Each ReturnedLoadOut In NewFrm.AllMyLoadOuts
                NewLoadOut = New LoadOut
                ReturnedLoadOut.CopyTo(NewLoadOut)
                Character.LoadOuts.Add(NewLoadOut)
                'whoa this feels fragile
                If NewLoadOut.BodyImage.FileName <> "" Then
                    ' Every non-empty image here came from the same AllMyLoadOuts list used to
                    ' fill the store, so its key is present. After this line, loadouts that share
                    ' an image refer to one store object instead of separate copies.
                    NewLoadOut.BodyImage = Character.BodyImageStore.Item(NewLoadOut.BodyImage.CollectionKey())
                End If
            Next

            ' The unassigned-items loadout was copied in with the others and is now removed by its
            ' constant key; its data already lives in the default body fields set above.
            Character.LoadOuts.Remove(GCA5Engine.modConstants.AllUnassignedItemsText)
            ' Calculate runs before Updated so that listeners see the recalculated values.
            Character.Calculate()
            Character.Updated()
        End If
        NewFrm.Dispose()
        Me.TooBusyForLoadingCharacters = False
    End Sub

    ''' <summary>
    ''' Shows the credits modally; no character or busy flag is involved.
    ''' </summary>
    Public Sub ShowCredits() Handles menuHelpCredits.Click
        Dim NewFrm As New frmCredits
        If Me.DisplayConfig.InTabletMode Then
            NewFrm.MaximizeBox = False
        End If
        NewFrm.ShowDialog(Me)
        NewFrm.Dispose()
    End Sub

    ''' <summary>
    ''' Uses the same notes form as ShowNotes, with ShowNotes False selecting the description view.
    ''' There is no Canceled check, so the display is always refreshed, and Updated is not called
    ''' here.
    ''' </summary>
    Public Sub ShowDescription() Handles menuViewDescription.Click
        Dim NewFrm As New frmNotes
        If Me.DisplayConfig.InTabletMode Then
            NewFrm.MaximizeBox = False
        End If
        Me.TooBusyForLoadingCharacters = True
        Me.Cursor = Cursors.WaitCursor
        NewFrm.Hide()
        NewFrm.Font = Me.DisplayConfig.DisplayFont
        NewFrm.Character = Me.Sys.CurChar
        NewFrm.ShowNotes = False
        Me.Cursor = Cursors.Default
        NewFrm.ShowDialog(Me)
        NewFrm.Dispose()

        Me.RefreshCharDisplay()
        Me.TooBusyForLoadingCharacters = False
    End Sub

    ''' <summary>
    ''' Same as ShowDescription, except ShowNotes True selects the notes view.
    ''' </summary>
    Public Sub ShowNotes() Handles menuViewNotes.Click, toolbitNotes.Click
        Dim NewFrm As New frmNotes
        If Me.DisplayConfig.InTabletMode Then
            NewFrm.MaximizeBox = False
        End If
        Me.TooBusyForLoadingCharacters = True
        Me.Cursor = Cursors.WaitCursor
        NewFrm.Hide()
        NewFrm.Font = Me.DisplayConfig.DisplayFont
        NewFrm.Character = Me.Sys.CurChar
        NewFrm.ShowNotes = True
        Me.Cursor = Cursors.Default
        NewFrm.ShowDialog(Me)
        NewFrm.Dispose()
        Me.RefreshCharDisplay()
        Me.TooBusyForLoadingCharacters = False
    End Sub

    ''' <summary>
    ''' Opens the loadout manager. The frozen-column count goes into the dialog from UIConfig and is
    ''' written back only on confirmation, so a canceled session does not change the saved column
    ''' layout.
    ''' </summary>
    Public Sub ShowLoadOuts() Handles menuViewLoadouts.Click, toolbitLoadoutManager.Click
        Dim NewFrm As New frmLoadout
        If Me.DisplayConfig.InTabletMode Then
            NewFrm.MaximizeBox = False
        End If
        Me.TooBusyForLoadingCharacters = True
        Me.Cursor = Cursors.WaitCursor
        NewFrm.Hide()
        NewFrm.Font = Me.DisplayConfig.DisplayFont
        NewFrm.FrozenColumns = UIConfig.LoadoutDialogFrozenColumns
        NewFrm.Character = Me.Sys.CurChar
        Me.Cursor = Cursors.Default
        NewFrm.ShowDialog(Me)
        If Not NewFrm.Canceled Then
            UIConfig.LoadoutDialogFrozenColumns = NewFrm.FrozenColumns
            ' A full recalculation is needed because loadout changes can affect many values;
            ' Updated follows it so that listeners see the new state.
            Me.Sys.CurChar.RecalculateAll(False, False)
            Me.Sys.CurChar.Updated()
        End If
        NewFrm.Dispose()
        Me.RefreshCharDisplay()
        Me.TooBusyForLoadingCharacters = False
    End Sub

    ''' <summary>
    ''' Mirrors ShowLoadOuts for transforms. The wait cursor is shown again during the recalculation
    ''' on confirmation.
    ''' </summary>
    Public Sub ShowTransforms() Handles menuViewTransform.Click, toolbitTransformManager.Click
        Dim NewFrm As New frmTransform
        If Me.DisplayConfig.InTabletMode Then
            NewFrm.MaximizeBox = False
        End If
        Me.TooBusyForLoadingCharacters = True
        Me.Cursor = Cursors.WaitCursor
        NewFrm.Hide()
        NewFrm.Font = Me.DisplayConfig.DisplayFont
        NewFrm.FrozenColumns = UIConfig.TransformDialogFrozenColumns
        NewFrm.Character = Me.Sys.CurChar
        Me.Cursor = Cursors.Default
        NewFrm.ShowDialog(Me)
        If Not NewFrm.Canceled Then
            Me.Cursor = Cursors.WaitCursor
            UIConfig.TransformDialogFrozenColumns = NewFrm.FrozenColumns
            Me.Sys.CurChar.RecalculateAll(False, False)
            Me.Sys.CurChar.Updated()
            Me.Cursor = Cursors.Default
        End If
        NewFrm.Dispose()
        Me.RefreshCharDisplay()
        Me.TooBusyForLoadingCharacters = False
    End Sub

    ''' <summary>
    ''' Portrait editor; the character is marked as updated only on confirmation, but the display is
    ''' always refreshed.
    ''' </summary>
    Public Sub ShowPortrait() Handles menuViewPortrait.Click, toolbitPortrait.Click
        Dim NewFrm As New frmPortrait
        If Me.DisplayConfig.InTabletMode Then
            NewFrm.MaximizeBox = False
        End If
        Me.TooBusyForLoadingCharacters = True
        Me.Cursor = Cursors.WaitCursor
        NewFrm.Hide()
        NewFrm.Character = Me.Sys.CurChar
        NewFrm.Font = Me.DisplayConfig.DisplayFont
        Me.Cursor = Cursors.Default
        NewFrm.ShowDialog(Me)
        If Not NewFrm.Canceled Then
            Me.Sys.CurChar.Updated()
        End If
        NewFrm.Dispose()
        Me.RefreshCharDisplay()
        Me.TooBusyForLoadingCharacters = False
    End Sub

    ''' <summary>
    ''' Character message viewer, following the same confirm-then-update sequence as the portrait
    ''' editor.
    ''' </summary>
    Public Sub ShowMessages() Handles menuViewMessages.Click
        Dim NewFrm As New frmCharMessages
        If Me.DisplayConfig.InTabletMode Then
            NewFrm.MaximizeBox = False
        End If
        Me.TooBusyForLoadingCharacters = True
        Me.Cursor = Cursors.WaitCursor
        NewFrm.Hide()
        NewFrm.Character = Me.Sys.CurChar
        NewFrm.Font = Me.DisplayConfig.DisplayFont
        Me.Cursor = Cursors.Default
        NewFrm.ShowDialog(Me)
        If Not NewFrm.Canceled Then
            Me.Sys.CurChar.Updated()
        End If
        NewFrm.Dispose()
        Me.RefreshCharDisplay()
        Me.TooBusyForLoadingCharacters = False
    End Sub

    ''' <summary>
    ''' Opens the groups window modelessly. Because Show returns at once, the busy flag is cleared
    ''' before it rather than after. The form is neither disposed nor tracked here. It receives the
    ''' library's and the character's group collections directly rather than the character.
    ''' </summary>
    Public Sub ShowGroups() Handles menuViewGroups.Click
        Dim NewFrm As New frmGroups
        If Me.DisplayConfig.InTabletMode Then
            NewFrm.MaximizeBox = False
        End If
        Me.TooBusyForLoadingCharacters = True
        Me.Cursor = Cursors.WaitCursor
        NewFrm.Hide()
        NewFrm.LibraryGroups = Me.Sys.CurChar.Library.Groups
        NewFrm.CharacterGroups = Me.Sys.CurChar.Groups
        NewFrm.Font = Me.DisplayConfig.DisplayFont
        Me.Cursor = Cursors.Default
        Me.TooBusyForLoadingCharacters = False
        NewFrm.Show()
    End Sub

    ''' <summary>
    ''' Runs the search dialog. A confirmed search triggers no character update or display refresh
    ''' here.
    ''' </summary>
    Public Sub ShowSearch() Handles menuToolsSearch.Click, toolbitSearch.Click
        Dim NewFrm As New frmSearch
        If Me.DisplayConfig.InTabletMode Then
            NewFrm.MaximizeBox = False
        End If
        Me.TooBusyForLoadingCharacters = True
        Me.Cursor = Cursors.WaitCursor
        NewFrm.Hide()
        NewFrm.Character = Me.Sys.CurChar
        NewFrm.Font = Me.DisplayConfig.DisplayFont
        Me.Cursor = Cursors.Default
        NewFrm.ShowDialog(Me)
        If Not NewFrm.Canceled Then
        End If
        NewFrm.Dispose()
        Me.TooBusyForLoadingCharacters = False
    End Sub

    ''' <summary>
    ''' Does nothing when no character is loaded. Otherwise it shows the party log for the party
    ''' from Sys.GetParty.
    ''' </summary>
    Public Sub ShowPartyLog() Handles mnuPartyLog.Click
        If Me.Sys.CurChar Is Nothing Then
            Exit Sub
        End If
        Dim NewFrm As New frmPartyLog
        If Me.DisplayConfig.InTabletMode Then
            NewFrm.MaximizeBox = False
        End If
        Me.TooBusyForLoadingCharacters = True
        Me.Cursor = Cursors.WaitCursor
        NewFrm.Hide()
        NewFrm.CurrentParty = Me.Sys.GetParty
        NewFrm.Font = Me.DisplayConfig.DisplayFont
        Me.Cursor = Cursors.Default
        NewFrm.ShowDialog(Me)
        If Not NewFrm.Canceled Then
        End If
        NewFrm.Dispose()
        ' After the party log closes, only the points bar is redrawn, not the whole character
        ' display.
        Me.ShowPointsBar()
        Me.TooBusyForLoadingCharacters = False
    End Sub

    ''' <summary>
    ''' Uses the My.Forms default instance, so repeated clicks reuse one build-book form rather than
    ''' creating new ones. The form is shown modelessly and is not disposed here.
    ''' </summary>
    Private Sub ShowBuildBook() Handles menuToolsBuildBook.Click
        Dim NewFrm As Form = My.Forms.frmBuildBook
        If Me.DisplayConfig.InTabletMode Then
            NewFrm.MaximizeBox = False
        End If
        NewFrm.Hide()
        NewFrm.Font = Me.DisplayConfig.DisplayFont
        NewFrm.Show()
    End Sub

    ''' <summary>
    ''' Opens the trait dialog for a caller-chosen character and trait type. It uses the main form's
    ''' Font rather than DisplayConfig.DisplayFont, and it neither sets the busy flag nor refreshes
    ''' the display.
    ''' </summary>
    Public Sub ShowTraitsDialog(ByVal Character As GCACharacter, ByVal ItemType As TraitTypes)
        Dim NewFrm As New frmTraitDialog
        If Me.DisplayConfig.InTabletMode Then
            NewFrm.MaximizeBox = False
        End If

        NewFrm.Font = Me.Font
        NewFrm.Character = Character
        NewFrm.ItemType = ItemType
        NewFrm.ShowDialog(Me)
        NewFrm.Dispose()
    End Sub


    ''' <summary>
    ''' Restores each splitter's collapse state and distance from the DisplayConfig section of the
    ''' user settings. Distances are applied only to splitters whose relevant panel is showing. When
    ''' a setting is missing, the fallback is computed from the current form size. If a stored
    ''' distance cannot be applied, the error is reported through Notify and the remaining splitters
    ''' are still arranged.
    ''' </summary>
    Private Sub ArrangeSplitters()
        Me.splitUsesAndInfo.Panel1Collapsed = True

        If Me.splitUsesAndInfo.Panel1Collapsed = False Then
            Try
                Me.splitUsesAndInfo.SplitterDistance = Me.MyUserSettings.IntegerValue("DisplayConfig", "UsesAndInfoSplitterDistance", Int(Me.ClientRectangle.Height * 0.6))
            Catch ex As Exception
                Me.Notify("ArrangeSplitters: Tried setting 'splitUsesAndInfo.SplitterDistance' to '" & Me.MyUserSettings.IntegerValue("DisplayConfig", "UsesAndInfoSplitterDistance", Int(Me.ClientRectangle.Height * 0.6)) & "' and an exception was raised.")
            End Try
        End If

        ' The collapse state is read before the distance because a collapsed panel skips the
        ' distance step.
        Me.splitSysTraitsAndCharView.Panel1Collapsed = Me.MyUserSettings.BooleanValue("DisplayConfig", "LibraryAndCharViewSplitterCollapsed", False)

        If Me.splitSysTraitsAndCharView.Panel1Collapsed = False Then
            Try
                Me.splitSysTraitsAndCharView.SplitterDistance = Me.MyUserSettings.IntegerValue("DisplayConfig", "LibraryAndCharViewSplitterDistance", 225)
            Catch ex As Exception
                Me.Notify("ArrangeSplitters: Tried setting 'splitSysTraitsAndCharView.SplitterDistance' to '" & Me.MyUserSettings.IntegerValue("DisplayConfig", "LibraryAndCharViewSplitterDistance", Int(Me.Width * 0.25)).ToString & "' and an exception was raised.")
            End Try
        End If


        ' This splitter's collapse state is not read from settings here; it is whatever
        ' ArrangeInfoPanes last set.
        If Me.splitUIandViewInfo.Panel2Collapsed = False Then
            Try
                ' Fallback example: a form width of 1200 gives Int(900) = 900.
                Me.splitUIandViewInfo.SplitterDistance = Me.MyUserSettings.IntegerValue("DisplayConfig", "UIandViewInfoSplitterDistance", Int(Me.Width * 0.75))
            Catch ex As Exception
                Me.Notify("ArrangeSplitters: Tried setting 'splitUIandViewInfo.SplitterDistance' to '" & Me.MyUserSettings.IntegerValue("DisplayConfig", "UIandViewInfoSplitterDistance", Int(Me.Width * 0.75)) & "' and an exception was raised.")
            End Try
        End If

        If UIConfig.InfoPaneClosed = False Then
            ' The tick image mirrors UIConfig.InfoPaneClosed; a new Bitmap is created from the
            ' resource on each call.
            Me.menuToolsTraitInfoPane.Image = New Bitmap(My.Resources.alpha_24_tick)
        Else
            Me.menuToolsTraitInfoPane.Image = Nothing
        End If

        If Me.splitUIandLog.Panel2Collapsed = False Then
            Try
                ' Fallback example: a client height of 800 gives 480, placing the log splitter at
                ' 60% of the height.
                Me.splitUIandLog.SplitterDistance = Me.MyUserSettings.IntegerValue("DisplayConfig", "UIandLogSplitterDistance", Int(Me.ClientRectangle.Height * 0.6))
            Catch ex As Exception
                Me.Notify("ArrangeSplitters: Tried setting 'splitUIandLog.SplitterDistance' to '" & Me.MyUserSettings.IntegerValue("DisplayConfig", "UIandLogSplitterDistance", Int(Me.ClientRectangle.Height * 0.6)) & "' and an exception was raised.")
            End Try
        End If

        If Me.splitViewInfoAndLog.Panel2Collapsed = False Then
            Try
                ' The fallback here is 40% of the height of splitUIandViewInfo's second panel
                ' rather than of the form. For example, a panel 500 high gives 200.
                Me.splitViewInfoAndLog.SplitterDistance = Me.MyUserSettings.IntegerValue("DisplayConfig", "ViewInfoAndLogSplitterDistance", Int(Me.splitUIandViewInfo.Panel2.ClientRectangle.Height * 0.4))
            Catch ex As Exception
                Me.Notify("ArrangeSplitters: Tried setting 'splitViewInfoAndLog.SplitterDistance' to '" & Me.MyUserSettings.IntegerValue("DisplayConfig", "ViewInfoAndLogSplitterDistance", Int(Me.splitUIandViewInfo.Panel2.ClientRectangle.Height * 0.4)) & "' and an exception was raised.")
            End Try
        End If

        If modFuncs.UIConfig.LogPaneClosed = False Then
            Me.menuToolsLoggingPane.Image = New Bitmap(My.Resources.alpha_24_tick)
        Else
            Me.menuToolsLoggingPane.Image = Nothing
        End If

        ' The sheet view follows the same pattern: collapse flag first, then distance only when
        ' the panel is visible.
        Me.splitSheetView.Panel1Collapsed = Me.MyUserSettings.BooleanValue("DisplayConfig", "SheetViewSplitterCollapsed", False) 'False by default
        If Me.splitSheetView.Panel1Collapsed = False Then
            Try
                Me.splitSheetView.SplitterDistance = Me.MyUserSettings.IntegerValue("DisplayConfig", "SheetViewSplitterDistance", Int(Me.Width * 0.25))
            Catch ex As Exception
                Me.Notify("ArrangeSplitters: Tried setting 'splitSheetView.SplitterDistance' to '" & Me.MyUserSettings.IntegerValue("DisplayConfig", "SheetViewSplitterDistance", Int(Me.Width * 0.25)).ToString & "' and an exception was raised.")
            End Try
        End If
        ' The toolbar button's checked state is kept in step with the collapse state that was just
        ' restored.
        If Me.splitSheetView.Panel1Collapsed = False Then
            Me.toolbitPreviewLibraryPane.Checked = True
        Else
            Me.toolbitPreviewLibraryPane.Checked = False
        End If

        ' The preview thumbnail splitter uses its own settings keys, with a fallback of 15% of the
        ' form width.
        Me.splitPreview.Panel1Collapsed = Me.MyUserSettings.BooleanValue("DisplayConfig", "SheetViewPreviewSplitterCollapsed", False) 'False by default
        If Me.splitPreview.Panel1Collapsed = False Then
            Try
                Me.splitPreview.SplitterDistance = Me.MyUserSettings.IntegerValue("DisplayConfig", "SheetViewPreviewSplitterDistance", Int(Me.Width * 0.15))
            Catch ex As Exception
                Me.Notify("ArrangeSplitters: Tried setting 'splitPreview.SplitterDistance' to '" & Me.MyUserSettings.IntegerValue("DisplayConfig", "SheetViewPreviewSplitterDistance", Int(Me.Width * 0.15)).ToString & "' and an exception was raised.")
            End Try
        End If
        If Me.splitPreview.Panel1Collapsed = False Then
            Me.toolbitPreviewThumbsPane.Checked = True
        Else
            Me.toolbitPreviewThumbsPane.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Shows the standard page setup dialog with fresh printer settings, seeded from
    ''' ActivePageSettings when one exists. On OK, the chosen settings are copied into
    ''' ActivePageSettings and, if present, into the active print document's page layout. The sheet
    ''' view is then rebuilt so that it reflects the new page.
    ''' </summary>
    Private Sub ShowPageSetup() Handles menuFilePageSetup.Click
        Dim NewFrm As New PageSetupDialog
        Dim NewDialogResult As DialogResult

        NewFrm.PrinterSettings = New System.Drawing.Printing.PrinterSettings
        If Not Me.ActivePageSettings Is Nothing Then
            NewFrm.PageSettings = Me.ActivePageSettings.ToPageSettings
        End If
        NewDialogResult = NewFrm.ShowDialog(Me)

        If NewDialogResult = Windows.Forms.DialogResult.OK Then
            Me.ActivePageSettings.AssignFrom(NewFrm.PageSettings)
            If Not Me.ActivePrintDocument Is Nothing Then
                Me.ActivePrintDocument.PageLayout.PageSettings.AssignFrom(NewFrm.PageSettings)
            End If

            Me.UpdateUISheetView(False)
        End If
    End Sub

    ''' <summary>
    ''' Places the log panel according to UIConfig.LoggingPaneMode, collapses or shows the info and
    ''' log panes, and syncs toolbar visibility and the menu ticks. The Contains checks make
    ''' repeated calls harmless.
    ''' </summary>
    Private Sub ArrangeInfoPanes()
        'set position of bottom logging pane
        Select Case UIConfig.LoggingPaneMode
            ' Bottom mode hosts the log panel in splitUIandLog.Panel2. It is removed from the
            ' right-hand host first so that it has only one parent.
            Case LoggingPanePosition.FormBottom
                Me.menuViewLoggingBottom.Image = New Bitmap(My.Resources.alpha_24_tick)
                Me.menuViewLoggingRight.Image = Nothing
                If Me.splitViewInfoAndLog.Panel2.Controls.Contains(Me.usrLogPanel) = True Then
                    Me.splitViewInfoAndLog.Panel2.Controls.Remove(Me.usrLogPanel)
                End If
                If Me.splitUIandLog.Panel2.Controls.Contains(Me.usrLogPanel) = False Then
                    Me.splitUIandLog.Panel2.Controls.Add(Me.usrLogPanel)
                End If
            ' Right mode hosts the log panel in splitViewInfoAndLog.Panel2, the reverse of bottom
            ' mode.
            Case LoggingPanePosition.FormRight
                Me.menuViewLoggingBottom.Image = Nothing
                Me.menuViewLoggingRight.Image = New Bitmap(My.Resources.alpha_24_tick)
                If Me.splitUIandLog.Panel2.Controls.Contains(Me.usrLogPanel) = True Then
                    Me.splitUIandLog.Panel2.Controls.Remove(Me.usrLogPanel)
                End If
                If Me.splitViewInfoAndLog.Panel2.Controls.Contains(Me.usrLogPanel) = False Then
                    Me.splitViewInfoAndLog.Panel2.Controls.Add(Me.usrLogPanel)
                End If
        End Select

        'toggle the two information panes if necessary
        If UIConfig.InfoPaneClosed = True AndAlso UIConfig.LogPaneClosed = True Then
            ' When both panes are closed, both outer panes collapse; splitViewInfoAndLog is left
            ' untouched because its host panel is hidden anyway.
            Me.splitUIandViewInfo.Panel2Collapsed = True
            Me.splitUIandLog.Panel2Collapsed = True
        Else
            If UIConfig.LoggingPaneMode = LoggingPanePosition.FormRight Then
                '“UI and Log” splitter making is always invisible
                '“View Info and Log” splitter visibility should be opposite of Log Pane state
                '“UI and View Info” splitter should be visible if View Info or Log Pane is not closed
                Me.splitUIandLog.Panel2Collapsed = True
                ' Example for right mode with info closed and log open: the right pane stays
                ' visible, Panel2 shows the log and Panel1 collapses, so the log fills the whole
                ' right side.
                If UIConfig.InfoPaneClosed = False OrElse UIConfig.LogPaneClosed = False Then
                    Me.splitUIandViewInfo.Panel2Collapsed = False
                End If

                If UIConfig.LogPaneClosed = True Then
                    Me.splitViewInfoAndLog.Panel2Collapsed = True
                Else
                    Me.splitViewInfoAndLog.Panel2Collapsed = False
                End If
                If UIConfig.InfoPaneClosed = True Then
                    Me.splitViewInfoAndLog.Panel1Collapsed = True
                Else
                    Me.splitViewInfoAndLog.Panel1Collapsed = False
                End If
            Else
                '“UI and View Info” splitter making is always invisible
                '“UI and Log” splitter visibility should be opposite of Log Pane state
                '“View Info and Log” splitter visibility should be opposite of classic Info Pane state
                Me.splitViewInfoAndLog.Panel2Collapsed = True
                If UIConfig.LogPaneClosed = True Then
                    Me.splitUIandLog.Panel2Collapsed = True
                Else
                    Me.splitUIandLog.Panel2Collapsed = False
                    ' When the bottom log pane is shown, its minimum height is set to 100 pixels.
                    Me.splitUIandLog.Panel2MinSize = 100
                End If

                If UIConfig.InfoPaneClosed = True Then
                    Me.splitUIandViewInfo.Panel2Collapsed = True
                Else
                    Me.splitUIandViewInfo.Panel2Collapsed = False
                End If
            End If
        End If

        ' Each toolbar is shown only if it is currently hidden, and its menu tick follows the
        ' setting.
        If modFuncs.UIConfig.ShowFileToolbar = True Then
            If Me.FileToolStrip.Visible = False Then
                Me.FileToolStrip.Show()
            End If
            Me.menuToolsToolbarFile.Image = New Bitmap(My.Resources.alpha_24_tick)
        Else
            Me.FileToolStrip.Hide()
            Me.menuToolsToolbarFile.Image = Nothing
        End If

        If modFuncs.UIConfig.ShowCharacterToolbar = True Then
            If Me.SecondaryToolStrip.Visible = False Then
                Me.SecondaryToolStrip.Show()
            End If
            Me.menuToolsToolbarCharacter.Image = New Bitmap(My.Resources.alpha_24_tick)
        Else
            Me.SecondaryToolStrip.Hide()
            Me.menuToolsToolbarCharacter.Image = Nothing
        End If

        If modFuncs.UIConfig.ShowDisplayToolbar = True Then
            If Me.DisplayToolStrip.Visible = False Then
                Me.DisplayToolStrip.Show()
            End If
            Me.menuToolsToolbarDisplay.Image = New Bitmap(My.Resources.alpha_24_tick)
        Else
            Me.DisplayToolStrip.Hide()
            Me.menuToolsToolbarDisplay.Image = Nothing
        End If

        ' Only the menu tick reflects the lock setting here; no toolbar is changed by this step.
        If modFuncs.UIConfig.LockToolbars = True Then
            Me.menuToolsToolbarLock.Image = New Bitmap(My.Resources.alpha_24_tick)
        Else
            Me.menuToolsToolbarLock.Image = Nothing
        End If
    End Sub


#End Region


End Class
