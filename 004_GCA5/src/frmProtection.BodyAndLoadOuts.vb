Imports GCA5Engine
Imports C1.Win.C1FlexGrid
Imports GCA5.Interfaces
Imports GCA5.modErrorHandling
Imports GCA5.modColorSchemer

Partial Public Class frmProtection
    Inherits System.Windows.Forms.Form

    'Declarations ------------------------------------------------------------------

    'Event Handlers and Code -------------------------------------------------------

    Public Sub CreateLocationsGrid()
        'PURPOSE: Creates (or recreates) the treegrid listing locations and their stats
        'PARAMETERS: nil
        'RETURNS: nil
        'NOTES: Adapted from frmCharacterSheet.CreateAttackTreeGrid().

        Dim CurrentBodyItem As BodyItem
        Dim CurrentRow As Row
        Dim BodyItemCounter As Integer
        Dim i As Integer
        Dim NewGrouping As Integer
        Dim Prohibit As Boolean = False

        ' Prohibit is True only when autocalc is off and no armour is assigned. In that case the
        ' DR and DB rows below stay editable and unstyled. Otherwise they get the "calculated"
        ' style and are read-only.
        If MyCurrentLoadOut.AlwaysAutoCalcArmor = False Then                'If we don't autocalc armor then
            If MyCurrentLoadOut.ArmorItems.Count = 0 Then                   'If no items have been assigned to this loadout, then
                Prohibit = True                                             'Fix DR values to avoid confusing the user, who expects these values to be auto-calculated.
            End If
        End If

        flexgrid.Font = Me.Font
        flexgrid.Tree.Column = 0
        flexgrid.Tree.Style = TreeStyleFlags.SimpleLeaf

        ' Redraw is off while rows are rebuilt and must be back on before the collapse pass below.
        flexgrid.Redraw = False

        ' With no fixed rows, row 0 is the first body part's node row.
        flexgrid.Rows.Count = 0
        flexgrid.Rows.Fixed = 0


        For BodyItemCounter = 1 To MyCurrentLoadOut.Body.Count Step 1
            CurrentBodyItem = MyCurrentLoadOut.Body.Item(BodyItemCounter)
            ' Each body item produces twelve rows: one node row holding the name, then eleven
            ' detail rows. NewGrouping is always the index of the row about to be added.
            NewGrouping = flexgrid.Rows.Count
            flexgrid.Rows.Add()
            flexgrid(NewGrouping, 0) = CurrentBodyItem.Name
            flexgrid(NewGrouping, 1) = CurrentBodyItem.Name
            ' The name is written to both columns so the merged node row shows it across the full
            ' width.
            CType(flexgrid.Rows(NewGrouping), RowCol).AllowMerging = True
            flexgrid.Rows(NewGrouping).IsNode = True                        'No matter what is really going on after this (i.e. what kind of equipment is selected), we can still be assured that the first row will be a node.
            flexgrid.Rows(NewGrouping).Node.Level = 0                       'Then as the First Level Property is changed appropriately, the rows will become children of the grouping.
            ' Every row of a part, node or detail, carries the same BodyItem in UserData, so a
            ' click on any row resolves to its part.
            CType(flexgrid.Rows(NewGrouping), RowCol).UserData = CurrentBodyItem
            flexgrid.SetCellStyle(NewGrouping, 1, flexgrid.Styles("GrandTotal"))

            'Group
            NewGrouping = flexgrid.Rows.Count
            flexgrid.Rows.Add()
            flexgrid(NewGrouping, 0) = "Group"
            flexgrid(NewGrouping, 1) = CurrentBodyItem.Group
            CType(flexgrid.Rows(NewGrouping), RowCol).UserData = CurrentBodyItem

            'DR
            NewGrouping = flexgrid.Rows.Count
            flexgrid.Rows.Add()
            flexgrid(NewGrouping, 0) = "DR"
            flexgrid(NewGrouping, 1) = CurrentBodyItem.DR
            CType(flexgrid.Rows(NewGrouping), RowCol).UserData = CurrentBodyItem

            If Prohibit = False Then
                flexgrid.SetCellStyle(NewGrouping, 1, flexgrid.Styles("calculated"))
                CType(flexgrid.Rows(NewGrouping), RowCol).AllowEditing = False
            End If

            'DB
            NewGrouping = flexgrid.Rows.Count
            flexgrid.Rows.Add()
            flexgrid(NewGrouping, 0) = "DB"
            flexgrid(NewGrouping, 1) = CurrentBodyItem.DB
            CType(flexgrid.Rows(NewGrouping), RowCol).UserData = CurrentBodyItem

            If Prohibit = False Then
                flexgrid.SetCellStyle(NewGrouping, 1, flexgrid.Styles("calculated"))
                CType(flexgrid.Rows(NewGrouping), RowCol).AllowEditing = False
            End If

            'HP
            NewGrouping = flexgrid.Rows.Count
            flexgrid.Rows.Add()
            flexgrid(NewGrouping, 0) = "HP"
            flexgrid(NewGrouping, 1) = CurrentBodyItem.HP
            CType(flexgrid.Rows(NewGrouping), RowCol).UserData = CurrentBodyItem

            'Display
            NewGrouping = flexgrid.Rows.Count
            flexgrid.Rows.Add()
            flexgrid(NewGrouping, 0) = "Display"
            flexgrid(NewGrouping, 1) = CurrentBodyItem.Display
            CType(flexgrid.Rows(NewGrouping), RowCol).UserData = CurrentBodyItem

            flexgrid.SetCellStyle(NewGrouping, 1, flexgrid.Styles("TrueFalse"))

            'PosX
            NewGrouping = flexgrid.Rows.Count
            flexgrid.Rows.Add()
            flexgrid(NewGrouping, 0) = "X"
            flexgrid(NewGrouping, 1) = CurrentBodyItem.PosX
            CType(flexgrid.Rows(NewGrouping), RowCol).UserData = CurrentBodyItem

            'PosY
            NewGrouping = flexgrid.Rows.Count
            flexgrid.Rows.Add()
            flexgrid(NewGrouping, 0) = "Y"
            flexgrid(NewGrouping, 1) = CurrentBodyItem.PosY
            CType(flexgrid.Rows(NewGrouping), RowCol).UserData = CurrentBodyItem

            'Width
            NewGrouping = flexgrid.Rows.Count
            flexgrid.Rows.Add()
            flexgrid(NewGrouping, 0) = "Width"
            flexgrid(NewGrouping, 1) = CurrentBodyItem.Width
            CType(flexgrid.Rows(NewGrouping), RowCol).UserData = CurrentBodyItem

            'Height
            NewGrouping = flexgrid.Rows.Count
            flexgrid.Rows.Add()
            flexgrid(NewGrouping, 0) = "Height"
            flexgrid(NewGrouping, 1) = CurrentBodyItem.Height
            CType(flexgrid.Rows(NewGrouping), RowCol).UserData = CurrentBodyItem

            'BaseDR
            NewGrouping = flexgrid.Rows.Count
            flexgrid.Rows.Add()
            flexgrid(NewGrouping, 0) = "Base DR"
            flexgrid(NewGrouping, 1) = CurrentBodyItem.BaseDR
            CType(flexgrid.Rows(NewGrouping), RowCol).UserData = CurrentBodyItem

            'BaseDB
            NewGrouping = flexgrid.Rows.Count
            flexgrid.Rows.Add()
            flexgrid(NewGrouping, 0) = "Base DB"
            flexgrid(NewGrouping, 1) = CurrentBodyItem.BaseDB
            CType(flexgrid.Rows(NewGrouping), RowCol).UserData = CurrentBodyItem

            'BaseHP
            NewGrouping = flexgrid.Rows.Count
            flexgrid.Rows.Add()
            flexgrid(NewGrouping, 0) = "Base HP"
            flexgrid(NewGrouping, 1) = CurrentBodyItem.BaseHP
            CType(flexgrid.Rows(NewGrouping), RowCol).UserData = CurrentBodyItem

        Next BodyItemCounter

        ' Column 0 scales with the font. For example, a 9 pt font gives 9 * 12 = 108 pixels.
        ' Column 1 takes the remaining width.
        flexgrid.Cols(0).Width = CInt(Int(Me.Font.Size * 12))
        flexgrid.Cols(1).StarWidth = "*"
        flexgrid.AutoSizeRows()

        flexgrid.Redraw = True

        ' Only node rows carry the Expanded state, so detail rows are skipped. A part whose
        ' Expanded is False starts collapsed.
        For i = 0 To flexgrid.Rows.Count - 1
            CurrentRow = flexgrid.Rows(i)
            If CurrentRow.IsNode Then
                CurrentBodyItem = CType(flexgrid.Rows(i), RowCol).UserData
                If CurrentBodyItem.Expanded = False Then
                    CurrentRow.Node.Collapsed = True
                End If
            End If
        Next

    End Sub

    Public Sub CreateOtherSourcesListings()
        'PURPOSE: Creates list of other character sources that provide body part coverage.
        'PARAMETERS: nil 
        'RETURNS: nil
        Dim i As Integer
        Dim TraitCount As Integer
        Dim MyBIHelper As New BodyItem
        Dim CharLocation As String
        Dim CharDB, CharDR As String
        Dim SpareTrait As GCATrait
        Const NoOtherSourcesText As String = "No additional sources."

        TraitCount = MyChar.Items.Count

        ' Rebuilt on every call, so the list reflects the character's current traits.
        MyOtherSourcesTraits = New Collection

        For i = 1 To TraitCount Step 1
            ' Traits are read from index 1 through Count.
            SpareTrait = MyChar.Items.Item(i)
            If SpareTrait.ItemType <> TraitTypes.Shield Then                                'Skip Shield Traits
                ' A blank "inactive" tag means the trait is active.
                If Trim(SpareTrait.TagItem("inactive")) = "" Then                                'If the trait is not inactive, then
                    CharDR = SpareTrait.TagItem("chardr")
                    If CharDR = "" Then
                        CharDR = SpareTrait.TagItem("dr")                                           'Assume that the "Equip" version just equates to the "DR"
                        If CharDR = "" Then CharDR = "0"
                    End If

                    CharDB = SpareTrait.TagItem("chardb")
                    If CharDB = "" Then
                        CharDB = SpareTrait.TagItem("db")                                           'Assume that the "Equip" version just equates to the "DB"
                        If CharDB = "" Then CharDB = "0"
                    End If

                    ' "charlocation" takes precedence, with "location" as the fallback. Only
                    ' traits that name a location are listed.
                    CharLocation = SpareTrait.TagItem("charlocation")
                    If CharLocation = "" Then
                        CharLocation = SpareTrait.TagItem("location")
                    End If
                    If CharLocation <> "" Then                                                  'If the trait can provide protection, then
                        MyOtherSourcesTraits.Add(SpareTrait)
                    End If
                End If
            End If
        Next i

        lstOtherSources.SuspendLayout()
        lstOtherSources.Items.Clear()

        If MyOtherSourcesTraits.Count > 0 Then
            For Each SpareTrait In MyOtherSourcesTraits
                lstOtherSources.Items.Add(SpareTrait)
            Next SpareTrait
            lstOtherSources.Enabled = True
        Else
            ' A placeholder keeps the list from being empty, and the list is disabled so the
            ' placeholder cannot be picked.
            SpareTrait = New GCATrait
            SpareTrait.ItemType = TraitTypes.Shield
            SpareTrait.Owner = MyChar
            SpareTrait.Name = NoOtherSourcesText
            lstOtherSources.Items.Add(SpareTrait)
            lstOtherSources.Enabled = False
        End If
        lstOtherSources.ResumeLayout()
    End Sub


    Private Sub RefreshBodyParts()
        'PURPOSE: Updates the Body Parts display to show DR and DB of each part.
        Dim TheImageDisplay As usrProtectionPart
        Dim i As Integer
        Dim bip As BodyItem

        If Loading = True Then
            Exit Sub
        End If

        If Refreshing = True Then
            Exit Sub
        End If

        ' The guard is held for the whole loop, so refreshes triggered by setting BodyPart,
        ' Location or Size return early instead of recursing.
        Refreshing = True
        If MyBodyPartDisplays.Count > 0 Then
            For i = 1 To MyCurrentLoadOut.Body.Count
                bip = MyCurrentLoadOut.Body.Item(i)
                If bip.Display = True Then
                    ' Only parts with Display set and a display control keyed by the part's name
                    ' are updated. Other parts are left as they are.
                    If MyBodyPartDisplays.Contains(bip.Name) Then
                        TheImageDisplay = MyBodyPartDisplays.Item(bip.Name)
                        TheImageDisplay.BodyPart = bip

                        TheImageDisplay.IsSelected = False
                        If MyActiveBodyPart IsNot Nothing Then
                            ' Selection is matched by name, not by object, because BodyPart was
                            ' just reassigned from the loadout.
                            If MyActiveBodyPart.Name = bip.Name Then
                                TheImageDisplay.IsSelected = True
                            End If
                        End If

                        If bip.DB = "" OrElse bip.DB = "0" Then
                            TheImageDisplay.ShowDB = False
                        Else
                            TheImageDisplay.ShowDB = True
                        End If

                        ' Stored coordinates are in source-image units and are scaled to the
                        ' panel. For example, PosX 200 at a factor of 0.5 gives 100. CInt rounds
                        ' halves to even, so 2.5 becomes 2.
                        Dim TopLeft As Point = New Point(CInt(bip.PosX * ImageScaleFactor), CInt(bip.PosY * ImageScaleFactor))
                        Dim NewSize As Size = New System.Drawing.Size(CInt(bip.Width * ImageScaleFactor), CInt(bip.Height * ImageScaleFactor))
                        TheImageDisplay.Location = TopLeft
                        TheImageDisplay.Size = NewSize
                    End If
                End If
            Next
        End If
        Refreshing = False
    End Sub


    Private Sub RefreshBody()
        Dim i As Integer

        If Loading = True Then
            Exit Sub
        End If

        If Refreshing = True Then
            Exit Sub
        End If

        Dim OldLayersImage As Image = btnLayers.Image
        If MyCurrentLoadOut.UserOrderedLayers = True Then
            btnLayers.Image = New Bitmap(My.Resources.alpha_16_layers_ticked)
        Else
            btnLayers.Image = New Bitmap(My.Resources.alpha_16_layers)
        End If
        If OldLayersImage IsNot Nothing Then OldLayersImage.Dispose()

        If MyShieldArcLabels.Count > 0 Then
            ' Exactly six arc labels are expected, matched in order to FacingDB(1) through
            ' FacingDB(6).
            For i = 1 To 6
                MyShieldArcLabels.Item(i).text = MyCurrentLoadOut.FacingDB(i)
            Next
        End If

        Dim OldInsetImage As Bitmap = MyInsetImage
        Select Case MyCurrentLoadOut.HexMask
            Case "++++++"                                                                               'Full
                MyInsetImage = New Bitmap(My.Resources.megahex_all)
            Case "-+++--"
                MyInsetImage = New Bitmap(My.Resources.megahex_front)
            Case "++++--"
                MyInsetImage = New Bitmap(My.Resources.megahex_leftarc)
            Case "++++-+"
                MyInsetImage = New Bitmap(My.Resources.megahex_leftarc_back)
            Case "+-----"
                MyInsetImage = New Bitmap(My.Resources.megahex_leftflank)
            Case "+++++-"
                MyInsetImage = New Bitmap(My.Resources.megahex_leftrightarc)
            Case "------"
                MyInsetImage = New Bitmap(My.Resources.megahex_none)
            Case "-----+"
                MyInsetImage = New Bitmap(My.Resources.megahex_rear)
            Case "-++++-"
                MyInsetImage = New Bitmap(My.Resources.megahex_rightarc)
            Case "-+++++"
                MyInsetImage = New Bitmap(My.Resources.megahex_rightarc_back)
            Case "----+-"
                MyInsetImage = New Bitmap(My.Resources.megahex_rightflank)
        End Select
        If OldInsetImage IsNot MyInsetImage Then OldInsetImage.Dispose()

        ' Repaint so the panel draws the new inset image.
        pnlDisplay.Invalidate()

        If MyCurrentLoadOut.OverlappingShieldArcs = True Then
            lblOverlapWarning.Show()
        Else
            lblOverlapWarning.Hide()
        End If

        ' Both flags set, neither set, or exactly one set each need a different message. In the
        ' last branch only one of the two inner tests can be true.
        If MyCurrentLoadOut.ThereAreUnstackedDeflectItems = True AndAlso MyCurrentLoadOut.ThereAreUnstackedFortifyItems = True Then
            lblOverlappingFortify.Text = "There are locations that have overlapping protection from multiple Fortify and Deflect effects. Stacking rules allow only the single best value to apply, so some of that protection was lost."
            lblOverlappingFortify.Visible = True
        ElseIf MyCurrentLoadOut.ThereAreUnstackedDeflectItems = False AndAlso MyCurrentLoadOut.ThereAreUnstackedFortifyItems = False Then
            lblOverlappingFortify.Visible = False
        Else
            If MyCurrentLoadOut.ThereAreUnstackedDeflectItems = True Then
                lblOverlappingFortify.Text = "There are locations that have overlapping protection from multiple Deflect effects. Stacking rules allow only the single best value to apply, so some of that protection was lost."
            End If
            If MyCurrentLoadOut.ThereAreUnstackedFortifyItems = True Then
                lblOverlappingFortify.Text = "There are locations that have overlapping protection from multiple Fortify effects. Stacking rules allow only the single best value to apply, so some of that protection was lost."
            End If
            lblOverlappingFortify.Visible = True
        End If

    End Sub

    Private Sub ChangeHitTable(ByVal NewTable As String)
        'PURPOSE: Applies the Default Hit Location Table to the current loadout 
        'PARAMETERS: NewTable - name of the Hit Location Table to apply
        'RETURNS: Nil
        'NOTES: Used to switch back to the default table when absolutely necessary.
        Dim i As Integer
        Dim rv As HitLocationTable

        If NewTable = "" Then Exit Sub
        ' fail silently if a name is not passed.

        For i = 0 To cmbHitTables.Items.Count - 1
            rv = cmbHitTables.Items(i)
            ' CollectionKey is compared with the lowercased name, so the search ignores the case
            ' of NewTable.
            If rv.CollectionKey = NewTable.ToLower Then
                MyCurrentHitTableName = rv.Name
                rv.CopyTo(MyCurrentLoadOut.HitTable)
                RefreshHitTable()
                Exit For
            End If
        Next i

        ' After a matching Exit For, i still holds the match's index; only a full pass with no
        ' match leaves i equal to Count, and an empty combo does the same, so either case warns.
        If i = cmbHitTables.Items.Count Then
            Notify("No Hit Location Table was found to match '" & NewTable & "'. Please be sure to choose an appropriate table.", Priority.Normal)
        End If

    End Sub

    ''' <summary>
    ''' NewIndex only rules out -1 (no selection); the table itself is taken from SelectedItem.
    ''' </summary>
    Private Sub ChangeHitTable(ByVal NewIndex As Integer)
        'PURPOSE: Chooses new Hit Location Table to apply to current loadout
        'PARAMETERS: NewIndex - NewIndex of the Hit Location Table in the cmbHitTables ComboBox
        'RETURNS: Nil
        Dim BT As HitLocationTable

        If NewIndex < 0 Then Exit Sub
        BT = cmbHitTables.SelectedItem
        MyCurrentHitTableName = BT.Name
        BT.CopyTo(MyCurrentLoadOut.HitTable)
        RefreshHitTable()
    End Sub


    Private Sub RefreshHitTable()
        'PURPOSE: Refreshes the display to present the Hit Location Table to the user.
        'PARAMETERS: None
        'RETURNS: Nil
        Dim i As Integer
        Dim rt As HitLocationTable


        lblBodyType.Text = MyBodyTypeName   'Display the current BodyType Name
        ' The grids are built before Refreshing is raised.
        CreateHitTablesGrids()

        ' Setting SelectedIndex below raises the combo's change event. The flag marks it as a
        ' display update.
        Refreshing = True
        txtHitTableDescription.Text = MyCurrentLoadOut.HitTable.Description

        For i = 0 To cmbHitTables.Items.Count - 1
            rt = cmbHitTables.Items(i)
            If rt.CollectionKey = MyCurrentLoadOut.HitTable.CollectionKey Then
                cmbHitTables.SelectedIndex = i
                Exit For
            End If
        Next i

        ' This always ends with Refreshing False, even if a caller had it True on entry.
        Refreshing = False
    End Sub

    Private Sub ChangeLoadOut(ByVal NewIndex As Integer)
        'PURPOSE: Sets Current Loadout to selected NewIndex
        'PARAMETER: (Integer) NewIndex - a numeric identification of a loadout
        'RETURNS: nil

        If NewIndex < 0 Then Exit Sub

        MyApplicableTraits = New Collection

        ' Index 0 is the all-unassigned entry, which has no place in MyLoadOutsList.
        If NewIndex = 0 Then
            MyCurrentLoadOutName = AllUnassignedItemsText
        Else
            MyCurrentLoadOutName = MyLoadOutsList.Item(NewIndex)                    'First set the current LoadOutName
        End If

        MyCurrentLoadOut = AllMyLoadOuts.Item(MyCurrentLoadOutName)                 'Then set the current LoadOut
        MyBodyTypeName = MyCurrentLoadOut.Body.Name                                 'Name the applicable Body

        ' An embedded image is used as it is; any other image is loaded first.
        If MyCurrentLoadOut.BodyImage.IsEmbedded = True Then
            MySourceImage = MyCurrentLoadOut.BodyImage.Image
            MyBodyImageFile = MyCurrentLoadOut.BodyImage.FullyQualifiedFileName     'Handled by ReloadLoadOutsList now
        Else
            MyCurrentLoadOut.BodyImage.LoadImage()
            MySourceImage = MyCurrentLoadOut.BodyImage.Image
            MyBodyImageFile = MyCurrentLoadOut.BodyImage.FullyQualifiedFileName     'Handled by ReloadLoadOutsList now
        End If

        MyApplicableTraits = MyCurrentLoadOut.AllPossibleArmorItems                 'Find all applicable traits.

        ' Cleared so that no part of the previous loadout stays selected.
        MyActiveBodyPart = Nothing

        Dim BT As HitLocationTable = MyCurrentLoadOut.HitTable                      'Find the current HitTable.
        MyCurrentHitTableName = BT.Name                                       'Set the applicable Table Name

        ' RefreshHitTable sets the body type label and hit table grids, so it needs MyBodyTypeName
        ' and MyCurrentHitTableName set first.
        RefreshHitTable()                                                           'Display the current BodyType, and its accompanying Hit Location Table

        CreateArmorList()                                                           'Create the list of available armor items to show in the Layer Order window
        CreateAvailableBodyTypes()                                                  'Load all Body Types and make the current BodyType the selected BodyType
        CreateAvailableBodyImages()                                                 'Load all body images relating to the current BodyType and load the current image
        CreateActiveShields()                                                       'Create shield arc labels
        CreateBody()                                                                'Create the Body
        CreateLocationsGrid()                                                       'Create the body loc. status grid
        CreateLayersListbox()                                                       'Create the listboxes of assigned and unassigned traits
        RefreshDisplay()                                                            'Create the body parts

        ' The checkbox is set under Refreshing so its change handler can tell this is not a user
        ' toggle.
        Refreshing = True
        If MyCurrentLoadOut.AlwaysAutoCalcArmor = True Then
            chkAutoCalc.Checked = True
        Else
            chkAutoCalc.Checked = False
        End If
        Refreshing = False
        ' Enabled here, then disabled again below for the all-unassigned view. That view also
        ' disables layer ordering and shows the no-autocalc note.
        chkAutoCalc.Enabled = True

        If MyCurrentLoadOutName = AllUnassignedItemsText Then       'AllUnassignedItems context menu
            chkAutoCalc.Enabled = False
            btnLayers.Enabled = False
            lblNoAutocalc.Visible = True
        Else
            btnLayers.Enabled = True
            lblNoAutocalc.Visible = False
        End If

    End Sub

    Private Sub SetDefaultBodyImage()
        'PURPOSE: When a new bodytype is selected, this helps to locate and activate a suitable default image file for it.
        'PARAMETERS: Nil
        'RETURNS: Nil

        Dim FoundIt As Boolean = False
        Dim SpareImageReference As New ImageReference

        ' If the default file is not among the available images, the fresh, empty reference is
        ' used as it is.
        If MyBodyTypeDefaultImageFile <> "" Then
            If MyAvailableBodyImages.Contains(MyBodyTypeDefaultImageFile) Then
                SpareImageReference = MyAvailableBodyImages.Item(MyBodyTypeDefaultImageFile)
                If SpareImageReference.IsEmbedded = False Then
                    Try
                        SpareImageReference.LoadImage()
                    Catch ex As Exception
                    End Try
                End If
            End If
        Else
            ' With no default named, a reference with an empty file name is loaded. Load failures
            ' are ignored and its Image is shown as it is.
            SpareImageReference.FileName = ""
            Try
                SpareImageReference.LoadImage()
            Catch ex As Exception
            End Try
        End If

        MySourceImage = SpareImageReference.Image
        MyBodyImageFile = SpareImageReference.FullyQualifiedFileName       'Handled by ReloadLoadOutsList

        pnlDisplay.Invalidate()
    End Sub

    Public Sub ChangeBodyImage(ByVal BodyImageFile As String)
        'PURPOSE: Changes current BodyImage to BodyImageFile
        'PARAMETER: (String) BodyImageFile : name of the the new BodyImageFile
        'RETURNS: nil
        'MODIFIES: Thie AllLoadOuts.CurrentLoadOut BodyImagePath and Image properties

        'called from User Interface, called from SelectBodyType()

        Dim SpareImageReference As New ImageReference
        SpareImageReference.FileName = BodyImageFile

        ' The current image is cleared before any lookup. If the load below fails, the loadout
        ' keeps the cleared reference and MySourceImage is not changed.
        MyCurrentLoadOut.BodyImage.Clear()
        ' A cached embedded image is used directly and the method returns without loading from
        ' disk.
        If MyImageStore.Contains(SpareImageReference.CollectionKey) Then                    'Lazy loading
            MyCurrentLoadOut.BodyImage = MyImageStore.Item(SpareImageReference.CollectionKey)
            If MyCurrentLoadOut.BodyImage.IsEmbedded = True Then
                MySourceImage = MyCurrentLoadOut.BodyImage.Image
                MyBodyImageFile = MyCurrentLoadOut.BodyImage.FullyQualifiedFileName
                CreateAvailableBodyImages()
                CreateBody()
                pnlDisplay.Invalidate()
                Exit Sub
            End If
        End If

        Try                                                                                 'Lazy loading
            SpareImageReference.LoadImage()
        Catch ex As Exception
        End Try

        ' Only a reference that loaded as embedded is cached and applied.
        If SpareImageReference.IsEmbedded Then
            If MyImageStore.Contains(SpareImageReference.CollectionKey) = False Then MyImageStore.Add(SpareImageReference)      'Lazy loading
            MyCurrentLoadOut.BodyImage = SpareImageReference
            MySourceImage = MyCurrentLoadOut.BodyImage.Image
            MyBodyImageFile = MyCurrentLoadOut.BodyImage.FullyQualifiedFileName
        End If


        CreateAvailableBodyImages()
        CreateBody()
        pnlDisplay.Invalidate()     'Cleaned up a duplicate invalidate() call here too.
    End Sub

    Public Sub ChangeBodyImage(ByVal NewIndex As Integer)
        'PURPOSE: Changes current BodyImage to BodyImageFile
        'PARAMETER: (Integer) NewIndex : Index of the new BodyImageFile
        'RETURNS: nil
        'MODIFIES: MyBodyImageFile  and MySourceImage (both) and MyApplicationLoadOut.BodyImage
        Dim BodyImageReference As ImageReference

        If NewIndex < 0 Then Exit Sub

        ' The combo index starts at 0 while the Collection starts at 1, so index 0 maps to item 1.
        BodyImageReference = MyAvailableBodyImages.Item(NewIndex + 1)
        MyCurrentLoadOut.BodyImage.Clear()                                  'Happens before the image gets actually changed.
        If Not BodyImageReference.IsEmbedded Then
            ' Unlike the string overload, this load has no Try; an exception escapes after
            ' BodyImage has been cleared.
            BodyImageReference.LoadImage()
        End If                                  'Lazy loading
        MyCurrentLoadOut.BodyImage = BodyImageReference                     'Happens when the image gets actually changed.
        MySourceImage = MyCurrentLoadOut.BodyImage.Image
        MyBodyImageFile = MyCurrentLoadOut.BodyImage.FullyQualifiedFileName 'Done by ReloadLoadOutsList
        CreateBody()
        pnlDisplay.Invalidate()
    End Sub

    Public Sub ChangeBodyType(ByVal NewIndex As Integer)
        'PURPOSE: Sets CurrentBodyType equal to BodyType with index NewIndex
        'PARAMETERS: NewIndex  (Integer) Position of new CurrentBodyType in cmbChooseBodyType collection
        Dim ChosenBody As Body
        Dim OldBodyTypeName As String

        If NewIndex < 0 Then Exit Sub

        OldBodyTypeName = MyBodyTypeName
        Me.Cursor = Cursors.WaitCursor                                      'ChangeBodyType is long, allow 
        MyBodyTypeName = cmbBodyTypes.Items(NewIndex)
        ' Cleared so that no image file from the old body type remains before SetDefaultBodyImage
        ' picks one.
        MyBodyImageFile = ""
        ChosenBody = MyBodyStore.Item(MyBodyTypeName)                           'Fetch the current BodyType from the allbodytypes store.

        ChosenBody.CopyTo(MyCurrentLoadOut.Body)

        ' The hit table follows the body type only when the current table is named after the old
        ' type (case-insensitive) and the type really changes. A table the user chose under
        ' another name stays in place.
        If OldBodyTypeName.ToLower = MyCurrentHitTableName.ToLower Then        'if the current HitTable has the same name as the old bodytype,
            If OldBodyTypeName <> MyBodyTypeName Then
                ' If no table carries the new type's name, ChangeHitTable warns and the loadout
                ' keeps its current table.
                ChangeHitTable(MyBodyTypeName)      'if the current HitTable has the same name as the old bodytype,
            End If                                  'and we're actually changing bodytypes, then the current hit table goes too.
        End If


        ' Recalculate before the grid and layers are rebuilt, so they show DR and DB for the new
        ' body rather than the old one.
        MyCurrentLoadOut.Calculate()                                        'Make sure that the loadout calculates a new DR and DB for after a new body is selected
        ' This must run before SetDefaultBodyImage, which looks the default file up in
        ' MyAvailableBodyImages.
        CreateAvailableBodyImages()                                         'Now that the body type has changed, fetch all body images (file names and fully qualified file names) that are available for this body type.
        SetDefaultBodyImage()                                               'Set the presentation image to the bodytype's default
        CreateBody()                                                        'and display the new BodyType withits picture
        CreateLocationsGrid()                                               'and display the master listing of body locations
        CreateLayersListbox()                                               'Redisplay the layers listboxes because the possibilities for applicability may have just changed
        RefreshDisplay()                                                    'Connect the body locations to the listings of body locations
        Me.Cursor = Cursors.Default                                         'All done!
    End Sub

End Class
