Imports GCA5Engine

Partial Public Class frmProtection
    Inherits System.Windows.Forms.Form

#Region "Member Variables"

#Region "Protection properties"
    ' to generate a whole stream of SelectedIndexChanged events when lists got populated.
    'A compression factor for the images (Shrink all the images down to 90% on the Y axis and
    'X axis(Width and Height of the images, 90% of the top and left offsets
    'Loadout items

    ' processing.

#End Region

    'In order to speed up load times, we keep track of images as archives are added and we import them.
#End Region

    Private Sub CreateAvailableBodyImages()
        'Get the list of body images from the library.  Go through the character's image store
        'Get rid of any duplicates.  Could use filename but that offers the danger that
        'as a user I may have my own version of an image of my own that I use instead.
        'this would be a common occurance with reshaded images.  I could, of course, force the
        ' filename to be based on the name of the combination of torso and armor style.

        ' to test for an image, loop through the store array list and test for identical
        ' filenames.

        MyAvailableBodyImages = New Collection
        '20120619 Adding an empty ref so there's always an item available
        Dim tmpImageRef As ImageReference = New ImageReference
        Dim tmpImageFound As Boolean
        tmpImageRef.FileName = ""
        ' The blank entry goes in first, so the combo always has at least one item and index 0 is
        ' always valid.
        MyAvailableBodyImages.Add(tmpImageRef, tmpImageRef.CollectionKey)

        'Add any from the library
        MyBodyTypeDefaultImageFile = ""

        For Each BI As BodyImage In MyChar.Library.BodyImageReferences
            If BI.BodyType.ToLower = MyBodyTypeName.ToLower Then
                tmpImageRef = New ImageReference
                tmpImageRef.FileName = BI.FileName
                ' Only the first library image for this body type becomes the default. Later
                ' matches do not replace it.
                If MyBodyTypeDefaultImageFile = "" Then MyBodyTypeDefaultImageFile = tmpImageRef.CollectionKey
                ' Duplicates are found by CollectionKey, and the first source wins. The library
                ' comes first, then the character's archive, then the main store, so this loop
                ' order sets precedence.
                If Not MyAvailableBodyImages.Contains(tmpImageRef.CollectionKey) Then
                    MyAvailableBodyImages.Add(tmpImageRef, tmpImageRef.CollectionKey)
                End If

            End If
        Next

        'Add any my character has archived
        Dim tmp As ImageReference
        For Each tmp In MyChar.BodyImageStore
            If Not MyAvailableBodyImages.Contains(tmp.CollectionKey) Then
                tmpImageRef = New ImageReference
                tmp.CopyTo(tmpImageRef)
                MyAvailableBodyImages.Add(tmpImageRef, tmpImageRef.CollectionKey)
            End If
        Next

        'Add the ones in the main image store.
        For Each tmp In MyImageStore
            If Not MyAvailableBodyImages.Contains(tmp.CollectionKey) Then
                ' Main-store entries are added as the same objects held by MyImageStore, unlike
                ' the character-archive entries above, which go through CopyTo into new
                ' references.
                MyAvailableBodyImages.Add(tmp, tmp.CollectionKey)
            End If
        Next

        'Now the file names are unique, we can show them to the user and let them choose.
        If MyBodyImageFile = "" Then
            ' This must run before the matching loop, so the default it picks can be found and
            ' selected.
            SetDefaultBodyImage()
        End If
        Dim SelectedIndex As Integer = 0
        tmpImageFound = False
        cmbBodyImages.DisplayMember = "NoPathFilename"
        cmbBodyImages.SuspendLayout()
        cmbBodyImages.Items.Clear()
        For Each tmpImageRef In MyAvailableBodyImages
            cmbBodyImages.Items.Add(tmpImageRef)
            ' The comparison ignores case. With no match, SelectedIndex stays 0.
            If MyBodyImageFile.ToLower = tmpImageRef.FullyQualifiedFileName.ToLower Then
                SelectedIndex = cmbBodyImages.Items.IndexOf(tmpImageRef)
                tmpImageFound = True
            End If
        Next
        cmbBodyImages.ResumeLayout()
        ' Refreshing is set so the programmatic selection is ignored by the change handlers.
        Refreshing = True
        If cmbBodyImages.Items.Count > 0 Then
            ' Show MyBodyImageFile...
            cmbBodyImages.SelectedIndex = SelectedIndex
        End If
        Refreshing = False
        If Not tmpImageFound Then
            Try
                If MyBodyImageFile <> "" Then
                    tmpImageRef = New ImageReference
                    tmpImageRef.FileName = MyBodyImageFile
                    cmbBodyImages.Items.Insert(0, tmpImageRef)
                    ' The Collection is 1-based, so Before:=1 puts the file first and keeps it in
                    ' line with the combo entry inserted at index 0. A duplicate key makes Add
                    ' throw, and the Catch below reports it.
                    MyAvailableBodyImages.Add(tmpImageRef, tmpImageRef.CollectionKey, 1)
                End If
            Catch ex As Exception
                modUIAssistance.Notify("CreateAvailableBodyImages: " & Err.Number & ": " & _
                 ex.Message & vbCrLf & "Stack Trace: " & vbCrLf & ex.StackTrace)
            End Try
            Refreshing = True
            ' Index 0 is the inserted file. If MyBodyImageFile was empty, nothing was inserted and
            ' index 0 is the blank entry.
            cmbBodyImages.SelectedIndex = 0
            Refreshing = False
        End If
    End Sub

    Private Sub CreateMyProtectionWindow()
        ' Without a character there is nothing to list, so all fields stay as they were.
        If MyChar Is Nothing Then
            Exit Sub
        End If
        MyDRBonus = 0
        MyDBBonus = 0
        Dim Iterator As Integer
        Iterator = MyChar.ItemPositionByNameAndExt("DB", 1, 0)
        If Iterator > 0 Then
            ' A position of 0 or less means no such trait, so the bonus stays 0. The score tag is
            ' converted implicitly to Integer, so non-numeric text throws.
            MyDBBonus = MyChar.Items(Iterator).TagItem("score")
        End If
        Iterator = MyChar.ItemPositionByNameAndExt("DR", 1, 0)
        If Iterator > 0 Then
            MyDRBonus = MyChar.Items(Iterator).TagItem("score")
        End If
        MyOtherDR = MyChar.OtherDR
        MyOtherDB = MyChar.OtherDB
        MyParryBonus = 0
        MyBlockBonus = 0
        Iterator = MyChar.ItemPositionByNameAndExt("Parry", 1, 0)
        If Iterator > 0 Then
            MyParryBonus = MyChar.Items(Iterator).TagItem("score")
        End If
        Iterator = MyChar.ItemPositionByNameAndExt("Block", 1, 0)
        If Iterator > 0 Then
            MyBlockBonus = MyChar.Items(Iterator).TagItem("score")
        End If

        'Added Jun 2 2011 still need to verify the Parry and Block
        'traits afgain and again...
        MyParryTrait = MyChar.Items("K" & MyChar.ParryIDKey)
        MyBlockTrait = MyChar.Items("K" & MyChar.BlockIDKey)


        cmbParry.DisplayMember = "ToParryString"
        cmbBlock.DisplayMember = "ToBlockString"

        Dim ParriesIndex As Integer = 0
        Dim BlocksIndex As Integer = 0
        cmbParry.SuspendLayout()
        cmbBlock.SuspendLayout()
        cmbParry.Items.Clear()
        cmbBlock.Items.Clear()
        ' Items is 1-based. A trait with both parryat and blockat is listed in both combos.
        For Iterator = 1 To MyChar.Items.Count
            If MyChar.Items(Iterator).TagItem("parryat") <> "" Then
                cmbParry.Items.Add(MyChar.Items(Iterator))
                If Not MyParryTrait Is Nothing Then
                    If MyChar.Items(Iterator).IDKey = MyParryTrait.IDKey Then
                        ParriesIndex = cmbParry.Items.IndexOf(MyChar.Items(Iterator))
                    End If
                End If
            End If
            If MyChar.Items(Iterator).TagItem("blockat") <> "" Then
                cmbBlock.Items.Add(MyChar.Items(Iterator))
                If Not MyBlockTrait Is Nothing Then
                    If MyChar.Items(Iterator).IDKey = MyBlockTrait.IDKey Then
                        BlocksIndex = cmbBlock.Items.IndexOf(MyChar.Items(Iterator))
                    End If
                End If
            End If
        Next
        cmbParry.ResumeLayout()
        cmbBlock.ResumeLayout()
        Refreshing = True
        ' If the chosen trait is not listed, index 0 is selected.
        If cmbParry.Items.Count > 0 Then
            cmbParry.SelectedIndex = ParriesIndex
        End If
        If cmbBlock.Items.Count > 0 Then
            cmbBlock.SelectedIndex = BlocksIndex
        End If
        Refreshing = False
        ' Body types are built last, after the parry and block lists are filled.
        CreateAvailableBodyTypes()

    End Sub

    ''' <summary>
    ''' Populate the combob with the hit tables.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CreateHitTablesCombo()
        Dim tmpHitTable As GCA5Engine.HitLocationTable
        Dim SelectedIndex As Integer = 0
        Dim SelectedTableFound As Boolean = False
        'Locate the desired hit table.
        cmbHitTables.DisplayMember = "Name"
        cmbHitTables.Sorted = True ' Probably don't need this permanently
        cmbHitTables.SuspendLayout()
        cmbHitTables.Items.Clear()
        For Each tmpHitTable In AllMyHitTables
            cmbHitTables.Items.Add(tmpHitTable)
            ' Table names are compared without regard to case.
            If MyCurrentHitTableName.ToLower = tmpHitTable.Name.ToLower Then
                SelectedIndex = cmbHitTables.Items.IndexOf(tmpHitTable)
                SelectedTableFound = True
            End If
        Next
        cmbHitTables.ResumeLayout()
        Refreshing = True
        If cmbHitTables.Items.Count > 0 Then
            'Select the proper hit table.
            cmbHitTables.SelectedIndex = SelectedIndex
            ' The description is filled here directly, since the selection above is made while
            ' Refreshing is True.
            txtHitTableDescription.Text = CType(cmbHitTables.SelectedItem, GCA5Engine.HitLocationTable).Description
        End If
        Refreshing = False

    End Sub

    Private Sub GatherAllMyHitTables()
        ' AllMyHitTables must already exist. It is emptied and rebuilt from copies, so edits in
        ' this form do not touch library tables.
        AllMyHitTables.Clear()
        'Create my current hit table.
        For Each tmpHitTable As GCA5Engine.HitLocationTable In MyChar.Library.HitTables
            Dim tmpCopyHitTable As HitLocationTable = New GCA5Engine.HitLocationTable
            tmpHitTable.CopyTo(tmpCopyHitTable)
            ' Among library tables with the same key, the later one replaces the earlier, so the
            ' last one wins.
            If AllMyHitTables.Contains(tmpCopyHitTable.CollectionKey) Then AllMyHitTables.Remove(tmpCopyHitTable.CollectionKey)
            AllMyHitTables.Add(tmpCopyHitTable, tmpCopyHitTable.CollectionKey)
        Next
        'Ok, the standard hit tables are copied to our hit tables...now add the hit 
        'tables from the loadouts, except for the AllUnAssigned load out of course.
        For Each tmpLoadOut As GCA5Engine.LoadOut In AllMyLoadOuts
            ' The unassigned loadout is skipped.
            If tmpLoadOut.Name <> GCA5Engine.modConstants.AllUnassignedItemsText Then
                Dim tmpHitTable As GCA5Engine.HitLocationTable = tmpLoadOut.HitTable
                '20100126 Copy instead to make sure direct manipulation via the forms doesn't do something really nasty.
                Dim tmpCopyHitTable As HitLocationTable = New GCA5Engine.HitLocationTable
                tmpHitTable.CopyTo(tmpCopyHitTable)
                ' Library tables were added first, so a loadout table whose key is already present
                ' is dropped and the library copy wins.
                If Not AllMyHitTables.Contains(tmpCopyHitTable.CollectionKey) Then
                    AllMyHitTables.Add(tmpCopyHitTable, tmpCopyHitTable.CollectionKey)
                End If
            End If
        Next
    End Sub

    Private Sub GatherAllMyLoadOuts()
        'Well, it must have changed...now we need to get a list of the loadouts to
        'put in our combo box
        MyLoadOutsList = New GCA5Engine.SortedStringCollection

        For Iterator = 1 To MyChar.LoadOuts.Count
            ' The name serves as both value and key, so loadouts are handled in sorted name order.
            MyLoadOutsList.Add(MyChar.LoadOuts.Item(Iterator).Name, MyChar.LoadOuts.Item(Iterator).Name)
        Next

        'Make a copy of the current set of loadouts.
        AllMyLoadOuts = New GCA5Engine.LoadOutManager(MyChar)

        Dim tmp As GCA5Engine.LoadOut
        Dim tmpCopy As GCA5Engine.LoadOut

        'Copy all the loadouts into the 
        'temp location
        For Iterator = 1 To MyLoadOutsList.Count
            Dim CurKey As String = MyLoadOutsList.Item(Iterator)
            tmp = New GCA5Engine.LoadOut
            ' The loadout is copied, so changes in this window work on the copy, not on
            ' MyChar.LoadOuts.
            MyChar.LoadOuts.Item(CurKey).CopyTo(tmp)
            ' A loadout with no body gets the character's default body type. The default image is
            ' only added when the image is also empty.
            If tmp.Body.Name = "" Then
                tmp.Body.Name = MyChar.DefaultBodyType
                If tmp.BodyImage.FileName = "" Then
                    'I should check and only set this if the character's body type is the same
                    ' as the tmp body type, but we know it is...so just set it.
                    MyChar.DefaultBodyImage.CopyTo(tmp.BodyImage)
                End If
            End If
            AllMyLoadOuts.Add(tmp)
            tmp.Calculate()
        Next

        'Now, run through the auto calc to make sure we have the current settings for armor and all.
        Dim NewLOKey As String = GCA5Engine.modConstants.AllUnassignedItemsText
        ' An existing unassigned loadout is reused. Otherwise one is built from the character's
        ' default body, image and hit table.
        If AllMyLoadOuts.Contains(NewLOKey) Then
            tmpCopy = AllMyLoadOuts.Item(NewLOKey)
        Else
            tmpCopy = New LoadOut(NewLOKey, MyChar)
            MyChar.DefaultBody.CopyTo(tmpCopy.Body)
            MyChar.DefaultBodyImage.CopyTo(tmpCopy.BodyImage)
            MyChar.DefaultHitTable.CopyTo(tmpCopy.HitTable)
            AllMyLoadOuts.Add(tmpCopy)
            tmpCopy.Calculate()
        End If

        '20130709 Problem with disappearing unassigned items
        Dim AllMyArmorItems As SortedTraitCollection = New SortedTraitCollection
        AllMyArmorItems = MyChar.ItemsByType(TraitTypes.Armor)
        '20130803 changed to use iterators
        Dim tmpGCATrait As GCA5Engine.GCATrait
        For Iterator = 1 To AllMyArmorItems.Count
            tmpGCATrait = AllMyArmorItems(Iterator)
            ' Armor not held by any loadout goes into the unassigned loadout.
            If Not AllMyLoadOuts.ItemIsInALoadOut(tmpGCATrait) Then
                tmpCopy.Items.Add(tmpGCATrait)
            End If
        Next ' for each MyArmorItem

        'And build those collections of covering items.
        Dim AllMyOtherArmorItems As Collection = tmpCopy.AllPossibleArmorItems
        '20130803 added a check for shields...
        For Iterator = 1 To AllMyOtherArmorItems.Count
            tmpGCATrait = AllMyOtherArmorItems(Iterator)
            ' Only items with chardr or chardb qualify. One item can be both armor (aa) and shield
            ' (shieldarc).
            If tmpGCATrait.TagItem("chardr") <> "" OrElse tmpGCATrait.TagItem("chardb") <> "" Then
                If tmpGCATrait.TagItem("aa") <> "" Then
                    tmpCopy.ArmorItems.Add(tmpGCATrait)
                End If
                If tmpGCATrait.TagItem("shieldarc") <> "" Then
                    tmpCopy.ShieldItems.Add(tmpGCATrait)
                    ' The arc is keyed by the trait's CollectionKey, so the same trait added twice
                    ' would throw.
                    tmpCopy.ShieldArcs.Add(tmpGCATrait.TagItem("shieldarc"), tmpGCATrait.CollectionKey)
                End If
            End If
        Next

        ' The rebuild runs only when there is something to rebuild.
        If tmpCopy.ArmorItems.Count > 0 Then tmpCopy.RebuildActiveArmorParts()
        '20130813 Add the shields to the mix
        If tmpCopy.ShieldItems.Count > 0 Then tmpCopy.RebuildActiveShields()

        MyCurrentLoadOutName = MyChar.CurrentLoadOut
        If MyCurrentLoadOutName = "" Then
            MyCurrentLoadOutName = GCA5Engine.modConstants.AllUnassignedItemsText
        End If
        ' The selection falls back to the unassigned loadout when the character has no current
        ' loadout or its name is no longer present.
        If Not AllMyLoadOuts.Contains(MyCurrentLoadOutName) Then
            MyCurrentLoadOutName = GCA5Engine.modConstants.AllUnassignedItemsText
        End If
    End Sub

    ''' <summary>
    ''' Fill the loadout listbox, set the current loadout if appropriate
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CreateLoadOutsListBox()
        'Ok, now populate the CmbLoadOut control

        Refreshing = True 'Don't bother about change events.
        cmbLoadOuts.Items.Clear()
        cmbLoadOuts.SuspendLayout() '20100101 Suspend the layout
        Dim SelectedIndex As Integer = 0
        ' The unassigned entry takes combo index 0, so loadout i of the 1-based MyLoadOutsList
        ' sits at combo index i. If nothing matches, index 0, the unassigned entry, stays
        ' selected.
        cmbLoadOuts.Items.Add(GCA5Engine.modConstants.AllUnassignedItemsText)
        For Iterator = 1 To MyLoadOutsList.Count
            cmbLoadOuts.Items.Add(MyLoadOutsList.Item(Iterator))
            If MyLoadOutsList.Item(Iterator) = MyCurrentLoadOutName Then
                SelectedIndex = Iterator
            End If
        Next
        cmbLoadOuts.ResumeLayout() ' 20100101 re-instate the ability to draw
        Refreshing = False
        ' Refreshing is cleared before this selection, so unlike the other lists the
        ' selection-change handling runs here.
        cmbLoadOuts.SelectedIndex = SelectedIndex
    End Sub

    Private Sub CreateBody()

        Dim tmp As GCA5Engine.BodyItem
        Dim Iterator As Integer

        Dim b_ReadOnly As Boolean = False
        ' Refreshing covers the clearing of the old boxes so their removal raises no handled
        ' changes.
        Refreshing = True ' Stop the events
        If Not MyBodyPartDisplays Is Nothing Then
            For Each OldBox As usrProtectionPart In MyBodyPartDisplays
                RemoveHandler OldBox.ValueChanged, AddressOf BoxValueChanged
                RemoveHandler OldBox.LocationChanged, AddressOf BoxLocationChanged
                RemoveHandler OldBox.SizeChanged, AddressOf BoxSizeChanged
                RemoveHandler OldBox.Clicked, AddressOf BoxClicked
                RemoveHandler OldBox.Enter, AddressOf BoxEnter
                OldBox.Dispose()
            Next
        End If
        pnlDisplay.Controls.Clear()
        pnlDisplay.SuspendLayout()
        Refreshing = False

        ' Boxes are flagged only when auto-calc is off and the loadout has no armor items.
        If Not MyCurrentLoadOut.AlwaysAutoCalcArmor Then
            If MyCurrentLoadOut.ArmorItems.Count = 0 Then
                b_ReadOnly = True
            End If
        End If

        MyBodyPartDisplays = New Collection
        For Iterator = 1 To MyCurrentLoadOut.Body.Count
            tmp = MyCurrentLoadOut.Body.Item(Iterator)
            If tmp.Display Then ' avoid rendering non-display parts
                Dim BoxEntry As New usrProtectionPart ' The box control
                pnlDisplay.Controls.Add(BoxEntry)
                ' Boxes are keyed by body-part name, so two displayed parts with the same name
                ' make Add throw.
                MyBodyPartDisplays.Add(BoxEntry, tmp.Name)
                'Size the box and place it.
                BoxEntry.Enabled = True
                BoxEntry.Visible = True
                ' To accomodate the scale we need to multiply by the scale factor.
                Dim ItemLocation As New Point(tmp.PosX * ImageScaleFactor, tmp.PosY * ImageScaleFactor)
                Dim ItemSize As Size = New Size(tmp.Width * ImageScaleFactor, tmp.Height * ImageScaleFactor)
                BoxEntry.ScaleFactor = ImageScaleFactor
                BoxEntry.Location = ItemLocation
                BoxEntry.Size = ItemSize
                BoxEntry.BodyPart = tmp
                BoxEntry.Editable = b_ReadOnly
                ' DB is hidden only for an empty value or the literal "0". Any other text, such as
                ' "0.0", still shows.
                If tmp.DB = "" Or tmp.DB = "0" Then
                    BoxEntry.ShowDB = False
                End If

                AddHandler BoxEntry.ValueChanged, AddressOf BoxValueChanged
                AddHandler BoxEntry.LocationChanged, AddressOf BoxLocationChanged
                AddHandler BoxEntry.SizeChanged, AddressOf BoxSizeChanged
                AddHandler BoxEntry.Clicked, AddressOf BoxClicked
                AddHandler BoxEntry.Enter, AddressOf BoxEnter

            End If
        Next


        pnlDisplay.ResumeLayout()
        RefreshBodyParts()
    End Sub

    Public Sub CreateHitTablesGrids()
        'Use flexHitTable. to set up the hit table Each value stored
        'From left to right in the hitlocationrow is stored in the 
        'flex gridStarts with roll 
        'on down.
        'The array is in order corresponding to roll, not tableorder, so.
        'naturally we should iterate backwards...or pull the dang roll number.
        'out of there.
        'The dice can be ours for remapping, though.
        '20120426 This version will be using the C1Flex control instead of the gridview.


        'Set the font
        flexHitTable.Font = Me.Font
        ' Row 0 is the header, so data fills rows 1 to n in the order Lines yields them.
        flexHitTable.Rows.Count = MyCurrentLoadOut.HitTable.Lines.Count + 1

        Dim i As Integer = 0
        Dim tmpHitLine As GCA5Engine.HitLocationLine
        'Now go line by line and add format for each line.
        For Each tmpHitLine In MyCurrentLoadOut.HitTable.Lines()
            i += 1
            '20130610 Ooops, we were printing the wrong things.
            'Amazing it was even visible under previous skins, which is how we caught this.
            flexHitTable(i, 0) = tmpHitLine.Roll
            flexHitTable(i, 1) = tmpHitLine.Location
            flexHitTable(i, 2) = tmpHitLine.Penalty
            flexHitTable(i, 3) = tmpHitLine.Notes


            'Set the color of the rows based on whether it's odd or even.
            'Also, try to set the styles based on what's defined in the stylerules.
            If i Mod 2 = 0 Then
                ' Even data rows get the Alternate style and odd rows get Normal.
                flexHitTable.Rows(i).Style = flexHitTable.Styles("Alternate")
            Else
                'Give any that are not alternating the first is set to the default style.
                flexHitTable.Rows(i).Style = flexHitTable.Styles("Normal")
            End If
        Next

        ' Width is the font size times 6, truncated. For example, 8.25 points gives 49.5, which
        ' becomes 49.
        flexHitTable.Cols(0).Width = Int((Me.Font.Size * 6))
        '20130611 Just want to get the notes some room!
        flexHitTable.Cols(1).StarWidth = "*"
        flexHitTable.Cols(2).Width = Int((Me.Font.Size * 6))
        flexHitTable.Cols(3).Width = Int((Me.Font.Size * 6))
        flexHitTable.AutoSizeRows()


        'Set the font
        flexHitNotes.Font = Me.Font
        ' As above, row 0 is the header and notes fill rows 1 to n.
        flexHitNotes.Rows.Count = MyCurrentLoadOut.HitTable.Notes.Count + 1

        i = 0

        Dim tmpNote As GCA5Engine.HitLocationNote
        'Now go line by line and add format for each line.
        For Each tmpNote In MyCurrentLoadOut.HitTable.Notes()
            i += 1
            flexHitNotes(i, 0) = tmpNote.Key
            flexHitNotes(i, 1) = tmpNote.Value


            'Set the color of the rows based on whether it's odd or even.
            'Also, try to set the styles based on what's defined in the stylerules.
            If i Mod 2 = 0 Then
                flexHitNotes.Rows(i).Style = flexHitNotes.Styles("Alternate")
            Else
                'Give any that are not alternating the first is set to the default style.
                flexHitNotes.Rows(i).Style = flexHitNotes.Styles("Normal")
            End If
        Next

        flexHitNotes.Cols(0).Width = Int((Me.Font.Size * 6))
        '20130611 Just want to get the notes some room!
        flexHitNotes.Cols(1).StarWidth = "*"
        flexHitNotes.AutoSizeRows()


    End Sub

End Class
