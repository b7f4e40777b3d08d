' Holds the state and helper routines for the protection window, where a character's body
' locations, armor layers and body image are shown for the current loadout. Fields keep the
' current loadout, the stores of bodies, hit tables and images, the body-part display controls,
' and list column layouts. Most helpers change the current loadout, call its Calculate or Rebuild
' methods, and then refresh the body display, locations grid or layers list, in that order, so the
' controls show the new values. When Refreshing is True, description edits are ignored.
Option Explicit On

Imports GCA5Engine
Imports System.Drawing.Drawing2D

Partial Public Class frmProtection
    Inherits System.Windows.Forms.Form

    Private MyParryTrait As New GCATrait
    Private MyBlockTrait As New GCATrait
    ''' <summary>
    ''' Keyed by each hit table's CollectionKey; ChangeHitTableDescription looks up the current
    ''' loadout's table by that key, so the key must be present.
    ''' </summary>
    Private AllMyHitTables As New Collection
    ''' <summary>
    ''' While False, ScaleBody does nothing and pnlDisplay keeps its current size.
    ''' </summary>
    Private ImageScaling As Boolean = False
    Private Loading As Boolean = False
    Private MyAvailableBodyImages As New Collection
    ''' <summary>
    ''' Checked by the description handlers so that control updates made while repopulating the form
    ''' are not written back into the body or hit table.
    ''' </summary>
    Private Refreshing As Boolean = False
    ''' <summary>
    ''' Ratio of the scaled display width to the source image width, set by ScaleBody; a 600 px wide
    ''' image shown 300 px wide gives 0.5.
    ''' </summary>
    Private ImageScaleFactor As Double = 1
    ''' <summary>
    ''' Copies of library bodies plus any body types found only in loadouts, keyed by CollectionKey
    ''' and filled by GatherMyBodyStore.
    ''' </summary>
    Private MyBodyStore As New Collection
    Private MyLoadOutsList As New SortedStringCollection
    Private MyBodyTypeDefaultImageFile As String = ""
    Private MyCurrentLoadOutName As String = ""
    Private MyCurrentLoadOut As New LoadOut
    Private MyApplicableTraits As New Collection
    Private MyOtherSourcesTraits As New Collection
    ''' <summary>
    ''' The aspect ratio of this bitmap drives both ScaleBody and PaintBodyImage.
    ''' </summary>
    Private MySourceImage As New Bitmap(My.Resources.image_body_locations_small)
    Private MyInsetImage As New Bitmap(My.Resources.megahex_none)
    Private MyShieldArcLabels As New Collection
    ''' <summary>
    ''' Keyed by body part name; the hilite loops look parts up with BodyItem.Name.
    ''' </summary>
    Private MyBodyPartDisplays As New Collection
    Private m_MouseDown As Boolean = False
    Private m_MouseDownX As Integer = 0
    Private m_MouseDownY As Integer = 0
    Private m_ActionPerformed As Boolean = False
    Private IconColLeft As Integer = 0
    Private IconColWidth As Integer = 24
    Private CaptionHeight As Integer = 0
    ''' <summary>
    ''' Arrays declared with an upper bound of 2 hold three entries, indexes 0 to 2.
    ''' </summary>
    Private ColLefts(2) As Integer
    Private ColWidths(2) As Integer
    Private OtherColLefts(2) As Integer
    Private OtherColWidths(2) As Integer
    Private LayersIconColLeft As Integer = 0
    Private LayersIconColWidth As Integer = 24
    Private LayersCaptionHeight As Integer = 0
    Private LayersColLefts(2) As Integer
    Private LayersColWidths(2) As Integer
    ''' <summary>
    ''' Cleared and rebuilt by GatherMyImageStore.
    ''' </summary>
    Public MyImageStore As New ImageStore

    Public Sub New()
        ' Canceled starts True, so the form counts as canceled unless later code clears it.
        Canceled = True
        InitializeComponent()
        ' The style can only be added after InitializeComponent has created flexgrid; it gives
        ' cells marked "calculated" a LavenderBlush background with black text.
        flexgrid.Styles.Add("calculated").BackColor = Color.LavenderBlush
        flexgrid.Styles("calculated").ForeColor = Color.Black
    End Sub

    ''' <summary>
    ''' Lets the user pick one other loadout and copies its body, meaning the location data, into
    ''' the current loadout. The current body's name and description are kept. The loadout is then
    ''' recalculated and the body types, body, locations grid and display are rebuilt in that order.
    ''' </summary>
    Private Sub ImportLocationInfo()
        Dim RecallLoadOut As String = ""
        Dim RecallLoadOutDescr As String = ""
        Dim Sources As New Collection
        Dim ListItem As ChooseListItem
        Dim SourceLoadOut As Integer = 0
        Dim Choose As New DialogOptions_Choose

        Choose.ListItems = New Collection
        For ctr As Integer = 1 To AllMyLoadOuts.Count
            ' The current loadout is left out so it cannot be copied onto itself.
            If MyCurrentLoadOutName = AllMyLoadOuts(ctr).Name Then Continue For
            ListItem = New ChooseListItem
            ListItem.DisplayName = AllMyLoadOuts(ctr).Name
            ListItem.Name = ListItem.DisplayName
            ' Holds the 1-based position in AllMyLoadOuts, so the chosen item can be mapped back
            ' to its loadout after the dialog closes.
            ListItem.SourceIndex = ctr
            ListItem.SourceObject = AllMyLoadOuts(ctr)
            Sources.Add(ListItem)
        Next

        Choose.FormTitle = "Copy Location Data"
        Choose.FormExplainer = "Select the Loadout from which to copy the location information."
        Choose.ListItems = Sources
        Choose.SelectByNumberOrByCost = DialogOptions_Choose.SelectBy.Number
        Choose.MinNumber = 1
        Choose.MaxNumber = 1
        frmChoose.Options = Choose
        frmChoose.Font = frmMain.DisplayConfig.DisplayFont
        frmChoose.ShowDialog(frmMain)
        ' The dialog writes the selection and WasCanceled into its Options, so the object is read
        ' back before the form is closed.
        Choose = frmChoose.Options
        frmChoose.Close()
        If Choose.WasCanceled Then Return

        ' MaxNumber of 1 allows at most one selection; the first selected item found is used.
        For Each ListItem In Sources
            If ListItem.Selected Then
                SourceLoadOut = ListItem.SourceIndex
                Exit For
            End If
        Next

        ' CopyTo overwrites the target's name and description, so both are saved here and restored
        ' after the copy.
        RecallLoadOut = MyCurrentLoadOut.Body.Name
        RecallLoadOutDescr = MyCurrentLoadOut.Body.Description
        AllMyLoadOuts(SourceLoadOut).Body.CopyTo(MyCurrentLoadOut.Body)
        MyCurrentLoadOut.Body.Name = RecallLoadOut
        MyCurrentLoadOut.Body.Description = RecallLoadOutDescr

        ' Calculate runs before the rebuilds so the new controls show values derived from the
        ' copied locations.
        MyCurrentLoadOut.Calculate()
        CreateAvailableBodyTypes()
        CreateBody()
        CreateLocationsGrid()
        RefreshDisplay()
    End Sub
    ''' <summary>
    ''' Shows the save-body dialog, prefilled with the main form's custom book file, the body image
    ''' file and the current body. The chosen file is stored back on the main form only when the
    ''' dialog is not canceled, so the next save starts from that file.
    ''' </summary>
    Private Sub SaveBodyToFile()
        Dim aDialog As New frmSaveBody

        Me.Cursor = Cursors.WaitCursor
        aDialog.Hide()
        aDialog.Font = frmMain.DisplayConfig.DisplayFont
        aDialog.DestinationFile = frmMain.MyCustomBook
        aDialog.BodyImageFile = MyBodyImageFile
        aDialog.Body = MyCurrentLoadOut.Body
        Me.Cursor = Cursors.Default
        aDialog.ShowDialog(frmMain)
        If Not aDialog.Canceled Then frmMain.MyCustomBook = aDialog.DestinationFile
        aDialog.Dispose()
    End Sub
    ''' <summary>
    ''' Builds the list of layers for the ordering dialog. It starts from the saved user order when
    ''' one exists, then appends, keyed by CollectionKey, the innate DR trait, other active
    ''' non-equipment traits that carry a location, and loadout armor items that carry a
    ''' charlocation. Items already in the list are skipped, so their saved position is kept. Innate
    ''' items are marked as not counting as layers.
    ''' </summary>
    Private Sub DoUserLayerOrdering()
        Dim ctr As Integer
        Dim LayersList As New Collection
        Dim ItemTrait As New GCATrait
        Dim DRTrait As New GCATrait
        Dim aDialog As frmOrderLayers
        Dim IsFlexible As Boolean

        Dim aLayerItem As New LayerItem

        If MyCurrentLoadOut.UserOrderedLayers Then LayersList = MyCurrentLoadOut.OrderedLayers
        Dim BaseDR As Integer = 0             ' check for innate DR

        'GCA5 DR Innates, may have specific locations specified
        DRTrait = MyChar.ItemByNameAndExt("DR", 1, 0)
        If Not DRTrait Is Nothing Then
            BaseDR = CInt(DRTrait.Score)
            ' If the saved order already holds the DR trait, its position is left as the user set
            ' it.
            If Not LayersList.Contains(DRTrait.CollectionKey) Then
                Dim DRTraitLocation As String = DRTrait.TagItem("charlocation")
                If DRTraitLocation = "" Then DRTraitLocation = DRTrait.TagItem("location")

                aLayerItem = New LayerItem
                aLayerItem.IsInnate = True
                aLayerItem.CountAsLayer = False
                aLayerItem.Item = DRTrait

                LayersList.Add(aLayerItem, DRTrait.CollectionKey)
            End If
        End If
        'Add any other natural armor
        For ctr = 1 To MyChar.Items.Count
            ItemTrait = MyChar.Items(ctr)
            If LayersList.Contains(ItemTrait.CollectionKey) Then Continue For
            If ItemTrait.ItemType = TraitTypes.Equipment Then Continue For
            ' A trait with any non-blank "inactive" tag is left out.
            If Trim(ItemTrait.TagItem("inactive")) <> "" Then Continue For
            Dim InnateTraitLocation As String = ItemTrait.TagItem("charlocation")
            ' "charlocation" takes precedence, and "location" is the fallback; a trait with
            ' neither tag does not cover a location and is skipped.
            If InnateTraitLocation = "" Then InnateTraitLocation = ItemTrait.TagItem("location")
            If InnateTraitLocation = "" Then Continue For

            aLayerItem = New LayerItem
            aLayerItem.IsInnate = True
            aLayerItem.CountAsLayer = False
            aLayerItem.Item = ItemTrait
            LayersList.Add(aLayerItem, ItemTrait.CollectionKey)
        Next

        For ctr = 1 To MyCurrentLoadOut.ArmorItems.Count
            ItemTrait = MyCurrentLoadOut.ArmorItems(ctr)
            If LayersList.Contains(ItemTrait.CollectionKey) Then Continue For

            'add armor traits that cover a location to the list
            If ItemTrait.TagItem("charlocation") <> "" Then
                aLayerItem = New LayerItem
                aLayerItem.Item = ItemTrait
                ' A chardr value ending in an asterisk, such as "4*", marks the layer as flexible.
                If ItemTrait.TagItem("chardr").EndsWith("*") Then aLayerItem.IsFlexible = True
                LayersList.Add(aLayerItem, ItemTrait.CollectionKey)
            End If
        Next
        aDialog = New frmOrderLayers
        If frmMain.DisplayConfig.InTabletMode Then aDialog.MaximizeBox = False
        Me.Cursor = Cursors.WaitCursor
        aDialog.Hide()
        aDialog.Font = frmMain.DisplayConfig.DisplayFont
        aDialog.Character = MyChar
        aDialog.Layers = LayersList
        aDialog.UserOrderedLayers = MyCurrentLoadOut.UserOrderedLayers
        Me.Cursor = Cursors.Default
        aDialog.ShowDialog(frmMain)
        ' On cancel the loadout's ordering is left unchanged, but the rebuild and refresh below
        ' still run.
        If Not aDialog.Canceled Then
            MyCurrentLoadOut.UserOrderedLayers = aDialog.UserOrderedLayers
            If MyCurrentLoadOut.UserOrderedLayers Then
                MyCurrentLoadOut.OrderedLayers = aDialog.Layers
            Else
                ' Turning user ordering off discards any saved order by storing an empty
                ' collection.
                MyCurrentLoadOut.OrderedLayers = New Collection
            End If
        End If
        aDialog.Dispose()
        'Update the Active Armor Parts
        MyCurrentLoadOut.RebuildActiveArmorParts()
        MyCurrentLoadOut.RebuildActiveShields()
        RefreshBody()
        CreateLayersListbox()
    End Sub
    ''' <summary>
    ''' Clears the active body part, repaints the three lists and removes body-part hilites. It then
    ''' gathers the trait of each selected layer and hilites the displayed body parts whose
    ''' ArmorLayers contain that trait's key. Finally the gathered traits are sent to the main
    ''' form's info display.
    ''' </summary>
    Public Sub ShowLayersCharacterInfo()
        Dim ShownTraits As New Collection
        Dim AnyShown As Boolean = False
        Dim ActiveBodyPart As BodyItem
        Dim ActiveBodyCtr As Integer
        Dim SelectedLayer As LayerItem
        Dim VisualBodyPart As usrProtectionPart

        MyActiveBodyPart = Nothing
        lstArmor.Invalidate()
        lstOtherSources.Invalidate()
        lstLayers.Invalidate()

        'Remove all body part hilites
        RefreshBodyParts()

        For Each SelectedLayer In lstLayers.SelectedItems
            ShownTraits.Add(SelectedLayer.Item)
            AnyShown = True

            'Do the Body hilight
            If MyBodyPartDisplays.Count > 0 Then
                For ActiveBodyCtr = 1 To MyCurrentLoadOut.Body.Count
                    ActiveBodyPart = MyCurrentLoadOut.Body.Item(ActiveBodyCtr)
                    ' Only parts that are marked for display and have a display control are
                    ' touched; other body items are skipped.
                    If ActiveBodyPart.Display AndAlso MyBodyPartDisplays.Contains(ActiveBodyPart.Name) Then
                        VisualBodyPart = CType(MyBodyPartDisplays(ActiveBodyPart.Name), usrProtectionPart)
                        'turn off all hilights, we will turn on those that need it later
                        VisualBodyPart.IsHilited = False
                        If ActiveBodyPart.ArmorLayers.Contains(SelectedLayer.Item.CollectionKey) Then
                            VisualBodyPart.IsHilited = True
                        End If
                    End If
                Next
            End If
        Next

        ' AnyShown is True only when at least one layer was selected, so InfoPrint runs only with
        ' traits to show.
        If AnyShown Then
            frmMain.InfoPrint(ShownTraits)
        End If

    End Sub
    ''' <summary>
    ''' Shows the layers panel only when the loadout uses a user order. It then fills lstLayers from
    ''' OrderedLayers, with layout suspended during the fill.
    ''' </summary>
    Private Sub CreateLayersListbox()
        If MyChar Is Nothing Then Exit Sub
        If MyCurrentLoadOut.UserOrderedLayers Then
            splitPaperdoll.Panel2Collapsed = False
        Else
            splitPaperdoll.Panel2Collapsed = True
        End If
        ' The panel's collapse state is set before this early exit, so panel visibility matches
        ' the setting even when no order exists.
        If MyCurrentLoadOut.OrderedLayers Is Nothing Then Exit Sub
        SetLayersListSizes()
        lstLayers.SuspendLayout()
        lstLayers.Items.Clear()
        If MyCurrentLoadOut.OrderedLayers.Count > 0 Then
            For Each aLayer As LayerItem In MyCurrentLoadOut.OrderedLayers
                lstLayers.Items.Add(aLayer)
            Next
            lstLayers.Enabled = True
        Else
            ' With no layers, a disabled placeholder row holding a dummy equipment trait owned by
            ' MyChar is shown, so the list still has an item to draw.
            Dim aLayer As New LayerItem
            Dim aDummyTrait As New GCATrait
            aDummyTrait.ItemType = TraitTypes.Equipment
            aDummyTrait.Owner = MyChar
            aDummyTrait.Name = "No applicable traits."
            aLayer.Item = aDummyTrait
            lstLayers.Items.Add(aLayer)
            lstLayers.Enabled = False
        End If
        lstLayers.ResumeLayout()
    End Sub
    ''' <summary>
    ''' Toggles the split between horizontal and vertical.
    ''' </summary>
    Private Sub ChangeOrientation()
        If splitPaperdoll.Orientation = Orientation.Horizontal Then
            SetOrientation(Orientation.Vertical)
        Else
            SetOrientation(Orientation.Horizontal)
        End If
    End Sub
    ''' <summary>
    ''' The button text names the orientation a click will switch to. The layers list is rebuilt
    ''' afterward so it fits the new panel shape.
    ''' </summary>
    Private Sub SetOrientation(ByVal Orientation As System.Windows.Forms.Orientation)
        Select Case Orientation
            Case Windows.Forms.Orientation.Horizontal
                btnOrientation.Text = "Vertical"
                splitPaperdoll.Orientation = Windows.Forms.Orientation.Horizontal
            Case Else
                btnOrientation.Text = "Horizontal"
                splitPaperdoll.Orientation = Windows.Forms.Orientation.Vertical
        End Select
        CreateLayersListbox()
    End Sub
    ''' <summary>
    ''' Cycles the separator "+" → "•" → space → "+". Any other current value matches no case, so
    ''' nothing changes.
    ''' </summary>
    Private Sub ChangeLayerSeperator()
        Dim CurSep As String = MyCurrentLoadOut.LayerSeparator
        Select Case CurSep
            Case "+"
                SetLayerSeparator("•")
            Case "•"
                SetLayerSeparator(" ")
            Case " "
                SetLayerSeparator("+")
        End Select
    End Sub
    ''' <summary>
    ''' Any value other than "•" or a space is stored as "+". Calculate runs before the refreshes so
    ''' the displayed layered values use the new separator.
    ''' </summary>
    Private Sub SetLayerSeparator(ByVal Sep As String)
        btnNoPlusses.Text = "Value Sep."
        Select Case Sep
            Case "•"
                MyCurrentLoadOut.LayerSeparator = "•"
            Case " "
                MyCurrentLoadOut.LayerSeparator = " "
            Case Else
                MyCurrentLoadOut.LayerSeparator = "+"
        End Select
        MyCurrentLoadOut.Calculate()
        RefreshBody()
        RefreshLocationsGrid()
    End Sub
    Private Sub ResetLocations()
        ' Only a Yes answer proceeds; No and Cancel both leave positions untouched.
        If MsgBox("Are you sure you want to reset all visible boxes to the upper left corner?" & vbLf & vbLf & _
                   "If you do this you will then have to rearrange all the boxes.", vbYesNoCancel Or vbExclamation, "Reposition Boxes") <> MsgBoxResult.Yes Then Exit Sub
        Dim BodyPart As usrProtectionPart
        ' Only body parts that currently have a display control are moved to 0,0.
        For Each BodyPart In MyBodyPartDisplays
            BodyPart.BodyPart.PosX = 0
            BodyPart.BodyPart.PosY = 0
        Next
        RefreshBody()
        RefreshLocationsGrid()
    End Sub
    ''' <summary>
    ''' Returns the names of every body in MyBodyStore, using each name as its own key.
    ''' </summary>
    Private Function AllMyBodyTypes() As SortedStringCollection
        Dim BodyTypes As New SortedStringCollection
        Dim aBody As Body

        For Each aBody In MyBodyStore
            BodyTypes.Add(aBody.Name, aBody.Name)
        Next
        Return BodyTypes
    End Function
    ''' <summary>
    ''' Refills MyBodyStore with copies of the library bodies first; a later library body with the
    ''' same key replaces the earlier one. It then adds the body of each loadout other than the
    ''' unassigned-items loadout when its key is not already present, and notifies the user for each
    ''' such addition. Copies are stored, so edits to store entries do not touch the library or
    ''' loadout bodies.
    ''' </summary>
    Private Sub GatherMyBodyStore()
        MyBodyStore.Clear()
        Dim SourceBody As Body
        Dim aLoadOut As LoadOut
        Dim NewBody As Body

        For Each SourceBody In MyChar.Library.Bodies
            NewBody = New Body
            SourceBody.CopyTo(NewBody)
            If MyBodyStore.Contains(NewBody.CollectionKey) Then
                MyBodyStore.Remove(NewBody.CollectionKey)
            End If
            MyBodyStore.Add(NewBody, NewBody.CollectionKey)
        Next

        For Each aLoadOut In AllMyLoadOuts
            If aLoadOut.Name <> AllUnassignedItemsText Then
                SourceBody = aLoadOut.Body
                NewBody = New Body
                SourceBody.CopyTo(NewBody)
                ' A blank body name gets the character's default body type before the key lookup.
                If NewBody.Name = "" Then NewBody.Name = MyChar.DefaultBodyType
                If MyBodyStore.Contains(NewBody.CollectionKey) Then Continue For
                Notify("Character has a body type (" & NewBody.Name & ") that is not currently available from your library.", Priority.Normal)
                MyBodyStore.Add(NewBody, NewBody.CollectionKey)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Rebuilds MyImageStore with the character's default body image first, then each image from
    ''' the character's BodyImageStore whose key is not already present. Images that are not
    ''' embedded are loaded before they are stored. Each loadout's BodyImage is then replaced by the
    ''' store's entry with the same key, when there is one.
    ''' </summary>
    Private Sub GatherMyImageStore()
        If MyChar Is Nothing Then Exit Sub
        MyImageStore.Clear()

        Dim aImage As New ImageReference
        aImage = MyChar.DefaultBodyImage
        If MyImageStore.Contains(aImage.CollectionKey()) Then
            MyImageStore.Remove(aImage.CollectionKey())
        End If
        If Not aImage.IsEmbedded() Then aImage.LoadImage()
        MyImageStore.Add(aImage)

        Dim ImageKey As String
        Dim StoredImage As ImageReference
        Dim aLoadOut As LoadOut

        For Each StoredImage In MyChar.BodyImageStore
            aImage = New ImageReference
            aImage = StoredImage
            If Not aImage.IsEmbedded() Then aImage.LoadImage()
            If Not MyImageStore.Contains(aImage.CollectionKey()) Then MyImageStore.Add(aImage)
        Next

        For Each aLoadOut In AllMyLoadOuts
            ImageKey = aLoadOut.BodyImage.CollectionKey()
            If MyImageStore.Contains(ImageKey) Then
                aLoadOut.BodyImage = MyImageStore(ImageKey)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Writes the description to both the current loadout's body and the matching MyBodyStore entry
    ''' so the two stay in step; the store must hold the body's key.
    ''' </summary>
    Private Sub ChangeBodyDescription(ByVal NewDescription As String)
        Dim aBody As Body = MyCurrentLoadOut.Body
        If Refreshing Then Exit Sub

        aBody.Description = NewDescription
        aBody = CType(MyBodyStore(aBody.CollectionKey), Body)
        aBody.Description = NewDescription
    End Sub
    ''' <summary>
    ''' Same pattern for the hit table: it updates the loadout's table and the matching entry in
    ''' AllMyHitTables.
    ''' </summary>
    Private Sub ChangeHitTableDescription(ByVal NewDescription As String)
        Dim aHitTable As HitLocationTable = MyCurrentLoadOut.HitTable
        If Refreshing Then Exit Sub

        aHitTable.Description = NewDescription
        aHitTable = CType(AllMyHitTables(aHitTable.CollectionKey), HitLocationTable)
        aHitTable.Description = NewDescription
    End Sub
    ''' <summary>
    ''' Sizes pnlDisplay to the largest size with the source image's aspect ratio that fits inside
    ''' pnlContainer, less 6 px each way. For a 606x406 container and a 300x400 image, the target is
    ''' 600x400 and the ratio is 0.75. ScaledHeight is 800, which is at least 400, so the width
    ''' becomes 300, giving 300x400 and a factor of 1. An 800x400 image gives ScaledHeight 300,
    ''' which is under 400, so the result is 600x300 with a factor of 0.75.
    ''' </summary>
    Private Sub ScaleBody()
        If ImageScaling Then
            Dim NewSize As Size
            Dim AspectRatio As Double = MySourceImage.Width / MySourceImage.Height
            Dim ScaledHeight, ScaledWidth As Integer

            NewSize = New Size(pnlContainer.ClientSize.Width - 6, pnlContainer.ClientSize.Height - 6)
            ScaledWidth = CInt(NewSize.Height * AspectRatio)
            ScaledHeight = CInt(NewSize.Width / AspectRatio)
            If ScaledHeight >= NewSize.Height Then
                NewSize.Width = ScaledWidth
            Else
                NewSize.Height = ScaledHeight
            End If
            ImageScaleFactor = NewSize.Width / MySourceImage.Width
            pnlDisplay.ClientSize = NewSize
            pnlDisplay.Invalidate(True)
        End If
    End Sub
    ''' <summary>
    ''' The body image is drawn first so the shield arcs appear on top of it.
    ''' </summary>
    Private Sub PaintBackerImage(ByVal g As Graphics)
        PaintBodyImage(g)
        PaintShieldArcs(g)
    End Sub
    ''' <summary>
    ''' Uses the same aspect-ratio fit as ScaleBody, but within pnlDisplay's full client area. The
    ''' whole source bitmap is drawn from the top-left corner; any spare space on one axis stays
    ''' unpainted.
    ''' </summary>
    Private Sub PaintBodyImage(ByVal g As Graphics)
        Dim SourceImage As Bitmap = MySourceImage
        Dim DrawSize As Size
        Dim DrawPoint As Point
        Dim AspectRatio As Single = CSng(SourceImage.Width / SourceImage.Height)
        Dim ScaledHeight, ScaledWidth As Integer

        DrawSize = New Size(pnlDisplay.ClientSize.Width, pnlDisplay.ClientSize.Height)
        ScaledWidth = CInt(DrawSize.Height * AspectRatio)
        ScaledHeight = CInt(DrawSize.Width / AspectRatio)
        If ScaledHeight >= DrawSize.Height Then
            DrawSize.Width = ScaledWidth
        Else
            DrawSize.Height = ScaledHeight
        End If
        DrawPoint = New Point(0, 0)

        g.DrawImage(SourceImage, New Rectangle(DrawPoint, DrawSize), 0, 0, SourceImage.Width, SourceImage.Height, GraphicsUnit.Pixel)
    End Sub
    ''' <summary>
    ''' Clears the active body part and every list selection, repaints the lists, and then sets both
    ''' hilite and selection off on every displayed body part.
    ''' </summary>
    Public Sub ClearSelected()
        MyActiveBodyPart = Nothing
        lstLayers.ClearSelected()
        lstArmor.ClearSelected()
        lstOtherSources.ClearSelected()
        lstLayers.Invalidate()
        lstArmor.Invalidate()
        lstOtherSources.Invalidate()
        RefreshBodyParts()

        If MyBodyPartDisplays.Count > 0 Then
            Dim ActiveBodyPart As BodyItem
            Dim VisualBodyPart As usrProtectionPart
            Dim ActiveBodyCtr As Integer
            For ActiveBodyCtr = 1 To MyCurrentLoadOut.Body.Count
                ActiveBodyPart = MyCurrentLoadOut.Body.Item(ActiveBodyCtr)
                If ActiveBodyPart.Display AndAlso MyBodyPartDisplays.Contains(ActiveBodyPart.Name) Then
                    VisualBodyPart = CType(MyBodyPartDisplays(ActiveBodyPart.Name), usrProtectionPart)
                    VisualBodyPart.IsHilited = False
                    VisualBodyPart.IsSelected = False
                End If
            Next
        End If
    End Sub
    Private Sub SetDRNotesFont()
        ' Fonts of 9 pt or less shrink by half a point and larger ones by a full point, for
        ' example 9 → 8.5 and 12 → 11. CSng is needed because subtracting 0.5 yields a Double.
        If Me.Font.Size <= 9 Then
            DRNotesFont = New Font(Me.Font.Name, CSng(Me.Font.Size - 0.5))
        Else
            DRNotesFont = New Font(Me.Font.Name, Me.Font.Size - 1)
        End If
    End Sub
End Class
