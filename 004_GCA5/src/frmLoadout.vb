' A Windows Forms dialog for assigning a character's gear items to named loadouts through a
' checkbox grid, with one row per item and one column per loadout plus a final column for items in
' no loadout. Setting Character builds working LoadOut objects from the character's loadouts, then
' the grid, the active-loadout drop-down and the weight and encumbrance boxes. Checking a cell
' updates the matching LoadOut, then that item's whole row and the unassigned column. Adding,
' renaming, copying and deleting loadouts change AllMyLoadOuts and MyLoadOutsList together and
' then rebuild the grid and drop-down. Only OK calls SaveEverything, which writes each item's
' "load" tag and replaces the character's loadouts, current loadout, load and encumbrance.
Imports C1.Win.C1FlexGrid
Public Class frmLoadout
    Private MySourceChar As GCA5Engine.GCACharacter
    Private MyTraitsList As GCA5Engine.SortedTraitCollection
    Public MyActiveLoadout As String = "" ' The final active loadout to set on exit of the form, if OK clicked.
    Private UnassignedItemsColIndex As Integer = 0 ' Denotes index of UnassignedItems column, set when grid is built
    Private DataColOffset As Integer = 0 ' Denotes where the first LoadOut column index is
    Private DataRowOffset As Integer = 0 ' Denotes where the first trait row index is
    ''' <summary>
    ''' Grid row holding each loadout column's "Wgt: … • Enc: …" summary; CreateGrid sets it to 2,
    ''' the last fixed row.
    ''' </summary>
    Private WeightRow As Integer = 0
    ''' <summary>
    ''' Number of leftmost columns CreateGrid freezes after auto-sizing; 0 unfreezes them all.
    ''' </summary>
    Private MyFrozenColumns As Integer = 0
    Private Refreshing As Boolean = False ' Indicates that a refresh is in progress
    Public MyLoadOutsList As New GCA5Engine.SortedStringCollection ' Holds names of ALL KNOWN loadouts, not only those where items are assigned
    Public AllMyLoadOuts As GCA5Engine.LoadOutManager ' The loadouts currently being managed.
    Private ActiveColLoadOut As GCA5Engine.LoadOut ' The loadout selected in column switch
    Public Property Character() As GCA5Engine.GCACharacter
        Get
            Return MySourceChar
        End Get
        Set(ByVal value As GCA5Engine.GCACharacter)
            MySourceChar = value
            If MySourceChar Is Nothing Then
                Exit Property
            End If
            CreateMyTraits()
            CreateMyLoadOuts()
            CreateGrid()
            CreateDropDown()
            RefreshDisplay()
        End Set
    End Property
    ''' <summary>
    ''' Stays True unless OK is clicked, so closing the form any other way reports a cancel.
    ''' </summary>
    Public Property Canceled() As Boolean = True
    Public Property FrozenColumns() As Integer
        Get
            Return MyFrozenColumns
        End Get
        Set(ByVal value As Integer)
            MyFrozenColumns = value
        End Set
    End Property
    Private Sub frmLoadout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' In tablet mode the form takes the main form's position and size. Otherwise saved bounds
        ' are restored only when both saved dimensions are positive, so an empty size never
        ' shrinks the form to nothing.
        If frmMain.DisplayConfig.InTabletMode = True Then
            Me.WindowState = FormWindowState.Normal
            Me.Location = frmMain.Location
            Me.Size = frmMain.Size
        Else
            If frmMain.WindowsConfig.LoadOutManagerSize.Width > 0 Then
                If frmMain.WindowsConfig.LoadOutManagerSize.Height > 0 Then
                    Me.Location = frmMain.WindowsConfig.LoadOutManagerLocation
                    Me.Size = frmMain.WindowsConfig.LoadOutManagerSize
                End If
            End If
            Me.WindowState = frmMain.WindowsConfig.LoadOutManagerState
        End If

        ' restore UI config options
        If UIConfig.HideLoadOutsExplainer Then
            blockExplainer.Hide()
        End If
    End Sub

    Private Sub frmLoadout_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Bounds are saved only in the Normal state, so closing while maximized or minimized keeps
        ' the last normal bounds while still saving the state.
        If frmMain.DisplayConfig.InTabletMode = True Then
        Else
            frmMain.WindowsConfig.LoadOutManagerState = Me.WindowState
            If Me.WindowState = FormWindowState.Normal Then
                frmMain.WindowsConfig.LoadOutManagerLocation = Me.Location
                frmMain.WindowsConfig.LoadOutManagerSize = Me.Size
            End If
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' All changes to the character happen in SaveEverything; until then the form works only on
        ' its own LoadOut objects and grid.
        SaveEverything()
        Me.Canceled = False
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
    Private Sub flexGrid_CellChecked(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flexGrid.CellChecked
        ItemChecked(e.Row, e.Col)
    End Sub

    Private Sub flexGrid_SelChange(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles flexGrid.SelChange
        ' The column's UserData is the LoadOut that CreateGrid attached. Fixed columns have none,
        ' and the unassigned column is treated as no selection, so rename, copy and delete only
        ' act on named loadouts.
        Dim FlexCol As Integer = Me.flexGrid.Col

        If TypeOf flexGrid.Cols(FlexCol).UserData Is GCA5Engine.LoadOut Then
            ActiveColLoadOut = DirectCast(flexGrid.Cols(FlexCol).UserData, GCA5Engine.LoadOut)
            If ActiveColLoadOut.Name = GCA5Engine.AllUnassignedItemsText Then
                ActiveColLoadOut = Nothing
            End If
        Else
            ActiveColLoadOut = Nothing
        End If
        UpdateActiveColInfo()
    End Sub

    Private Sub chkExplainer_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CheckBox2.CheckedChanged
        Me.blockExplainer.Hide()
        UIConfig.HideLoadOutsExplainer = True
    End Sub

    Private Sub cmbLoadOuts_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbLoadOuts.SelectedIndexChanged
        ' CreateDropDown sets SelectedIndex while Refreshing is True; this guard stops that
        ' rebuild from being read back as a user choice.
        If Refreshing = True Then
            Exit Sub
        End If

        ' Items hold the loadout names as strings, so the selected item is the name that
        ' RefreshDisplay and SaveEverything look up in AllMyLoadOuts.
        MyActiveLoadout = cmbLoadOuts.Items(cmbLoadOuts.SelectedIndex)
        RefreshDisplay()
    End Sub

    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAdd.Click
        AddLoadOut()
    End Sub

    Private Sub btnRename_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRename.Click
        RenameLoadOut()
    End Sub

    Private Sub btnCopy_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCopy.Click
        CopyLoadout()
    End Sub

    Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDelete.Click
        DeleteLoadout()
    End Sub

    Private Sub FreezeFirstColumnToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FreezeFirstColumnToolStripMenuItem.Click
        ' Each freeze choice rebuilds the grid, because CreateGrid applies MyFrozenColumns only
        ' after AutoSizeCols.
        MyFrozenColumns = 1
        CreateGrid()
    End Sub

    Private Sub FreezeFirstTwoColumnsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FreezeFirstTwoColumnsToolStripMenuItem.Click
        MyFrozenColumns = 2
        CreateGrid()
    End Sub

    Private Sub FreezeFirstThreeColumnsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FreezeFirstThreeColumnsToolStripMenuItem.Click
        MyFrozenColumns = 3
        CreateGrid()
    End Sub

    Private Sub FreezeFirstFourColumnsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FreezeFirstFourColumnsToolStripMenuItem.Click
        MyFrozenColumns = 4
        CreateGrid()
    End Sub

    Private Sub ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem1.Click
        MyFrozenColumns = 0
        CreateGrid()
    End Sub

    Private Sub CreateMyTraits()
        Dim CurrentTrait As GCA5Engine.GCATrait
        Dim Qualifies As Boolean
        Dim ItemKey As Integer

        ' Only top-level gear items qualify: items with a ParentKey or a non-empty "keep" tag get
        ' no grid row and, in SaveEverything, are dropped from loadout items and never get a
        ' "load" tag.
        MyTraitsList = New GCA5Engine.SortedTraitCollection

        ' The collection is read with keys from 1 to Count.
        For ItemKey = 1 To MySourceChar.ItemsByType(GCA5Engine.ItemTypes.GearItems).Count
            CurrentTrait = MySourceChar.ItemsByType(GCA5Engine.ItemTypes.GearItems)(ItemKey)

            Qualifies = True
            If CurrentTrait.ParentKey <> "" Then Qualifies = False
            If CurrentTrait.TagItem("keep") <> "" Then Qualifies = False
            If Qualifies = True Then
                MyTraitsList.Add(CurrentTrait)
            End If
        Next ItemKey
    End Sub
    Private Sub CreateMyLoadOuts()
        Dim LoadOutKey As Integer
        Dim CurItemKey As Integer
        Dim CurItem As GCA5Engine.GCATrait
        Dim CurLoadOut As GCA5Engine.LoadOut
        Dim CurItemList As Collection
        Dim CurLoadOutName As String
        Dim TraitsWithoutLoadouts As GCA5Engine.SortedTraitCollection

        ' Create and load MyLoadOutsList
        MyLoadOutsList = New GCA5Engine.SortedStringCollection
        For LoadOutKey = 1 To MySourceChar.LoadOuts.Count
            MyLoadOutsList.Add(MySourceChar.LoadOuts(LoadOutKey).Name, MySourceChar.LoadOuts(LoadOutKey).Name)
        Next LoadOutKey

        ' Create the LoadOutManager
        AllMyLoadOuts = New GCA5Engine.LoadOutManager(MySourceChar)
        ' And fill it with copies of learned loadouts
        For LoadOutKey = 1 To MyLoadOutsList.Count
            CurLoadOutName = MyLoadOutsList(LoadOutKey)
            CurLoadOut = New GCA5Engine.LoadOut

            ' only if we use MyCharacter.LoadOuts the copies have items in LoadOuts. If we'd get the copies
            ' from AllMyLoadOuts, they are empty.
            MySourceChar.LoadOuts(CurLoadOutName).CopyTo(CurLoadOut)

            AllMyLoadOuts.Add(CurLoadOut)
            ' Calculate runs after the add so Weight and EncLevel are ready for the grid's summary
            ' row. Armor and shield parts are rebuilt only when the loadout has armor or shield
            ' items.
            CurLoadOut.Calculate()

            If CurLoadOut.ArmorItems.Count > 0 Then
                CurLoadOut.RebuildActiveArmorParts()
            End If

            If CurLoadOut.ShieldItems.Count > 0 Then
                CurLoadOut.RebuildActiveShields()
            End If
        Next LoadOutKey

        ' Create the LoadOut used for unassigned items
        CurLoadOutName = GCA5Engine.AllUnassignedItemsText
        ' The unassigned loadout is reused if the character's loadouts already hold one by that
        ' name. Otherwise it is created here, so AllMyLoadOuts always has an entry under
        ' AllUnassignedItemsText, which later lookups rely on.
        If AllMyLoadOuts.Contains(CurLoadOutName) = True Then
            CurLoadOut = AllMyLoadOuts(CurLoadOutName)
        Else
            CurLoadOut = New GCA5Engine.LoadOut
            CurLoadOut.Name = CurLoadOutName
            CurLoadOut.Owner = MySourceChar
            AllMyLoadOuts.Add(CurLoadOut)
        End If

        ' Assign all items which are not in a loadout to the automatic loadout by default
        TraitsWithoutLoadouts = New GCA5Engine.SortedTraitCollection
        ' This is all gear, including child and "keep" items that MyTraitsList leaves out, so the
        ' unassigned loadout's weight covers every item that no loadout holds.
        TraitsWithoutLoadouts = MySourceChar.ItemsByType(GCA5Engine.ItemTypes.GearItems)
        For CurItemKey = 1 To TraitsWithoutLoadouts.Count
            CurItem = TraitsWithoutLoadouts(CurItemKey)

            ' Will assign everything to the all unassigned items loadout that is not in a loadout
            If AllMyLoadOuts.ItemIsInALoadOut(CurItem) = False Then
                CurLoadOut.Items.Add(CurItem)
            End If
        Next

        ' Items with a "chardr" or "chardb" tag also need an "aa" tag to count as armor. Any item
        ' with a "shieldarc" tag is added as a shield in either branch, with its arc stored under
        ' the item's CollectionKey.
        CurItemList = CurLoadOut.AllPossibleArmorItems

        For CurItemKey = 1 To CurItemList.Count
            CurItem = CurItemList(CurItemKey)

            If CurItem.TagItem("chardr") <> "" Or CurItem.TagItem("chardb") <> "" Then
                ' assign anything providing protection
                If CurItem.TagItem("aa") <> "" Then
                    CurLoadOut.ArmorItems.Add(CurItem)
                End If
                If CurItem.TagItem("shieldarc") <> "" Then
                    CurLoadOut.ShieldItems.Add(CurItem)
                    CurLoadOut.ShieldArcs.Add(CurItem.TagItem("shieldarc"), CurItem.CollectionKey, Nothing, Nothing)
                End If
            Else
                ' If they're defensively carried shields, assign them as well.
                If CurItem.TagItem("shieldarc") <> "" Then
                    CurLoadOut.ShieldItems.Add(CurItem)
                    CurLoadOut.ShieldArcs.Add(CurItem.TagItem("shieldarc"), CurItem.CollectionKey, Nothing, Nothing)
                End If
            End If
        Next CurItemKey
        CurLoadOut.Calculate()

        If CurLoadOut.ArmorItems.Count > 0 Then
            CurLoadOut.RebuildActiveArmorParts()
        End If

        If CurLoadOut.ShieldItems.Count > 0 Then
            CurLoadOut.RebuildActiveShields()
        End If

        ' Falls back to the unassigned loadout when the character has no current loadout or names
        ' one that no longer exists, so AllMyLoadOuts(MyActiveLoadout) always succeeds.
        MyActiveLoadout = MySourceChar.CurrentLoadout
        ' new character, no loadouts yet by default not even unassigned items loadout
        ' return "Unassigned Items" if the loadouts isn't assigned
        If MyActiveLoadout = "" Then
            MyActiveLoadout = GCA5Engine.AllUnassignedItemsText
        End If

        If AllMyLoadOuts.Contains(MyActiveLoadout) = False Then
            MyActiveLoadout = GCA5Engine.AllUnassignedItemsText
        End If

    End Sub
    Private Sub CreateGrid()
        Dim CurTraitKey As Integer
        Dim CurLoadOutKey As Integer
        Dim CurTrait As GCA5Engine.GCATrait
        Dim CurLoadOut As GCA5Engine.LoadOut
        Dim WasChecked As Boolean
        Dim CurLoadOutName As String
        Dim CurLoadOutIndex As Integer
        Dim UnassignedItemsLoadOutIndex As Integer

        WasChecked = False
        ' Clear wipes cell contents, styles and checks, so this method can be rerun at any time
        ' (after a freeze, add, rename, copy or delete) and rebuilds every cell from the LoadOut
        ' objects.
        flexGrid.Clear()

        ' Three item columns plus one per loadout in AllMyLoadOuts, which includes the unassigned
        ' loadout. For example, two named loadouts give 3 + 3 = 6 columns: 0 Item, 1 Qty, 2 Wgt, 3
        ' and 4 the loadouts, 5 unassigned.
        flexGrid.Cols.Count = AllMyLoadOuts.Count + 3
        flexGrid.Cols.Fixed = 0

        DataColOffset = 2
        ' Three fixed header rows: row 0 holds "Loadout" (merged across the columns), row 1 the
        ' loadout name, row 2 the weight summary and item headers. Trait number k goes to row k +
        ' DataRowOffset, so the first trait is row 3.
        flexGrid.Rows.Count = MyTraitsList.Count + 3
        flexGrid.Rows.Fixed = 3
        DataRowOffset = 2
        flexGrid.Rows(0).AllowMerging = True
        flexGrid.Rows(1).AllowMerging = True
        flexGrid.AllowMergingFixed = AllowMergingEnum.FixedOnly
        WeightRow = 2

        flexGrid.AllowSorting = AllowSortingEnum.None ' Sorting by clicking a column header isn't useful here

        flexGrid.Cols(0).DataType = GetType(String)
        flexGrid.Cols(0)(2) = "Item"
        flexGrid.Cols(0).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
        flexGrid.Cols(0).TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
        flexGrid.Cols(0).AllowEditing = False
        flexGrid.Cols(0).Style = flexGrid.Styles("NonEditable")

        flexGrid.Cols(1).DataType = GetType(Integer)
        flexGrid.Cols(1)(2) = "Qty"
        flexGrid.Cols(1).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
        flexGrid.Cols(1).TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
        flexGrid.Cols(1).AllowEditing = False
        flexGrid.Cols(1).Style = flexGrid.Styles("NonEditable")

        flexGrid.Cols(2).DataType = GetType(Single)
        flexGrid.Cols(2)(2) = "Wgt"
        flexGrid.Cols(2).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
        flexGrid.Cols(2).TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
        flexGrid.Cols(2).AllowEditing = False
        flexGrid.Cols(2).Style = flexGrid.Styles("NonEditable")

        ' create headers for all loadouts which have been learned
        For CurLoadOutKey = 1 To MyLoadOutsList.Count
            CurLoadOutName = MyLoadOutsList(CurLoadOutKey)
            ' The column Name is the loadout name, which UpdateItemRow uses to find the column
            ' again. UserData holds the LoadOut object, which ItemChecked and SelChange read.
            flexGrid.Cols(CurLoadOutKey + DataColOffset).Name = CurLoadOutName
            flexGrid.Cols(CurLoadOutKey + DataColOffset).DataType = GetType(Boolean)
            flexGrid.SetData(0, CurLoadOutKey + DataColOffset, "Loadout")
            flexGrid.SetData(1, CurLoadOutKey + DataColOffset, CurLoadOutName)
            flexGrid.SetData(2, CurLoadOutKey + DataColOffset, "Wgt: " & AllMyLoadOuts(CurLoadOutName).Weight & " • Enc: " & AllMyLoadOuts(CurLoadOutName).EncLevel & "")
            flexGrid.Cols(CurLoadOutKey + DataColOffset).UserData = AllMyLoadOuts(CurLoadOutName)
            flexGrid.Cols(CurLoadOutKey + DataColOffset).ImageAlign = C1.Win.C1FlexGrid.ImageAlignEnum.RightCenter
            flexGrid.Cols(CurLoadOutKey + DataColOffset).TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
            flexGrid.Cols(CurLoadOutKey + DataColOffset).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
        Next CurLoadOutKey

        ' The unassigned column sits right after the last named loadout. With two loadouts it is 2
        ' + 1 + 2 = 5.
        CurLoadOutIndex = MyLoadOutsList.Count + 1 + DataColOffset
        UnassignedItemsLoadOutIndex = CurLoadOutIndex
        UnassignedItemsColIndex = UnassignedItemsLoadOutIndex

        flexGrid.Cols(CurLoadOutIndex).Name = GCA5Engine.AllUnassignedItemsText
        flexGrid.Cols(CurLoadOutIndex).DataType = GetType(Boolean)
        flexGrid.Cols(CurLoadOutIndex)(1) = GCA5Engine.AllUnassignedItemsText
        flexGrid.Cols(CurLoadOutIndex)(2) = "Wgt: " & AllMyLoadOuts(GCA5Engine.AllUnassignedItemsText).Weight & " • Enc: " & AllMyLoadOuts(GCA5Engine.AllUnassignedItemsText).EncLevel & ""
        flexGrid.Cols(CurLoadOutIndex).UserData = AllMyLoadOuts(GCA5Engine.AllUnassignedItemsText)

        flexGrid.Cols(CurLoadOutIndex).ImageAlign = C1.Win.C1FlexGrid.ImageAlignEnum.RightCenter
        flexGrid.Cols(CurLoadOutIndex).TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
        flexGrid.Cols(CurLoadOutIndex).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter

        ' create traits in rows
        For CurTraitKey = 1 To MyTraitsList.Count
            CurTrait = MyTraitsList(CurTraitKey)

            flexGrid.SetData(CurTraitKey + DataRowOffset, 0, CurTrait.DisplayName)
            ' The row's UserData is the trait itself, which ItemChecked and UpdateItemRow read
            ' back.
            flexGrid.Rows(CurTraitKey + DataRowOffset).UserData = CurTrait
            flexGrid.SetData(CurTraitKey + DataRowOffset, 1, CurTrait.TagItem("count"))
            flexGrid.SetData(CurTraitKey + DataRowOffset, 2, CurTrait.TagItem("weight"))

            WasChecked = False
            For CurLoadOutKey = 1 To MyLoadOutsList.Count
                CurLoadOutName = MyLoadOutsList(CurLoadOutKey)
                CurLoadOut = AllMyLoadOuts(CurLoadOutName)

                ' Membership is tested by the trait's CollectionKey. WasChecked records whether
                ' any named loadout holds the item, which decides the unassigned check below.
                If CurLoadOut.Items.Contains(CurTrait.CollectionKey) Then
                    flexGrid.SetCellCheck(CurTraitKey + DataRowOffset, CurLoadOutKey + DataColOffset, CheckEnum.Checked)
                    WasChecked = True
                Else
                    flexGrid.SetCellCheck(CurTraitKey + DataRowOffset, CurLoadOutKey + DataColOffset, CheckEnum.Unchecked)
                End If

                ' if the item is providing armor in that loadout, set it's style
                If CurLoadOut.ItemOrChildProvidesProtection(CurTrait) Then
                    flexGrid.SetCellStyle(CurTraitKey + DataRowOffset, CurLoadOutKey + DataColOffset, "armor")
                End If

            Next CurLoadOutKey

            CurLoadOut = AllMyLoadOuts(GCA5Engine.AllUnassignedItemsText)

            ' The unassigned column is checked exactly when no named loadout holds the item. Its
            ' cells use NonEditable styles, with an armor variant when the unassigned loadout
            ' finds protection from the item or its children.
            If WasChecked = False Then
                flexGrid.SetCellCheck(CurTraitKey + DataRowOffset, UnassignedItemsLoadOutIndex, CheckEnum.Checked)
            Else
                flexGrid.SetCellCheck(CurTraitKey + DataRowOffset, UnassignedItemsLoadOutIndex, CheckEnum.Unchecked)
            End If

            ' Set the Unassigned loadouts column style per item as well.
            If CurLoadOut.ItemOrChildProvidesProtection(CurTrait) Then
                flexGrid.SetCellStyle(CurTraitKey + DataRowOffset, UnassignedItemsLoadOutIndex, "NonEditableArmor")
            Else
                flexGrid.SetCellStyle(CurTraitKey + DataRowOffset, UnassignedItemsLoadOutIndex, "NonEditable")
            End If

        Next CurTraitKey

        flexGrid.Rows(0).TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter

        ' Frozen is set after AutoSizeCols, so the frozen part of the grid takes the columns'
        ' final widths.
        flexGrid.AutoSizeCols()
        ' after auto size, set the frozen columns when wished
        If MyFrozenColumns > 0 Then
            flexGrid.Cols.Frozen = MyFrozenColumns
        Else
            ' unfreeze columns
            flexGrid.Cols.Frozen = 0
        End If
    End Sub

    Private Sub CreateDropDown()
        Dim MyIndex As Integer = 0
        Dim LoadOutKey As Integer

        ' Refreshing is True for the whole rebuild, so cmbLoadOuts_SelectedIndexChanged ignores
        ' the Clear and the SelectedIndex change.
        Refreshing = True

        cmbLoadOuts.SuspendLayout()
        cmbLoadOuts.Items.Clear()
        ' Index 0 is always the unassigned loadout, and loadout k of MyLoadOutsList lands at index
        ' k. That is why MyIndex = LoadOutKey selects the right entry, and why an active name with
        ' no match leaves index 0.
        cmbLoadOuts.Items.Add(GCA5Engine.AllUnassignedItemsText)
        For LoadOutKey = 1 To MyLoadOutsList.Count
            cmbLoadOuts.Items.Add(MyLoadOutsList(LoadOutKey))
            ' Names are compared case-insensitively.
            If MyLoadOutsList(LoadOutKey).ToLower = MyActiveLoadout.ToLower Then
                MyIndex = LoadOutKey
            End If
        Next LoadOutKey
        cmbLoadOuts.SelectedIndex = MyIndex
        cmbLoadOuts.ResumeLayout()

        Refreshing = False

    End Sub
    Private Sub ItemChecked(ByVal Row As Integer, ByVal Col As Integer)
        Dim CurLoadOut As GCA5Engine.LoadOut
        Dim CurTrait As GCA5Engine.GCATrait
        ' The column and row UserData were set in CreateGrid, so this works for any data cell. The
        ' check state has already changed when CellChecked fires, so Checked means the user just
        ' added the item.
        CurLoadOut = flexGrid.Cols(Col).UserData
        CurTrait = flexGrid.Rows(Row).UserData

        If flexGrid.GetCellCheck(Row, Col) = CheckEnum.Checked Then
            CurLoadOut.AddItem(CurTrait)
        Else
            CurLoadOut.RemoveItem(CurTrait)
        End If

        ' Only the clicked column's summary is updated here; UpdateItemRow then updates the
        ' unassigned column's summary.
        flexGrid.SetData(WeightRow, Col, "Wgt: " & CurLoadOut.Weight & " • Enc: " & CurLoadOut.EncLevel & "")
        UpdateItemRow(CurTrait)
        RefreshDisplay()
    End Sub
    Private Sub UpdateItemRow(ByVal ChangedItem As GCA5Engine.GCATrait)
        Dim ColIndex As Integer
        Dim CurTrait As GCA5Engine.GCATrait
        Dim CurLoadOut As GCA5Engine.LoadOut
        Dim WasChecked As Boolean
        Dim CurLoadouts As String
        Dim RowKey As Integer

        WasChecked = False

        ' Scans the trait rows for the one with the changed item's IDKey, which leaves the fixed
        ' header rows untouched, and exits after the first match.
        For RowKey = DataRowOffset + 1 To flexGrid.Rows.Count - 1
            CurTrait = flexGrid.Rows(RowKey).UserData
            If CurTrait.IDKey = ChangedItem.IDKey Then
                WasChecked = False
                For Each CurLoadouts In MyLoadOutsList
                    CurLoadOut = AllMyLoadOuts(CurLoadouts)
                    ' Looks up the column by the Name that CreateGrid gave it, so this relies on
                    ' the grid having been rebuilt since the last add or rename.
                    ColIndex = flexGrid.Cols(CurLoadouts).SafeIndex
                    If CurLoadOut.Items.Contains(CurTrait.CollectionKey) Then
                        flexGrid.SetCellCheck(RowKey, ColIndex, CheckEnum.Checked)
                        WasChecked = True
                    Else
                        flexGrid.SetCellCheck(RowKey, ColIndex, CheckEnum.Unchecked)
                    End If
                Next

                ColIndex = flexGrid.Cols(GCA5Engine.AllUnassignedItemsText).SafeIndex
                ' The unassigned loadout stays in step with the named ones. Unchecking an item
                ' from its last loadout moves it into unassigned, and checking it anywhere takes
                ' it out.
                If WasChecked = False Then
                    flexGrid.SetCellCheck(RowKey, ColIndex, CheckEnum.Checked)
                    CurLoadOut = AllMyLoadOuts(GCA5Engine.AllUnassignedItemsText)
                    CurLoadOut.AddItem(CurTrait)
                Else
                    flexGrid.SetCellCheck(RowKey, ColIndex, CheckEnum.Unchecked)
                    CurLoadOut = AllMyLoadOuts(GCA5Engine.AllUnassignedItemsText)
                    CurLoadOut.RemoveItem(CurTrait)
                End If

                flexGrid.SetData(WeightRow, ColIndex, "Wgt: " & AllMyLoadOuts(GCA5Engine.AllUnassignedItemsText).Weight & " • Enc: " & AllMyLoadOuts(GCA5Engine.AllUnassignedItemsText).EncLevel & "")

                Exit Sub
            End If
        Next RowKey

    End Sub
    Private Sub SaveEverything()
        Dim TraitKey As Integer
        Dim CurTrait As GCA5Engine.GCATrait
        Dim LoadOutKey As Integer
        Dim CurLoadOut As GCA5Engine.LoadOut
        Dim CurLoadOutName As String
        Dim NewLoadsList As String

        Me.Cursor = Cursors.WaitCursor
        ' first, save all LoadOut info to the traits
        For TraitKey = 1 To MyTraitsList.Count
            CurTrait = MyTraitsList(TraitKey)

            ' now add/verify all the loadouts
            NewLoadsList = ""
            For LoadOutKey = 1 To MyLoadOutsList.Count
                CurLoadOutName = MyLoadOutsList(LoadOutKey)
                CurLoadOut = AllMyLoadOuts(CurLoadOutName)
                If CurLoadOut.Items.Contains(CurTrait.CollectionKey) Then
                    ' the item needs to be added to the current loadout name.
                    GCA5Engine.InsertItemIntoList(CurLoadOut.SafeName, NewLoadsList)
                End If
            Next LoadOutKey

            ' Now enter the new loadouts list back to the trait
            If NewLoadsList = "" Then
                CurTrait.DeleteTag("load")
            Else
                CurTrait.TagItem("load") = NewLoadsList
            End If
        Next TraitKey

        ' second, save the loadouts to the character.
        For LoadOutKey = 1 To MyLoadOutsList.Count
            ' A scratch collection keyed by CollectionKey. It first holds the loadout's items that
            ' are in MyTraitsList and is later reused for armor and shields to unassign.
            Dim ItemsProvidingProtection As New Collection
            Dim ItemKey As Integer

            CurLoadOutName = MyLoadOutsList(LoadOutKey)
            CurLoadOut = AllMyLoadOuts(CurLoadOutName)
            ' in the loadout, we only want the traits from the MyTraitsList collection, because otherwise
            ' we end up with items in the loadout which were sold and which we don't have in the list of items anymore.

            ' identify who is in the char's character item collection and thus owned by the char
            ' only add those to the local item collection
            For ItemKey = 1 To CurLoadOut.Items.Count
                CurTrait = CurLoadOut.Items(ItemKey)
                If MyTraitsList.Contains(CurTrait.CollectionKey) = True Then
                    ItemsProvidingProtection.Add(CurTrait, CurTrait.CollectionKey, Nothing, Nothing)
                End If
            Next ItemKey
            ' then clear the items in the loadout and add only those which were identified to be in the character's main

            CurLoadOut.Items.Clear()
            For ItemKey = 1 To ItemsProvidingProtection.Count
                CurTrait = ItemsProvidingProtection(ItemKey)
                CurLoadOut.Items.Add(CurTrait)
            Next ItemKey

            ' Then, make sure that no item which makes it into the loadout is linking to non existing items.

            ItemsProvidingProtection = New Collection
            ' create a list of all armor items in this loadout which are NOT contained in the loadout
            ' and which are NOT in the list of items in the loadout
            ' and make sure it isn't added multiple times

            For ItemKey = 1 To CurLoadOut.ArmorItems.Count
                CurTrait = CurLoadOut.ArmorItems(ItemKey)
                If CurLoadOut.ContainsItemOrParent(CurTrait) = True Then
                    Continue For
                Else
                    If ItemsProvidingProtection.Contains(CurTrait.CollectionKey) = True Then
                        Continue For
                    End If
                    ItemsProvidingProtection.Add(CurTrait, CurTrait.CollectionKey, Nothing, Nothing)
                End If
            Next ItemKey

            For ItemKey = 1 To CurLoadOut.ShieldItems.Count
                CurTrait = CurLoadOut.ShieldItems(ItemKey)
                If CurLoadOut.ContainsItemOrParent(CurTrait) = True Then
                    Continue For
                Else
                    If ItemsProvidingProtection.Contains(CurTrait.CollectionKey) = True Then
                        Continue For
                    End If
                    ItemsProvidingProtection.Add(CurTrait, CurTrait.CollectionKey, Nothing, Nothing)
                End If
            Next ItemKey

            For ItemKey = 1 To ItemsProvidingProtection.Count
                CurTrait = ItemsProvidingProtection(ItemKey)
                ' Unassign the armor items not owned in the loadout
                If CurLoadOut.ArmorItems.Contains(CurTrait.CollectionKey) = True Then
                    CurLoadOut.ArmorItems.Remove(CurTrait.CollectionKey)
                End If
                ' Also, unassign shields not owned in the loadout
                If CurLoadOut.ShieldItems.Contains(CurTrait.CollectionKey) = True Then
                    CurLoadOut.ShieldItems.Remove(CurTrait.CollectionKey)
                End If
                ' and defensive arcs not owned in the loadout
                If CurLoadOut.ShieldArcs.Contains(CurTrait.CollectionKey) = True Then
                    CurLoadOut.ShieldArcs.Remove(CurTrait.CollectionKey)
                End If
            Next ItemKey
        Next LoadOutKey

        ' The character's loadouts are cleared and refilled with fresh copies of every named
        ' loadout, so deleted loadouts disappear and renamed ones keep only their new name.
        MySourceChar.LoadOuts.Clear()
        For LoadOutKey = 1 To MyLoadOutsList.Count
            CurLoadOutName = MyLoadOutsList(LoadOutKey)
            CurLoadOut = New GCA5Engine.LoadOut

            AllMyLoadOuts(CurLoadOutName).CopyTo(CurLoadOut)

            MySourceChar.LoadOuts.Add(CurLoadOut)

            If CurLoadOut.ArmorItems.Count > 0 Then
                CurLoadOut.RebuildActiveArmorParts()
            End If

            If CurLoadOut.ShieldItems.Count > 0 Then
                CurLoadOut.RebuildActiveShields()
            End If
        Next LoadOutKey

        ' MyActiveLoadout always names an entry in AllMyLoadOuts (rename and delete update it), so
        ' these lookups find the chosen loadout's weight and encumbrance.
        MySourceChar.CurrentLoadout = MyActiveLoadout
        MySourceChar.CurrentLoad = AllMyLoadOuts(MyActiveLoadout).Weight
        MySourceChar.EncumbranceLevel = AllMyLoadOuts(MyActiveLoadout).EncLevel

        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Adds the item to the loadout's items, then splits the item's trimmed ChildKeyList on commas
    ''' and calls itself for each entry from index 1 up to the array's upper bound that is found in
    ''' the character's Items, so the descendants found that way are added as well.
    ''' </summary>
    Private Sub LoadOutItemAdd(ByVal curItem As GCA5Engine.GCATrait, ByVal LoadOut As GCA5Engine.LoadOut)
        LoadOut.Items.Add(curItem)
        Dim curParent As GCA5Engine.GCATrait
        Dim LoadOutItemChildKey As String
        LoadOutItemChildKey = Trim(curItem.ChildKeyList)
        If LoadOutItemChildKey <> "" Then
            Dim LoadOutItemChildren() As String = {}
            ReDim LoadOutItemChildren(0)
            LoadOutItemChildren = GCA5Engine.ParseArray(LoadOutItemChildKey, ",")
            Dim LoadOutItemChildKeyCount As Integer
            For LoadOutItemChildKeyCount = 1 To UBound(LoadOutItemChildren)
                curParent = MySourceChar.Items.Item(LoadOutItemChildren(LoadOutItemChildKeyCount))
                If Not IsNothing(curParent) Then
                    LoadOutItemAdd(curParent, LoadOut)
                End If
            Next LoadOutItemChildKeyCount
        End If
    End Sub

    Private Sub RefreshDisplay()
        ' Shows the figures for the loadout chosen in the drop-down, not for the grid's selected
        ' column.
        txtEncLevel.Text = AllMyLoadOuts(MyActiveLoadout).EncLevel
        txtWeight.Text = AllMyLoadOuts(MyActiveLoadout).Weight
    End Sub

    Private Sub AddLoadOut()
        Dim NewLoadOutName As String = ""
        Dim NewLoadOut As GCA5Engine.LoadOut

        ' If no name is selected, don't create loadout
        NewLoadOut = CreateLoadOut()

        If NewLoadOut Is Nothing Then
            Exit Sub
        End If

        CreateGrid()
        CreateDropDown()
        RefreshDisplay()

    End Sub
    Private Sub UpdateActiveColInfo()
        ' With no named loadout column selected, the name box shows "n/a" and the per-loadout
        ' buttons are disabled.
        If ActiveColLoadOut Is Nothing Then
            txtLoadOutName.Text = "n/a"
            btnRename.Enabled = False
            txtLoadOutName.Enabled = False
            btnCopy.Enabled = False
            btnDelete.Enabled = False
        Else
            txtLoadOutName.Text = ActiveColLoadOut.Name
            btnRename.Enabled = True
            txtLoadOutName.Enabled = True
            btnCopy.Enabled = True
            btnDelete.Enabled = True
        End If
    End Sub
    Private Sub RenameLoadOut()
        If ActiveColLoadOut Is Nothing Then
            Exit Sub
        End If

        Dim NewName As String = ""
        Dim NewLoadOut As GCA5Engine.LoadOut

        ' The loadout is removed before asking, so keeping its current name passes the uniqueness
        ' check below. Every path that gives up adds the same object back.
        AllMyLoadOuts.Remove(ActiveColLoadOut.Name)

        NewName = InputBox("Please enter the new name for the loadout:", "Rename Loadout")

        If NewName = "" Then
            AllMyLoadOuts.Add(ActiveColLoadOut)
            Exit Sub
        End If

        NewLoadOut = New GCA5Engine.LoadOut
        NewLoadOut.Owner = MySourceChar
        NewLoadOut.Name = NewName

        ' Both Name and SafeName must be unused, because SafeName is what SaveEverything writes
        ' into "load" tags and two loadouts sharing one would be indistinguishable there.
        While AllMyLoadOuts.Contains(NewLoadOut.Name) Or AllMyLoadOuts.ContainsBySafeName(NewLoadOut.SafeName)
            NewName = InputBox("(Your requested name is already in use.)" & vbLf & vbLf & "Please enter the new name for the loadout:", "Rename Loadout", NewName)
            NewLoadOut.Name = NewName
        End While

        If NewName = "" Then
            AllMyLoadOuts.Add(ActiveColLoadOut)
            Exit Sub
        End If

        ' The contents go into a new LoadOut, and the name is set again after the copy. Calculate
        ' refreshes its weight and encumbrance before it takes the old one's place in both
        ' collections.
        ActiveColLoadOut.CopyTo(NewLoadOut)
        NewLoadOut.Name = NewName
        NewLoadOut.Calculate()
        AllMyLoadOuts.Add(NewLoadOut)
        MyLoadOutsList.Remove(ActiveColLoadOut.Name)
        MyLoadOutsList.Add(NewName, NewName)
        ' Keeps the drop-down's choice pointing at the renamed loadout so SaveEverything can still
        ' find it.
        If MyActiveLoadout = ActiveColLoadOut.Name Then
            MyActiveLoadout = NewName
        End If
        ActiveColLoadOut = NewLoadOut
        CreateGrid()
        CreateDropDown()
        RefreshDisplay()
        UpdateActiveColInfo()
    End Sub
    Private Sub DeleteLoadout()
        If MsgBox(String.Format("Are you sure you want to delete loadout '{0}'?", ActiveColLoadOut.Name), vbAbortRetryIgnore + vbOKCancel + vbCritical + vbQuestion, "Delete Loadout") = vbYes Then
            AllMyLoadOuts.Remove(ActiveColLoadOut.Name)
            MyLoadOutsList.Remove(ActiveColLoadOut.Name)
            ' If the deleted loadout was the active one, the active loadout falls back to
            ' unassigned, which always exists, so RefreshDisplay and SaveEverything keep finding
            ' an entry.
            If MyActiveLoadout = ActiveColLoadOut.Name Then
                MyActiveLoadout = GCA5Engine.AllUnassignedItemsText
            End If
            CreateGrid()
            CreateDropDown()
            RefreshDisplay()
            ActiveColLoadOut = Nothing
            UpdateActiveColInfo()
        End If
    End Sub
    Private Sub CopyLoadout()
        ' The source name is taken before CreateLoadOut prompts. The copy button is enabled only
        ' while a named loadout column is selected.
        Dim CopyFrom As String = ActiveColLoadOut.Name
        Dim CopyTo As String = ""
        Dim NewLoadOut As GCA5Engine.LoadOut

        NewLoadOut = CreateLoadOut()

        If NewLoadOut Is Nothing Then
            Exit Sub
        End If

        CopyTo = NewLoadOut.Name

        If AllMyLoadOuts.Contains(CopyFrom) Then
            Dim FromLoadOut As GCA5Engine.LoadOut
            FromLoadOut = AllMyLoadOuts(CopyFrom)
            ' The new loadout is already in AllMyLoadOuts and MyLoadOutsList, so its contents are
            ' filled in place, and its chosen name is set again after copying.
            FromLoadOut.CopyTo(NewLoadOut)
            NewLoadOut.Name = CopyTo
        End If
        CreateGrid()
        CreateDropDown()
        RefreshDisplay()
        ActiveColLoadOut = Nothing
        UpdateActiveColInfo()
    End Sub
    Private Function CreateLoadOut() As GCA5Engine.LoadOut
        Dim NewLoadOutName As String = ""
        Dim NewLoadOut As GCA5Engine.LoadOut

        NewLoadOutName = InputBox("Please enter a name for the new loadout:", "New Loadout")
        ' An empty name cancels, both at the first prompt and after the duplicate-name prompts.
        If NewLoadOutName = "" Then
            Return Nothing
        End If

        NewLoadOut = New GCA5Engine.LoadOut(NewLoadOutName, MySourceChar)
        ' Repeats the prompt, showing the last name tried, until neither the name nor its SafeName
        ' is in use.
        While AllMyLoadOuts.Contains(NewLoadOut.Name) Or AllMyLoadOuts.ContainsBySafeName(NewLoadOut.SafeName)
            NewLoadOutName = InputBox("(Your requested name is already in use.)" & vbLf & vbLf & "Please enter a name for the new loadout:", "New Loadout", NewLoadOutName)
            NewLoadOut.Name = NewLoadOutName
        End While
        If NewLoadOutName = "" Then
            Return Nothing
        End If

        NewLoadOut.Calculate()
        ' The new name is registered in both collections so CreateGrid makes it a column and
        ' SaveEverything writes it to the character.
        MyLoadOutsList.Add(NewLoadOutName, NewLoadOutName)
        AllMyLoadOuts.Add(NewLoadOut)

        Return NewLoadOut
    End Function

    Private Sub btnOptions_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOptions.Click
        Dim pnt As New Point
        ' The button's Location is relative to its group box, so the group converts it to screen
        ' coordinates. The menu then opens just below the button.
        pnt = grpEditLoadOuts.PointToScreen(btnOptions.Location)
        Me.ContextMenuStrip1.Show(pnt.X, pnt.Y + btnOptions.Height)
    End Sub

End Class
