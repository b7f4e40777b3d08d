' Backs the book-building form's panes, with library settings, trait lists, filters, saving and
' modifier groups, all working on the form's shared MyLibrary and on a per-type buffer of deleted
' traits. Checkbox handlers copy their state into MyLibrary.Settings or into the IncludeCampaign
' and IncludeRules flags, and RefreshSettings pushes those values back into the controls.
' Switching libraries resets the deleted buffer and category selections before UpdateLibraryList
' reads them; that method rebuilds the category combo, the library list and the deleted list for
' the type in CurTraitList, passing library items through the text filter. Deleting and restoring
' move traits between MyLibrary and DeletedItemsByType, and the book is saved as a gdf file while
' the library file written beside it only names that book. The Loading flag is raised around
' programmatic combo changes so that handlers testing it do not react to them.
Imports System.Runtime.InteropServices.Marshal
Imports System.Math
Imports GCA5Engine
Imports GCA5.Interfaces
Imports C1.Win.C1FlexGrid


Partial Public Class frmBuildBook
    Inherits System.Windows.Forms.Form

#Region " Global Book Settings Event Handlers "

    ''' <summary>
    ''' Runs only while a library is loaded, so toggling before one is loaded changes the checkbox
    ''' but not any setting; the three handlers below follow the same pattern.
    ''' </summary>
    Private Sub chkAllowNonIQOptSpecs_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAllowNonIQOptSpecs.CheckedChanged
        If MyLibrary IsNot Nothing Then
            If chkAllowNonIQOptSpecs.Checked Then
                MyLibrary.Settings.AllowNonIQOptSpecs = True
            Else
                MyLibrary.Settings.AllowNonIQOptSpecs = False
            End If
        End If
    End Sub
    Private Sub chkAllowStackingDeflect_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAllowStackingDeflect.CheckedChanged
        If MyLibrary IsNot Nothing Then
            If chkAllowStackingDeflect.Checked Then
                MyLibrary.Settings.AllowStackingDeflect = True
            Else
                MyLibrary.Settings.AllowStackingDeflect = False
            End If
        End If
    End Sub
    Private Sub chkAllowStackingFortify_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAllowStackingFortify.CheckedChanged
        If MyLibrary IsNot Nothing Then
            If chkAllowStackingFortify.Checked Then
                MyLibrary.Settings.AllowStackingFortify = True
            Else
                MyLibrary.Settings.AllowStackingFortify = False
            End If
        End If
    End Sub

    Private Sub chkNoDefaultLevelDiscount_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkNoDefaultLevelDiscount.CheckedChanged
        If MyLibrary IsNot Nothing Then
            If chkNoDefaultLevelDiscount.Checked Then
                MyLibrary.Settings.NoDefaultLevelDiscount = True
            Else
                MyLibrary.Settings.NoDefaultLevelDiscount = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' IncludeCampaign decides whether the campaign settings block is shown and is passed to
    ''' WriteGDFFile when the book is saved; RefreshSettings sets this checkbox from the flag, which
    ''' then already matches, so the nested CheckedChanged it can raise ends after one extra
    ''' refresh.
    ''' </summary>
    Private Sub chkIncludeCampaign_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkIncludeCampaign.CheckedChanged

        If chkIncludeCampaign.Checked Then
            IncludeCampaign = True
        Else
            IncludeCampaign = False
        End If

        RefreshSettings()

    End Sub
    ''' <summary>
    ''' Same as the campaign toggle, but for IncludeRules and the rules block.
    ''' </summary>
    Private Sub chkIncludeRules_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkIncludeRules.CheckedChanged

        If chkIncludeRules.Checked Then
            IncludeRules = True
        Else
            IncludeRules = False
        End If

        RefreshSettings()

    End Sub

    Private Sub btnChangeBook_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChangeBook.Click
        ChangeBook()
    End Sub

#End Region

#Region " Book Pane Helpers "

    ''' <summary>
    ''' Gives each item type 1 to 12 an empty bucket of deleted traits, keyed "k1" to "k12", and
    ''' clears the remembered category for every list index 0 to 12. DeletedItemsByType and
    ''' CurCatSelected are later indexed directly by CurTraitList and by a trait's ItemType, so this
    ''' must run before any list is filled.
    ''' </summary>
    Private Sub ResetDeleted()

        Dim ItemsByTypeCollection As SortedSystemTraitCollection
        '
        '   Create Deleted Item Buffer
        DeletedItemsByType = New SystemTraitsByTypeCollection
        For i As Integer = 1 To 12  'last class is unknown
            ItemsByTypeCollection = New SortedSystemTraitCollection
            DeletedItemsByType.Add(ItemsByTypeCollection, "k" & i)
        Next i
        ReDim CurCatSelected(12)
        For i As Integer = 0 To 12  'last class is unknown
            CurCatSelected(i) = ""
        Next i

    End Sub
    ''' <summary>
    ''' Asks the main form for a library and loads it; when a library ends up loaded and the book
    ''' has already been saved under a file name, the book is switched as well. If the chosen file
    ''' does not exist, SwitchLibrary leaves the previous library in place and the book switch can
    ''' still run against it.
    ''' </summary>
    Private Sub ChangeLib()
        Dim NewLibs As String
        NewLibs = frmMain.ShowLibrary(True)
        SwitchLibrary(NewLibs)
        If MyLibrary IsNot Nothing Then
            If SavedBookFileName <> "" Then
                SwitchBook()
            End If
        End If
    End Sub
    Private Sub SwitchLibrary(ByVal NewLibraryFile As String)

        Dim frmWorker As New frmWorking

        'if no library was selected, do nothing
        NewLibraryFile = modHelperFunctions.ReturnFileNameWithFullyQualifiedPath(DFTypes.DF_USER_LIBRARY, UserOrSysTypes.Sys_Files, NewLibraryFile)
        If Not modTools.FileExists(NewLibraryFile) Then Exit Sub
        ' tell the SYSTEM to remove the current Library from the list...
        MySystem.RemoveLibrary(NewLibraryFile)
        MyLibrary = Nothing

        ' Deleted traits and category choices belonged to the previous library, so both buffers
        ' are rebuilt before the new library is loaded and listed.
        ResetDeleted()
        Me.Cursor = Cursors.WaitCursor
        frmWorker.Font = frmMain.DisplayConfig.DisplayFont
        ' The working window is shown with this form as owner while AddLibrary loads the file, and
        ' is closed once the lists are rebuilt.
        frmWorker.Show(Me)
        'if a library file was selected, add it to the list and set it as the current one...
        MyLibrary = MySystem.AddLibrary(NewLibraryFile)
        UpdateLibraryList()
        frmWorker.Close()
        Me.Cursor = Cursors.Default

        RefreshSettings()

    End Sub

    ''' <summary>
    ''' Rebuilds the category combo, the library list and the deleted list for the item type in
    ''' CurTraitList. Without a library it disables the tabs and action panel and stops.
    ''' </summary>
    Private Sub UpdateLibraryList()

        Dim CurCatCount As Integer
        Dim CurCategory As Category
        Dim curItem As SystemTrait
        Dim curlistindex As Integer
        Dim x As Integer


        '   If Library is Nothing, it's an unloaded system
        If MyLibrary Is Nothing Then
            lblLibName.Text = "Please load a library to begin."
            lblLibName.ForeColor = Color.Red
            tabTabs.Enabled = False
            pnlActions.Enabled = False
            Exit Sub
        Else
            lblLibName.Text = MyLibrary.ShortName
            lblLibName.ForeColor = SystemColors.ControlText
            tabTabs.Enabled = True
            pnlActions.Enabled = True

            ' Saving a library is enabled only after the book has a file name, because the library
            ' file written by WriteLibraryFile contains nothing but a reference to that book file.
            If SavedBookFileName = "" Then
                btnSaveLibrary.Enabled = False
            Else
                btnSaveLibrary.Enabled = True
            End If
        End If

        Me.Cursor = Cursors.WaitCursor

        UpdateTraitFilter()

        '   Update category list
        cmbCats.Items.Clear()
        lstBox.Items.Clear()
        ' Only list types 2 through 12 are filled here; for any other value, including 1, the
        ' trait combo is moved to index 2 instead and the lists stay cleared.
        If CurTraitList > 1 And CurTraitList <= 12 Then
            labelLibraryHeaderCaption.Text = "Library: " & MyLibrary.LibraryFile
            ' Raised while the combos are set from code, so selection handlers that test Loading
            ' ignore these changes.
            Loading = True

            curlistindex = -1
            For x = 0 To cmbTraits.Items.Count - 1
                If cmbTraits.Items.Item(x).ToString = ReturnLongListName(CurTraitList) Then
                    curlistindex = x
                    Exit For
                End If
            Next
            If curlistindex > -1 Then
                cmbTraits.SelectedIndex = curlistindex
            End If

            cmbCats.BeginUpdate()
            cmbCats.Items.Clear()
            ' "All Categories" takes combo index 0, so the n-th category of this type lands at
            ' index n and CurCatCount can be used directly as its index.
            cmbCats.Items.Add("All Categories")

            '   Add to Category Combo
            curlistindex = 0
            CurCatCount = 0
            For x = 1 To MyLibrary.Cats.Count
                CurCategory = MyLibrary.Cats(x)
                If CurCategory.ItemType = CurTraitList Then
                    CurCatCount += 1
                    cmbCats.Items.Add(CurCategory.Name)
                    ' The remembered category is matched without regard to case; for example, if
                    ' it equals the second category of this type, curlistindex becomes 2.
                    If CurCategory.Name.ToLower = CurCatSelected(CurTraitList).ToLower Then
                        curlistindex = CurCatCount
                    End If
                End If
            Next x
            '
            '   if cursel is not found in category list (deleted category most likely)
            '   clear it completely for that category
            '
            If curlistindex = 0 Then
                CurCatSelected(CurTraitList) = ""
            End If
            cmbCats.SelectedIndex = curlistindex
            cmbCats.EndUpdate()

            ResetTraitsListSizes()
            '   Fill lstBox
            lstBox.BeginUpdate()
            lstBox.Items.Clear()
            lstBox.DisplayMember = "fullnametl"
            For x = 1 To MyLibrary.ItemsByType(CurTraitList).Count
                curItem = MyLibrary.ItemsByType(CurTraitList).Item(x)
                ' An empty selection or "All Categories" lets every item through; any other
                ' selection keeps only items whose Category list contains it, as tested by InCat.
                If CurCatSelected(CurTraitList) <> "All Categories" Then
                    If CurCatSelected(CurTraitList) = "" Then
                        '   Do Nothing
                    ElseIf InCat(CurCatSelected(CurTraitList), curItem.Category) = False Then
                        ' Acts as a Continue: the item is skipped without going through the text
                        ' filter.
                        GoTo SkipAddTrait
                    End If
                End If
                ' Only the library list applies the text filter; the deleted list below is
                ' filtered by category alone.
                If ValidFilteredTrait(curItem) Then
                    lstBox.Items.Add(curItem)
                End If
SkipAddTrait:
            Next x
            lstBox.EndUpdate()

            ResetDeletedListSizes()
            '   Fill lstDeleted
            lstDeleted.BeginUpdate()
            lstDeleted.Items.Clear()
            lstDeleted.DisplayMember = "fullnametl"
            For x = 1 To DeletedItemsByType.Item(CurTraitList).Count
                curItem = DeletedItemsByType.Item(CurTraitList).Item(x)
                If CurCatSelected(CurTraitList) <> "All Categories" Then
                    If CurCatSelected(CurTraitList) = "" Then
                        '   Do Nothing
                    ElseIf InCat(CurCatSelected(CurTraitList), curItem.Category) = False Then
                        GoTo SkipAddDeleted
                    End If
                End If
                lstDeleted.Items.Add(curItem)
SkipAddDeleted:
            Next x
            lstDeleted.EndUpdate()

            Loading = False

        Else
            cmbTraits.SelectedIndex = 2
        End If

        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Sets the item height and column layout of lstBox for the current list type. Column 0 is a
    ''' fixed 16-pixel strip, the last column is as wide as the sample "10/20/+" in the list font,
    ''' and the name column fills the gap between them.
    ''' </summary>
    Private Sub ResetTraitsListSizes()
        '
        '   Gather Measurements
        Dim LineHeight As Integer = 16
        Dim NumWidth As Integer
        Dim g As System.Drawing.Graphics = lstBox.CreateGraphics
        Dim nWidth As Integer = lstBox.ClientSize.Width
        Dim a As SizeF

        ' ellipsisWidth is measured with the form's font rather than the list's, and is shared
        ' with ResetDeletedListSizes, which measures it the same way.
        a = g.MeasureString("...", MyBase.Font)
        ellipsisWidth = CInt(Int(a.Width) + 1)
        a = g.MeasureString("10/20/+", lstBox.Font, nWidth, StringFormat.GenericDefault)
        NumWidth = CInt(a.Width)
        ' The item height comes from the measured sample but is never less than 16; the fixed
        ' first column stays at 16 regardless.
        TraitLineHeight = CInt(Int(a.Height) + 1)
        If TraitLineHeight < 16 Then TraitLineHeight = 16
        lstBox.ItemHeight = TraitLineHeight
        '
        '   Set ColWidths
        '
        '   ItemType == 2,3,4,5,6,7,8,12
        '   NOTE, Items that share this type now are Traits that have ModValue Tags
        '      and no other traits.
        If CurTraitList >= 2 AndAlso CurTraitList <= 8 OrElse CurTraitList = 12 Then
            '   2 Column Lists [
            '   ColWidths:
            TraitNumCols = 2
            ReDim TraitColWidths(2)
            ReDim TraitColLefts(2)
            TraitColLefts(0) = 0
            TraitColWidths(0) = LineHeight
            ' Example with nWidth 300 and NumWidth 40: lefts are 0, 16, 260 and widths 16, 244,
            ' 40.
            TraitColLefts(2) = nWidth - NumWidth
            TraitColWidths(2) = NumWidth
            TraitColLefts(1) = TraitColLefts(0) + TraitColWidths(0)
            TraitColWidths(1) = TraitColLefts(2) - TraitColLefts(1)

            'ItemType == 9,10
        ElseIf CurTraitList = 9 OrElse CurTraitList = 10 Then
            '   1 Column Lists [
            '   ColWidths:
            TraitNumCols = 1
            ReDim TraitColWidths(1)
            ReDim TraitColLefts(1)
            TraitColLefts(0) = 0
            TraitColWidths(0) = LineHeight
            TraitColLefts(1) = TraitColLefts(0) + TraitColWidths(0)
            ' The name column takes everything right of the 16-pixel strip; there is no number
            ' column.
            TraitColWidths(1) = nWidth - TraitColLefts(1)

            'ItemType == 11
        ElseIf CurTraitList = 11 Then
            '   3 Column Lists [
            '   ColWidths:
            TraitNumCols = 3
            ReDim TraitColWidths(3)
            ReDim TraitColLefts(3)
            TraitColLefts(0) = 0
            TraitColWidths(0) = LineHeight
            ' Two number columns sit at the right. With nWidth 300 and NumWidth 40, lefts are 0,
            ' 16, 220, 260 and widths 16, 204, 40, 40.
            TraitColLefts(3) = nWidth - NumWidth
            TraitColWidths(3) = NumWidth
            TraitColLefts(2) = TraitColLefts(3) - NumWidth
            TraitColWidths(2) = NumWidth
            TraitColLefts(1) = TraitColLefts(0) + TraitColWidths(0)
            TraitColWidths(1) = TraitColLefts(2) - TraitColLefts(1)
        End If
        ' The graphics object came from CreateGraphics and is released here once measuring is
        ' done.
        g.Dispose()
    End Sub
    ''' <summary>
    ''' Does for lstDeleted what ResetTraitsListSizes does for lstBox, storing the result in the
    ''' Deleted* fields so that the two lists can differ in width.
    ''' </summary>
    Private Sub ResetDeletedListSizes()
        '
        '   Gather Measurements
        Dim LineHeight As Integer = 16
        Dim NumWidth As Integer
        Dim g As System.Drawing.Graphics = lstDeleted.CreateGraphics
        Dim nWidth As Integer = lstDeleted.ClientSize.Width
        Dim a As SizeF

        a = g.MeasureString("...", MyBase.Font)
        ellipsisWidth = CInt(Int(a.Width) + 1)
        a = g.MeasureString("10/20/+", lstDeleted.Font, nWidth, StringFormat.GenericDefault)
        NumWidth = CInt(a.Width)
        DeletedLineHeight = CInt(Int(a.Height) + 1)
        If DeletedLineHeight < 16 Then DeletedLineHeight = 16
        lstDeleted.ItemHeight = DeletedLineHeight
        '
        '   Set ColWidths
        '
        '   ItemType == 2,3,4,5,6,7,8,12
        '   NOTE, Items that share this type now are Traits that have ModValue Tags
        '      and no other traits.
        If CurTraitList >= 2 AndAlso CurTraitList <= 8 OrElse CurTraitList = 12 Then
            '   2 Column Lists [
            '   ColWidths:
            DeletedNumCols = 2
            ReDim DeletedColWidths(2)
            ReDim DeletedColLefts(2)
            DeletedColLefts(0) = 0
            DeletedColWidths(0) = LineHeight
            DeletedColLefts(2) = nWidth - NumWidth
            DeletedColWidths(2) = NumWidth
            DeletedColLefts(1) = DeletedColLefts(0) + DeletedColWidths(0)
            DeletedColWidths(1) = DeletedColLefts(2) - DeletedColLefts(1)

            'ItemType == 9,10
        ElseIf CurTraitList = 9 OrElse CurTraitList = 10 Then
            '   1 Column Lists [
            '   ColWidths:
            DeletedNumCols = 1
            ReDim DeletedColWidths(1)
            ReDim DeletedColLefts(1)
            DeletedColLefts(0) = 0
            DeletedColWidths(0) = LineHeight
            DeletedColLefts(1) = DeletedColLefts(0) + DeletedColWidths(0)
            DeletedColWidths(1) = nWidth - DeletedColLefts(1)

            'ItemType == 11
        ElseIf CurTraitList = 11 Then
            '   3 Column Lists [
            '   ColWidths:
            DeletedNumCols = 3
            ReDim DeletedColWidths(3)
            ReDim DeletedColLefts(3)
            DeletedColLefts(0) = 0
            DeletedColWidths(0) = LineHeight
            DeletedColLefts(3) = nWidth - NumWidth
            DeletedColWidths(3) = NumWidth
            DeletedColLefts(2) = DeletedColLefts(3) - NumWidth
            DeletedColWidths(2) = NumWidth
            DeletedColLefts(1) = DeletedColLefts(0) + DeletedColWidths(0)
            DeletedColWidths(1) = DeletedColLefts(2) - DeletedColLefts(1)
        End If
        g.Dispose()
    End Sub

