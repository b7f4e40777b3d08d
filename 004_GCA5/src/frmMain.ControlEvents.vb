' Routes the main form's control events to the form's own methods. It handles drag-and-drop of
' character files and portrait images, menu, toolbar and status-strip clicks, and the sheet
' preview pane, which is rebuilt at runtime. It also gives the unified flow panel click-drag
' scrolling, and carries out trait-box commands such as increment, delete, copy and paste. Several
' handlers share form state. WaitOnEvents is raised around trait changes and clipboard copies.
' MyCurrentlySelectedItems is filled by the selection events and read by the delete handler. The
' m_Flow_MouseDown fields carry a drag from MouseDown through MouseMove to MouseUp.
Imports System.Drawing.Printing
Imports GCA5Engine
Imports C1.Win.C1Preview
Imports GCA5.Interfaces

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Private a As System.Windows.Forms.RichTextBox

#Region "Flowlayoutpanel Mouse Scroll Plumbing"

#End Region

#Region " Events --> Methods "
    ''' <summary>
    ''' Sorts the dropped paths into character files and images, then acts on one group only.
    ''' Character files are queued for loading, and images are tried as the current character's
    ''' portrait.
    ''' </summary>
    Private Sub frmMain_DragDrop(ByVal sender As Object, ByVal e As DragEventArgs) Handles Me.DragDrop
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            Dim s() As String
            Dim files As New Collection
            Dim backgrounds As New Collection
            s = e.Data.GetData(DataFormats.FileDrop)
            Dim m As String
            Dim c As String
            Dim b As String
            Dim g As Bitmap
            Dim i As Integer
            For Each m In s
                ' Extensions are compared after ToLower, so "Hero.GCA5" matches too. GCA5 and GCA4
                ' character, party and base files all go into the same queue.
                If m.ToLower.EndsWith(".gca5") OrElse m.ToLower.EndsWith(".gca5party") OrElse m.ToLower.EndsWith(".gca5base") Then
                    LogPrint(m & " is waiting to load.", Priority.Warning)
                    files.Add(m)
                ElseIf m.ToLower.EndsWith(".gca4") OrElse m.ToLower.EndsWith(".gca4party") OrElse m.ToLower.EndsWith(".gca4base") Then
                    LogPrint(m & " is waiting to load.", Priority.Warning)
                    files.Add(m)
                ElseIf Not Me.Sys.CurChar Is Nothing Then
                    If m.ToLower.EndsWith(".bmp") OrElse m.ToLower.EndsWith(".gif") OrElse m.ToLower.EndsWith(".jpg") OrElse m.ToLower.EndsWith(".png") OrElse m.ToLower.EndsWith(".tif") Then
                        'potential image
                        backgrounds.Add(m)
                    End If
                End If
            Next
            ' Character files take precedence: if even one was dropped, any dropped images are
            ' ignored for this drop.
            If files.Count > 0 Then
                For Each c In files
                    ' The handler only logs and queues each path here; the actual load is left to
                    ' AddPendingCharacter.
                    Sys.AddPendingCharacter(c)
                Next
            ElseIf backgrounds.Count > 0 Then
                b = ""
                ' Walks the 1-based Collection from last to first, so the last dropped image that
                ' opens wins. Dropping a.png, notes.txt and c.jpg gives backgrounds = a.png,
                ' c.jpg; c.jpg is tried first, and a.png only if c.jpg fails to load.
                For i = backgrounds.Count To 1 Step -1
                    b = backgrounds.Item(i)
                    ' Opening the file confirms it is a readable image; a non-Nothing bitmap is
                    ' taken as success.
                    g = GetBitmapImage(b)
                    If g Is Nothing = False Then
                        'It's an image
                        g.Dispose()
                        Sys.CurChar.Portrait = b
                        RefreshCharDisplay()
                        ' Only one portrait is applied per drop.
                        Exit For
                    End If
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Uses the same extension rules as frmMain_DragDrop, so the two must be kept in step. Copy is
    ''' offered as soon as any one name qualifies; if none do, Effect is left as it came in.
    ''' </summary>
    Private Sub frmMain_DragEnter(ByVal sender As Object, ByVal e As DragEventArgs) Handles Me.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            Dim s() As String
            s = e.Data.GetData(DataFormats.FileDrop)
            Dim m As String
            For Each m In s
                If m.ToLower.EndsWith(".gca5") OrElse m.ToLower.EndsWith(".gca5party") OrElse m.ToLower.EndsWith(".gca5base") Then
                    e.Effect = DragDropEffects.Copy
                    Exit For
                ElseIf m.ToLower.EndsWith(".gca4") OrElse m.ToLower.EndsWith(".gca4party") OrElse m.ToLower.EndsWith(".gca4base") Then
                    e.Effect = DragDropEffects.Copy
                    Exit For
                ElseIf Not Me.Sys.CurChar Is Nothing Then
                    If m.ToLower.EndsWith(".bmp") OrElse m.ToLower.EndsWith(".gif") OrElse m.ToLower.EndsWith(".jpg") OrElse m.ToLower.EndsWith(".png") OrElse m.ToLower.EndsWith(".tif") Then
                        e.Effect = DragDropEffects.Copy
                        Exit For
                    End If
                End If
            Next
        End If
    End Sub

    Private Sub frmMain_DragLeave(ByVal sender As Object, ByVal e As EventArgs) Handles Me.DragLeave

    End Sub

    ''' <summary>
    ''' Setting Font to Nothing makes the info pane fall back to its parent's ambient font, so it
    ''' follows the form's new font before the minimum is applied.
    ''' </summary>
    Private Sub frmMain_FontChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.FontChanged
        rtfViewInfo.Font = Nothing
        ' UIConfig can be Nothing when the font changes before configuration exists, so the
        ' minimum size is skipped in that case.
        If Not UIConfig Is Nothing Then
            ' Example: with a form font of 8 pt and a preferred minimum of 10, the pane gets a new
            ' 10 pt font in the same family; at 12 pt the inherited font is kept.
            If rtfViewInfo.Font.SizeInPoints < UIConfig.PreferredRTFMinimumFontSize Then
                rtfViewInfo.Font = New Font(rtfViewInfo.Font.Name, UIConfig.PreferredRTFMinimumFontSize)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The label sits in place of the preview pane after a failed creation, and double-clicking it
    ''' retries building the pane.
    ''' </summary>
    Private Sub lblProblems_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles lblProblems.DoubleClick
        Try
            ' If construction throws, the pane is set back to Nothing so the check below takes the
            ' failure branch.
            SheetViewPane = New MiserPreviewPane
        Catch ex As Exception
            SheetViewPane = Nothing
            LogPrint("Creating MiserPreviewPanel: " & Err.Number & ": " & ex.Message & vbNewLine & "Stack Trace: " & vbNewLine & ex.StackTrace, Priority.Information)
            frmMessage.Message = "Error message: " & ex.Message & vbNewLine & "Details:" & vbNewLine & ex.StackTrace
            frmMessage.Caption = "Error! An Exception was encountered when trying to create the preview panel for Sheet View. GCA may not operate correctly."
            frmMessage.Font = DisplayConfig.DisplayFont
            frmMessage.ShowDialog(Me)
            ' ShowDialog blocks until the user dismisses the message, then the dialog form is
            ' closed.
            frmMessage.Close()
        End Try


        ' From here on, the new pane is placed and configured, then the same event wiring a
        ' designer pane would get is added.
        If SheetViewPane Is Nothing = False Then

            ' Disabling and hiding the label stops further double-clicks from building a second
            ' pane over the first.
            Me.lblProblems.Enabled = False
            Me.lblProblems.Visible = False
            ' The pane goes into the preview split's second panel and becomes the thumbnail view's
            ' target, so both controls show the same document.
            Me.splitPreview.Panel2.Controls.Add(SheetViewPane)
            Me.C1PreviewThumbnailView1.PreviewPane = SheetViewPane

            SheetViewPane.AllowDrop = True
            SheetViewPane.Dock = System.Windows.Forms.DockStyle.Fill
            SheetViewPane.Document = Me.C1PrintDocument1
            SheetViewPane.HideMargins = C1.Win.C1Preview.HideMarginsFlags.None
            SheetViewPane.Location = New System.Drawing.Point(0, 0)
            SheetViewPane.Name = "MyPreviewPane"
            SheetViewPane.ShowRulers = C1.Win.C1Preview.ShowRulersFlags.None
            ' Dock Fill set above governs the final size, so this size only applies until the
            ' parent lays the pane out.
            SheetViewPane.Size = New System.Drawing.Size(417, 348)
            SheetViewPane.TabIndex = 1

            ' Handlers are attached with AddHandler because the pane is created in code. Item
            ' selection in the preview feeds the same handler as the classic trait lists.
            AddHandler SheetViewPane.ItemsSelected, AddressOf ClassicTraitsListItemsSelected

            AddHandler SheetViewPane.Resize, AddressOf MiserPreviewPane1_Resize
            AddHandler SheetViewPane.DragDrop, AddressOf MiserPreviewPane1_DragDrop
            AddHandler SheetViewPane.DragEnter, AddressOf MiserPreviewPane1_DragEnter
            AddHandler SheetViewPane.DragOver, AddressOf MiserPreviewPane1_DragOver
            AddHandler SheetViewPane.ZoomChanged, AddressOf MiserPreviewPane1_ZoomChanged
            AddHandler SheetViewPane.EditingEnded, AddressOf MiserPreviewPane1_EditingEnded
            AddHandler SheetViewPane.EditingStarted, AddressOf MiserPreviewPane1_EditingStarted
            SheetViewPane.Show()

            ' Redraws so the new pane shows the current character straight away.
            RefreshCharDisplay()
        Else
            ' The label fills the panel and stays enabled, so the user can double-click again to
            ' retry.
            lblProblems.Text = "There was a problem loading the print/preview control used for this pane. Double click this pane to try reloading it now."
            lblProblems.BackColor = Color.MistyRose
            lblProblems.Dock = DockStyle.Fill
            lblProblems.Visible = True
            lblProblems.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' The right-click menu and the traits menu share this handler, and the colour goes to
    ''' HighlightChange as a lowercase name; the handlers below follow the same pattern.
    ''' </summary>
    Private Sub mnuRightClickHighlightYellow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRightClickHighlightYellow.Click, mnuTraitsHighlightYellow.Click
        Me.HighlightChange("yellow")
    End Sub

    Private Sub mnuRightClickHighlightPink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRightClickHighlightPink.Click, mnuTraitsHighlightPink.Click
        Me.HighlightChange("pink")
    End Sub

    Private Sub mnuRightClickHighlightMagenta_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRightClickHighlightMagenta.Click, mnuTraitsHighlightMagenta.Click
        Me.HighlightChange("magenta")
    End Sub

    Private Sub mnuRightClickHighlightLime_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRightClickHighlightLime.Click, mnuTraitsHighlightLime.Click
        Me.HighlightChange("lime")
    End Sub

    Private Sub mnuRightClickHighlightCyan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRightClickHighlightCyan.Click, mnuTraitsHighlightCyan.Click
        Me.HighlightChange("cyan")
    End Sub

    Private Sub mnuRightClickHighlightRed_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRightClickHighlightRed.Click, mnuTraitsHighlightRed.Click
        Me.HighlightChange("red")
    End Sub

    Private Sub mnuRightClickHighlightGreen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRightClickHighlightGreen.Click, mnuTraitsHighlightGreen.Click
        Me.HighlightChange("green")
    End Sub

    Private Sub mnuRightClickHighlightBlue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRightClickHighlightBlue.Click, mnuTraitsHighlightBlue.Click
        Me.HighlightChange("blue")
    End Sub

    ''' <summary>
    ''' Both menus' collapse items act on whatever is currently selected.
    ''' </summary>
    Private Sub CollapseExpandToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRightclickCollapse.Click, mnuTraitsCollapse.Click
        Me.CurrentlySelected_ExpandOrCollapse()
    End Sub

    ''' <summary>
    ''' Switches the unified view to left-to-right with wrapping. When that is already the setting,
    ''' the handler returns before any toolstrip or layout refresh.
    ''' </summary>
    Private Sub toolbuttonFlowDirectionLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolbuttonFlowDirectionLeft.Click
        If Me.DisplayConfig.FlowDirection = FlowDirection.LeftToRight AndAlso Me.DisplayConfig.FlowWrap = True Then Exit Sub
        Me.DisplayConfig.FlowDirection = FlowDirection.LeftToRight
        Me.DisplayConfig.FlowWrap = True
        ' Toolstrips are updated before the override checks, so the buttons show the stored choice
        ' even when it is not applied.
        Me.UpdateToolStrips()
        ' While either flow override is on, the new direction is only stored; the layout is not
        ' rebuilt here.
        If Me.DisplayConfig.HorizontalFlowOverride Then Exit Sub
        If Me.DisplayConfig.VerticalFlowOverride Then Exit Sub
        Me.UpdateUI()
    End Sub

    ''' <summary>
    ''' Same sequence as the wrapped button, but with FlowWrap off.
    ''' </summary>
    Private Sub toolbuttonFlowDirectionLeftNoWrap_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolbuttonFlowDirectionLeftNoWrap.Click
        If Me.DisplayConfig.FlowDirection = FlowDirection.LeftToRight AndAlso Me.DisplayConfig.FlowWrap = False Then Exit Sub
        Me.DisplayConfig.FlowDirection = FlowDirection.LeftToRight
        Me.DisplayConfig.FlowWrap = False
        Me.UpdateToolStrips()
        If Me.DisplayConfig.HorizontalFlowOverride Then Exit Sub
        If Me.DisplayConfig.VerticalFlowOverride Then Exit Sub
        Me.UpdateUI()
    End Sub

    ''' <summary>
    ''' Same sequence for top-down flow with wrapping.
    ''' </summary>
    Private Sub toolbuttonFlowDirectionTop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolbuttonFlowDirectionTop.Click
        If Me.DisplayConfig.FlowDirection = FlowDirection.TopDown AndAlso Me.DisplayConfig.FlowWrap = True Then Exit Sub
        Me.DisplayConfig.FlowDirection = FlowDirection.TopDown
        Me.DisplayConfig.FlowWrap = True
        Me.UpdateToolStrips()
        If Me.DisplayConfig.HorizontalFlowOverride Then Exit Sub
        If Me.DisplayConfig.VerticalFlowOverride Then Exit Sub
        Me.UpdateUI()
    End Sub

    ''' <summary>
    ''' Same sequence for top-down flow without wrapping.
    ''' </summary>
    Private Sub toolbuttonFlowDirectionTopNoWrap_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolbuttonFlowDirectionTopNoWrap.Click
        If Me.DisplayConfig.FlowDirection = FlowDirection.TopDown AndAlso Me.DisplayConfig.FlowWrap = False Then Exit Sub
        Me.DisplayConfig.FlowDirection = FlowDirection.TopDown
        Me.DisplayConfig.FlowWrap = False
        Me.UpdateToolStrips()
        If Me.DisplayConfig.HorizontalFlowOverride Then Exit Sub
        If Me.DisplayConfig.VerticalFlowOverride Then Exit Sub
        Me.UpdateUI()
    End Sub

    Private Sub toolbuttonUnifiedLayout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolbuttonUnifiedLayout.Click
        Me.ShowUnifiedLayout()
    End Sub

    ''' <summary>
    ''' Each status-strip counter opens the classic tab for its trait type.
    ''' </summary>
    Private Sub statusStats_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles statusStats.Click
        Me.ChangeClassicTabByTraitType(TraitTypes.Attribute)
    End Sub

    Private Sub statusCultures_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles statusCultures.Click
        Me.ChangeClassicTabByTraitType(TraitTypes.Culture)
    End Sub

    Private Sub statusLanguages_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles statusLanguages.Click
        Me.ChangeClassicTabByTraitType(TraitTypes.Language)
    End Sub

    Private Sub statusAds_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles statusAds.Click
        Me.ChangeClassicTabByTraitType(TraitTypes.Advantage)
    End Sub

    Private Sub statusPerks_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles statusPerks.Click
        Me.ChangeClassicTabByTraitType(TraitTypes.Perk)
    End Sub

    Private Sub statusDisads_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles statusDisads.Click
        Me.ChangeClassicTabByTraitType(TraitTypes.Disadvantage)
    End Sub

    Private Sub statusQuirks_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles statusQuirks.Click
        Me.ChangeClassicTabByTraitType(TraitTypes.Quirk)
    End Sub

    Private Sub statusSkills_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles statusSkills.Click
        Me.ChangeClassicTabByTraitType(TraitTypes.Skill)
    End Sub

    Private Sub statusSpells_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles statusSpells.Click
        Me.ChangeClassicTabByTraitType(TraitTypes.Spell)
    End Sub

    Private Sub statusEquipment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles statusEquipment.Click
        Me.ChangeClassicTabByTraitType(TraitTypes.Equipment)
    End Sub

    ''' <summary>
    ''' Money has no tab of its own, so it opens the Equipment tab, the same as statusEquipment.
    ''' </summary>
    Private Sub statusMoney_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles statusMoney.Click
        Me.ChangeClassicTabByTraitType(TraitTypes.Equipment)
    End Sub

    ''' <summary>
    ''' Runs before the switch is committed, so ChangeTraitTab receives both the current index and
    ''' the one being moved to.
    ''' </summary>
    Private Sub tabTraits_SelectedIndexChanging(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.SelectedIndexChangingEventArgs) Handles tabTraits.SelectedIndexChanging
        Me.ChangeTraitTab(Me.tabTraits.SelectedIndex, e.NewIndex)
    End Sub

    Private Sub tabUserView_SelectedIndexChanging(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.SelectedIndexChangingEventArgs) Handles tabUserView.SelectedIndexChanging
        ' Index 1 is the classic trait view. It is rebuilt for the selected trait tab before it
        ' appears, so it never shows stale lists.
        If e.NewIndex = 1 Then
            RebuildClassicTraitView(Me.tabTraits.SelectedIndex)
        End If
    End Sub

    Private Sub popupTraitsTabsAtTop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles popupTraitsTabsAtTop.Click
        Me.tabTraits.Alignment = TabAlignment.Top
        ' The alignment is stored as a number: 0 for top here, 1 for bottom below.
        Me.DisplayConfig.TraitTabsAlignment = (0)
    End Sub

    Private Sub popupTraitsTabsAtBottom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles popupTraitsTabsAtBottom.Click
        Me.tabTraits.Alignment = TabAlignment.Bottom
        Me.DisplayConfig.TraitTabsAlignment = (1)
    End Sub

    ''' <summary>
    ''' The Modifiers and Edit buttons of both classic lists act on the current selection through
    ''' the form's shared methods.
    ''' </summary>
    Private Sub ClassicModsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles usrTraits.ModifiersButtonClick, usrTraitAttributes.ModifiersButtonClick
        Me.EditMods()
    End Sub

    Private Sub ClassicEditButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles usrTraits.EditButtonClick, usrTraitAttributes.EditButtonClick
        Me.EditItems()
    End Sub

    Private Sub btnCloseViewInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCloseViewInfo.Click
        ' The closed state is stored in UIConfig and the menu item's image is cleared before the
        ' panes are rearranged around the gap.
        UIConfig.InfoPaneClosed = True
        Me.menuToolsTraitInfoPane.Image = Nothing
        Me.ArrangeInfoPanes()
    End Sub

    Private Sub usrLogPanel_CloseButtonClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles usrLogPanel.CloseButtonClicked
        UIConfig.LogPaneClosed = True
        Me.menuToolsLoggingPane.Image = Nothing
        Me.ArrangeInfoPanes()
    End Sub

    ''' <summary>
    ''' Layout is recalculated only when an override is active. With both overrides set, UpdateUI
    ''' runs twice.
    ''' </summary>
    Private Sub FlowLayoutPanel1_ClientSizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles flowUnified.ClientSizeChanged
        'The screen got bigger or smaller, windows showed and hid on autoscroll.
        'We're only interested in this if we're using Click Drag, since Horizontal scrollbars pick up their own event and will do the writedown in its own time.

        If Me.DisplayConfig Is Nothing Then Exit Sub
        If Me.DisplayConfig.VerticalFlowOverride = True Then
            UpdateUI()
        End If
        If Me.DisplayConfig.HorizontalFlowOverride = True Then
            UpdateUI()
        End If
    End Sub

    ''' <summary>
    ''' Stores the press point that MouseMove measures the drag from.
    ''' </summary>
    Private Sub FlowLayoutPanel1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles flowUnified.MouseDown
        'someone clicked/started dragging.
        m_Flow_MouseDown = True
        m_Flow_MouseDownX = e.X
        m_Flow_MouseDownY = e.Y

    End Sub

    ''' <summary>
    ''' Scrolls the flow panel by dragging its background, turning pointer movement into a new
    ''' AutoScrollPosition.
    ''' </summary>
    Private Sub FlowLayoutPanel1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles flowUnified.MouseMove
        'Click, won't even need to deal with this unless it's a drag.
        'Real Horizontal scroll update only happens when ClientSizeChanged happens for the flow window.

        Dim FlowWindow As System.Windows.Forms.FlowLayoutPanel = DirectCast(sender, System.Windows.Forms.FlowLayoutPanel)

        If m_Flow_MouseDown Then
            ' A move with no change in position exits before SuspendLayout, so layout is never
            ' left suspended.
            If m_Flow_MouseDownX = e.X AndAlso m_Flow_MouseDownY = e.Y Then
                'no change.
                Exit Sub
            End If
            'OK, we're dragging around.
            FlowWindow.SuspendLayout()
            ' The offset is the start point minus the current point, so moving the pointer left
            ' gives a positive offX, scrolls right and pulls the content along with the pointer.
            Dim offX As Integer = m_Flow_MouseDownX - e.X
            Dim offY As Integer = m_Flow_MouseDownY - e.Y

            Dim minH As Integer = FlowWindow.HorizontalScroll.Minimum
            Dim minV As Integer = FlowWindow.VerticalScroll.Minimum

            Dim maxH As Integer = FlowWindow.HorizontalScroll.Maximum
            Dim maxV As Integer = FlowWindow.VerticalScroll.Maximum

            Dim pointH As Integer = FlowWindow.HorizontalScroll.Value
            Dim pointV As Integer = FlowWindow.VerticalScroll.Value

            'Map offX via DisplayRectangle/ClientRectangle
            offX = offX * (FlowWindow.DisplayRectangle.Width / FlowWindow.ClientRectangle.Width)
            offY = offY * (FlowWindow.DisplayRectangle.Height / FlowWindow.ClientRectangle.Height)

            ' The new position is clamped to the scrollbar's minimum and maximum so it never goes
            ' past either end.
            pointH = pointH + offX

            If pointH > maxH Then
                pointH = maxH
            End If

            If pointH < minH Then
                pointH = minH
            End If

            pointV = pointV + offY

            If pointV > maxV Then
                pointV = maxV
            End If

            If pointV < minV Then
                pointV = minV
            End If

            With FlowWindow
                ' The AutoScrollPosition setter takes positive coordinates, so the clamped
                ' scrollbar values can be passed straight in.
                .AutoScrollPosition = New System.Drawing.Point(pointH, pointV)
                ' The drag is re-anchored at the current point, so each move scrolls only by the
                ' distance since the previous move.
                m_Flow_MouseDownX = e.X
                m_Flow_MouseDownY = e.Y
                FlowWindow.ResumeLayout()
            End With

        End If


    End Sub

    ''' <summary>
    ''' Ends the drag; MouseMove ignores movement until the next MouseDown.
    ''' </summary>
    Private Sub FlowLayoutPanel1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles flowUnified.MouseUp
        'mouse is up, motion is over
        m_Flow_MouseDown = False

    End Sub

    Private Sub btnInfoCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInfoCopy.Click
        Me.InfoCopy()
    End Sub

    Private Sub toolbitComboSheets_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolbitComboSheets.SelectedIndexChanged
        ' Selection changes made while Loading is set, such as filling the list, do not redraw the
        ' sheet view.
        If Loading = True Then Exit Sub
        Me.UpdateUISheetView(True)
    End Sub

    Private Sub PreviewToolStrip_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles PreviewToolStrip.Resize
        ' The sheet drop-down is resized to fit the strip's new width.
        Me.ResizePreviewSheetDropDown()
    End Sub

    Private Sub usrCompactViewLibraryList_TraitListChanged(ByVal sender As usrLibraryPanel) Handles usrCompactViewLibraryList.TraitListChanged
        ' The library panel's current list is saved to DisplayConfig so the choice is kept; the
        ' handler below does the same for the sheet view.
        DisplayConfig.CurrentUnifiedViewList = sender.TraitList
    End Sub

    Private Sub usrSheetViewLibraryList_TraitListChanged(ByVal sender As usrLibraryPanel) Handles usrSheetViewLibraryList.TraitListChanged
        DisplayConfig.CurrentSheetViewList = sender.TraitList
    End Sub

#Region "Preview Toolstrip actions"

    ''' <summary>
    ''' Each preview toolbar action changes the pane's layout or zoom, then refreshes the displayed
    ''' zoom factor to match.
    ''' </summary>
    Private Sub toolbitPreviewFacingPages_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolbitPreviewFacingPages.Click
        Me.SheetViewPane.PageLayout = PageLayoutEnum.FacingPages
        Me.UpdateZoomFactorText()
    End Sub

    Private Sub toolbitPreviewSinglePage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolbitPreviewSinglePage.Click
        Me.SheetViewPane.PageLayout = PageLayoutEnum.SinglePage
        Me.UpdateZoomFactorText()
    End Sub

    Private Sub toolbitPreviewZoomIn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolbitPreviewZoomIn.Click
        Me.SheetViewPane.DoZoomIn()
        Me.UpdateZoomFactorText()
    End Sub

    Private Sub toolbitPreviewZoomOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolbitPreviewZoomOut.Click
        Me.SheetViewPane.DoZoomOut()
        Me.UpdateZoomFactorText()
    End Sub

    Private Sub toolbitPreviewWholePage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolbitPreviewWholePage.Click
        Me.SheetViewPane.ZoomMode = ZoomModeEnum.PageWhole
        Me.UpdateZoomFactorText()
    End Sub

    Private Sub toolbitPreviewPageWidth_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolbitPreviewPageWidth.Click
        Me.SheetViewPane.ZoomMode = ZoomModeEnum.PageWidth
        Me.UpdateZoomFactorText()
    End Sub

    Private Sub toolbitPreviewPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolbitPreviewPrint.Click
        ' Prints whatever ActivePrintDocument currently returns, through its print dialog.
        Me.ActivePrintDocument.PrintDialog()
    End Sub

    Private Sub toolbitPreviewPageSetup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolbitPreviewPageSetup.Click
        Me.ShowPageSetup()
    End Sub
#End Region

#Region "Quick Button Dropdowns"

    ''' <summary>
    ''' The quick-button lists are rebuilt just before each of the three drop-downs opens.
    ''' </summary>
    Private Sub toolbitPreview_DropDownOpening(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolbitPreview.DropDownOpening
        Me.UpdateCharQuickButtons()
    End Sub

    Private Sub toolbitPrint_DropDownOpening(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolbitPrint.DropDownOpening
        Me.UpdateCharQuickButtons()
    End Sub

    Private Sub toolbitExport_DropDownOpening(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolbitExport.DropDownOpening
        Me.UpdateCharQuickButtons()
    End Sub

#End Region

    ''' <summary>
    ''' Marks the sheet now shown in preview as the current character's print sheet and switches the
    ''' button to the favourite icon. Nothing happens when no character is loaded.
    ''' </summary>
    Private Sub toobitPreviewFavorite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolbitPreviewFavorite.Click
        If Sys.CurChar Is Nothing = False Then
            Sys.CurChar.PrintSheet = UIConfig.PreviewSheetName
            ' Copies the resource into a new Bitmap for the button image.
            Me.toolbitPreviewFavorite.Image = New Bitmap(My.Resources.alpha_24_favorites)
        End If
    End Sub

#Region "Trait Tab Box Event Handling: Rest in usrTraitBox"
    'All of the private events that have to happen in the context of this form.
    'Or things that needed to be implemented to support those events.

    Private Sub HandleBoxIncrement(ByVal curitem As GCATrait, ByVal sender As Object)
        ' WaitOnEvents is raised around the change and lowered before the refresh, so the redraw
        ' runs only after the flag is cleared.
        Me.WaitOnEvents = True

        ' A two-step progress session brackets the single Increment call.
        EngineConfig.WorkingStart("HandleBoxIncrement", 2, "Incrementing...")
        EngineConfig.WorkingNextStep()
        curitem.Increment()
        EngineConfig.WorkingNextStep()
        EngineConfig.WorkingEnd()

        Me.WaitOnEvents = False

        Me.RefreshCharDisplay()
    End Sub

    ''' <summary>
    ''' Mirrors HandleBoxIncrement, but calls Decrement.
    ''' </summary>
    Private Sub HandleBoxDecrement(ByVal curitem As GCATrait, ByVal sender As Object)
        Me.WaitOnEvents = True

        EngineConfig.WorkingStart("HandleBoxDecrement", 2, "Decrementing...")
        EngineConfig.WorkingNextStep()
        curitem.Decrement()
        EngineConfig.WorkingNextStep()
        EngineConfig.WorkingEnd()

        Me.WaitOnEvents = False

        Me.RefreshCharDisplay()
    End Sub

    ''' <summary>
    ''' Once editing is done, the trait's IsEditing flag is cleared.
    ''' </summary>
    Private Sub HandleBoxEdit(ByVal curitem As GCATrait, ByVal sender As Object)
        Me.EditItems()

        curitem.IsEditing = False

    End Sub

    ''' <summary>
    ''' Removes the box's current trait from the character unless it is locked or an attribute.
    ''' </summary>
    Private Sub HandleBoxDelete(ByVal curitem As GCATrait, ByVal sender As Object)
        Dim deleted As Boolean = False

        ' Nothing happens when no selection is recorded, even though a trait was passed in.
        If Not MyCurrentlySelectedItems Is Nothing Then
            Me.WaitOnEvents = True
            EngineConfig.WorkingStart("BoxDelete", MyCurrentlySelectedItems.Count, "Deleting traits...")
            ' Any non-empty "locked" tag blocks removal; the user is told why.
            If curitem.TagItem("locked") <> "" Then
                'This one is locked.
                Me.Notify(curitem.FullNameTL & " is locked and can't be removed.", Priority.Warning)
            ElseIf curitem.ItemType = TraitTypes.Attribute Then
                'This one is an attribute, attributes cannot be removed.
                Me.Notify(curitem.FullNameTL & " is an attribute and can't be removed.", Priority.Warning)
            Else
                ' The trait is removed by its collection key, and deleted records that the
                ' character changed.
                Sys.CurChar.RemoveItem(curitem.CollectionKey)
                deleted = True
            End If
            EngineConfig.WorkingNextStep()

            ' The selection is cleared whether or not the trait was removed.
            ClearMySelections()

            EngineConfig.WorkingEnd()
            Me.WaitOnEvents = False
            ' Lists and display are refreshed only after an actual removal.
            If deleted Then
                Me.ListsChanged(False)
                Me.RefreshCharDisplay()

            End If
        End If
    End Sub

    ''' <summary>
    ''' Item paste and mod paste both go through PasteFromClipboard.
    ''' </summary>
    Private Sub HandleBoxPasteItems(ByVal sender As Object)
        'Paste items from clipboard into the character.
        PasteFromClipboard()

    End Sub

    ''' <summary>
    ''' Copies the sending box's selection to the clipboard while WaitOnEvents is raised.
    ''' </summary>
    Private Sub HandleBoxCopyItems(ByVal sender As Object)
        WaitOnEvents = True

        ' GetSelectedItems is called late-bound on the sender, so any box that has this method
        ' works here.
        Dim p_selection As SortedTraitCollection = sender.GetSelectedItems
        ' With no selection, the flag is lowered before leaving so it is never left raised.
        If p_selection Is Nothing Then
            WaitOnEvents = False
            Exit Sub
        End If

        CopySelectedTraitsToClipboard(p_selection)

        WaitOnEvents = False

    End Sub

    Private Sub HandleBoxPasteMods(ByVal sender As Object)
        'Paste mods from clipboard into the character.
        PasteFromClipboard()

    End Sub
    ''' <summary>
    ''' Same pattern as HandleBoxCopyItems, but copies the modifiers of the selected traits.
    ''' </summary>
    Private Sub HandleBoxCopyMods(ByVal sender As Object)
        'Copy the related Mods for the selected item to the clipboard.
        WaitOnEvents = True
        Dim p_selection As SortedTraitCollection = sender.GetSelectedItems
        If p_selection Is Nothing Then
            WaitOnEvents = False
            Exit Sub
        End If

        CopyModifiersFromSelectedTraitsToClipboard(p_selection)
        WaitOnEvents = False

    End Sub
    ''' <summary>
    ''' A box changing its list is handled by ListsChanged(False).
    ''' </summary>
    Private Sub HandleBoxListChanged(ByVal sender As Object)
        'One of the boxes changed lists.

        Me.ListsChanged(False)

    End Sub

#End Region

#Region " Classic Box Events "
    ''' <summary>
    ''' The classic trait lists forward their check requests to the form.
    ''' </summary>
    Private Sub ClassicTraitsListNeedsCheckAll(ByVal sender As Object, ByVal e As System.EventArgs) Handles usrTraits.NeedsCheckAll
        Me.NeedsCheckAll()
    End Sub

    Private Sub ClassicTraitsListNeedsCheckSelected(ByVal sender As Object, ByVal e As System.EventArgs) Handles usrTraits.NeedsCheckSelected
        Me.NeedsCheckSelected()
    End Sub

    ''' <summary>
    ''' Classic-list copy of modifiers follows the same flag-and-exit pattern as the box handlers.
    ''' </summary>
    Public Sub ClassicTraitsListCopyMods(ByVal sender As Object) Handles usrTraits.CopyMods, usrTraitAttributes.CopyMods
        Me.WaitOnEvents = True
        Dim p_selection As SortedTraitCollection = sender.GetSelectedItems
        If p_selection Is Nothing Then
            Me.WaitOnEvents = False
            Exit Sub
        End If
        CopyModifiersFromSelectedTraitsToClipboard(p_selection)
        Me.WaitOnEvents = False
    End Sub

    ''' <summary>
    ''' Classic-list copy of items follows the same pattern.
    ''' </summary>
    Public Sub ClassicTraitsListCopyItems(ByVal sender As Object) Handles usrTraits.CopyItems, usrTraitAttributes.CopyItems
        Me.WaitOnEvents = True
        Dim p_selection As SortedTraitCollection = sender.GetSelectedItems
        If p_selection Is Nothing Then
            Me.WaitOnEvents = False
            Exit Sub
        End If

        CopySelectedTraitsToClipboard(p_selection)
        Me.WaitOnEvents = False
    End Sub

    Public Sub ClassicTraitsListPasteItems(ByVal sender As Object) Handles usrTraits.PasteItems, usrTraitAttributes.PasteItems
        Me.PasteFromClipboard()
    End Sub

    ''' <summary>
    ''' The selection, possibly Nothing, becomes the form-wide selection that HandleBoxDelete
    ''' checks. The info pane is updated only when something is selected. The preview pane's
    ''' ItemsSelected is also wired here.
    ''' </summary>
    Public Sub ClassicTraitsListItemsSelected(ByVal sender As Object) Handles usrTraits.ItemsSelected, usrTraitAttributes.ItemsSelected
        Me.MyCurrentlySelectedItems = sender.GetSelectedItems
        If Not Me.MyCurrentlySelectedItems Is Nothing Then
            Me.InfoPrint(Me.MyCurrentlySelectedItems)
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Clears the form's own selection and list type, then tells every active control plugin to
    ''' drop its selection.
    ''' </summary>
    Public Sub ClearBoxSelections()
        ClearMySelections()
        Me.MyCurrentListType = Nothing
        For Each a As KeyValuePair(Of String, ActivePluginControl) In Me.ActiveControlPlugins
            Dim ctl As Control = a.Value.Instance
            ' Each plugin instance is converted to IUnifiedViewBox, so every active control plugin
            ' must implement that interface or the conversion throws.
            Dim c As GCA5.Interfaces.IUnifiedViewBox = ctl
            c.ClearSelection()
        Next
    End Sub

    ''' <summary>
    ''' Each usrTraits command event is passed straight to the form method that handles the same
    ''' command from the menus.
    ''' </summary>
    Private Sub usrTraits_DisableComponents(ByVal sender As Object, ByVal e As System.EventArgs) Handles usrTraits.DisableComponents
        Me.DisableComponents()
    End Sub

    Private Sub usrTraits_EnableComponents(ByVal sender As Object, ByVal e As System.EventArgs) Handles usrTraits.EnableComponents
        Me.EnableComponents()
    End Sub

    Private Sub usrTraits_ActivateTraits(ByVal sender As Object, ByVal e As System.EventArgs) Handles usrTraits.ActivateTraits
        Me.ActivateTraits()
    End Sub

    Private Sub usrTraits_DeActivateTraits(ByVal sender As Object, ByVal e As System.EventArgs) Handles usrTraits.DeActivateTraits
        Me.DeActivateTraits()
    End Sub

    Private Sub usrTraits_HighlightOff(ByVal sender As Object, ByVal e As System.EventArgs) Handles usrTraits.HighlightOff
        Me.HighlightOff()
    End Sub

    Private Sub usrTraits_HighlightOn(ByVal sender As Object, ByVal e As System.EventArgs) Handles usrTraits.HighlightOn
        Me.HighlightOn()
    End Sub

    Private Sub usrTraits_HighlightChange(ByVal ColorName As String, ByVal sender As Object, ByVal e As System.EventArgs) Handles usrTraits.HighlightChange
        Me.HighlightChange(ColorName)
    End Sub

    Private Sub usrTraits_CollapseExpand(ByVal sender As Object, ByVal e As System.EventArgs) Handles usrTraits.CollapseExpand
        Me.CurrentlySelected_ExpandOrCollapse()
    End Sub

    Private Sub usrTraits_GMSheetOff(ByVal sender As Object, ByVal e As System.EventArgs) Handles usrTraits.GMSheetOff
        Me.GMSOff()
    End Sub

    Private Sub usrTraits_GMSheetOn(ByVal sender As Object, ByVal e As System.EventArgs) Handles usrTraits.GMSheetOn
        Me.GMSOn()
    End Sub

    Private Sub usrTraits_LoadoutAdd(ByVal sender As Object, ByVal e As System.EventArgs) Handles usrTraits.LoadoutAdd
        Me.AddToCurrentLoadout()
    End Sub

    Private Sub usrTraits_LoadoutRemove(ByVal sender As Object, ByVal e As System.EventArgs) Handles usrTraits.LoadoutRemove
        Me.RemoveFromCurrentLoadout()
    End Sub

    Private Sub usrTraits_ConvertTemplate(ByVal sender As Object, ByVal e As System.EventArgs) Handles usrTraits.ConvertTemplate
        Me.CurrentlySelected_ConvertTemplatesToParents()
    End Sub

    Private Sub usrTraits_ParentAddFlag(ByVal sender As Object, ByVal e As System.EventArgs) Handles usrTraits.ParentAddFlag
        Me.ParentMake()
    End Sub

    Private Sub usrTraits_ParentRemoveFlag(ByVal sender As Object, ByVal e As System.EventArgs) Handles usrTraits.ParentRemoveFlag
        Me.ParentUnMake()
    End Sub

    Private Sub usrTraits_ParentAddTo(ByVal sender As Object, ByVal e As System.EventArgs) Handles usrTraits.ParentAddTo
        Me.ChildMake()
    End Sub

    Private Sub usrTraits_ParentRemoveFrom(ByVal sender As Object, ByVal e As System.EventArgs) Handles usrTraits.ParentRemoveFrom
        Me.ChildUnMake()
    End Sub

    Private Sub C1DockingTab1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tabCharacters.SelectedIndexChanged
        ' SelectedIndex is -1 when no tab is selected, and nothing is updated in that case.
        If Me.tabCharacters.SelectedIndex < 0 Then Exit Sub
        ' UpdateUI takes a 1-based position, so the first tab, index 0, is passed as 1.
        Me.UpdateUI(Me.tabCharacters.SelectedIndex + 1)
    End Sub

    Private Sub C1DockingTab1_TabPageClosing(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.TabPageCancelEventArgs) Handles tabCharacters.TabPageClosing
        ' The tab's own close is cancelled so that CharacterClose handles closing the character
        ' itself.
        e.Cancel = True
        Me.CharacterClose(False)
    End Sub

    ''' <summary>
    ''' Fit modes such as whole page or page width change the effective zoom when the pane resizes,
    ''' so the zoom text is refreshed.
    ''' </summary>
    Private Sub MiserPreviewPane1_Resize(ByVal sender As Object, ByVal e As System.EventArgs)
        UpdateZoomFactorText()
    End Sub


#End Region

#Region " All Plugin/Component Support "

#Region " C1Preview "

#End Region

#End Region

End Class
