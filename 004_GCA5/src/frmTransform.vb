' Lets the user assign a character's eligible traits to named transforms through a checkbox grid,
' and saves the result back to the character only on OK. Setting Character builds these in order:
' the filtered trait list, working copies of the character's transforms plus a holding transform
' for traits in no transform, the grid, and the drop-down. Each grid row carries its trait and
' each transform column carries its Transform in UserData, so a check toggles membership directly
' and then resyncs the row's unassigned box. SaveEverything writes the named transforms and the
' drop-down choice back to the character, while Cancel closes without saving and Canceled stays
' True.
Imports C1.Win.C1FlexGrid
Imports GCA5Engine
Imports GCA5.modFuncs

Public Class frmTransform
    Private MySourceChar As GCACharacter
    ''' <summary>
    ''' Traits shown as grid rows, filled by CreateMyTraits; SaveEverything also uses it to drop
    ''' transform items that are not in it.
    ''' </summary>
    Private MyTraitsList As SortedTraitCollection
    ''' <summary>
    ''' Name of the transform picked in the drop-down; its points show in txtPoints and it becomes
    ''' the character's current transform on save, falling back to AllUnassignedItemsText.
    ''' </summary>
    Private MyActiveTransform As String = ""
    Private UnassignedItemsColIndex As Integer = 0  'Stores the column index of the Unassigned Items column.
    Private DataColOffset As Integer = 0 'Stores the offset between item data in the column index to the data in the flexgrid.
    Private DataRowOffset As Integer = 0 'Stores the offset between item data in the row index to data in the flexgrid.
    ''' <summary>
    ''' Fixed row holding the column titles and each transform's "Points: n" total; CreateGrid sets
    ''' it to 2.
    ''' </summary>
    Private WeightRow As Integer = 0
    ''' <summary>
    ''' Number of leading grid columns to freeze; it takes effect only when CreateGrid runs.
    ''' </summary>
    Private MyFrozenColumns As Integer = 0
    ''' <summary>
    ''' Set while CreateDropDown repopulates the combo, so the SelectedIndexChanged events this
    ''' raises do not overwrite MyActiveTransform.
    ''' </summary>
    Private Refreshing As Boolean = False
    ''' <summary>
    ''' True only inside the Character setter, making CreateGrid sort by the first column instead of
    ''' restoring the user's previous sort.
    ''' </summary>
    Private LoadingSort As Boolean = False
    ''' <summary>
    ''' Names of the user's transforms, whose order fixes the grid's transform column order and the
    ''' drop-down order; the unassigned holder created in CreateMyTransforms is not added here, so
    ''' SaveEverything does not write it back.
    ''' </summary>
    Private MyTransformsList As New SortedStringCollection
    ''' <summary>
    ''' Working copies of every transform, including the unassigned holder, looked up by name.
    ''' </summary>
    Private AllMyTransforms As TransformManager
    ''' <summary>
    ''' Transform of the grid column holding the cursor, or Nothing for the descriptive and
    ''' unassigned columns; rename, copy and delete act on it.
    ''' </summary>
    Private ActiveColTransform As Transform

    Public Sub New()
        ' Stays True unless OK is pressed, so closing the form any other way reports a cancel.
        Me.Canceled = True
        InitializeComponent()
    End Sub

    Public Property Character() As GCACharacter
        Get
            Return MySourceChar
        End Get
        Set(ByVal Value As GCACharacter)
            MySourceChar = Value
            ' A Nothing character leaves the lists, grid and drop-down unbuilt.
            If MySourceChar Is Nothing Then Exit Property

            'Make sure all our slaves desire to be sorted...
            LoadingSort = True

            ' The order matters: transforms need the trait list to fill the unassigned holder, the
            ' grid needs both, and the drop-down needs the active name chosen in
            ' CreateMyTransforms.
            Call CreateMyTraits()
            Call CreateMyTransforms()
            Call CreateGrid()
            Call CreateDropDown()
            LoadingSort = False
            Call RefreshDisplay()
        End Set
    End Property

    Public Property Canceled() As Boolean
    ''' <summary>
    ''' Setting this does not rebuild the grid; the value is only read by CreateGrid.
    ''' </summary>
    Public Property FrozenColumns() As Integer
        Get
            Return MyFrozenColumns
        End Get
        Set(ByVal Value As Integer)
            MyFrozenColumns = Value
        End Set
    End Property

    Private Sub frmTransform_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' In tablet mode the form takes the main window's bounds; otherwise saved bounds are
        ' restored only when both width and height are positive, while the saved window state is
        ' applied either way.
        If frmMain.DisplayConfig.InTabletMode() Then
            'Nothing for now.
            Me.WindowState = FormWindowState.Normal
            Me.Location = frmMain.Location
            Me.Size = frmMain.Size
        Else
            'Set up window
            If frmMain.WindowsConfig.TransformManagerSize.Width > 0 Then
                If frmMain.WindowsConfig.TransformManagerSize.Height > 0 Then
                    Me.Location = frmMain.WindowsConfig.TransformManagerLocation
                    Me.Size = frmMain.WindowsConfig.TransformManagerSize
                End If
            End If
            Me.WindowState = frmMain.WindowsConfig.TransformManagerState
        End If

        If UIConfig.HideTransformsExplainer Then
            Me.blockExplainer.Hide()
        End If
    End Sub

    Private Sub frmTransform_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If frmMain.DisplayConfig.InTabletMode() Then
            'Nothing for now.
        Else
            'Remember form settings.
            frmMain.WindowsConfig.TransformManagerState = Me.WindowState
            ' Bounds are stored only in the Normal state, because a maximized or minimized form
            ' reports bounds that are not its restore bounds.
            If Me.WindowState = FormWindowState.Normal Then
                frmMain.WindowsConfig.TransformManagerLocation = Me.Location
                frmMain.WindowsConfig.TransformManagerSize = Me.Size
            End If
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Saving happens before Canceled is cleared and the form closes; Cancel skips both.
        Call SaveEverything()
        Me.Canceled = False
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub flexGrid_CellChecked(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flexGrid.CellChecked
        Call ItemChecked(e.Row, e.Col)
    End Sub

    Private Sub flexGrid_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles flexGrid.SelChange
        Dim curCol As Integer

        curCol = flexGrid.Col
        ' The unassigned holder column also carries a Transform but is treated like the
        ' descriptive columns, leaving rename, copy and delete disabled for it.
        If TypeOf flexGrid.Cols(curCol).UserData Is Transform Then
            ActiveColTransform = CType(flexGrid.Cols(curCol).UserData, Transform)
            If ActiveColTransform.Name = AllUnassignedItemsText Then
                ActiveColTransform = Nothing
            End If
        Else
            ActiveColTransform = Nothing
        End If

        Call UpdateActiveColInfo()
    End Sub

    Private Sub chkExplainer_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkExplainer.CheckedChanged
        Me.blockExplainer.Hide()
        UIConfig.HideTransformsExplainer = True
    End Sub

    Private Sub cmbLoadOuts_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLoadOuts.SelectedIndexChanged
        If Refreshing Then Exit Sub
        ' Combo index 0 is the unassigned holder and indexes 1..N follow MyTransformsList, as
        ' built by CreateDropDown.
        MyActiveTransform = cmbLoadOuts.Items(cmbLoadOuts.SelectedIndex)
        Call RefreshDisplay()
    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Call AddTransform()
    End Sub

    Private Sub btnRename_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRename.Click
        Call RenameTransform()
    End Sub

    Private Sub btnCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopy.Click
        Call CopyTransform()
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Call DeleteTransform()
    End Sub

    Private Sub FreezeFirstColumnToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FreezeFirstColumnToolStripMenuItem.Click
        ' Each freeze option rebuilds the whole grid; since LoadingSort is False here, the user's
        ' current sort is kept.
        Me.MyFrozenColumns = 1
        Call CreateGrid()
    End Sub

    Private Sub FreezeFirstTwoColumnsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FreezeFirstTwoColumnsToolStripMenuItem.Click
        Me.MyFrozenColumns = 2
        Call CreateGrid()
    End Sub

    Private Sub FreezeFirstThreeColumnsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FreezeFirstThreeColumnsToolStripMenuItem.Click
        Me.MyFrozenColumns = 3
        Call CreateGrid()
    End Sub

    Private Sub FreezeFirstFourColumnsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FreezeFirstFourColumnsToolStripMenuItem.Click
        Me.MyFrozenColumns = 4
        Call CreateGrid()
    End Sub

    Private Sub ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem1.Click
        Me.MyFrozenColumns = 0
        Call CreateGrid()
    End Sub

    Private Sub btnOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOptions.Click
        Dim displayLocation As Point

        ' btnOptions.Location is relative to the group box, so the group box converts it to screen
        ' coordinates, and the menu opens just below the button.
        displayLocation = grpEditLoadOuts.PointToScreen(btnOptions.Location)

        Me.ContextMenuStrip1.Show(displayLocation.X, displayLocation.Y + btnOptions.Height)
    End Sub

    'This function fills the trait list with only the traits eligible for selection.
    Private Sub CreateMyTraits()
        Dim curTrait As GCATrait

        MyTraitsList = New SortedTraitCollection

        Dim Include As Boolean
        For iLoop As Integer = 1 To MySourceChar.Items.Count
            curTrait = MySourceChar.Items(iLoop)

            Include = True

            ' Empty Case branches keep Include True; Advantage To Perk is a range, so every trait
            ' type whose value lies between those two is accepted as well.
            Select Case curTrait.ItemType
                Case TraitTypes.Advantage To TraitTypes.Perk, TraitTypes.Technique, TraitTypes.Feature
                Case TraitTypes.Power
                Case TraitTypes.Language, TraitTypes.Skill
                Case TraitTypes.ControlledDisadvantage, TraitTypes.Disadvantage
                Case Else
                    Include = False
            End Select

            If Include = True Then
                ' Child traits are left out, as are traits whose keep tag is non-empty.
                If curTrait.ParentKey <> "" Then Include = False
            End If

            If Include = True Then
                If curTrait.TagItem("keep") <> "" Then Include = False
            End If

            If Include = True Then
                MyTraitsList.Add(curTrait)
            End If
        Next
    End Sub

    Private Sub CreateMyTransforms()
        Dim curItem As GCATrait
        Dim curRec As Transform
        Dim TheNameKey As String
        Dim ItemName As String

        MyTransformsList = New SortedStringCollection
        For iLoop As Integer = 1 To MySourceChar.Transforms.Count
            MyTransformsList.Add(MySourceChar.Transforms.Item(iLoop).Name, MySourceChar.Transforms.Item(iLoop).Name)
        Next

        AllMyTransforms = New TransformManager(MySourceChar)

        'Now we copy all this info to our local working structure.
        For iLoop As Integer = 1 To MyTransformsList.Count
            ItemName = MyTransformsList.Item(iLoop)
            curRec = New Transform
            ' Each character transform is copied into a fresh Transform here, and SaveEverything
            ' copies them back the other way.
            MySourceChar.Transforms.Item(ItemName).CopyTo(curRec)
            AllMyTransforms.Add(curRec)
            curRec.Calculate()
        Next

        ' A transform already named AllUnassignedItemsText is reused as the holder; otherwise an
        ' empty one is created and registered before the fill loop below.
        TheNameKey = AllUnassignedItemsText
        If AllMyTransforms.Contains(TheNameKey) Then
            curRec = AllMyTransforms(TheNameKey)
        Else
            curRec = New Transform
            curRec.Name = TheNameKey
            curRec.Owner = MySourceChar
            AllMyTransforms.Add(curRec)
        End If

        'Now to assign all unassigned items to the all unassigned transform.
        For iLoop As Integer = 1 To MyTraitsList.Count
            curItem = MyTraitsList.Item(iLoop)
            ' Traits for which ItemIsInATransform returns False go into the holder, e.g. with
            ' traits X, Y and Z and only X in transform A, Y and Z land in the holder.
            If AllMyTransforms.ItemIsInATransform(curItem) = False Then
                curRec.Items.Add(curItem)
            End If
        Next

        curRec.Calculate()

        'Lastly, let's make sure we have a loadout seleksh
        MyActiveTransform = MySourceChar.CurrentTransform
        If MyActiveTransform = "" Then MyActiveTransform = AllUnassignedItemsText

        If AllMyTransforms.Contains(MyActiveTransform) = False Then
            MyActiveTransform = AllUnassignedItemsText
        End If
    End Sub

    Private Sub CreateGrid()
        Dim curTransKey As String
        Dim curItem As GCATrait
        Dim curTrans As Transform
        Dim TraitFoundInTransform As Boolean = False
        Dim ColIndex As Integer = 0
        Dim TypeCol As Integer = 1
        Dim ItemCol As Integer = 2
        Dim UnassignedCol As Integer
        Dim curSort As String

        'Make sure we're at the beginning of everything.
        curSort = flexGrid.SortDefinition
        ' The sort definition is captured before Clear so a later rebuild can restore it below.
        flexGrid.Clear()

        ' Columns run 0 type, 1 name, 2 points, then one per transform, with the holder last; with
        ' transforms A and B, AllMyTransforms.Count is 3 and Cols.Count is 6, so A is column 3, B
        ' is 4 and the holder is 5.
        flexGrid.Cols.Count = AllMyTransforms.Count + 3
        flexGrid.Cols.Fixed = 0
        DataColOffset = 2

        ' Three fixed rows: 0 carries the "Transform" caption, 1 the transform name and 2
        ' (WeightRow) the titles and points, so trait i goes in row i + 2 and the first trait sits
        ' in row 3.
        flexGrid.Rows.Count = MyTraitsList.Count + 3
        flexGrid.Rows.Fixed = 3
        DataRowOffset = 2

        ' Rows 0 and 1 may merge so the repeated "Transform" caption across adjacent columns shows
        ' as one cell.
        flexGrid.Rows(0).AllowMerging = True
        flexGrid.Rows(1).AllowMerging = True
        flexGrid.AllowMergingFixed = AllowMergingEnum.Default
        WeightRow = 2

        flexGrid.AllowSorting = AllowSortingEnum.SingleColumn

        'Format and title the first few columns.
        flexGrid.Cols(ColIndex).DataType = GetType(System.String)
        flexGrid.Cols(ColIndex).Item(2) = "Type"
        flexGrid.Cols(ColIndex).TextAlign = TextAlignEnum.LeftCenter
        flexGrid.Cols(ColIndex).TextAlignFixed = TextAlignEnum.LeftCenter
        flexGrid.Cols(ColIndex).AllowEditing = False
        flexGrid.Cols(ColIndex).Style = flexGrid.Styles("NonEditable")

        flexGrid.Cols(TypeCol).DataType = GetType(System.String)
        flexGrid.Cols(TypeCol).Item(2) = "Item"
        flexGrid.Cols(TypeCol).TextAlign = TextAlignEnum.LeftCenter
        flexGrid.Cols(TypeCol).TextAlignFixed = TextAlignEnum.LeftCenter
        flexGrid.Cols(TypeCol).AllowEditing = False
        flexGrid.Cols(TypeCol).Style = flexGrid.Styles("NonEditable")

        flexGrid.Cols(ItemCol).DataType = GetType(System.Int32)
        flexGrid.Cols(ItemCol).Item(2) = "Points"
        flexGrid.Cols(ItemCol).TextAlign = TextAlignEnum.RightCenter
        flexGrid.Cols(ItemCol).TextAlignFixed = TextAlignEnum.RightCenter
        flexGrid.Cols(ItemCol).AllowEditing = False
        flexGrid.Cols(ItemCol).Style = flexGrid.Styles("NonEditable")

        'Now we build the check boxes.
        For iLoop As Integer = 1 To MyTransformsList.Count
            curTransKey = MyTransformsList.Item(iLoop)

            ' Columns are named after their transform so UpdateItemRow can find them by name,
            ' whatever their position.
            flexGrid.Cols(iLoop + DataColOffset).Name = curTransKey

            flexGrid.Cols(iLoop + DataColOffset).DataType = GetType(System.Boolean)
            ' The grid keeps a column's settings as Cols.Count grows, so the column that was the
            ' locked unassigned one before a transform was added is unlocked here.
            flexGrid.Cols(iLoop + DataColOffset).AllowEditing = True
            flexGrid.SetData(0, iLoop + DataColOffset, "Transform")
            flexGrid.SetData(1, iLoop + DataColOffset, curTransKey)
            flexGrid.SetData(2, iLoop + DataColOffset, "Points: " & CStr(AllMyTransforms.Item(curTransKey).Points))
            flexGrid.Cols(iLoop + DataColOffset).UserData = AllMyTransforms.Item(curTransKey)
            flexGrid.Cols(iLoop + DataColOffset).ImageAlign = ImageAlignEnum.CenterCenter
            flexGrid.Cols(iLoop + DataColOffset).TextAlignFixed = TextAlignEnum.CenterCenter
            flexGrid.Cols(iLoop + DataColOffset).TextAlign = TextAlignEnum.RightCenter
        Next

        'Build the 'unassigned items' column.
        UnassignedCol = MyTransformsList.Count + 1 + DataColOffset
        UnassignedItemsColIndex = UnassignedCol
        flexGrid.Cols(UnassignedCol).DataType = GetType(System.Boolean)
        flexGrid.Cols(UnassignedCol).Name = AllUnassignedItemsText
        flexGrid.Cols(UnassignedCol).Item(1) = AllUnassignedItemsText
        flexGrid.Cols(UnassignedCol).Item(2) = "Points: " & CStr(AllMyTransforms.Item(AllUnassignedItemsText).Points)
        flexGrid.Cols(UnassignedCol).UserData = AllMyTransforms.Item(AllUnassignedItemsText)
        ' The holder column is not editable, so its boxes change only through UpdateItemRow or a
        ' rebuild.
        flexGrid.Cols(UnassignedCol).AllowEditing = False
        flexGrid.Cols(UnassignedCol).Style = flexGrid.Styles("NonEditable")
        flexGrid.Cols(UnassignedCol).ImageAlign = ImageAlignEnum.CenterCenter
        flexGrid.Cols(UnassignedCol).TextAlignFixed = TextAlignEnum.CenterCenter

        'And lastly, we fill out the check boxes.
        flexGrid.BeginUpdate()
        For iLoop As Integer = 1 To MyTraitsList.Count
            curItem = MyTraitsList.Item(iLoop)

            ' The row keeps its trait in UserData, so ItemChecked and UpdateItemRow read the trait
            ' from the row instead of computing it from the row index.
            flexGrid.Rows(iLoop + DataRowOffset).UserData = curItem
            flexGrid.SetData(iLoop + DataRowOffset, ColIndex, modHelperFunctions.ReturnListNameNew(curItem.TraitType))
            ' Disadvantages show their level after a hyphen, e.g. a trait named X at level 2 shows
            ' "X-2".
            Select Case curItem.TraitType
                Case TraitTypes.ControlledDisadvantage, TraitTypes.Disadvantage
                    flexGrid.SetData(iLoop + DataRowOffset, TypeCol, curItem.DisplayName & "-" & curItem.Level)
                Case Else
                    flexGrid.SetData(iLoop + DataRowOffset, TypeCol, curItem.DisplayName)
            End Select
            flexGrid.SetData(iLoop + DataRowOffset, ItemCol, curItem.Points)

            TraitFoundInTransform = False
            For jLoop As Integer = 1 To MyTransformsList.Count
                curTransKey = MyTransformsList.Item(jLoop)
                curTrans = AllMyTransforms.Item(curTransKey)
                ' Membership is tested by CollectionKey; a trait found in any transform leaves its
                ' holder box unchecked.
                If curTrans.Items.Contains(curItem.CollectionKey) Then
                    flexGrid.SetCellCheck(iLoop + DataRowOffset, jLoop + DataColOffset, CheckEnum.Checked)
                    TraitFoundInTransform = True
                Else
                    flexGrid.SetCellCheck(iLoop + DataRowOffset, jLoop + DataColOffset, CheckEnum.Unchecked)
                End If
            Next

            'Fill in the unassigned check box.
            curTrans = AllMyTransforms.Item(AllUnassignedItemsText)
            If TraitFoundInTransform = False Then
                flexGrid.SetCellCheck(iLoop + DataRowOffset, UnassignedItemsColIndex, CheckEnum.Checked)
            Else
                flexGrid.SetCellCheck(iLoop + DataRowOffset, UnassignedItemsColIndex, CheckEnum.Unchecked)
            End If
        Next
        flexGrid.EndUpdate()

        flexGrid.Rows(0).TextAlignFixed = TextAlignEnum.CenterCenter
        flexGrid.AutoSizeCols()
        ' A first load sorts by type; later rebuilds put back the sort captured before Clear.
        If LoadingSort Then
            flexGrid.Sort(SortFlags.Ascending, ColIndex)
        Else
            flexGrid.SortDefinition = curSort
        End If
        ' A zero or negative value unfreezes all columns.
        If Me.MyFrozenColumns > 0 Then
            flexGrid.Cols.Frozen = Me.MyFrozenColumns
        Else
            flexGrid.Cols.Frozen = 0
        End If
    End Sub

    Private Sub CreateDropDown()
        Dim curIndex As Integer = 0

        Refreshing = True
        cmbLoadOuts.SuspendLayout()
        cmbLoadOuts.Items.Clear()  'Em. . . why?

        ' The holder is item 0 and transform j is item j, so curIndex stays 0, the holder, when no
        ' name matches; the comparison ignores case.
        cmbLoadOuts.Items.Add(AllUnassignedItemsText)
        For jLoop As Integer = 1 To MyTransformsList.Count
            cmbLoadOuts.Items.Add(MyTransformsList.Item(jLoop))
            If MyTransformsList.Item(jLoop).ToLower = MyActiveTransform.ToLower Then
                curIndex = jLoop
            End If
        Next

        cmbLoadOuts.SelectedIndex = curIndex
        cmbLoadOuts.ResumeLayout()
        Refreshing = False
    End Sub

    ''' <summary>
    ''' Toggles the clicked row's trait in the clicked column's Transform and writes that column's
    ''' new total into WeightRow. It then resyncs the row's boxes and the holder through
    ''' UpdateItemRow and refreshes txtPoints.
    ''' </summary>
    Private Sub ItemChecked(ByVal Row As Integer, ByVal Col As Integer)
        Dim curTrans As Transform
        Dim curTrait As GCATrait

        curTrans = CType(flexGrid.Cols(Col).UserData, Transform)
        curTrait = CType(flexGrid.Rows(Row).UserData, GCATrait)
        If flexGrid.GetCellCheck(Row, Col) = CheckEnum.Checked Then
            curTrans.AddItem(curTrait)
        Else
            curTrans.RemoveItem(curTrait)
        End If
        flexGrid.SetData(WeightRow, Col, "Points: " & CStr(curTrans.Points))

        Call UpdateItemRow(curTrait)
        Call RefreshDisplay()
    End Sub

    Private Sub UpdateItemRow(ByVal ChangedItem As GCATrait)
        Dim ColIndex As Integer
        Dim curItem As GCATrait
        Dim curTrans As Transform
        Dim curTransKey As String
        Dim TraitFoundInTransform As Boolean = False

        ' Rows are searched by IDKey from the first data row, since a sort means a trait's row
        ' cannot be derived from its list position; only the first match is updated.
        For ReadRow As Integer = (Me.DataRowOffset + 1) To flexGrid.Rows.Count - 1
            curItem = CType(flexGrid.Rows(ReadRow).UserData, GCATrait)
            If curItem.IDKey = ChangedItem.IDKey Then
                TraitFoundInTransform = False
                For Each curTransKey In Me.MyTransformsList
                    curTrans = AllMyTransforms.Item(curTransKey)
                    ColIndex = flexGrid.Cols.Item(curTransKey).SafeIndex
                    If curTrans.Items.Contains(curItem.CollectionKey) Then
                        flexGrid.SetCellCheck(ReadRow, ColIndex, CheckEnum.Checked)
                        TraitFoundInTransform = True
                    Else
                        flexGrid.SetCellCheck(ReadRow, ColIndex, CheckEnum.Unchecked)
                    End If
                Next

                'Now to un/assign it to unassigned items
                ColIndex = flexGrid.Cols.Item(AllUnassignedItemsText).SafeIndex
                ' The holder gains the trait only when no transform holds it and loses it
                ' otherwise, and its points total is rewritten in both cases.
                If TraitFoundInTransform = False Then
                    flexGrid.SetCellCheck(ReadRow, ColIndex, CheckEnum.Checked)
                    curTrans = AllMyTransforms.Item(AllUnassignedItemsText)
                    curTrans.AddItem(curItem)
                Else
                    flexGrid.SetCellCheck(ReadRow, ColIndex, CheckEnum.Unchecked)
                    curTrans = AllMyTransforms.Item(AllUnassignedItemsText)
                    curTrans.RemoveItem(curItem)
                End If

                flexGrid.SetData(Me.WeightRow, ColIndex, "Points: " & CStr(AllMyTransforms.Item(AllUnassignedItemsText).Points))
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes the working transforms back. Each is first trimmed to traits still in MyTraitsList,
    ''' then the character's transforms are replaced by copies in MyTransformsList order, and
    ''' finally the drop-down choice becomes the current transform.
    ''' </summary>
    Private Sub SaveEverything()
        Dim curTransKey As String
        Dim curTrans As Transform
        Dim curItem As GCATrait
        Dim datCol As Collection

        Me.Cursor = Cursors.WaitCursor

        'First, we'll clean our transforms of items we no longer want to keep.
        For iLoop As Integer = 1 To MyTransformsList.Count
            datCol = New Collection
            curTransKey = MyTransformsList.Item(iLoop)
            curTrans = AllMyTransforms.Item(curTransKey)
            For jLoop As Integer = 1 To curTrans.Items.Count
                curItem = curTrans.Items.Item(jLoop)
                ' Items whose CollectionKey is missing from MyTraitsList are dropped; the others
                ' are buffered in a keyed Collection, then the items are cleared and re-added in
                ' their original order.
                If MyTraitsList.Contains(curItem.CollectionKey) Then
                    datCol.Add(curItem, curItem.CollectionKey)
                End If
            Next
            curTrans.Items.Clear()
            For jLoop As Integer = 1 To datCol.Count
                curItem = CType(datCol.Item(jLoop), GCATrait)
                curTrans.Items.Add(curItem)
            Next
        Next

        'Then, we save the transforms.
        MySourceChar.Transforms.Clear()
        For iLoop As Integer = 1 To MyTransformsList.Count
            curTransKey = MyTransformsList.Item(iLoop)
            curTrans = New Transform
            AllMyTransforms.Item(curTransKey).CopyTo(curTrans)
            MySourceChar.Transforms.Add(curTrans)
        Next

        'After all that, we save the active trans.
        MySourceChar.CurrentTransform = MyActiveTransform

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Adds the trait and then, recursively, each child whose key appears in its comma-separated
    ''' child key list; keys that do not resolve to a character item are skipped, and the loop reads
    ''' indexes 1 to the array's upper bound.
    ''' </summary>
    Private Sub TransformItemAdd(ByVal curItem As GCATrait, ByVal Transform As Transform)
        Dim holdItem As GCATrait
        Dim ChildKeyList As String
        Dim holdString() As String

        Transform.Items.Add(curItem)

        'And cascade.
        ChildKeyList = Trim(curItem.ChildKeyList(False))
        If ChildKeyList <> "" Then
            ReDim holdString(0)
            holdString = modTools.ParseArray(ChildKeyList, ",", ParserMatch.Phrase)
            For iLoop As Integer = 1 To UBound(holdString)
                holdItem = MySourceChar.Items(holdString(iLoop))
                If holdItem Is Nothing = False Then
                    Call Me.TransformItemAdd(holdItem, Transform)
                End If
            Next
        End If
    End Sub

    Private Sub RefreshDisplay()
        ' Shows the total of the transform picked in the drop-down, not of the selected grid
        ' column.
        txtPoints.Text = AllMyTransforms.Item(MyActiveTransform).Points
    End Sub

    Private Sub AddTransform()
        Dim NewName As String = ""

        ' CreateTransform has already registered the new transform, so only the views need
        ' rebuilding; Nothing means the user gave no name.
        Dim curTrans = Me.CreateTransform()
        If curTrans Is Nothing Then Exit Sub

        'Good to go?  wonderful.  Now all the traits we own need to be re-organized amongst our new structure.
        Call CreateGrid()
        Call CreateDropDown()
        Call RefreshDisplay()
    End Sub

    Private Sub UpdateActiveColInfo()
        ' With no transform column selected, rename, copy and delete are disabled, so their
        ' handlers only run when ActiveColTransform is set.
        If ActiveColTransform Is Nothing Then
            txtLoadOutName.Text = "n/a"
            Me.btnRename.Enabled = False
            Me.txtLoadOutName.Enabled = False
            btnCopy.Enabled = False
            btnDelete.Enabled = False
        Else
            txtLoadOutName.Text = ActiveColTransform.Name
            Me.btnRename.Enabled = True
            Me.txtLoadOutName.Enabled = True
            btnCopy.Enabled = True
            btnDelete.Enabled = True
        End If
    End Sub

    Private Sub RenameTransform()
        Dim ItemName As String = ""
        Dim newRec As Transform

        If ActiveColTransform Is Nothing Then Exit Sub

        ' The transform is removed first so the clash check below does not reject its own current
        ' name; each early exit puts it back.
        AllMyTransforms.Remove(ActiveColTransform.Name)

        ItemName = InputBox("Please enter the new name for the transform:", "Rename Transform")
        If ItemName = "" Then
            AllMyTransforms.Add(ActiveColTransform)
            Exit Sub
        End If

        newRec = New Transform
        newRec.Owner = MySourceChar
        newRec.Name = ItemName
        ' Re-prompts while the name or its SafeName clashes, pre-filling the last answer.
        While (AllMyTransforms.Contains(newRec.Name) = True) Or (AllMyTransforms.ContainsBySafeName(newRec.SafeName) = True)
            ItemName = InputBox("(Your requested name is already in use.)" & ControlChars.Lf & _
                               ControlChars.Lf & _
                               "Please enter the new name for the transform:", _
                               "Rename Transform", _
                               ItemName)
            newRec.Name = ItemName
        End While

        If ItemName = "" Then
            AllMyTransforms.Add(ActiveColTransform)
            Exit Sub
        End If

        ' The renamed transform is a new object filled by CopyTo; its name is set again afterwards
        ' so the record ends up with ItemName.
        ActiveColTransform.CopyTo(newRec)
        newRec.Name = ItemName
        newRec.Calculate()

        AllMyTransforms.Add(newRec)
        ' The old key is swapped for the new one in MyTransformsList, and the drop-down choice
        ' follows if it pointed at the old name.
        MyTransformsList.Remove(ActiveColTransform.Name)
        MyTransformsList.Add(ItemName, ItemName)

        If MyActiveTransform = ActiveColTransform.Name Then
            MyActiveTransform = ItemName
        End If
        ' Pointing ActiveColTransform at the new object keeps the name box and buttons on the
        ' renamed transform after the rebuild.
        ActiveColTransform = newRec

        CreateGrid()
        CreateDropDown()
        RefreshDisplay()
        UpdateActiveColInfo()
    End Sub

    Private Sub DeleteTransform()
        ' The button flags OR to 3, the YesNoCancel set, which is why the result can be Yes; the
        ' icon flags OR to 48, the exclamation icon. Only Yes deletes.
        If MsgBox(String.Format("Are you sure you want to delete transform '{0}'?", ActiveColTransform.Name), _
            MsgBoxStyle.Question Or _
            MsgBoxStyle.Critical Or _
            MsgBoxStyle.AbortRetryIgnore Or _
            MsgBoxStyle.OkCancel, _
            "Delete Transform") = MsgBoxResult.Yes Then

            AllMyTransforms.Remove(ActiveColTransform.Name)
            MyTransformsList.Remove(ActiveColTransform.Name)

            ' Traits that are now in no transform go back to the unassigned transform.
            Dim unassignedTrans As Transform = AllMyTransforms.Item(AllUnassignedItemsText)
            For iLoop As Integer = 1 To MyTraitsList.Count
                Dim curItem As GCATrait = MyTraitsList.Item(iLoop)
                If AllMyTransforms.ItemIsInATransform(curItem) = False Then
                    unassignedTrans.AddItem(curItem)
                End If
            Next
            ' Recalculating after the adds updates the holder's total before the grid shows it.
            unassignedTrans.Calculate()

            ' If the drop-down pointed at the deleted transform, it falls back to the holder.
            If MyActiveTransform = ActiveColTransform.Name Then
                MyActiveTransform = AllUnassignedItemsText
            End If

            CreateGrid()
            CreateDropDown()
            RefreshDisplay()

            ' The selection is cleared after the rebuild, since the deleted transform no longer
            ' has a column.
            ActiveColTransform = Nothing
            UpdateActiveColInfo()
        End If
    End Sub

    Private Sub CopyTransform()
        Dim ExistingName As String
        Dim ItemName As String

        ' Relies on ActiveColTransform being set, which the Copy button's enabled state ensures.
        ExistingName = ActiveColTransform.Name
        ItemName = ""

        Dim newTrans = Me.CreateTransform()
        If newTrans Is Nothing Then Exit Sub

        ItemName = newTrans.Name

        ' CreateTransform returns an empty registered transform; the source's contents are copied
        ' in and the new name is restored, so a cancelled prompt leaves nothing behind.
        If AllMyTransforms.Contains(ExistingName) Then
            Dim oldTrans As Transform = AllMyTransforms(ExistingName)
            oldTrans.CopyTo(newTrans)
            newTrans.Name = ItemName
        End If

        CreateGrid()
        CreateDropDown()
        RefreshDisplay()

        ActiveColTransform = Nothing
        UpdateActiveColInfo()
    End Sub

    ''' <summary>
    ''' Prompts for a unique name and on success registers an empty, calculated transform in both
    ''' MyTransformsList and AllMyTransforms; callers must rebuild the grid and drop-down. Returns
    ''' Nothing when the final answer is empty.
    ''' </summary>
    Private Function CreateTransform() As Transform
        Dim ItemName As String = ""

        'First, we need to create the new transform. 
        ItemName = InputBox("Please enter a name for the new transform:", "New Transform")
        If ItemName = "" Then
            Return Nothing
        End If

        Dim newTrans As New Transform
        newTrans.Owner = MySourceChar
        newTrans.Name = ItemName
        ' A clash on Name or on SafeName re-prompts with the last answer pre-filled.
        While (AllMyTransforms.Contains(newTrans.Name) = True) Or (AllMyTransforms.ContainsBySafeName(newTrans.SafeName) = True)
            ItemName = InputBox("(Your requested name is already in use.)" & ControlChars.Lf & _
                                ControlChars.Lf & _
                                "Please enter a name for the new transform:", _
                                "New Transform", _
                                ItemName)
            newTrans.Name = ItemName
        End While
        If ItemName = "" Then
            Return Nothing
        End If
        newTrans.Calculate()

        'Now we need to refresh our view.
        MyTransformsList.Add(ItemName, ItemName)
        AllMyTransforms.Add(newTrans)

        Return newTrans
    End Function

End Class