#End Region

#Region " Traits Pane Helpers "

    ''' <summary>
    ''' The search buffer and the main form's search status are kept together: clearing one hides
    ''' the other.
    ''' </summary>
    Private Sub ClearSearchBuffer()

        SearchBuffer = ""
        frmMain.StatusSearchHide()

    End Sub
    Private Sub SetSearchBuffer(ByVal NewText As String)

        SearchBuffer = NewText
        frmMain.StatusSearchShow(SearchBuffer, 1)

    End Sub

#End Region

#Region " Settings Pane Helpers "

    ''' <summary>
    ''' Copies MyLibrary.Settings and the include flags into the settings controls, so a library
    ''' must be loaded before it runs. Refreshing stays true throughout.
    ''' </summary>
    Private Sub RefreshSettings()
        Refreshing = True


        ' Each optional block is shown and enabled only when its section is included in the saved
        ' book.
        If IncludeCampaign Then
            blockDefaultCharCampaign.Enabled = True
            blockDefaultCharCampaign.Visible = True
            blockDefaultCharCampaign.SendToBack()
        Else
            blockDefaultCharCampaign.Enabled = False
            blockDefaultCharCampaign.Visible = False
        End If

        If IncludeRules Then
            blockDefaultCharRules.Enabled = True
            blockDefaultCharRules.Visible = True
            blockDefaultCharRules.SendToBack()
        Else
            blockDefaultCharRules.Enabled = False
            blockDefaultCharRules.Visible = False
        End If


        With MyLibrary.Settings
            txtCampaignName.Text = .CampaignName
            txtTL.Text = .DefaultTL
            txtBasePoints.Text = .BasePoints
            txtDisadLimit.Text = .DisadLimit
            txtQuirkLimit.Text = .QuirkLimit
            If .HasDisadLimit Then
                chkHasDisadLimit.Checked = True
            Else
                chkHasDisadLimit.Checked = False
            End If
            If .HasQuirkLimit Then
                chkHasQuirkLimit.Checked = True
            Else
                chkHasQuirkLimit.Checked = False
            End If
            txtRuleOf.Text = .RuleOf
            If .GlobalRuleOf Then
                chkGlobalRuleOf.Checked = True
            Else
                chkGlobalRuleOf.Checked = False
            End If
            If .UseDiceAddsConversion Then
                chkUseDiceAddsConversion.Checked = True
            Else
                chkUseDiceAddsConversion.Checked = False
            End If
            If .ModMultPercents Then
                chkModMultPercents.Checked = True
            Else
                chkModMultPercents.Checked = False
            End If


            ' Setting Checked raises CheckedChanged only when the value changes; the handlers
            ' above then write the same value back into Settings.
            If .AllowNonIQOptSpecs Then
                chkAllowNonIQOptSpecs.Checked = True
            Else
                chkAllowNonIQOptSpecs.Checked = False
            End If
            If .AllowStackingFortify Then
                chkAllowStackingFortify.Checked = True
            Else
                chkAllowStackingFortify.Checked = False
            End If
            If .AllowStackingDeflect Then
                chkAllowStackingDeflect.Checked = True
            Else
                chkAllowStackingDeflect.Checked = False
            End If

            If .NoDefaultLevelDiscount Then
                chkNoDefaultLevelDiscount.Checked = True
            Else
                chkNoDefaultLevelDiscount.Checked = False
            End If

        End With

        If IncludeCampaign Then
            chkIncludeCampaign.Checked = True
        Else
            chkIncludeCampaign.Checked = False
        End If
        If IncludeRules Then
            chkIncludeRules.Checked = True
        Else
            chkIncludeRules.Checked = False
        End If

        Refreshing = False

    End Sub

