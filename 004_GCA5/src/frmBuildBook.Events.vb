' Event handlers that keep a window for editing a library of system traits in step with its
' settings and controls. Load restores the saved window placement and builds the form's own engine
' config and GCASystem. It then prepares one deleted-items collection per trait type and fills
' cmbTraits, and FormClosing saves the placement again. Most handlers do nothing while MyLibrary
' is Nothing, and the two combo handlers also do nothing while Loading is set. List handlers route
' to DeleteTraits and RestoreTraits, run a type-ahead search through SearchBuffer, and send the
' selected traits to frmMain.InfoPrint. The settings controls write their values into
' MyLibrary.Settings.
Imports GCA5Engine

Partial Public Class frmBuildBook
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' In tablet mode nothing is written, so a tablet-sized window never replaces the stored
    ''' desktop placement.
    ''' </summary>
    Private Sub frmBuildBook_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        'Save the state and, if normal, the size/location of the form
        If frmMain.DisplayConfig.InTabletMode Then
            'We don't save in this case
            Return
        End If
        frmMain.WindowsConfig.BuildCampaignBookState = Me.WindowState
        ' The state is stored before this check, so a maximized form reopens maximized while the
        ' stored location and size stay those of the last normal window.
        If Me.WindowState <> FormWindowState.Normal Then
            Return
        End If
        frmMain.WindowsConfig.BuildCampaignBookLocation = Me.Location
        frmMain.WindowsConfig.BuildCampaignBookSize = Me.Size
    End Sub

    ''' <summary>
    ''' Runs once per form load, in this order: window placement, tab styling, explainer visibility,
    ''' engine config and system, deleted-item buckets, then the trait-type combo.
    ''' </summary>
    Private Sub frmBuildBook_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Get the state and, if normal, the size/location of the form
        If frmMain.DisplayConfig.InTabletMode Then
            'We just take the same position as the main form
            Me.WindowState = FormWindowState.Normal
            Me.Location = frmMain.Location
            Me.Size = frmMain.Size
        Else
            ' A width or height of zero or less counts as no saved size. In that case the designer
            ' location and size are kept, and both dimensions must be positive before either value
            ' is restored.
            If frmMain.WindowsConfig.BuildCampaignBookSize.Width > 0 Then
                If frmMain.WindowsConfig.BuildCampaignBookSize.Height > 0 Then
                    'Awesome.
                    Me.Location = frmMain.WindowsConfig.BuildCampaignBookLocation
                    Me.Size = frmMain.WindowsConfig.BuildCampaignBookSize
                End If
            End If
            'No matter what happens, we restore the state.
            Me.WindowState = frmMain.WindowsConfig.BuildCampaignBookState
        End If

        tabTabs.TabStyle = C1.Win.C1Command.TabStyleEnum.Office2010
        tabTabs.VisualStyle = C1.Win.C1Command.VisualStyle.Office2007Black
        tabTabs.SelectedIndex = 0

        If UIConfig.HideBuildCampaignBookExplainer Then
            blockExplainer.Hide()
        End If

        'We can now use the actual engine config like it's nothing special
        MyEngineConfig = New ConfigEngine
        ' MySystem is built from MyEngineConfig on the next line, so the copy has to be filled
        ' here first.
        EngineConfig.CopyTo(MyEngineConfig)

        'Initialize a system object based on this
        MySystem = New GCASystem(MyEngineConfig.BaseProgramFolder, MyEngineConfig.BaseAppDataFolder, MyEngineConfig, False)

        'No library initially.
        MyLibrary = Nothing
        ' Both owner-drawn lists pass LibraryColors to DrawLibraryListBoxItem.
        LibraryColors = EngineConfig.SystemBoxColors.LibraryTraitColors

        'The autoscroll property set in the designer is not serialized, and if AnchorStyle is set top/bottom, resizing will
        ' force autoscroll to false. Forcing a resize makes it work.
        Me.Width += 1
        Me.Width -= 1

        ' One sorted collection is created for each trait type from 1 to 12, with keys "k1" to
        ' "k12", so a type number finds its bucket by key string. Type 1 gets a bucket even though
        ' cmbTraits lists only types 2 to 12.
        DeletedItemsByType = New SystemTraitsByTypeCollection
        For CurTraitType As Integer = 1 To 12
            Dim CurTraitList As New SortedSystemTraitCollection
            DeletedItemsByType.Add(CurTraitList, "k" & CurTraitType)    'Enforce sorted index by key string
        Next

        'Disable the tabs and the actions panel
        tabTabs.Enabled = False
        pnlActions.Enabled = False

        'Initialize visually
        ReDim CurCatSelected(12)
        For CurTraitType As Integer = 0 To 12
            CurCatSelected(CurTraitType) = ""
        Next
        ' Loading makes cmbTraits_SelectedIndexChanged return early while the items are cleared
        ' and refilled. BeginUpdate and EndUpdate hold off repainting until the list is complete.
        Loading = True
        cmbTraits.BeginUpdate()
        cmbTraits.Items.Clear()
        ' Combo index i holds the name of type i + 2, for example index 0 is type 2. The change
        ' handler maps a selection back by name through GetListToUseFromName, not by index.
        For CurTraitType As Integer = 2 To 12
            Dim ListName As String = ReturnLongListName(CurTraitType)
            cmbTraits.Items.Add(ListName)
        Next
        cmbTraits.EndUpdate()
        Loading = False
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' CurTraitList is set to 0 before the lookup. Only a result above 1 refreshes the list; any
    ''' other result is still stored in CurTraitList.
    ''' </summary>
    Private Sub cmbTraits_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbTraits.SelectedIndexChanged
        If Loading Then Exit Sub
        If MyLibrary Is Nothing Then Exit Sub
        'Get the list name
        Dim ListName As String = cmbTraits.Items(cmbTraits.SelectedIndex)
        'Find the list in our system that matches this
        CurTraitList = 0
        CurTraitList = GetListToUseFromName(ListName)
        If CurTraitList > 1 Then
            'Valid list
            UpdateLibraryList()
        End If
    End Sub

    ''' <summary>
    ''' Stores the chosen category under the current trait list, so each list remembers its own
    ''' category. Until a trait list has been picked, CurTraitList is 0 and the choice goes into
    ''' slot 0.
    ''' </summary>
    Private Sub cmbCats_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbCats.SelectedIndexChanged
        If Loading Then Exit Sub
        If MyLibrary Is Nothing Then Exit Sub
        'Get the cat name
        Dim CatName As String = cmbCats.Items(cmbCats.SelectedIndex)
        CurCatSelected(CurTraitList) = CatName
        UpdateLibraryList()
    End Sub

    Private Sub lstBox_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstBox.DoubleClick
        DeleteTraits()
    End Sub

    ''' <summary>
    ''' Type-ahead search: each key is appended to SearchBuffer, and the items are scanned in order
    ''' for the first one whose lowercased DisplayName starts with the buffer. Typing "a" then "c"
    ''' searches for "ac". Only the match is left selected.
    ''' </summary>
    Private Sub lstBox_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles lstBox.KeyPress
        If e.KeyChar = Chr(13) Then
            'out
        End If

        ' If the key was already handled, the buffer is reset and no search runs.
        If e.Handled Then
            'Clear buffer
            ClearSearchBuffer()
            Exit Sub
        End If

        'Get the current search buffer and append the new character to it
        SetSearchBuffer(SearchBuffer & e.KeyChar)

        'Search for it
        For Each SearchItem As SystemTrait In lstBox.Items
            If SearchItem.DisplayName.ToLower.StartsWith(SearchBuffer) Then
                'Found it. Select it
                lstBox.ClearSelected()
                lstBox.SelectedItem = SearchItem
                ' Marking the key handled stops the list box's own single-character navigation
                ' from moving the selection away from the match.
                e.Handled = True
                Exit For
            End If
        Next

        'Clear the buffer if nothing was selected
        If Not e.Handled Then
            ClearSearchBuffer()
        End If
    End Sub

    ''' <summary>
    ''' The Delete key deletes the selected traits, just like a double-click or the delete button.
    ''' The Add and plus keys match a case but nothing happens.
    ''' </summary>
    Private Sub lstBox_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstBox.KeyUp
        Select Case e.KeyCode
            Case Keys.Add, Keys.Oemplus
                'Add traits
            Case Keys.Delete
                e.Handled = True
                DeleteTraits()
        End Select
    End Sub

    ''' <summary>
    ''' Every selected item goes into one Collection for InfoPrint, so a multi-selection shows all
    ''' of its traits. A SelectedIndex below 0 means nothing is selected, and nothing is printed.
    ''' </summary>
    Private Sub lstBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstBox.SelectedIndexChanged
        If MyLibrary Is Nothing Then Exit Sub
        If lstBox.SelectedIndex < 0 Then Exit Sub
        'Add the traits to the info window
        Dim iol As New Collection
        Dim NewTrait As SystemTrait
        For Each NewTrait In lstBox.SelectedItems
            iol.Add(NewTrait)
        Next
        frmMain.InfoPrint(iol)
    End Sub

    ''' <summary>
    ''' lstBox and lstDeleted draw rows with the same routine but pass their own column-left and
    ''' column-width arrays, so each list can lay out its columns separately.
    ''' </summary>
    Private Sub lstBox_DrawItem(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles lstBox.DrawItem
        If e.Index < 0 Then Exit Sub
        If MyLibrary Is Nothing Then Exit Sub
        'Use the regular draw function, but suppress the blue
        Dim CurTrait As SystemTrait = lstBox.Items(e.Index)
        DrawLibraryListBoxItem(CurTrait.ItemType, CurTrait, TraitColLefts, TraitColWidths, ellipsisWidth, LibraryColors, sender, e, True)
    End Sub

    ''' <summary>
    ''' The column layout is worked out again first, and the invalidate then repaints every
    ''' owner-drawn row with the new widths.
    ''' </summary>
    Private Sub lstBox_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstBox.Resize
        ResetTraitsListSizes()
        lstBox.Invalidate()
    End Sub

    ''' <summary>
    ''' Clicking and entering the list both reset the buffer, so type-ahead starts over after a
    ''' mouse action or a change of focus.
    ''' </summary>
    Private Sub lstBox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstBox.Click
        'Clear the search buffer
        ClearSearchBuffer()
    End Sub

    Private Sub lstBox_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstBox.Enter
        'Clear the search buffer
        ClearSearchBuffer()
    End Sub

    Private Sub lstBox_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstBox.MouseDown

    End Sub

    Private Sub lstBox_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstBox.MouseMove

    End Sub

    Private Sub lstBox_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstBox.MouseUp

    End Sub

    ''' <summary>
    ''' Double-clicking the deleted list restores traits, the reverse of double-clicking lstBox.
    ''' </summary>
    Private Sub lstDeleted_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstDeleted.DoubleClick
        RestoreTraits()
    End Sub

    ''' <summary>
    ''' Unlike the lstBox handler, there is no SelectedIndex check, so an empty selection sends an
    ''' empty collection to InfoPrint.
    ''' </summary>
    Private Sub lstDeleted_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstDeleted.SelectedIndexChanged
        If MyLibrary Is Nothing Then Exit Sub
        'Add the traits to the info window
        Dim iol As New Collection
        Dim NewTrait As SystemTrait
        For Each NewTrait In lstDeleted.SelectedItems
            iol.Add(NewTrait)
        Next
        frmMain.InfoPrint(iol)
    End Sub

    Private Sub lstDeleted_DrawItem(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles lstDeleted.DrawItem
        If e.Index < 0 Then Exit Sub
        If MyLibrary Is Nothing Then Exit Sub
        'Use the regular draw function, but suppress the blue
        Dim CurTrait As SystemTrait = lstDeleted.Items(e.Index)
        DrawLibraryListBoxItem(CurTrait.ItemType, CurTrait, DeletedColLefts, DeletedColWidths, ellipsisWidth, LibraryColors, sender, e, True)
    End Sub

    Private Sub lstDeleted_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstDeleted.Resize
        ResetTraitsListSizes()
        lstDeleted.Invalidate()
    End Sub

    Private Sub btnChangeLib_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChangeLib.Click
        ChangeLib()
    End Sub

    Private Sub btnDeleteTraits_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteTraits.Click
        DeleteTraits()
    End Sub

    Private Sub btnRestoreTraits_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRestoreTraits.Click
        RestoreTraits()
    End Sub

    ''' <summary>
    ''' Any change to the box, checked or unchecked, hides the explainer and sets the flag. Load
    ''' reads that flag to keep the explainer hidden next time.
    ''' </summary>
    Private Sub chkExplainer_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkExplainer.CheckedChanged
        blockExplainer.Hide()
        UIConfig.HideBuildCampaignBookExplainer = True
    End Sub

    Private Sub btnSaveBook_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveBook.Click
        SaveBook()
    End Sub

    Private Sub btnSaveLibrary_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveLibrary.Click
        SaveBookAsLibrary()
    End Sub

    Private Sub btnFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFilter.Click
        SetTraitFilter()
    End Sub

    Private Sub btnFilterClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFilterClear.Click
        ClearTraitFilter()
    End Sub

    ''' <summary>
    ''' Enter applies the filter, and marking it handled keeps the Enter character out of the text
    ''' box.
    ''' </summary>
    Private Sub txtFilter_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFilter.KeyPress
        If e.KeyChar = Chr(13) Then
            e.Handled = True
            SetTraitFilter()
        End If
    End Sub

    ''' <summary>
    ''' Setting edits are written on Validated, when the box loses focus after validation. With no
    ''' library loaded, the edit is not stored anywhere.
    ''' </summary>
    Private Sub txtCampaignName_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCampaignName.Validated
        If MyLibrary Is Nothing Then Exit Sub
        MyLibrary.Settings.CampaignName = txtCampaignName.Text
    End Sub

    Private Sub txtTL_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTL.Validated
        If MyLibrary Is Nothing Then Exit Sub
        ' The TL text is stored as typed, with no validity check here.
        MyLibrary.Settings.DefaultTL = txtTL.Text
    End Sub

    Private Sub txtBasePoints_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtBasePoints.Validated
        If MyLibrary Is Nothing Then Exit Sub
        ' Numeric settings are written only when the matching Valid* function passes, so CInt runs
        ' only on text that passed that check. Otherwise the setting keeps its earlier value.
        If ValidBasePoints() Then
            MyLibrary.Settings.BasePoints = CInt(txtBasePoints.Text)
        End If
    End Sub

    Private Sub txtDisadLimit_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDisadLimit.Validated
        If MyLibrary Is Nothing Then Exit Sub
        If ValidDisadLimit() Then
            MyLibrary.Settings.DisadLimit = CInt(txtDisadLimit.Text)
        End If
    End Sub

    Private Sub txtQuirkLimit_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtQuirkLimit.Validated
        If MyLibrary Is Nothing Then Exit Sub
        If ValidQuirkLimit() Then
            MyLibrary.Settings.QuirkLimit = CInt(txtQuirkLimit.Text)
        End If
    End Sub

    ''' <summary>
    ''' Each checkbox handler copies Checked into its matching setting. Changes made while no
    ''' library is loaded are ignored.
    ''' </summary>
    Private Sub chkHasDisadLimit_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkHasDisadLimit.CheckedChanged
        If MyLibrary Is Nothing Then Exit Sub
        If chkHasDisadLimit.Checked Then
            MyLibrary.Settings.HasDisadLimit = True
        Else
            MyLibrary.Settings.HasDisadLimit = False
        End If

    End Sub
    Private Sub chkHasQuirkLimit_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkHasQuirkLimit.CheckedChanged
        If MyLibrary Is Nothing Then Exit Sub
        If chkHasQuirkLimit.Checked Then
            MyLibrary.Settings.HasQuirkLimit = True
        Else
            MyLibrary.Settings.HasQuirkLimit = False
        End If
    End Sub

    ''' <summary>
    ''' RuleOf follows the same pattern as the other numeric fields: it is written only after
    ''' ValidRuleOf passes.
    ''' </summary>
    Private Sub txtRuleOf_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtRuleOf.Validated
        If MyLibrary Is Nothing Then Exit Sub
        If ValidRuleOf() Then
            MyLibrary.Settings.RuleOf = CInt(txtRuleOf.Text)
        End If
    End Sub

    Private Sub chkGlobalRuleOf_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkGlobalRuleOf.CheckedChanged
        If MyLibrary Is Nothing Then Exit Sub
        If chkGlobalRuleOf.Checked Then
            MyLibrary.Settings.GlobalRuleOf = True
        Else
            MyLibrary.Settings.GlobalRuleOf = False
        End If
    End Sub

    Private Sub chkUseDiceAddsConversion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUseDiceAddsConversion.CheckedChanged
        If MyLibrary Is Nothing Then Exit Sub
        If chkUseDiceAddsConversion.Checked Then
            MyLibrary.Settings.UseDiceAddsConversion = True
        Else
            MyLibrary.Settings.UseDiceAddsConversion = False
        End If
    End Sub

    ''' <summary>
    ''' Like the other checkbox handlers, this one writes on every change of Checked, whether the
    ''' user or code caused it, as long as MyLibrary is set.
    ''' </summary>
    Private Sub chkModMultPercents_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkModMultPercents.CheckedChanged
        If MyLibrary Is Nothing Then Exit Sub
        If chkModMultPercents.Checked Then
            MyLibrary.Settings.ModMultPercents = True
        Else
            MyLibrary.Settings.ModMultPercents = False
        End If
    End Sub

End Class
