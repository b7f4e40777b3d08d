' Wires the filter pane, list colors and category exclusion for the classic trait lists. Text
' typed into cmbFilter is copied into FilterText, and the library list is rebuilt through
' UpdateSysList. The text is remembered in UIConfig.FiltersUsed when the box loses focus. Hidden
' categories live in NoShowCats, keyed by lowercase name. The right-click submenu, the category
' pick dialog, the checklist and the clear button all change NoShowCats and then call
' UpdateSysList; the dialog does so only when it is not canceled. Nested helper classes and the
' control's event delegate types are declared at the end.
Imports System.ComponentModel

Imports GCA5Engine
Imports GCA5.modFuncs
Imports GCA5.modConstants
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1FlexGrid.Classic

Partial Public Class usrClassicTraitLists
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Character list colors are looked up by MyCurrentListType, so calling this after the list
    ''' type changes restyles that side. The library side always uses the shared LibraryTraitColors
    ''' profile.
    ''' </summary>
    Public Sub SetColors()
        MyCharColorProfile = EngineConfig.SystemBoxColors.CharacterTraitColors(MyCurrentListType)
        lstCharList.ForeColor = MyCharColorProfile.TraitForeColor
        lstCharList.BackColor = MyCharColorProfile.TraitBackColor
        pnlCharacterItems.BackColor = MyCharColorProfile.HeaderBackColor
        pnlCharacterItems.ForeColor = MyCharColorProfile.HeaderForeColor
        pnlCharStuff.BackColor = MyCharColorProfile.BorderColor

        MySysColorProfile = EngineConfig.SystemBoxColors.LibraryTraitColors
        lstSysList.ForeColor = MySysColorProfile.TraitForeColor
        lstSysList.BackColor = MySysColorProfile.TraitBackColor
        pnlLibraryItems.BackColor = MySysColorProfile.HeaderBackColor
        pnlLibraryItems.ForeColor = MySysColorProfile.HeaderForeColor
        pnlSysStuff.BackColor = MySysColorProfile.BorderColor

    End Sub

    ''' <summary>
    ''' Invalidate forces a repaint so the new colors show without waiting for another paint
    ''' trigger.
    ''' </summary>
    Public Sub RefreshColors()
        SetColors()
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Flips the persisted setting first so that SetFilterPane reads the new value.
    ''' </summary>
    Private Sub btnGear_Click(sender As System.Object, e As System.EventArgs) Handles btnGear.Click
        UIConfig.ShowClassicTraitsFilterPane = Not UIConfig.ShowClassicTraitsFilterPane
        SetFilterPane()
    End Sub

    ''' <summary>
    ''' Clearing the text raises TextChanged, which updates FilterText and rebuilds the library list
    ''' unfiltered.
    ''' </summary>
    Private Sub btnClearFilter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClearFilter.Click
        cmbFilter.Text = ""
    End Sub

    ''' <summary>
    ''' When the pane is hidden its text is cleared, which rebuilds the list without the filter.
    ''' When it is shown, the dropdown is reloaded from the remembered filters before layout is
    ''' adjusted.
    ''' </summary>
    Private Sub SetFilterPane()
        ShowFilter = UIConfig.ShowClassicTraitsFilterPane
        If ShowFilter = True Then UpdateFilterList()
        If ShowFilter = False Then cmbFilter.Text = ""
        AdjustLayout()
    End Sub

    Private Sub cmbFilter_Leave(sender As Object, e As System.EventArgs) Handles cmbFilter.Leave
        ' Empty filters are never remembered.
        If FilterText = "" Then Exit Sub

        ' The lowercase text is the collection key, so entries are compared case-insensitively
        ' while the stored value keeps its typed casing. For example, after "Magic" is stored,
        ' "magic" adds nothing.
        If Not UIConfig.FiltersUsed.Contains(FilterText.ToLower) Then
            UIConfig.FiltersUsed.Add(FilterText, FilterText.ToLower)
            cmbFilter.Items.Add(FilterText)
        End If
    End Sub

    Private Sub cmbFilter_TextChanged(sender As Object, e As System.EventArgs) Handles cmbFilter.TextChanged
        ' Skips the rebuild when the text was set to the value already held, so repeated
        ' assignments cost nothing.
        If FilterText <> cmbFilter.Text Then
            FilterText = cmbFilter.Text
            UpdateSysList(False)
        End If
    End Sub

    ''' <summary>
    ''' Iterating the collection yields the stored values, so the dropdown shows filters in their
    ''' original casing and in the order they were added.
    ''' </summary>
    Public Sub UpdateFilterList()
        cmbFilter.SuspendLayout()
        cmbFilter.Items.Clear()

        For Each fItem As String In UIConfig.FiltersUsed
            cmbFilter.Items.Add(fItem)
        Next

        cmbFilter.ResumeLayout()
    End Sub

    Private Sub UpdateNoShowCats(Optional ByVal DoNotRebuildListBox As Boolean = False)
        Dim ctrlHeight As Integer

        ' Loading stays True for the whole update and is reset at the end, including on the path
        ' where the panel is hidden.
        Loading = True
        ' With no excluded categories the panel is hidden and the checklist is left as it is.
        If NoShowCats.Count = 0 Then
            pnlNoShowCats.Hide()

        Else
            ' When DoNotRebuildListBox is True, the existing checklist items are kept and only the
            ' height is recomputed.
            If DoNotRebuildListBox = False Then
                Dim item As NoShowCatChecklistSled

                mylistCloud.AllowSingleClickChecking = False
                mylistCloud.ClearItems()
                mylistCloud.BeginUpdate()
                For Each cat In NoShowCats
                    item = New NoShowCatChecklistSled
                    item.Name = CStr(cat)
                    item.Text = " No '" & cat & "'"
                    mylistCloud.AddItem(item, True)
                Next

                mylistCloud.EndUpdate()
            End If

            ' The height shows at most three rows plus the box's interior height. With ItemHeight
            ' 16 and interior 4, five categories give 3*16+4 = 52, while two give 2*16+4 = 36.
            ctrlHeight = mylistCloud.InteriorBoxHeight()
            If NoShowCats.Count <= 3 Then
                mylistCloud.Height = (NoShowCats.Count * mylistCloud.ItemHeight) + ctrlHeight
            Else
                mylistCloud.Height = (3 * mylistCloud.ItemHeight) + ctrlHeight
            End If

            pnlNoShowCats.Show()

        End If

        Loading = False
    End Sub

    ''' <summary>
    ''' One checklist row per excluded category. Name holds the raw category used for the NoShowCats
    ''' lookup, and ToString returns Text so the list displays the " No '...'" label.
    ''' </summary>
    Public Class NoShowCatChecklistSled
        Public Property Name As String
        Public Property Text As String

        Public Overrides Function ToString() As String
            Return Text
        End Function

    End Class

    ''' <summary>
    ''' The menu item's text is the category name, so clicking toggles that category in NoShowCats
    ''' by its lowercase key. UpdateSysList still runs even if the sender is not a menu item.
    ''' </summary>
    Private Sub NoShowCatMenuItemHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        If TypeOf sender Is ToolStripMenuItem Then
            Dim mnuItem As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
            Dim mnuCat As String

            mnuCat = mnuItem.Text

            If NoShowCats.Contains(mnuCat.ToLower) Then
                NoShowCats.Remove(mnuCat.ToLower)
            Else
                NoShowCats.Add(mnuCat, mnuCat.ToLower)
            End If


        End If

        UpdateSysList(False)

    End Sub

    ''' <summary>
    ''' Rebuilds the exclude submenu each time the menu opens. It lists the categories of every
    ''' selected library trait, and each item's check mark shows whether that category is already
    ''' excluded. The submenu stays disabled when nothing is selected or no categories were found.
    ''' </summary>
    Private Sub menuLibraryRightClick_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles menuLibraryRightClick.Opening
        Dim CatsShown As New Collection
        mnuExcludeCats.DropDownItems.Clear()
        mnuExcludeCats.Enabled = False

        If lstSysList.SelectedItems.Count > 0 Then
            Dim sTrait As SystemTrait
            Dim menuSys As ToolStripMenuItem

            For Each sTrait In lstSysList.SelectedItems


                Dim CurCat As String
                Dim catList() As String

                ' A category string such as "Advantages, Mental" is split on commas and trimmed,
                ' giving two menu items. Blank pieces from a trailing comma are skipped.
                catList = Split(sTrait.Category, ",")
                For Each CurCat In catList
                    CurCat = CurCat.Trim
                    If CurCat = "" Then Continue For

                    ' CatsShown deduplicates case-insensitively across all selected traits, so a
                    ' category they share appears once.
                    If Not CatsShown.Contains(CurCat.ToLower) Then
                        CatsShown.Add(CurCat, CurCat.ToLower)
                        menuSys = New ToolStripMenuItem
                        menuSys.Name = "NoShowCat_" & CurCat
                        menuSys.Text = CurCat
                        If NoShowCats.Contains(CurCat.ToLower) Then
                            menuSys.Checked = True
                        Else
                            menuSys.Checked = False
                        End If
                        ' The handler is attached to a freshly created item, and the previous
                        ' items were cleared at the start, so each menu entry carries exactly one
                        ' handler.
                        AddHandler menuSys.Click, New System.EventHandler(AddressOf NoShowCatMenuItemHandler)
                        mnuExcludeCats.DropDownItems.Add(menuSys)

                    End If
                Next
            Next

            If mnuExcludeCats.DropDownItems.Count > 0 Then
                mnuExcludeCats.Enabled = True
            End If
        End If

    End Sub

    Private Sub mnuExcludeCatsFromAll_Click(sender As Object, e As System.EventArgs) Handles mnuExcludeCatsFromAll.Click
        PickListCatsToExclude()
    End Sub

    ''' <summary>
    ''' Offers every library category whose ItemType matches the current list type, with excluded
    ''' ones preselected. Confirming replaces NoShowCats with the chosen set. Canceling, or having
    ''' no matching categories, leaves it unchanged.
    ''' </summary>
    Private Sub PickListCatsToExclude()
        Dim SysCat As Category
        Dim mytype As Integer

        Dim pickthis As frmQuickPick
        Dim PickPunks As frmQuickPick.QuickPickItem

        Dim PickList As New Collection
        Dim CurCat As String

        ' Collection indexes are 1-based, so the loop runs from 1 to Count.
        For mytype = 1 To (MyCharacter.Library.Cats.Count)
            SysCat = MyCharacter.Library.Cats(mytype)

            If SysCat.ItemType = MyCurrentListType Then
                CurCat = SysCat.Name
                PickPunks = New frmQuickPick.QuickPickItem
                PickPunks.DisplayText = CurCat
                PickPunks.UserData = CurCat
                If NoShowCats.Contains(CurCat.ToLower) Then
                    PickPunks.IsSelected = True
                Else
                    PickPunks.IsSelected = False
                End If
                PickList.Add(PickPunks)

            End If
        Next

        If PickList.Count = 0 Then Exit Sub

        pickthis = New frmQuickPick

        Me.Cursor = Cursors.WaitCursor
        pickthis.Hide()
        pickthis.Font = Me.Font

        pickthis.ListItems = PickList

        pickthis.Caption = "Pick the categories of traits to exclude from those displayed."

        Me.Cursor = Cursors.Default

        pickthis.ShowDialog(Me)
        If pickthis.Canceled = False Then
            ' Clearing first means categories the user unticked become visible again; the set is
            ' not merged with the old one.
            NoShowCats.Clear()

            For Each PickPunks In PickList
                If PickPunks.IsSelected Then
                    CurCat = CType(PickPunks.UserData, String)
                    If Not NoShowCats.Contains(CurCat.ToLower) Then
                        NoShowCats.Add(CurCat, CurCat.ToLower)
                    End If
                End If
            Next

            UpdateSysList(False)
        End If
        ' The dialog is disposed whether it was confirmed or canceled.
        pickthis.Dispose()


    End Sub

    ''' <summary>
    ''' Checking a row un-excludes its category and removes the row directly. That is why
    ''' UpdateSysList is called with True here rather than False.
    ''' </summary>
    Private Sub mylistCloud_CheckChanged(IndexChanged As Integer, sender As Object) Handles mylistCloud.CheckChanged
        Dim Item As NoShowCatChecklistSled
        Dim curCat As String

        Item = mylistCloud.Item(IndexChanged)

        curCat = Item.Name
        If NoShowCats.Contains(curCat.ToLower) Then NoShowCats.Remove(curCat.ToLower)

        mylistCloud.RemoveItem(IndexChanged)

        UpdateSysList(True)

    End Sub

    Private Sub btnClearNoShowCats_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClearNoShowCats.Click
        NoShowCats.Clear()
        UpdateSysList(False)
    End Sub

    ''' <summary>
    ''' Holds a rectangle, a list index and a RefField. ListIndex starts at -1, which lies outside
    ''' any valid list index.
    ''' </summary>
    Private Class TrackingItem
        Public Bounds As System.Drawing.Rectangle = New System.Drawing.Rectangle()
        Public ListIndex As Integer = -1
        Public ActiveField As RefField = New RefField()
    End Class

    ''' <summary>
    ''' Stores a point and a list index for the mouse-down and the mouse-up, both starting at zero.
    ''' </summary>
    Private Class MouseTrack
        Public DownLocation As System.Drawing.Point = New System.Drawing.Point()
        Public DownListIndex As Integer = 0
        Public UpLocation As System.Drawing.Point = New System.Drawing.Point()
        Public UpListIndex As Integer = 0
    End Class

    ''' <summary>
    ''' Most delegates use the standard (sender, EventArgs) shape. The copy, paste and ItemsSelected
    ''' delegates take only sender, and HighlightChange passes a color name before sender.
    ''' </summary>
    Public Delegate Sub ActivateTraitsEventHandler(sender As Object, e As System.EventArgs)
    Public Delegate Sub AddButtonClickEventHandler(sender As Object, e As System.EventArgs)
    Public Delegate Sub CollapseExpandEventHandler(sender As Object, e As System.EventArgs)
    Public Delegate Sub ConvertTemplateEventHandler(sender As Object, e As System.EventArgs)
    Public Delegate Sub CopyItemsEventHandler(sender As Object)
    Public Delegate Sub CopyModsEventHandler(sender As Object)
    Public Delegate Sub DeActivateTraitsEventHandler(sender As Object, e As System.EventArgs)
    Public Delegate Sub DecrementButtonClickEventHandler(sender As Object, e As System.EventArgs)
    Public Delegate Sub DisableComponentsEventHandler(sender As Object, e As System.EventArgs)
    Public Delegate Sub EditButtonClickEventHandler(sender As Object, e As System.EventArgs)
    Public Delegate Sub EnableComponentsEventHandler(sender As Object, e As System.EventArgs)
    Public Delegate Sub GMSheetOffEventHandler(sender As Object, e As System.EventArgs)
    Public Delegate Sub GMSheetOnEventHandler(sender As Object, e As System.EventArgs)
    Public Delegate Sub HighlightChangeEventHandler(ColorName As String, sender As Object, e As System.EventArgs)
    Public Delegate Sub HighlightOffEventHandler(sender As Object, e As System.EventArgs)
    Public Delegate Sub HighlightOnEventHandler(sender As Object, e As System.EventArgs)
    Public Delegate Sub IncrementButtonClickEventHandler(sender As Object, e As System.EventArgs)
    Public Delegate Sub ItemsSelectedEventHandler(sender As Object)
    Public Delegate Sub LoadoutAddEventHandler(sender As Object, e As System.EventArgs)
    Public Delegate Sub LoadoutRemoveEventHandler(sender As Object, e As System.EventArgs)
    Public Delegate Sub ModifiersButtonClickEventHandler(sender As Object, e As System.EventArgs)
    Public Delegate Sub NeedsCheckAllEventHandler(sender As Object, e As System.EventArgs)
    Public Delegate Sub NeedsCheckSelectedEventHandler(sender As Object, e As System.EventArgs)
    Public Delegate Sub ParentAddFlagEventHandler(sender As Object, e As System.EventArgs)
    Public Delegate Sub ParentAddToEventHandler(sender As Object, e As System.EventArgs)
    Public Delegate Sub ParentRemoveFlagEventHandler(sender As Object, e As System.EventArgs)
    Public Delegate Sub ParentRemoveFromEventHandler(sender As Object, e As System.EventArgs)
    Public Delegate Sub PasteItemsEventHandler(sender As Object)
    Public Delegate Sub RemoveButtonClickEventHandler(sender As Object, e As System.EventArgs)
End Class