#End Region

#Region " Library Pane Helpers "

    ''' <summary>
    ''' Moves every selected library trait into the deleted buffer for its own item type and
    ''' rebuilds the lists, keeping the scroll position.
    ''' </summary>
    Private Sub DeleteTraits()

        Dim aTrait As SystemTrait
        Dim Sels As New SortedSystemTraitCollection

        Dim TopItem As Integer

        ' Taken before the list is rebuilt so the user's view can be restored afterwards.
        TopItem = lstBox.TopIndex

        '   Build List
        For Each aTrait In lstBox.SelectedItems
            ' The selection is copied first because removing items changes lstBox.SelectedItems
            ' while it would be enumerated.
            Sels.Add(aTrait)
        Next

        '   move list to deleted
        For Each aTrait In Sels
            MyLibrary.RemoveItem(aTrait.CollectionKey)
            DeletedItemsByType.Item(aTrait.ItemType).Add(aTrait)
        Next

        'must enumerate sels after adding and removing all items
        'because RemoveItem reorganizes selected indexes.

        UpdateLibraryList()
        lstBox.TopIndex = TopItem

    End Sub
    ''' <summary>
    ''' Puts the selected deleted traits back into the library, rebuilds the lists and scrolls the
    ''' library list to the first restored trait.
    ''' </summary>
    Private Sub RestoreTraits()

        Dim aTrait As SystemTrait
        Dim Sels As New Collection

        ' This early exit also guarantees that Sels.Item(1), which is 1-based, exists for the
        ' scrolling step.
        If lstDeleted.SelectedItems.Count = 0 Then Exit Sub
        '   Restore Item
        '
        For Each aTrait In lstDeleted.SelectedItems
            Sels.Add(aTrait)
        Next

        '   move list item back to lstbox
        For Each aTrait In Sels
            MyLibrary.AddItem(aTrait)
            DeletedItemsByType.Item(aTrait.ItemType).Remove(aTrait.CollectionKey)
        Next

        'must enumerate sels after adding and removing all items
        'because RemoveItem reorganizes selected indexes.

        UpdateLibraryList()
        ' IndexOf finds the restored trait only if the current category and text filter still show
        ' it.
        lstBox.TopIndex = lstBox.Items.IndexOf(Sels.Item(1))

    End Sub

