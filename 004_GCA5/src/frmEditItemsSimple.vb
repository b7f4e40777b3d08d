' A dialog that edits a set of traits in place, one tab per trait, and can put every trait back as
' it was. Setting Items builds the tabs, then snapshots a copy of each trait, then syncs the
' show-all-fields checkbox from the UI settings. OK clears Canceled and checks whether any skill's
' mainwin tag changed before closing. A user close rolls back only while Canceled is still True,
' and any other close reason always rolls back, by copying each snapshot over its trait and
' rebuilding its bonuses, taboos, mods and links.
Option Explicit On

Imports GCA5Engine

Public Class frmEditItemsSimple
    ''' <summary>
    ''' The caller's collection, edited directly rather than copied, so the caller sees every
    ''' change; it is a 1-based VB Collection.
    ''' </summary>
    Private pEditItems As Collection
    ''' <summary>
    ''' One CUndoItem per trait, in the same order as pEditItems.
    ''' </summary>
    Private pUndoItems As Collection

    Public Property Canceled As Boolean = True
    Public Property ListChanged As Boolean = False

    ''' <summary>
    ''' Zero-based index of the selected tab; it survives tab rebuilds and is exchanged with the
    ''' advanced form.
    ''' </summary>
    Private curTab As Integer = 0

    ''' <summary>
    ''' The setter's order matters: tabs first, then the undo snapshot, then the checkbox sync.
    ''' Assigning Items again takes a fresh snapshot of the traits' current state.
    ''' </summary>
    Public Property Items() As Collection
        Get
            'This allows readers to watch the action after they're made
            Return pEditItems
        End Get
        Set(ByVal value As Collection)
            'Set up in var
            pEditItems = value
            'Cycle through and create tabs
            CreateTabs()
            'Set up undo string
            pUndoItems = New Collection
            ' pUndoItems is renewed just above because CreateUndoItems only appends.
            CreateUndoItems()
            'Refresh
            RefreshForm()
        End Set
    End Property

    Private Sub btnAdvanced_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles btnAdvanced.Click
        Dim frmNew As frmEditItemsAdvanced

        'Set up new form
        frmNew = New frmEditItemsAdvanced()
        ' In tablet mode the dialog fills the main window's bounds, so maximizing is turned off.
        If frmMain.DisplayConfig.InTabletMode Then
            frmNew.MaximizeBox = False
        End If
        'Show and place items in
        Cursor = Cursors.WaitCursor
        frmNew.Hide()
        frmNew.CurTab = curTab
        ' The same collection is passed on, so edits made there change these traits directly, and
        ' this form's undo snapshot still covers them.
        frmNew.Items = pEditItems
        frmNew.Font = Font
        Cursor = Cursors.Default
        frmNew.ShowDialog(frmMain)
        ' The tab selection is read back even when the advanced form was canceled.
        curTab = frmNew.CurTab
        If Not frmNew.Canceled Then
            ' Tabs are rebuilt because the advanced form may have changed names or fields; curTab
            ' restores the selection.
            CreateTabs()
        End If
        frmNew.Dispose()
    End Sub
    Private Sub usrEditArea_ValidData(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles usrEditArea.ItemNameChanged
        btnOK.Enabled = True
    End Sub
    Private Sub usrEditArea_InvalidData(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles usrEditArea.ItemNameChanged
        btnOK.Enabled = False
    End Sub
    Private Sub usrEditArea_EnterKeyOwnershipRequested(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles usrEditArea.EnterKeyOwnershipRequested
        ' Clearing AcceptButton lets the edit area use Enter itself instead of triggering OK; the
        ' next handler puts OK back.
        AcceptButton = Nothing
    End Sub

    Private Sub usrEditArea_EnterKeyOwnershipRelinquished(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles usrEditArea.EnterKeyOwnershipRelinquished
        AcceptButton = btnOK
    End Sub


    Private Sub usrEditArea_ItemNameChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles usrEditArea.ItemNameChanged
        If TypeOf sender Is usrEditCombo Then
            ' The title is set on the selected tab, which is assumed to be the one holding the
            ' sender.
            tabsItems.TabPages(tabsItems.SelectedIndex).Text = CType(sender, usrEditCombo).EditItem.FullNameTL
        Else
            tabsItems.TabPages(tabsItems.SelectedIndex).Text = CType(sender, usrSimpleEditArea).EditItem.FullNameTL
        End If
    End Sub

    Private Sub usrEditArea_ModsButtonClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles usrEditArea.ModsButtonClicked
        Dim curItem As GCATrait
        Dim modsForm As frmMods
        Dim tmpItems As Collection

        'Normalize
        tmpItems = New Collection
        'Get the calling item
        curItem = CType(sender, usrSimpleEditArea).EditItem

        'Create form
        modsForm = New frmMods
        ' frmMods takes a collection, so the single trait is wrapped in one.
        tmpItems.Add(curItem)

        'Display
        Cursor = Cursors.WaitCursor
        modsForm.Items = tmpItems
        modsForm.Font = Font
        Cursor = Cursors.Default
        modsForm.ShowDialog(frmMain)
        modsForm.Dispose()
        'Signal a change in the affect list for this trait
        curItem.Owner.RefreshList(curItem.ItemType) = True
        'Refresh calling edit area
        CType(sender, usrSimpleEditArea).ResetModsList()
        CType(sender, usrSimpleEditArea).RefreshDisplay()
    End Sub


    Private Sub chkShowAllFields_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowAllFields.CheckedChanged
        ' Refreshing is set while RefreshForm moves the checkbox, so that programmatic change is
        ' not written back to the settings.
        If Refreshing Then Exit Sub
        If chkShowAllFields.CheckState = CheckState.Checked Then
            UIConfig.EditItemsShowAllFields = True
        Else
            UIConfig.EditItemsShowAllFields = False
        End If
        ' TabIsCombo is 1-based while SelectedIndex is 0-based, hence the +1. Combo tabs have no
        ' show-all-fields display. Only the visible tab is rebuilt here; other tabs pick up the
        ' setting when they are selected.
        If TabIsCombo.Item(tabsItems.SelectedIndex + 1) = False Then
            For Each tmpEditArea As usrSimpleEditArea In tabsItems.TabPages(tabsItems.SelectedIndex).Controls
                tmpEditArea.ShowAllFields = UIConfig.EditItemsShowAllFields
                tmpEditArea.BuildDisplay()
            Next
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        'Signal user wants change
        Canceled = False
        ' ListChanged must be computed before Close, because closing can trigger RollBack.
        AccountForMainWin()
        Close()
    End Sub

    ''' <summary>
    ''' Mono validates every box, hidden ones too, as a form closes; Windows validates none as a
    ''' dialog closes (the box the user left was validated then).
    ''' </summary>
    Public Overrides Function ValidateChildren() As Boolean
        Return True
    End Function

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        'Signal user does not want change
        Canceled = True
        Close()
    End Sub

    ''' <summary>
    ''' Tabs are added one by one in CreateTabs while Loading is True, so selection events then are
    ''' ignored. Skipping them leaves curTab intact and avoids building displays for half-built
    ''' tabs. A negative index, as when no tab is selected, is also ignored.
    ''' </summary>
    Private Sub tabsItems_SelectedIndexChanging(ByVal sender As Object, ByVal e As C1.Win.C1Command.SelectedIndexChangingEventArgs) Handles tabsItems.SelectedIndexChanging
        If e.NewIndex < 0 Then Exit Sub
        If Loading Then Exit Sub
        If Not Loading Then curTab = e.NewIndex
        ' Rebuilds the newly selected simple tab with the current show-all-fields setting, because
        ' a change of the checkbox only rebuilt the tab that was visible then.
        If TabIsCombo.Item(e.NewIndex + 1) = False Then
            For Each tmpEditArea As usrSimpleEditArea In tabsItems.TabPages(e.NewIndex).Controls
                tmpEditArea.ShowAllFields = UIConfig.EditItemsShowAllFields
                tmpEditArea.BuildDisplay()
            Next
        End If
    End Sub

    Private Sub frmEditItemsSimple_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If frmMain.DisplayConfig.InTabletMode Then
            Me.WindowState = FormWindowState.Normal
            Me.Location = frmMain.Location
            Me.Size = frmMain.Size
        Else
            ' A saved size is applied only when both dimensions are positive. For example, 0 × 0
            ' keeps the designer's size and location, but the saved window state is still applied.
            If frmMain.WindowsConfig.EditItemsSimpleSize.Width > 0 Then
                If frmMain.WindowsConfig.EditItemsSimpleSize.Height > 0 Then
                    Me.Location = frmMain.WindowsConfig.EditItemsSimpleLocation
                    Me.Size = frmMain.WindowsConfig.EditItemsSimpleSize
                End If
            End If
            Me.WindowState = frmMain.WindowsConfig.EditItemsSimpleState
        End If
    End Sub

    Private Sub frmEditItemSimple_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If Not frmMain.DisplayConfig.InTabletMode Then
            frmMain.WindowsConfig.EditItemsSimpleState = Me.WindowState
            ' Bounds are saved only in the Normal state, so maximized or minimized bounds never
            ' replace the restorable ones.
            If Me.WindowState = FormWindowState.Normal Then
                frmMain.WindowsConfig.EditItemsSimpleLocation = Me.Location
                frmMain.WindowsConfig.EditItemsSimpleSize = Me.Size
            End If
        End If
        ' Canceled starts as True, so closing with the window's close box also rolls back. Only
        ' btnOK sets it to False.
        Select Case e.CloseReason
            Case Windows.Forms.CloseReason.UserClosing
                If Me.Canceled Then RollBack()
            Case Else
                RollBack()
        End Select
    End Sub

    Public Sub New()

        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
    End Sub
    Private Refreshing As Boolean = False
    Private Sub RefreshForm()
        Refreshing = True
        If UIConfig.EditItemsShowAllFields Then
            chkShowAllFields.CheckState = CheckState.Checked
        Else
            chkShowAllFields.CheckState = CheckState.Unchecked
        End If
        Refreshing = False
    End Sub
    Private Loading As Boolean = False
    ''' <summary>
    ''' Parallel to the tab pages: True where the tab holds a usrEditCombo, False for a
    ''' usrSimpleEditArea.
    ''' </summary>
    Private TabIsCombo As New Collection
    Private Sub CreateTabs()
        Dim tmpTab As C1.Win.C1Command.C1DockingTabPage
        Dim tmpCombo As usrEditCombo
        Dim tmpEdit As usrSimpleEditArea

        'Get ready
        Loading = True
        ' Reset together with the tab pages so that index n + 1 here always describes tab n.
        TabIsCombo = New Collection
        tabsItems.TabPages.Clear()
        For Each curEditItem As GCATrait In pEditItems
            tmpTab = New C1.Win.C1Command.C1DockingTabPage
            tmpTab.Text = curEditItem.FullNameTL
            tabsItems.TabPages.Add(tmpTab)
            ' Traits whose Maneuver value is 2 get the combo editor; all others get the simple
            ' edit area.
            If curEditItem.Maneuver = 2 Then
                TabIsCombo.Add(True)
                tmpCombo = New usrEditCombo
                tmpCombo.EditItem = curEditItem
                tmpTab.Controls.Add(tmpCombo)
                tmpCombo.Enabled = True
                tmpCombo.Visible = True
                tmpCombo.Dock = DockStyle.Fill
                tmpCombo.Name = "combo"
                ' Combos only report name changes. The mods, validity and Enter-key events are
                ' wired only for simple edit areas, which is why usrEditArea_ModsButtonClicked
                ' casts its sender to usrSimpleEditArea.
                AddHandler tmpCombo.ItemNameChanged, AddressOf usrEditArea_ItemNameChanged
            Else
                TabIsCombo.Add(False)
                tmpEdit = New usrSimpleEditArea
                tmpEdit.ShowAllFields = UIConfig.EditItemsShowAllFields
                tmpEdit.EditItem = curEditItem
                tmpTab.Controls.Add(tmpEdit)
                tmpEdit.Enabled = True
                tmpEdit.Visible = True
                tmpEdit.Dock = DockStyle.Fill
                tmpEdit.Name = "editarea"
                'Add handlers
                AddHandler tmpEdit.ItemNameChanged, AddressOf usrEditArea_ItemNameChanged
                AddHandler tmpEdit.ModsButtonClicked, AddressOf usrEditArea_ModsButtonClicked
                AddHandler tmpEdit.InvalidData, AddressOf usrEditArea_InvalidData
                AddHandler tmpEdit.ValidData, AddressOf usrEditArea_ValidData
                AddHandler tmpEdit.EnterKeyOwnershipRequested, AddressOf usrEditArea_EnterKeyOwnershipRequested
                AddHandler tmpEdit.EnterKeyOwnershipRelinquished, AddressOf usrEditArea_EnterKeyOwnershipRelinquished
            End If
        Next
        Loading = False
        ' Set after Loading is cleared, so SelectedIndexChanging runs and builds the restored
        ' tab's display.
        tabsItems.SelectedIndex = curTab
    End Sub

    ''' <summary>
    ''' Copies each trait into a new GCATrait and keeps a reference to the live original, so
    ''' RollBack can copy the snapshot back into the same object.
    ''' </summary>
    Private Sub CreateUndoItems()
        Dim undoItem As CUndoItem
        Dim tmpItem As GCATrait

        For Each item As GCATrait In pEditItems
            undoItem = New CUndoItem
            tmpItem = New GCATrait
            pUndoItems.Add(undoItem)
            undoItem.OriginalItem = item
            item.CopyTo(tmpItem)
            undoItem.UndoCopyItem = tmpItem
        Next
    End Sub
    ''' <summary>
    ''' Pairs a live trait with the copy taken when Items was set.
    ''' </summary>
    Private Class CUndoItem
        Public OriginalItem As GCATrait
        Public UndoCopyItem As GCATrait
    End Class

    Private Sub RollBack()
        Dim curChar As GCACharacter
        Cursor = Cursors.WaitCursor
        frmWorking.Visible = False
        frmWorking.Font = Me.Font
        frmWorking.Show(Me)
        ' The character is taken from the first item's owner and used for every trait, so the
        ' collection must hold at least one item.
        curChar = CType(pEditItems(1).owner, GCACharacter)
        For Each undoItem As CUndoItem In pUndoItems
            Dim curItem As GCATrait
            Dim tmpMod As GCAModifier
            Dim tmpName As String
            Dim tmpNameExt As String
            Dim oldName As String
            Dim oldNameExt As String

            curItem = undoItem.OriginalItem
            WorkPrint("Canceling changes to " & curItem.FullName & "...", Priority.Low)
            ' The name is captured before the restore to detect whether the edits renamed the
            ' trait.
            oldName = curItem.Name
            oldNameExt = curItem.NameExt
            'This trait
            'Bonuses
            curChar.RemoveTaboosFromOwner(curItem)
            curChar.RemoveBonusesFromOwner(curItem, True)
            'Mods
            If curItem.Mods.Count > 0 Then
                ' Mods are removed from the highest index down, so each removal leaves the indexes
                ' still to be visited unchanged.
                For i As Integer = curItem.Mods.Count To 1 Step -1
                    tmpMod = curItem.Mods.Item(i)
                    curChar.RemoveMod(curItem, tmpMod.CollectionKey)
                Next
            End If
            'Replace with undo item
            undoItem.UndoCopyItem.CopyTo(curItem)
            curItem.Owner.AddTaboosFromOwner(curItem)
            curItem.Owner.AddBonusesFromOwner(curItem)
            'Recreate vars
            tmpName = curItem.Name
            tmpNameExt = curItem.NameExt
            'Calc it
            If tmpName <> oldName OrElse tmpNameExt <> oldNameExt Then
                curChar.RenameItem(curItem, tmpName, tmpNameExt, False, False)
            Else
                curItem.Owner.AddBonusesFromOwnerMods(curItem)
                curItem.Owner.CreateAffectsLinks(curItem)
            End If
            'Calc it and trickle
            curItem.Calculate()
            curChar.PushTrickle(curItem)
            curItem.Dirty = True
        Next

        frmWorking.Close()
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Only ItemType 1 traits are checked, where mainwin is kept as a tag. The first trait whose
    ''' current mainwin value differs from its snapshot sets ListChanged and ends the scan.
    ''' </summary>
    Private Sub AccountForMainWin()
        Dim curItem As GCATrait
        Dim undoItem As GCATrait

        ' Reset first, so a result left by an earlier OK does not carry over.
        ListChanged = False

        For Each currec As CUndoItem In pUndoItems
            curItem = currec.OriginalItem
            undoItem = currec.UndoCopyItem
            If curItem.ItemType = 1 Then
                'MainWin is recorded as an extension of the skill level
                If curItem.TagItem("mainwin") <> undoItem.TagItem("mainwin") Then
                    ListChanged = True
                    Exit Sub
                End If
            End If
        Next

    End Sub

End Class