#End Region

#Region " Save Book / Save Library Helpers "

    ''' <summary>
    ''' Prompts for a gdf file name and writes the library there together with the chosen campaign
    ''' and rules sections. The first save starts from "My Campaign.gdf" in the user book folder;
    ''' later saves start from the previous name and folder.
    ''' </summary>
    Private Sub SaveBook()
        Dim newName As String
        Dim newPath As String = ""
        Dim aFileName As String = ""
        Dim aFilePath As String = ""
        Dim aDialog As New SaveFileDialog

        '   Choose where to save the file
        If SavedBookFileName = "" Then
            newName = "My Campaign.gdf"
            newPath = MyEngineConfig.UserBookBin
        Else
            ReturnFileNameAndPath(SavedBookFileName, aFileName, newPath)
            newName = aFileName
        End If

        aDialog.Filter = "GCA Book files (*.gdf)|*.gdf|All files (*.*)|*.*"
        aDialog.FileName = newName
        aDialog.AddExtension = True
        aDialog.DefaultExt = "gdf"
        aDialog.InitialDirectory = newPath
        aDialog.RestoreDirectory = True

        ' The file name is kept and the file written only when the dialog is confirmed; on cancel
        ' nothing is written, but the book info is still refreshed.
        If aDialog.ShowDialog(frmMain) = Windows.Forms.DialogResult.OK Then
            SavedBookFileName = aDialog.FileName
            Me.Cursor = Cursors.WaitCursor
            MyLibrary.WriteGDFFile(SavedBookFileName, IncludeCampaign, IncludeRules)
            ' A saved book file now exists, so a library file referring to it can be written.
            btnSaveLibrary.Enabled = True
            Me.Cursor = Cursors.Default
        End If

        UpdateBookInfo()

    End Sub
    ''' <summary>
    ''' Prompts for a gds file name and writes a library file that points at the saved book.
    ''' </summary>
    Private Sub SaveBookAsLibrary()
        Dim aDialog As New SaveFileDialog
        Dim newName As String
        Dim newPath As String = ""
        Dim aFileName As String = ""
        Dim aFilePath As String = ""

        '   Choose where to save the file
        If SavedLibraryFileName = "" Then
            ' The first default is the book's file name with its extension replaced by ".gds",
            ' placed in the user library folder; aFilePath here only receives the unused
            ' extension.
            ReturnFileNameAndPath(SavedBookFileName, aFileName, aFilePath)
            SepFileNameAndExtension(aFileName, aFileName, aFilePath)
            newName = aFileName & ".gds"
            newPath = MyEngineConfig.UserLibraryBin
        Else
            ReturnFileNameAndPath(SavedLibraryFileName, aFileName, newPath)
            newName = aFileName
        End If

        aDialog.Filter = "GCA Library files (*.gds)|*.gds|All files (*.*)|*.*"
        aDialog.FileName = newName
        aDialog.AddExtension = True
        aDialog.DefaultExt = "gds"
        aDialog.InitialDirectory = newPath
        aDialog.RestoreDirectory = True

        If aDialog.ShowDialog(frmMain) = Windows.Forms.DialogResult.OK Then
            SavedLibraryFileName = aDialog.FileName
            Me.Cursor = Cursors.WaitCursor
            WriteLibraryFile()
            Me.Cursor = Cursors.Default
        End If

    End Sub
    ''' <summary>
    ''' Writes a single line of the form files("&lt;book&gt;"), where &lt;book&gt; is the saved book
    ''' path shortened for the user book folder; OverWrite replaces any existing file.
    ''' </summary>
    Private Sub WriteLibraryFile()
        Dim aWriter As FileWriter
        Dim fName As String
        Dim fileGroup As String

        fName = ""
        fileGroup = ""

        '   Write the Book Entry First
        fName = ReturnFileNameWithShorterPath(DFTypes.DF_USER_BOOK, SavedBookFileName)
        ' Each doubled quote in the literal writes one quote character, so a book name X becomes
        ' "X" inside files(...).
        fileGroup = fileGroup & """" & fName & """"

        aWriter = New FileWriter
        aWriter.FileOpen(SavedLibraryFileName, FileWriter.WriteMode.OverWrite)
        aWriter.Write("files(" & fileGroup & ")")
        aWriter.FileClose()

    End Sub

#End Region

#Region " Filter Helper Functions "

    ''' <summary>
    ''' Takes the trimmed filter text as the new filter, clears any earlier filter error so the new
    ''' text is tried, and rebuilds the lists. UpdateLibraryList then writes the trimmed text back
    ''' into txtFilter.
    ''' </summary>
    Private Sub SetTraitFilter()
        Dim NewFilter As String = ""

        CurrentTraitFilter = ""
        FilterError = False

        NewFilter = txtFilter.Text.Trim
        If NewFilter = "" Then
        Else
            CurrentTraitFilter = NewFilter
        End If

        UpdateLibraryList()

    End Sub
    Private Sub ClearTraitFilter()
        CurrentTraitFilter = ""
        FilterError = False

        UpdateLibraryList()
    End Sub
    ''' <summary>
    ''' Returns True when an item passes every term of the current filter; terms are combined with
    ''' AND, so the first failing term returns False. An empty filter, or one already marked as bad,
    ''' passes every item.
    ''' </summary>
    Private Function ValidFilteredTrait(ByVal curItem As SystemTrait) As Boolean
        Dim filterTerms() As String
        Dim filterParams() As String
        Dim filterTag As String
        Dim filterValue As String
        Dim filterActive As Boolean
        Dim filterTargetTag As String
        Dim itemValue As String
        Dim curTerm As String

        If CurrentTraitFilter = "" Then
            ValidFilteredTrait = True
            Exit Function
        End If

        If FilterError Then
            '   Only return true until error is resolved, or false will apply filter to
            '   total library as it is.
            ValidFilteredTrait = True
            Exit Function
        End If

        ReDim filterTerms(0)

        filterTerms = ParseArray(CurrentTraitFilter)
        '   filterTerms should hold all terms
        For Each curTerm In filterTerms
            If curTerm = "" Then Continue For
            '   Rules for the terms, For v.5, must be ( tag = value )
            ReDim filterParams(0)
            ' Each term is split on spaces and must give an array with upper bound 3, read as tag
            ' at 1, operator at 2 and value at 3; for example "cost >= 10" gives tag "cost",
            ' operator ">=" and value "10".
            filterParams = ParseArray(curTerm, " ")
            If UBound(filterParams) <> 3 Then
                ' A malformed term marks the filter as bad, shows it in red through
                ' UpdateTraitFilter and lets this item pass; later calls stop at the FilterError
                ' check, so the whole list shows unfiltered.
                Notify("Trait Filter was improperly defined, and could not be used.")
                Notify("Trait Filter should be in this format: <tag> { = | > | < | <> | >= | <= | is | isnot | includes | excludes | listincludes | listexcludes } <tagvalue>", Priority.High)
                FilterError = True
                UpdateTraitFilter()
                ValidFilteredTrait = True
                Exit Function
            End If
            filterTag = LCase(filterParams(1))
            RemoveQuotes(filterTag)
            RemoveBraces(filterTag)
            filterValue = LCase(filterParams(2))
            filterTargetTag = LCase(filterParams(3))
            RemoveQuotes(filterTargetTag)
            RemoveBraces(filterTargetTag)
            filterActive = False

            ' Both sides are lowercased strings, so matching ignores case and the ordering
            ' operators compare as text: "9" > "10" is true.
            itemValue = LCase(curItem.TagItem(filterTag))
            Select Case filterValue
                Case "="
                    If itemValue = filterTargetTag Then filterActive = True
                Case ">"
                    If itemValue > filterTargetTag Then filterActive = True
                Case "<"
                    If itemValue < filterTargetTag Then filterActive = True
                Case "<>"
                    If itemValue <> filterTargetTag Then filterActive = True
                Case ">="
                    If itemValue >= filterTargetTag Then filterActive = True
                Case "<="
                    If itemValue <= filterTargetTag Then filterActive = True
                ' "is" and "isnot" behave the same as "=" and "<>".
                Case "is"
                    If itemValue = filterTargetTag Then filterActive = True
                Case "isnot"
                    If itemValue <> filterTargetTag Then filterActive = True
                Case "includes"
                    If InStr(1, itemValue, filterTargetTag) > 0 Then filterActive = True
                Case "excludes"
                    If InStr(1, itemValue, filterTargetTag) = 0 Then filterActive = True
                ' The list forms test whether the target value is one of the entries in the item's
                ' tag, as InCat decides, not whether it appears as a substring.
                Case "listincludes"
                    If InCat(filterTargetTag, itemValue) Then filterActive = True
                Case "listexcludes"
                    If InCat(filterTargetTag, itemValue) = False Then filterActive = True
                Case Else
                    Notify("Trait Filter was improperly defined, and could not be used.")
                    Notify("Trait Filter should be in this format: <tag> { = | > | < | <> | >= | <= | is | isnot | includes | excludes | listincludes | listexcludes } <tagvalue>", Priority.High)
                    FilterError = True
                    UpdateTraitFilter()
                    ValidFilteredTrait = True
                    Exit Function
            End Select
            If Not filterActive Then
                ValidFilteredTrait = False
                Exit Function
            End If
        Next

        ValidFilteredTrait = True

    End Function
    ''' <summary>
    ''' Shows the current filter text, in red while the filter is marked as bad.
    ''' </summary>
    Private Sub UpdateTraitFilter()

        txtFilter.Text = CurrentTraitFilter
        If FilterError Then
            txtFilter.ForeColor = Color.Red
        Else
            txtFilter.ForeColor = SystemColors.ControlText
        End If

    End Sub

#End Region

#Region " Modifier Pane Helpers "

    ''' <summary>
    ''' Collects the Group names of MyLibrary.Mods into a fresh ModGroups collection, keyed by the
    ''' name itself, and then rebuilds the modifier category combo from it.
    ''' </summary>
    Private Sub RebuildModifierGroups()

        Dim x As Integer

        If MyLibrary Is Nothing Then Exit Sub
        ModGroups = New SortedStringCollection
        For x = 1 To MyLibrary.Mods.Count
            ModGroups.Add(MyLibrary.Mods(x).Group, MyLibrary.Mods(x).Group)
        Next

        UpdateCatsCombo()

    End Sub

    ''' <summary>
    ''' Refills cmbModCats from ModGroups and selects the entry equal to CurModDisplayCat, or the
    ''' first entry when none matches.
    ''' </summary>
    Private Sub UpdateCatsCombo()
        Dim catcount As Integer
        Dim curitem As Integer
        Dim x As Integer

        cmbModCats.BeginUpdate()
        With cmbModCats.Items
            .Clear()
            catcount = 0
            For x = 1 To ModGroups.Count
                catcount = catcount + 1
                .Add(ModGroups.Item(x))
                If CurModDisplayCat = ModGroups.Item(x) Then
                    ' ModGroups is 1-based and the combo is 0-based, so the x-th group lands at
                    ' combo index x - 1.
                    curitem = catcount - 1
                End If
            Next x
        End With
        ' While the form is already loading, the first entry is simply selected; otherwise Loading
        ' is raised around the change so cmbModCats_SelectedIndexChanged does not call
        ' ModCategoryChanged.
        If Loading Then
            cmbModCats.SelectedIndex = 0
        Else
            Loading = True
            cmbModCats.SelectedIndex = curitem
            Loading = False
        End If
        cmbModCats.EndUpdate()
    End Sub

    Private Sub cmbModCats_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbModCats.SelectedIndexChanged
        If Loading Then Exit Sub
        ModCategoryChanged()
    End Sub
    ''' <summary>
    ''' Remembers the chosen group, which is then used as the selection the next time
    ''' UpdateCatsCombo rebuilds the combo, and refreshes the modifier lists.
    ''' </summary>
    Private Sub ModCategoryChanged()

        CurModDisplayCat = cmbModCats.Items(cmbModCats.SelectedIndex)
        UpdateModsLists()

    End Sub
    Sub UpdateModsLists()

        If MyLibrary Is Nothing Then Exit Sub

        Loading = True
        Loading = False

    End Sub

#End Region

End Class
