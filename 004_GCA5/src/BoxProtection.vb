' Shows a character's armor protection as a user control: a title strip, a loadout picker, a
' scaled body image with clickable location boxes, and owner-drawn lists for armor (flat or
' user-ordered layers) and for shields. Setting Character or calling Rebuild loads the body image
' and copies the character's loadouts into a local LoadOutManager, which also gets an extra
' unassigned-items loadout. AdjustLayout then fills the lists and sizes the control. Everything
' outside the child controls is painted from BackerImage. CreateBackerImage redraws that image and
' also records the clickable location rectangles in Fields. Selection state lives in SelectedArmor
' and MyActiveBodyPart: list selections and location clicks update them, and the DrawItem handlers
' and body glow read them.
Option Explicit On
Option Infer Off

Imports GCA5Engine

Public Class BoxProtection
    Inherits System.Windows.Forms.UserControl

    '===================================================================================================   CONTROL
    Public Event LoadoutChanged(ByVal sender As Object)
    ''' <summary>
    ''' Carries 1 or 2, the column span the host should give the box; toggling DoubleWidth only
    ''' raises this and does not resize or rebuild the control.
    ''' </summary>
    Public Event SpanChange(ByVal columns As Integer, ByVal sender As Object)
    ''' <summary>
    ''' Raised whenever a list selection or a double-click puts a different trait into
    ''' SelectedArmor.
    ''' </summary>
    Public Event ArmorSelected(ByVal ArmorItem As GCATrait, ByVal sender As Object)
    ''' <summary>
    ''' Raised on a double-click in any of the three lists, after ArmorSelected when the
    ''' double-clicked trait differs from the current SelectedArmor.
    ''' </summary>
    Public Event EditArmor(ByVal ArmorItem As GCATrait, ByVal sender As Object)
    ''' <summary>
    ''' Raised after ExpandLocationsToFit or DoNotShowDRZero is toggled from the menu and the box
    ''' has been rebuilt.
    ''' </summary>
    Public Event OptionSettingChanged(ByVal sender As Object)

    '+++++ local traitsettings variables
    Dim MyColorProfile As BoxSettingsTraits
    Dim MyChar As GCACharacter
    ''' <summary>
    ''' maxWidth is the control width captured by AdjustLayout and PlaceControls; maxHeight is the
    ''' total height AdjustLayout computes and applies through Me.Size.
    ''' </summary>
    Dim maxWidth As Integer
    Dim maxHeight As Integer
    Dim MarginLeft As Integer
    Dim MarginTop As Integer
    Dim MarginRight As Integer
    Dim MarginBottom As Integer
    ''' <summary>
    ''' Height of the title strip, at least 16 pixels and never less than btnBrowse.Height; also
    ''' used as the height of the stacking-message row.
    ''' </summary>
    Dim LineHeight As Integer
    ''' <summary>
    ''' Control width divided by the source body image width; CreateBackerImage passes it to
    ''' GetProtectionBodyLocationBoxRect so location boxes scale with the image.
    ''' </summary>
    Dim ImageScaleFactor As Double
    ''' <summary>
    ''' Sorted names of the character's own loadouts, indexed from 1; combo index i (i of 1 or more)
    ''' corresponds to MyLoadOutsList(i), because combo index 0 holds the unassigned-items entry.
    ''' </summary>
    Dim MyLoadOutsList As SortedStringCollection
    ''' <summary>
    ''' Working copies of every loadout plus the unassigned-items loadout, rebuilt by
    ''' CreateMyLoadOuts on every Rebuild.
    ''' </summary>
    Dim AllMyLoadOuts As LoadOutManager
    Dim MyCurrentLoadOutName As String
    Dim MyCurrentLoadOut As LoadOut
    ''' <summary>
    ''' Body image whose proportions set the size of ImageRect; chosen by Rebuild, with a built-in
    ''' resource used whenever no other image can be loaded.
    ''' </summary>
    Dim MySourceImage As Bitmap
    Dim MyInsetImage As Bitmap
    ''' <summary>
    ''' Where the body graphic sits in BackerImage; its Top shifts location hit rectangles into
    ''' control coordinates, and its Bottom is where the armor list starts.
    ''' </summary>
    Dim ImageRect As Rectangle
    ''' <summary>
    ''' Non-empty when deflect or fortify stacking is allowed; then the lists move down one
    ''' LineHeight and CreateBackerImage draws this text in the gap.
    ''' </summary>
    Dim StackMessage As String
    ''' <summary>
    ''' Vertical band of the loadout row just below the title strip; pickerLabelWidth is the
    ''' measured width of the "Loadout" label drawn left of the combo box.
    ''' </summary>
    Dim pickerTop As Integer
    Dim pickerHeight As Integer
    Dim pickerBottom As Integer
    Dim pickerLabelWidth As Integer
    ''' <summary>
    ''' True while AdjustLayout refills cmbLoadouts, so the programmatic SelectedIndex change does
    ''' not trigger ChangeLoadOut and a recursive Rebuild.
    ''' </summary>
    Dim Refreshing As Boolean
    '+++++ armorlist control variables
    Dim IconColLeft As Integer
    Dim IconColWidth As Integer
    Dim RowHeight As Integer
    Dim RowLineHeight As Integer
    Dim ellipsisWidth As Integer
    Dim CaptionHeight As Integer
    Dim CaptionFont As Font
    ''' <summary>
    ''' Two columns, indexes 0 and 1, set by SetListSizes; lstArmor_DrawItem puts the DR summary in
    ''' column 0 and the right-aligned coverage text in column 1.
    ''' </summary>
    Dim ColLefts() As Integer
    Dim ColWidths() As Integer
    '+++++ Layerslist control variables
    Dim LayersIconColLeft As Integer
    Dim LayersIconColWidth As Integer
    Dim LayersRowHeight As Integer
    Dim LayersLineHeight As Integer
    Dim LayersEllipsisWidth As Integer
    Dim LayersCaptionHeight As Integer
    Dim LayersCaptionFont As Font
    ''' <summary>
    ''' Three columns set by SetLayersListSizes: footnote symbol, DR summary and right-aligned
    ''' coverage, read by lstLayers_DrawItem and lstLayers_MeasureItem.
    ''' </summary>
    Dim LayersColLefts() As Integer
    Dim LayersColWidths() As Integer
    '+++++ Shieldlist control variables
    Dim ShieldIconColLeft As Integer
    Dim ShieldIconColWidth As Integer
    ''' <summary>
    ''' Column 0 holds the shield name and its stats line; column 1, at the right edge, holds the
    ''' arc name.
    ''' </summary>
    Dim ShieldColLefts() As Integer
    Dim ShieldColWidths() As Integer
    Dim ShieldRowHeight As Integer
    Dim ShieldLineHeight As Integer
    Dim ShieldEllipsisWidth As Integer
    ''' <summary>
    ''' Per-item heights written by lstShields_MeasureItem and summed by AdjustLayout to give
    ''' lstShields a client height that shows every row.
    ''' </summary>
    Dim ShieldListHeights() As Integer
    '+++++ armorlist location variables
    Dim DRNotesFont As Font
    ''' <summary>
    ''' Body location last clicked on the image; list rows whose traits cover it are painted yellow
    ''' or gold, and CreateBackerImage gives it the highlight glow.
    ''' </summary>
    Dim MyActiveBodyPart As BodyItem
    ''' <summary>
    ''' Trait selected in whichever list holds the selection; CreateBackerImage makes every location
    ''' whose ArmorLayers contains its CollectionKey glow gold.
    ''' </summary>
    Dim SelectedArmor As GCATrait
    Dim GlowBorderExtension As Integer
    Dim GlowBorderMaxTransparency As Integer
    '+++++ traits variables
    Dim Fields As Collection = New Collection
    ''' <summary>
    ''' Full-control bitmap drawn in Paint; CreateBackerImage builds a new one each time and
    ''' disposes the previous one.
    ''' </summary>
    Dim BackerImage As Bitmap
    ''' <summary>
    ''' Per-item heights written by lstArmor_MeasureItem or lstLayers_MeasureItem and summed by
    ''' AdjustLayout; one array serves both because AdjustLayout fills only one of the two lists at
    ''' a time.
    ''' </summary>
    Dim ListHeights() As Integer

    '===================================================================================================   CONTROL
    Public Overloads Property Title As String
    Public Overloads Property SubduedTitle As Boolean
    ''' <summary>
    ''' Setting a character reloads the armor color profile, recolors the options button and runs
    ''' the full Rebuild; the getter just returns the stored reference.
    ''' </summary>
    Public Overloads Property Character As GCACharacter
        Get
            Return MyChar
        End Get
        Set(ByVal value As GCACharacter)
            MyChar = value
            MyColorProfile = EngineConfig.SystemBoxColors.CharacterTraitColors(TraitTypes.Armor)
            SetBorder()
            Rebuild()
        End Set
    End Property

    ''' <summary>
    ''' Visibility also decides where PlaceControls puts btnBrowse: flush right when hidden, left of
    ''' the options button when shown.
    ''' </summary>
    Public Property ShowOptionsButton() As Boolean
        Get
            Return btnOptions.Visible
        End Get
        Set(ByVal value As Boolean)
            btnOptions.Visible = value
        End Set
    End Property

    Public Property ShowProtectionButton() As Boolean
        Get
            Return btnBrowse.Visible
        End Get
        Set(ByVal value As Boolean)
            btnBrowse.Visible = value
        End Set
    End Property

    ''' <summary>
    ''' Toggled from the context menu; the only effect in this control is the span requested through
    ''' SpanChange and the tick shown on the menu item.
    ''' </summary>
    Public Property DoubleWidth() As Boolean

    ''' <summary>
    ''' Passed to the body image settings as AllowGrowToFit each time CreateBackerImage runs.
    ''' </summary>
    Public Property ExpandLocationsToFit As Boolean

    ''' <summary>
    ''' When true, locations whose DR is empty or "0" get no hit rectangle in Fields, and the flag
    ''' is also passed to the body image settings.
    ''' </summary>
    Public Property DoNotShowDRZero() As Boolean


    ''' <summary>
    ''' Shows the hand cursor while the pointer is inside any location rectangle in Fields; the
    ''' comparisons are inclusive, so points on the edges count as inside.
    ''' </summary>
    Private Sub BoxProtection_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        Dim x As Integer
        Dim y As Integer
        Dim ThisFieldAsRefField As RefField

        x = e.X
        y = e.Y

        For Each ThisFieldAsRefField In Fields
            If ThisFieldAsRefField.Left <= x AndAlso ThisFieldAsRefField.Right >= x AndAlso ThisFieldAsRefField.Top <= y AndAlso ThisFieldAsRefField.Bottom >= y Then
                Me.Cursor = Cursors.Hand
                Exit Sub
            End If
        Next
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Clears all three list selections and SelectedArmor, then hit-tests Fields: a click on a
    ''' location makes it MyActiveBodyPart, and a click elsewhere leaves none active. Repainting
    ''' happens only if a selection existed before or a location was hit.
    ''' </summary>
    Private Sub BoxProtection_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseClick
        Dim x As Integer
        Dim y As Integer
        Dim NeedToRedrawLists As Boolean
        Dim ThisFieldAsRefField As RefField

        NeedToRedrawLists = False
        ' A previous armor selection means the glow and list colors must be redrawn even when the
        ' click lands on nothing.
        If SelectedArmor Is Nothing = False Then NeedToRedrawLists = True
        ' Each ClearSelected can raise that list's SelectedIndexChanged, but with no selected item
        ' those handlers only refresh the backer image.
        With lstLayers
            .ClearSelected()
        End With
        With lstArmor
            .ClearSelected()
        End With
        With lstShields
            .ClearSelected()
        End With
        SelectedArmor = Nothing
        If MyActiveBodyPart Is Nothing = False Then NeedToRedrawLists = True
        MyActiveBodyPart = Nothing

        x = e.X
        y = e.Y

        ' There is no Exit For, so if location rectangles overlap, the last matching field in
        ' Fields decides the active body part.
        For Each ThisFieldAsRefField In Fields
            If ThisFieldAsRefField.Left <= x AndAlso ThisFieldAsRefField.Right >= x AndAlso ThisFieldAsRefField.Top <= y AndAlso ThisFieldAsRefField.Bottom >= y Then
                MyActiveBodyPart = CType(ThisFieldAsRefField.Data, BodyItem)
                NeedToRedrawLists = True
            End If
        Next

        If NeedToRedrawLists = True Then
            lstLayers.Invalidate()
            lstArmor.Invalidate()
            lstShields.Invalidate()
            ' Redraws the body graphic so the clicked location glows and any glow from the cleared
            ' armor selection disappears.
            UpdateBackerImage()
        End If


    End Sub


    ''' <summary>
    ''' A font change alters every measured height, so lists, picker and control height are all
    ''' recomputed.
    ''' </summary>
    Private Sub usrProtectionBox_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.FontChanged
        AdjustLayout()
    End Sub

    Private Sub usrProtectionBox_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        AdjustLayout()
    End Sub

    Private Sub usrProtectionBox_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        AdjustLayout()
    End Sub
    ''' <summary>
    ''' Layout only repositions the header buttons; the heavier AdjustLayout runs from Load, Resize
    ''' and FontChanged.
    ''' </summary>
    Private Sub usrProtectionBox_Layout(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles Me.Layout
        PlaceControls()
    End Sub

    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        frmMain.ShowProtection(MyChar)
    End Sub

    Private Sub cmbLoadouts_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLoadouts.SelectedIndexChanged

        ' Ignores the selection changes AdjustLayout makes while it refills the combo box.
        If Refreshing = True Then Exit Sub

        ' ChangeLoadOut stores the choice on the character before Rebuild, and Rebuild's
        ' CreateMyLoadOuts reads MyChar.CurrentLoadout back; swapping the two calls would rebuild
        ' with the old loadout.
        ChangeLoadOut(cmbLoadouts.SelectedIndex)
        Rebuild()
    End Sub

    Private Sub btnOptions_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOptions.Click
        ' A synthetic left click at the control's origin runs the selection-clearing part of
        ' BoxProtection_MouseClick before the menu opens.
        BoxProtection_MouseClick(Me, New System.Windows.Forms.MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
        ContextMenuStrip1.Show(btnOptions, 0, btnOptions.Top + btnOptions.Height)
    End Sub

    Private Sub DoubleWidthToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DoubleWidthToolStripMenuItem.Click
        ' Only flips the flag and tells the host which span to use; the host must resize the box.
        If DoubleWidth = True Then
            DoubleWidth = False
            RaiseEvent SpanChange(1, Me)
        Else
            DoubleWidth = True
            RaiseEvent SpanChange(2, Me)
        End If
    End Sub

    Private Sub ExpandLocationsToFitValuesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExpandLocationsToFitValuesToolStripMenuItem.Click
        If Me.ExpandLocationsToFit = True Then
            Me.ExpandLocationsToFit = False
        Else
            Me.ExpandLocationsToFit = True
        End If
        ' Rebuild lays out and repaints, because the setting changes how the body graphic is
        ' drawn.
        Me.Rebuild()
        RaiseEvent OptionSettingChanged(Me)

    End Sub

    Private Sub DoNotShowLocationsOfDR0ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DoNotShowLocationsOfDR0ToolStripMenuItem.Click
        If Me.DoNotShowDRZero = True Then
            Me.DoNotShowDRZero = False
        Else
            Me.DoNotShowDRZero = True
        End If
        ' Rebuild is needed because this setting changes which locations get hit rectangles as
        ' well as the body graphic.
        Me.Rebuild()
        RaiseEvent OptionSettingChanged(Me)
    End Sub

    ''' <summary>
    ''' Renders the whole control, child lists included, into a bitmap of the control's size and
    ''' puts it on the clipboard. The screen Graphics only supplies the resolution for the new
    ''' bitmap and is disposed at once. Each failure is reported through both Notify and a message
    ''' box, and the copy stops.
    ''' </summary>
    Private Sub CopyToClipboardToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CopyToClipboardToolStripMenuItem.Click
        Dim g As Graphics
        Dim bmp As Bitmap = Nothing
        Dim OK As Boolean = True

        g = Me.CreateGraphics
        Try
            bmp = New Bitmap(Me.Width, Me.Height, g)
        Catch ex As Exception
            Notify("CopyToClipboard: Creating Bitmap: " & Err.Number & ": " & ex.Message, Priority.Critical)
            MsgBox("CopyToClipboard: Creating Bitmap: " & Err.Number & ": " & ex.Message, MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical, "Error Creating Bitmap")
            OK = False
        End Try
        g.Dispose()

        If OK = False Then Exit Sub


        Try
            Me.DrawToBitmap(bmp, New Rectangle(0, 0, bmp.Width, bmp.Height))
        Catch ex As Exception
            Notify("CopyToClipboard: Draw To Bitmap: " & Err.Number & ": " & ex.Message, Priority.Critical)
            MsgBox("CopyToClipboard: Draw To Bitmap: " & Err.Number & ": " & ex.Message, MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical, "Error Creating Bitmap")
            OK = False
        End Try

        ' On a drawing failure the bitmap is disposed here; on success it is handed to the
        ' clipboard instead.
        If OK = False Then
            bmp.Dispose()
            Exit Sub
        End If

        Clipboard.SetImage(bmp)
    End Sub
    ''' <summary>
    ''' Each time the menu opens, a tick image marks each of the three toggles that is on; New
    ''' Bitmap gives every menu item its own copy of the resource image.
    ''' </summary>
    Private Sub ContextMenuStrip1_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip1.Opening
        If DoubleWidth = True Then
            DoubleWidthToolStripMenuItem.Image = New Bitmap(My.Resources.alpha_24_tick)
        Else
            DoubleWidthToolStripMenuItem.Image = Nothing
        End If

        If DoNotShowDRZero = True Then
            DoNotShowLocationsOfDR0ToolStripMenuItem.Image = New Bitmap(My.Resources.alpha_24_tick)
        Else
            DoNotShowLocationsOfDR0ToolStripMenuItem.Image = Nothing
        End If

        If Me.ExpandLocationsToFit = True Then
            Me.ExpandLocationsToFitValuesToolStripMenuItem.Image = New Bitmap(My.Resources.alpha_24_tick)
        Else
            Me.ExpandLocationsToFitValuesToolStripMenuItem.Image = Nothing
        End If

    End Sub
    '===================================================================================================   ARMOR LIST
    Private Sub lstLayers_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstLayers.DoubleClick
        ' Makes the double-clicked layer's trait the SelectedArmor, raising ArmorSelected if it
        ' changed, then raises EditArmor; the list holds LayerItem wrappers, so the trait is read
        ' from Item.
        Dim LayerAsLayerItem As LayerItem
        Dim ArmorItemAsGCATrait As GCATrait

        If lstLayers.SelectedItem Is Nothing Then Exit Sub
        LayerAsLayerItem = CType(lstLayers.SelectedItem, LayerItem)
        ArmorItemAsGCATrait = LayerAsLayerItem.Item

        ' A LayerItem can wrap no trait; then there is nothing to select or edit.
        If ArmorItemAsGCATrait Is Nothing = True Then Exit Sub

        If ArmorItemAsGCATrait.IDKey <> SelectedArmor.IDKey Then
            SelectedArmor = ArmorItemAsGCATrait
            RaiseEvent ArmorSelected(SelectedArmor, Me)
        End If

        RaiseEvent EditArmor(SelectedArmor, Me)
    End Sub

    ''' <summary>
    ''' Keeps only one list holding a selection and turns off body-part row highlighting when a
    ''' layer is picked.
    ''' </summary>
    Private Sub lstLayers_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstLayers.SelectedIndexChanged
        Dim NeedToRedrawLists As Boolean
        Dim LayerAsLayerItem As LayerItem

        NeedToRedrawLists = False
        If lstLayers.SelectedItem Is Nothing = False Then
            LayerAsLayerItem = CType(lstLayers.SelectedItem, LayerItem)
            If lstShields.SelectedIndex >= 0 Then lstShields.ClearSelected()
            ' Clearing the active body part changes the yellow and gold row colors in every list,
            ' so all three lists are invalidated below.
            If MyActiveBodyPart Is Nothing = False Then MyActiveBodyPart = Nothing : NeedToRedrawLists = True
            SelectedArmor = LayerAsLayerItem.Item
            RaiseEvent ArmorSelected(SelectedArmor, Me)
        End If

        If NeedToRedrawLists = True Then
            lstLayers.Invalidate()
            lstArmor.Invalidate()
            lstShields.Invalidate()
        End If

        ' Always runs, so the body glow follows the new selection, or disappears when the
        ' selection has been cleared.
        UpdateBackerImage()

    End Sub

    ''' <summary>
    ''' Owner-draws one layer row. The trait's display name goes on top in the underlined caption
    ''' font, with a line below it holding the footnote symbol, DR summary and coverage. Items that
    ''' count as layers get a rigid or flexible icon at the left, and any DR notes wrap underneath.
    ''' Color precedence: list selection first, then alternate colors on odd rows (gold when in the
    ''' active body part), then yellow for even rows in the active body part, then the normal trait
    ''' colors.
    ''' </summary>
    Private Sub lstLayers_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles lstLayers.DrawItem
        Dim nLeft As Integer
        Dim nTop As Integer
        Dim nWidth As Integer
        Dim nHeight As Integer
        Dim nIconLeft As Integer
        Dim nIconTop As Integer
        Dim nIconWidth As Integer
        Dim myBack As Brush
        Dim myFore As Brush
        Dim myBorder As Pen
        Dim nColCount As Integer
        Dim nColPointer As Integer
        Dim IDKey As Long
        Dim LayerAsLayerItem As LayerItem
        Dim ThisItemAsGCATrait As GCATrait
        Dim ListItemHeight As Integer
        Dim nGlassHeight As Integer
        Dim DrawAsSelected As Boolean
        Dim TraitNotes() As String
        Dim nColLeft As Integer
        Dim nColWidth As Integer
        Dim sText As String
        Dim nextRow As Integer
        Dim GlyphText As String

        Dim TextFormat As StringFormat = New StringFormat
        Dim DRNoteFormat As StringFormat = New StringFormat
        Dim g As Graphics
        Dim MyRect As Rectangle
        Dim r As RectangleF

        Dim sFontText As String
        Dim FontSize As System.Drawing.SizeF
        Dim IconImage As Bitmap
        Dim LayerIconImage As Bitmap
        Dim LayerFlexible As Boolean
        Dim DrawMyImage As Boolean
        Dim IconCenterOffset As Integer
        Dim IconPoint As Point
        Dim LayerIconAttributes As System.Drawing.Imaging.ImageAttributes
        Dim BeginRowOfNotes As Integer
        Dim BorderColor As Color

        Dim DrawBrushLoc As Point
        Dim DrawBrushSize As SizeF
        Dim DrawLayer As Boolean

        '------------------ Set the LEFT and TOP values for drawing the Item.
        With e.Bounds
            nLeft = .Left
            nTop = .Top
            nWidth = .Width
            nHeight = .Height
        End With

        '------------------ Set a default starting point for the 1st column
        With e
            nColLeft = 0
            nColWidth = 0
            sText = ""
            IDKey = 0
            nextRow = 0
            GlyphText = ""
            nIconLeft = 0
        End With

        TextFormat = New StringFormat
        DRNoteFormat = New StringFormat

        '------------------ Exit if there is no Item to draw, or no
        ' ListItem object was provided.
        If e.Index = -1 Then Exit Sub
        If e.Index > (lstLayers.Items.Count - 1) Then Exit Sub


        '------------------ Get the Item from the ListItem object.
        nColCount = UBound(LayersColLefts)
        LayerAsLayerItem = CType(lstLayers.Items(e.Index), LayerItem)
        ThisItemAsGCATrait = LayerAsLayerItem.Item

        'just in case this item is part of the ActiveBodyPart
        DrawAsSelected = False
        ' The row is highlighted only when the active body part has a non-empty name and its
        ' ArmorLayers contains this trait's CollectionKey.
        If MyActiveBodyPart Is Nothing = False Then
            If MyActiveBodyPart.Name <> "" Then
                If MyActiveBodyPart.ArmorLayers Is Nothing = False Then
                    If MyActiveBodyPart.ArmorLayers.Contains(ThisItemAsGCATrait.CollectionKey) = True Then
                        DrawAsSelected = True
                    End If
                End If
            End If
        End If

        IconImage = Nothing

        'Create a "formatter" object that indicates how we want to
        ' format the text for the Lists Items:
        ' Left alignment, Vertically centered, no word wrapping
        TextFormat.Alignment = StringAlignment.Near
        TextFormat.LineAlignment = StringAlignment.Center
        TextFormat.FormatFlags = Drawing.StringFormatFlags.NoWrap
        '
        DRNoteFormat.Alignment = StringAlignment.Near
        DRNoteFormat.LineAlignment = StringAlignment.Center
        DRNoteFormat.FormatFlags = Drawing.StringFormatFlags.NoWrap
        g = e.Graphics

        '------------------ Set the brushes to use the current colors that are
        ' set for the BoxTraits object:
        e.DrawBackground()
        myFore = New SolidBrush(MyColorProfile.TraitForeColor)
        myBack = New SolidBrush(MyColorProfile.TraitBackColor)
        myBorder = New Pen(MyColorProfile.TraitBorderColor)

        'just in case this item is part of the ActiveBodyPart
        If DrawAsSelected = True Then
            ' Yellow applies to even rows; the odd-row branch below switches highlighted rows to
            ' gold instead.
            myBack = Brushes.Yellow
            myBorder = Pens.Yellow
        End If

        '------------------ Store the LocationAndSize that we will need to draw
        ' the icon and text; and the brush
        DrawBrushLoc = New Point(0, nTop)
        ' The background rectangle starts at x 0 and spans the whole row bounds, including the
        ' icon column.
        DrawBrushSize = New SizeF(CType(nWidth, Single), CType(nHeight, Single))

        '------------------  the colors last!
        ' And finally, if the user has selected the list item,
        ' then drawing it with the system mselect color
        If ((e.State And DrawItemState.Selected) = DrawItemState.Selected) Then
            ' Draw the background and focus rectangle for a selected item.
            myFore = New SolidBrush(MyColorProfile.SelectedTraitForeColor)
            myBack = New SolidBrush(MyColorProfile.SelectedTraitBackColor)
            myBorder = New Pen(MyColorProfile.SelectedTraitBorderColor)
        Else
            If lstLayers.Enabled = False Then
                myFore = SystemBrushes.GrayText
            End If
            '------------------ Check for even/odd rows for the alternation colors.
            If ((e.Index / 2) <> (e.Index \ 2)) Then
                myFore = New SolidBrush(MyColorProfile.AltTraitForeColor)
                myBack = New SolidBrush(MyColorProfile.AltTraitBackColor)
                myBorder = New Pen(MyColorProfile.AltTraitBorderColor)
                If DrawAsSelected = True Then
                    myBack = Brushes.Gold
                    myBorder = Pens.Gold
                End If
            End If
        End If
        '------------------ Lay down the background
        g.FillRectangle(myBack, New RectangleF(DrawBrushLoc, DrawBrushSize))
        ' The rectangle is shrunk by the pen width so the right and bottom border lines stay
        ' inside the row instead of being clipped.
        g.DrawRectangle(myBorder, CType(DrawBrushLoc.X, Single), CType(DrawBrushLoc.Y, Single), DrawBrushSize.Width - myBorder.Width, DrawBrushSize.Height - myBorder.Width)


        'make sure to draw row by row when setting the left margin for each row; change text to use display name instead of name to enable alternatives for this column and save space
        'draw the footnote symbol and the icon in the first and second columns
        TextFormat.Alignment = StringAlignment.Near
        ' The caption column begins after the icon column and runs to the right edge of the row.
        sText = ThisItemAsGCATrait.DisplayName
        nColLeft = nLeft + LayersIconColWidth
        nColWidth = nWidth - LayersIconColWidth

        DrawBrushLoc = New Point(nColLeft, nTop) 'define here so it will work for all entries in all columns
        DrawBrushSize = New SizeF(CType(nColWidth, Single), CType(LayersCaptionHeight, Single))

        FontSize = g.MeasureString(sText, LayersCaptionFont)
        ' Too-wide text is re-measured against the column width minus the ellipsis width, and
        ' "..." is drawn right after the measured part. For example, with a 200-pixel column and a
        ' 12-pixel ellipsis, the name is limited to 188 pixels and the dots start where that text
        ' ends.
        If FontSize.Width > nColWidth Then
            FontSize = g.MeasureString(sText, LayersCaptionFont, nColWidth - LayersEllipsisWidth, TextFormat)
            DrawBrushSize = New SizeF(FontSize.Width, CType(LayersCaptionHeight, Single))
            g.DrawString("...", sender.font, myFore, New RectangleF(New Point(CType((nColLeft + DrawBrushSize.Width), Int32), nTop), New SizeF(CType(LayersEllipsisWidth, Single), LayersCaptionHeight)), DRNoteFormat)

        End If

        r = New RectangleF(DrawBrushLoc, DrawBrushSize)

        g.DrawString(sText, LayersCaptionFont, myFore, r, TextFormat)

        'Set array items for value columns 2 through the end
        ReDim TraitNotes(nColCount)
        ' TraitNotes holds one string per column: 0 is the footnote symbol, 1 the DR summary and 2
        ' the coverage text.
        TraitNotes(0) = LayerAsLayerItem.FootnoteSymbol

        ' Traits of the Stats type without a chardr tag show their Score as DR, and further down
        ' their coverage reads "overall DR bonus".
        If ThisItemAsGCATrait.TagItem("chardr") <> "" Then
            TraitNotes(1) = "DR: " & ThisItemAsGCATrait.TagItem("chardr")
        Else
            If ThisItemAsGCATrait.ItemType = TraitTypes.Stats Then
                TraitNotes(1) = "DR: " & ThisItemAsGCATrait.Score.ToString
            End If
        End If

        ' DB is prefixed to the DR text: chardb "2" and chardr "4" give "DB: 2 DR: 4".
        If ThisItemAsGCATrait.TagItem("chardb") <> "" Then
            TraitNotes(1) = "DB: " & ThisItemAsGCATrait.TagItem("chardb") & " " & TraitNotes(1)
        End If
        sFontText = ""
        ' Deflect and fortify are combined in parentheses after the DR text: chardeflect "1" and
        ' charfortify "3" turn "DR: 4" into "DR: 4 (Def: 1 Fort: 3)".
        If ThisItemAsGCATrait.TagItem("chardeflect") <> "" Then
            sFontText = "Def: " & ThisItemAsGCATrait.TagItem("chardeflect")
        End If
        If ThisItemAsGCATrait.TagItem("charfortify") <> "" Then
            If sFontText = "" Then
                sFontText = "Fort: " & ThisItemAsGCATrait.TagItem("charfortify")
            Else
                sFontText += " Fort: " & ThisItemAsGCATrait.TagItem("charfortify")
            End If
        End If
        If sFontText <> "" Then
            TraitNotes(1) += " (" & sFontText & ")"
        End If

        If ThisItemAsGCATrait.TagItem("locationcoverage") <> "" Then
            TraitNotes(2) = ThisItemAsGCATrait.TagItem("locationcoverage")
        Else
            If ThisItemAsGCATrait.ItemType = TraitTypes.Stats Then
                TraitNotes(2) = "overall DR bonus"
            End If
        End If

        ' The value line sits directly below the caption line, LayersCaptionHeight down from the
        ' row top.
        nextRow = nTop + LayersCaptionHeight
        For nColPointer = 0 To nColCount
            Select Case nColPointer
                ' Only the coverage column is right-aligned; the footnote and DR columns stay
                ' left-aligned.
                Case 2
                    TextFormat.Alignment = StringAlignment.Far
                Case Else
                    TextFormat.Alignment = StringAlignment.Near
            End Select
            sText = TraitNotes(nColPointer)
            nColLeft = LayersColLefts(nColPointer)
            nColWidth = LayersColWidths(nColPointer)

            DrawBrushLoc = New Point(nColLeft, nextRow) 'define here so it will work for all entries in all columns
            DrawBrushSize = New SizeF(CType(nColWidth, Single), CType(LayersLineHeight, Single))

            ' Value columns use the list's own font, while the caption above uses the underlined
            ' LayersCaptionFont.
            FontSize = g.MeasureString(sText, sender.Font)
            If FontSize.Width > nColWidth Then
                FontSize = g.MeasureString(sText, sender.Font, nColWidth - LayersEllipsisWidth, TextFormat)
                DrawBrushSize = New SizeF(FontSize.Width, CType(LayersLineHeight, Single))
                g.DrawString("...", sender.Font, myFore, New RectangleF(New Point(CType((nColLeft + DrawBrushSize.Width), Int32), nextRow), New SizeF(CType(LayersEllipsisWidth, Single), LayersLineHeight)), DRNoteFormat)
            End If

            r = New RectangleF(DrawBrushLoc, DrawBrushSize)

            g.DrawString(sText, sender.Font, myFore, r, TextFormat)

        Next

        ' Centers a 24-pixel icon vertically: a 40-pixel row gives an offset of (40 - 24) \ 2 = 8.
        nGlassHeight = 0
        If nHeight > 24 Then
            nGlassHeight = (nHeight - 24) \ 2
        End If

        DrawBrushLoc = New Point(0, nTop + nGlassHeight)
        LayerIconAttributes = New System.Drawing.Imaging.ImageAttributes()
        ' Magenta pixels in the icon bitmaps are drawn as transparent.
        LayerIconAttributes.SetColorKey(Color.Magenta, Color.Magenta)

        ' Items with CountAsLayer false get no layer icon at all.
        If LayerAsLayerItem.CountAsLayer = False Then
            DrawLayer = False
        Else
            DrawLayer = True
            If LayerAsLayerItem.IsFlexible = True Then
                LayerIconImage = New Bitmap(My.Resources.alpha_24_layer_flexible)
            Else
                LayerIconImage = New Bitmap(My.Resources.alpha_24_layer_rigid)
            End If
            g.DrawImage(LayerIconImage, New Rectangle(DrawBrushLoc.X, DrawBrushLoc.Y, LayerIconImage.Width, LayerIconImage.Height), 0, 0, LayerIconImage.Width, LayerIconImage.Height, GraphicsUnit.Pixel, LayerIconAttributes)
            LayerIconImage.Dispose()

        End If
        LayerIconAttributes.Dispose()

        ' DR notes start below the value line and wrap across all three value columns;
        ' lstLayers_MeasureItem measures the same text at the same width, so the row is tall
        ' enough to hold it.
        If ThisItemAsGCATrait.DRNotesCount > 0 Then
            BeginRowOfNotes = nextRow + LayersLineHeight
            TextFormat.Alignment = StringAlignment.Near
            TextFormat.FormatFlags = StringFormatFlags.LineLimit
            nColLeft = nLeft + LayersIconColWidth
            nColWidth = LayersColWidths(0) + LayersColWidths(1) + LayersColWidths(2)
            sFontText = ThisItemAsGCATrait.DRNotesText(" • ")
            FontSize = g.MeasureString(sFontText, DRNotesFont, nColWidth)
            DrawBrushLoc = New Point(nColLeft, BeginRowOfNotes)
            DrawBrushSize = New SizeF(CType(nColWidth, Single), FontSize.Height)
            r = New RectangleF(DrawBrushLoc, DrawBrushSize)
            g.DrawString(sFontText, DRNotesFont, myFore, r, TextFormat)
        End If
        '---draw the border around a selected item.
        e.DrawFocusRectangle()

    End Sub

    ''' <summary>
    ''' Row height is the caption height plus the value line height, plus the wrapped height of any
    ''' DR notes over the three column widths. For example, 16 + 15 + 28.4 is converted with CInt to
    ''' 59. The height is also stored in ListHeights so AdjustLayout can size lstLayers to fit every
    ''' row.
    ''' </summary>
    Private Sub lstLayers_MeasureItem(ByVal sender As Object, ByVal e As System.Windows.Forms.MeasureItemEventArgs) Handles lstLayers.MeasureItem
        Dim sText As String
        Dim ThisItem As Object
        Dim ThisItemAsGCATrait As GCATrait
        Dim LayerAsLayerItem As LayerItem
        Dim sngWidth As Single
        Dim g As Graphics
        Dim TextSize As SizeF
        Dim sngMaxHeight As Single


        If e.Index = -1 Then Exit Sub
        If e.Index > (lstLayers.Items.Count - 1) Then Exit Sub

        '------------------ Get the Item from the ListItem object.
        ThisItem = lstLayers.Items(e.Index)
        LayerAsLayerItem = CType(ThisItem, LayerItem)
        ThisItemAsGCATrait = LayerAsLayerItem.Item
        sText = ""

        sngWidth = 0
        g = e.Graphics

        '---check if there are any notes for this item
        If ThisItemAsGCATrait.DRNotesCount > 0 Then
            sngWidth = LayersColWidths(0) + LayersColWidths(1) + LayersColWidths(2)
            TextSize = g.MeasureString(ThisItemAsGCATrait.DRNotesText(" • "), DRNotesFont, sngWidth)
            sngMaxHeight += TextSize.Height
            e.ItemHeight = CInt(LayersCaptionHeight + LayersLineHeight + sngMaxHeight)
            ' ListHeights was redimensioned to OrderedLayers.Count as upper bound, so every item
            ' index has a slot.
            ListHeights(e.Index) = e.ItemHeight

        Else
            e.ItemHeight = LayersCaptionHeight + LayersLineHeight
            ListHeights(e.Index) = e.ItemHeight
        End If

    End Sub
    ''' <summary>
    ''' Same height rule as the layers list, except the DR notes wrap over the two armor columns,
    ''' ColWidths(0) plus ColWidths(1).
    ''' </summary>
    Private Sub lstArmor_MeasureItem(ByVal sender As Object, ByVal e As System.Windows.Forms.MeasureItemEventArgs) Handles lstArmor.MeasureItem
        Dim sText As String
        Dim ThisItem As Object
        Dim ThisItemAsGCATrait As GCATrait
        Dim sngWidth As Single
        Dim g As Graphics
        Dim TextSize As SizeF
        Dim sngMaxHeight As Single
        Dim nColCount As Integer

        If e.Index = -1 Then Exit Sub
        If e.Index > (lstArmor.Items.Count - 1) Then Exit Sub

        '------------------ Get the Item from the ListItem object.
        nColCount = UBound(ColLefts)
        ThisItem = lstArmor.Items(e.Index)
        ThisItemAsGCATrait = CType(ThisItem, GCATrait)
        sText = ""

        sngWidth = 0
        g = e.Graphics

        '---check if there are any notes for this item
        If ThisItemAsGCATrait.DRNotesCount > 0 Then
            sngWidth = ColWidths(0) + ColWidths(1)
            TextSize = g.MeasureString(ThisItemAsGCATrait.DRNotesText(" • "), DRNotesFont, sngWidth)
            sngMaxHeight += TextSize.Height
            e.ItemHeight = CaptionHeight + RowLineHeight + sngMaxHeight
            ListHeights(e.Index) = e.ItemHeight
        Else
            e.ItemHeight = CaptionHeight + RowLineHeight
            ListHeights(e.Index) = e.ItemHeight
        End If

    End Sub

    ''' <summary>
    ''' Makes the double-clicked trait the SelectedArmor, raising ArmorSelected if it changed, then
    ''' raises EditArmor.
    ''' </summary>
    Private Sub lstArmor_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstArmor.DoubleClick
        Dim ArmorItemAsGCATrait As GCATrait

        If lstArmor.SelectedItem Is Nothing Then Exit Sub
        ArmorItemAsGCATrait = CType(lstArmor.SelectedItem, GCATrait)
        If ArmorItemAsGCATrait Is Nothing = True Then Exit Sub

        If ArmorItemAsGCATrait.IDKey <> SelectedArmor.IDKey Then
            SelectedArmor = ArmorItemAsGCATrait
            RaiseEvent ArmorSelected(SelectedArmor, Me)
        End If

        RaiseEvent EditArmor(SelectedArmor, Me)
    End Sub

    ''' <summary>
    ''' Selecting armor clears the shield list's selection and any active body part, so only one
    ''' list holds a selection at a time.
    ''' </summary>
    Private Sub lstArmor_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstArmor.SelectedIndexChanged
        Dim NeedToRedrawLists As Boolean

        NeedToRedrawLists = False
        If lstArmor.SelectedItem Is Nothing = False Then
            If lstShields.SelectedIndex >= 0 Then lstShields.ClearSelected()
            If MyActiveBodyPart Is Nothing = False Then MyActiveBodyPart = Nothing : NeedToRedrawLists = True
            SelectedArmor = CType(lstArmor.SelectedItem, GCATrait)
            RaiseEvent ArmorSelected(SelectedArmor, Me)
        End If

        If NeedToRedrawLists = True Then
            lstLayers.Invalidate()
            lstArmor.Invalidate()
            lstShields.Invalidate()
        End If

        ' Always refreshes the backer image so the body glow matches the current selection or its
        ' absence.
        UpdateBackerImage()

    End Sub

    ''' <summary>
    ''' Owner-draws one armor row in the flat, non-layered mode. It uses two value columns (DR
    ''' summary and right-aligned coverage) with no footnote or layer icon and no special handling
    ''' for Stats traits, and any DR notes wrap below. Color precedence is the same as for
    ''' lstLayers_DrawItem, minus the gray text for a disabled list.
    ''' </summary>
    Private Sub lstArmor_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles lstArmor.DrawItem
        Dim nLeft As Integer = e.Bounds.Left
        Dim nTop As Integer = e.Bounds.Top
        Dim nWidth As Integer = e.Bounds.Width
        Dim nHeight As Integer = e.Bounds.Height
        Dim nIconLeft As Integer = 0
        Dim nIconTop As Integer
        Dim nIconWidth As Integer
        Dim myBack As Brush
        Dim myFore As Brush
        Dim myBorder As Pen
        Dim nColCount As Integer
        Dim nColPointer As Integer
        Dim IDKey As Long
        Dim ArmorItemAsGCATrait As GCATrait
        Dim ListItemHeight As Integer
        Dim nGlassHeight As Integer
        Dim DrawAsSelected As Boolean
        Dim TraitNotes() As String
        Dim nColLeft As Integer = 0
        Dim nColWidth As Integer = 0
        Dim sText As String = ""
        Dim sFontText As String = ""
        Dim nextRow As Integer = 0
        Dim GlyphText As String = ""
        Dim TextFormat As StringFormat = New StringFormat
        Dim DRNoteFormat As StringFormat = New StringFormat
        Dim g As Graphics
        Dim FontSize As System.Drawing.SizeF
        Dim IconImage As Bitmap
        Dim IconCenterOffset As Integer
        Dim IconPoint As Point
        Dim ArmorIconAttributes As System.Drawing.Imaging.ImageAttributes
        Dim BeginRowOfNotes As Integer
        Dim BorderColor As Color

        Dim DrawBrushLoc As Point
        Dim DrawBrushSize As SizeF
        Dim r As RectangleF


        '------------------ Exit if there is no Item to draw, or no
        ' ListItem object was provided.
        If e.Index = -1 Then Exit Sub
        If e.Index > (lstArmor.Items.Count - 1) Then Exit Sub

        '------------------ Get the Item from the ListItem object.
        nColCount = UBound(ColLefts)
        ArmorItemAsGCATrait = CType(lstArmor.Items(e.Index), GCATrait)

        'just in case this item is part of the ActiveBodyPart
        DrawAsSelected = False
        ' The row is highlighted when the active body part's ArmorLayers contains this trait's
        ' CollectionKey.
        If MyActiveBodyPart Is Nothing = False Then
            If MyActiveBodyPart.Name <> "" Then
                If MyActiveBodyPart.ArmorLayers Is Nothing = False Then
                    If MyActiveBodyPart.ArmorLayers.Contains(ArmorItemAsGCATrait.CollectionKey) = True Then
                        DrawAsSelected = True
                    End If
                End If
            End If
        End If

        IconImage = Nothing

        'Create a "formatter" object that indicates how we want to
        ' format the text for the Lists Items:
        ' Left alignment, Vertically centered, no word wrapping
        TextFormat.Alignment = StringAlignment.Near
        TextFormat.LineAlignment = StringAlignment.Center
        TextFormat.FormatFlags = Drawing.StringFormatFlags.NoWrap
        '
        DRNoteFormat.Alignment = StringAlignment.Near
        DRNoteFormat.LineAlignment = StringAlignment.Center
        DRNoteFormat.FormatFlags = Drawing.StringFormatFlags.NoWrap
        g = e.Graphics

        '------------------ Set the brushes to use the current colors that are
        ' set for the BoxTraits object:
        e.DrawBackground()
        myFore = New SolidBrush(MyColorProfile.TraitForeColor)
        myBack = New SolidBrush(MyColorProfile.TraitBackColor)
        myBorder = New Pen(MyColorProfile.TraitBorderColor)

        'just in case this item is part of the ActiveBodyPart
        If DrawAsSelected = True Then
            myBack = Brushes.Yellow
            myBorder = Pens.Yellow
        End If

        '------------------ Store the LocationAndSize that we will need to draw
        ' the icon and text; and the brush
        DrawBrushLoc = New Point(0, nTop)
        DrawBrushSize = New SizeF(CType(nWidth, Single), CType(nHeight, Single))

        '------------------  the colors last!
        ' And finally, if the user has selected the list item,
        ' then drawing it with the system mselect color
        If ((e.State And DrawItemState.Selected) = DrawItemState.Selected) Then
            ' Draw the background and focus rectangle for a selected item.
            myFore = New SolidBrush(MyColorProfile.SelectedTraitForeColor)
            myBack = New SolidBrush(MyColorProfile.SelectedTraitBackColor)
            myBorder = New Pen(MyColorProfile.SelectedTraitBorderColor)
        Else
            '------------------ Check for even/odd rows for the alternation colors.
            If ((e.Index / 2) <> (e.Index \ 2)) Then
                myFore = New SolidBrush(MyColorProfile.AltTraitForeColor)
                myBack = New SolidBrush(MyColorProfile.AltTraitBackColor)
                myBorder = New Pen(MyColorProfile.AltTraitBorderColor)
                If DrawAsSelected = True Then
                    myBack = Brushes.Gold
                    myBorder = Pens.Gold
                End If
            End If
        End If
        '------------------ Lay down the background
        g.FillRectangle(myBack, New RectangleF(DrawBrushLoc, DrawBrushSize))
        g.DrawRectangle(myBorder, CType(DrawBrushLoc.X, Single), CType(DrawBrushLoc.Y, Single), DrawBrushSize.Width - myBorder.Width, DrawBrushSize.Height - myBorder.Width)


        'make sure to draw row by row when setting the left margin for each row; change text to use display name instead of name to enable alternatives for this column and save space
        'draw the footnote symbol and the icon in the first and second columns
        TextFormat.Alignment = StringAlignment.Near
        sText = ArmorItemAsGCATrait.DisplayName
        ' The name column starts after IconColWidth and runs to the row's right edge.
        nColLeft = nLeft + IconColWidth
        nColWidth = nWidth - IconColWidth


        DrawBrushLoc = New Point(nColLeft, nTop) 'define here so it will work for all entries in all columns
        DrawBrushSize = New SizeF(CType(nColWidth, Single), CType(CaptionHeight, Single))

        FontSize = g.MeasureString(sText, CaptionFont)
        ' Over-wide names are cut to the column width minus the ellipsis width, and "..." is drawn
        ' right after them.
        If FontSize.Width > nColWidth Then
            FontSize = g.MeasureString(sText, CaptionFont, nColWidth - ellipsisWidth, TextFormat)
            DrawBrushSize = New SizeF(FontSize.Width, CType(CaptionHeight, Single))
            g.DrawString("...", sender.font, myFore, New RectangleF(New Point(CType((nColLeft + DrawBrushSize.Width), Int32), nTop), New SizeF(CType(ellipsisWidth, Single), CaptionHeight)), DRNoteFormat)

        End If

        r = New RectangleF(DrawBrushLoc, DrawBrushSize)

        g.DrawString(sText, CaptionFont, myFore, r, TextFormat)

        'Set array items for value columns 2 through the end
        ReDim TraitNotes(nColCount)
        ' Column 0 gets the DR text only from the chardr tag; unlike the layers list, Stats traits
        ' get no Score fallback here.
        If ArmorItemAsGCATrait.TagItem("chardr") <> "" Then
            TraitNotes(0) = "DR: " & ArmorItemAsGCATrait.TagItem("chardr")
        End If

        If ArmorItemAsGCATrait.TagItem("chardb") <> "" Then
            TraitNotes(0) = "DB: " & ArmorItemAsGCATrait.TagItem("chardb") & " " & TraitNotes(0)
        End If
        sFontText = ""
        If ArmorItemAsGCATrait.TagItem("chardeflect") <> "" Then
            sFontText = "Def: " & ArmorItemAsGCATrait.TagItem("chardeflect")
        End If
        If ArmorItemAsGCATrait.TagItem("charfortify") <> "" Then
            If sFontText = "" Then
                sFontText = "Fort: " & ArmorItemAsGCATrait.TagItem("charfortify")
            Else
                sFontText += " Fort: " & ArmorItemAsGCATrait.TagItem("charfortify")
            End If
        End If
        If sFontText <> "" Then
            TraitNotes(0) += " (" & sFontText & ")"
        End If

        ' Coverage comes straight from the locationcoverage tag and is right-aligned in column 1.
        TraitNotes(1) = ArmorItemAsGCATrait.TagItem("locationcoverage")

        nextRow = nTop + CaptionHeight
        For nColPointer = 0 To nColCount
            Select Case nColPointer
                Case 1
                    TextFormat.Alignment = StringAlignment.Far
                Case Else
                    TextFormat.Alignment = StringAlignment.Near
            End Select
            sText = TraitNotes(nColPointer)
            nColLeft = ColLefts(nColPointer)
            nColWidth = ColWidths(nColPointer)

            DrawBrushLoc = New Point(nColLeft, nextRow) 'define here so it will work for all entries in all columns
            DrawBrushSize = New SizeF(CType(nColWidth, Single), CType(RowLineHeight, Single))

            FontSize = g.MeasureString(sText, sender.Font)
            If FontSize.Width > nColWidth Then
                FontSize = g.MeasureString(sText, sender.Font, nColWidth - ellipsisWidth, TextFormat)
                DrawBrushSize = New SizeF(FontSize.Width, CType(RowLineHeight, Single))
                g.DrawString("...", sender.Font, myFore, New RectangleF(New Point(CType((nColLeft + DrawBrushSize.Width), Int32), nextRow), New SizeF(CType(ellipsisWidth, Single), RowLineHeight)), DRNoteFormat)
            End If

            r = New RectangleF(DrawBrushLoc, DrawBrushSize)

            g.DrawString(sText, sender.Font, myFore, r, TextFormat)

        Next

        ' Notes begin under the caption and value line and wrap across both columns; the same
        ' width is used in lstArmor_MeasureItem, so the row height leaves room for them.
        If ArmorItemAsGCATrait.DRNotesCount > 0 Then
            BeginRowOfNotes = nTop + CaptionHeight + RowLineHeight
            TextFormat.Alignment = StringAlignment.Near
            TextFormat.FormatFlags = StringFormatFlags.LineLimit
            nColLeft = ColLefts(0)
            nColWidth = ColWidths(0) + ColWidths(1)
            sFontText = ArmorItemAsGCATrait.DRNotesText(" • ")
            FontSize = g.MeasureString(sFontText, DRNotesFont, nColWidth, TextFormat)
            DrawBrushLoc = New Point(nColLeft, BeginRowOfNotes)
            DrawBrushSize = New SizeF(CType(nColWidth, Single), FontSize.Height)
            r = New RectangleF(DrawBrushLoc, DrawBrushSize)
            g.DrawString(sFontText, DRNotesFont, myFore, r, TextFormat)
        End If


        '---draw the border around a selected item.
        e.DrawFocusRectangle()

    End Sub

    ''' <summary>
    ''' Each paint rebuilds BackerImage from current state before drawing it, so the body graphic
    ''' always reflects the present selection and loadout.
    ''' </summary>
    Private Sub usrProtectionBox_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint

        Dim g As Graphics

        g = e.Graphics
        UpdateBackerImage()
        g.DrawImage(BackerImage, 0, 0)

    End Sub

    ''' <summary>
    ''' Recomputes the layout from scratch. It sets the title line height, refills and places the
    ''' loadout combo, and sizes the body image rectangle. It fills whichever armor list the current
    ''' loadout needs and the shield list, giving each list the sum of its measured item heights.
    ''' Then it sets the control height and chooses the hex inset image. With a character set, it
    ''' needs MySourceImage, MyLoadOutsList, MyCurrentLoadOutName and MyCurrentLoadOut from Rebuild
    ''' and CreateMyLoadOuts.
    ''' </summary>
    Private Sub AdjustLayout()
        Dim g As Graphics

        Dim Origin As Point
        Dim DrawBrushLoc As Point
        Dim DrawBrushSize As Size
        Dim FontSize As SizeF
        Dim s As System.Drawing.StringFormat
        Dim nRowLeft As Integer
        Dim nRowTop As Integer
        Dim nRowWidth As Integer
        Dim nRowHeight As Integer
        Dim nGlassHeight As Integer
        Dim i As Integer
        Dim j As Integer
        Dim LayerItemAsLayerItem As LayerItem
        Dim nColCount As Integer
        Dim nColPointer As Integer
        Dim IconImage As Bitmap
        Dim IconCenterOffset As Integer
        Dim IconPoint As Point
        Dim BorderColor As Color

        Dim DrawDimensions As Rectangle
        Dim xWidth As Integer
        Dim xHeight As Integer
        Dim ThisItemAsGCATrait As GCATrait
        Dim ThisColumnContents As String
        Dim ColumnLines() As String
        Dim lSpacerWidth As Integer
        Dim lTotalTraitWidth As Integer
        Dim xWidths() As Integer
        Dim x As Integer
        Dim y As Integer
        Dim h As Integer
        Dim z As Integer
        Dim nSpanWidth As Integer
        Dim listviewrectwidth As Integer
        Dim kSeparation As Integer
        Dim sngOriginalSpace As Single
        Dim nSpares As Integer
        Dim nSpareOffset As Integer
        Dim myBack As Brush
        Dim myFore As Brush
        Dim myBorder As Pen
        Dim CanAdd As Boolean
        Dim HadExtraInch As Boolean
        Dim ColumnsRequired As Integer
        Dim RowIconSizeAndPlacement As System.Drawing.Rectangle
        Dim LastColNum As Integer
        Dim f As Font
        Dim ImageBoxWidth As Integer
        Dim ImageBoxHeight As Integer
        Dim WindowBoxLeft As Integer
        Dim ListBoxWidth As Integer

        ' Create a new Graphics object with CreateGraphics method.
        ' Make sure you dispose of the Graphics object when done.
        ListBoxWidth = lstArmor.Width
        If Me.DoubleWidth = True Then xWidth *= 2
        listviewrectwidth = lstArmor.ClientSize.Width
        ' Holds the difference between lstArmor's outer and client widths; the lists later get a
        ' client width of maxWidth minus this, so their outer width equals the control width. For
        ' example, 300 outer and 296 client give 4.
        nGlassHeight = ListBoxWidth - listviewrectwidth
        Origin = New Point(0, 0)
        xHeight = 0
        WindowBoxLeft = 0
        g = Me.CreateGraphics
        s = New StringFormat
        s.Alignment = StringAlignment.Near
        s.LineAlignment = StringAlignment.Far
        s.FormatFlags = Drawing.StringFormatFlags.NoWrap

        ' Find out how wide this StringLabel needs to be to draw
        ' all of the character title information on one line.
        maxWidth = Me.Width
        ' The measured title height, raised to at least 16 and to the button height, sets the
        ' title strip and the picker's top.
        FontSize = g.MeasureString(Title, Font, maxWidth, s)
        LineHeight = CType(FontSize.Height, Int32)
        If LineHeight < 16 Then LineHeight = 16

        If LineHeight < btnBrowse.Height Then LineHeight = btnBrowse.Height

        FontSize = g.MeasureString("Loadout", Me.Font, maxWidth, s)
        pickerLabelWidth = CType(FontSize.Width + 1, Int32)

        ' Each SuspendLayout is paired with a ResumeLayout on both exit paths.
        SuspendLayout()
        ' With no character, only the title and an empty picker band are laid out. DrawBrushSize
        ' is still zero here, so with 3-pixel top and bottom padding, a LineHeight of 20 and a
        ' 21-pixel combo box, the height is 3 + 3 + 0 + 20 + 21 = 47.
        If MyChar Is Nothing Then
            btnBrowse.Enabled = False
            cmbLoadouts.Visible = False
            pickerHeight = cmbLoadouts.Height
            pickerTop = LineHeight + Padding.Top + 1
            pickerBottom = pickerTop + 0

            'Set TraitsBox height to the max height needed
            maxHeight = Padding.Bottom + Padding.Top + DrawBrushSize.Height + LineHeight + pickerHeight
            Me.Size = New Size(Me.Width, maxHeight)

            g.Dispose()
            ResumeLayout()
            Exit Sub
        Else
            btnBrowse.Enabled = True
            cmbLoadouts.Visible = True
        End If
        ' The combo box stays hidden while it is moved and refilled, and is shown again once its
        ' items and selection are set.
        cmbLoadouts.Visible = False
        pickerHeight = cmbLoadouts.Height + 1
        pickerTop = LineHeight + Padding.Top + 1
        pickerBottom = pickerTop + pickerHeight
        ' The combo box sits right of the "Loadout" label and stretches to the control's right
        ' edge minus its margin.
        cmbLoadouts.Location = New Point(cmbLoadouts.Margin.Left + Padding.Left + pickerLabelWidth, pickerTop)
        cmbLoadouts.Width = maxWidth - cmbLoadouts.Left - cmbLoadouts.Margin.Right

        ' Index 0 is the unassigned-items entry and stays selected when no list name matches;
        ' names are compared case-insensitively.
        Dim SelectedIndex As Integer = 0
        Refreshing = True
        cmbLoadouts.BeginUpdate()
        cmbLoadouts.Items.Clear()
        cmbLoadouts.Items.Add(AllUnassignedItemsText)
        For i = 1 To MyLoadOutsList.Count
            cmbLoadouts.Items.Add(MyLoadOutsList(i))
            If MyLoadOutsList(i).ToLower = MyCurrentLoadOutName.ToLower Then
                SelectedIndex = i
            End If
        Next
        cmbLoadouts.SelectedIndex = SelectedIndex
        cmbLoadouts.EndUpdate()
        cmbLoadouts.Visible = True
        ' A character without loadouts has only the unassigned entry, so the picker is disabled.
        If MyChar.LoadOuts.Count = 0 Then cmbLoadouts.Enabled = False Else cmbLoadouts.Enabled = True
        Refreshing = False

        DrawBrushSize = New Size(Me.Width, 0)

        ' The image is scaled to the control width: a 300-pixel control and a 200-pixel source
        ' give a factor of 1.5, so a 400-pixel-tall source yields a 600-pixel-tall ImageRect.
        ImageScaleFactor = CType(Me.Width, Double) / CType(MySourceImage.Width, Double)
        DrawBrushSize.Height = CType(ImageScaleFactor * MySourceImage.Height, Int32)
        ImageRect.Size = DrawBrushSize
        ' The body image sits directly under the title strip and picker row.
        ImageRect.Location = New Point(0, Padding.Top + LineHeight + pickerHeight)

        Dim ArmorSize As Size = New Size(0, 0)
        ' A loadout with user-ordered layers is shown in lstLayers, and lstArmor is emptied and
        ' hidden; otherwise the reverse.
        If MyCurrentLoadOut.UserOrderedLayers = True Then
            xHeight = 0
            ' x starts at -1 so the first added item reads ListHeights(0); the array's upper bound
            ' is the layer count, one more slot than needed.
            ReDim ListHeights(MyCurrentLoadOut.OrderedLayers.Count)
            x = -1
            ' Column widths must be set before items are added, because lstLayers_MeasureItem
            ' reads LayersColWidths to measure DR notes.
            SetLayersListSizes()
            lstLayers.ItemHeight = LayersRowHeight
            lstArmor.Items.Clear()
            lstArmor.Enabled = False
            lstArmor.Visible = False
            lstLayers.Enabled = True
            lstLayers.Visible = True
            lstLayers.SuspendLayout()
            lstLayers.Items.Clear()
            If MyCurrentLoadOut.OrderedLayers.Count > 0 Then
                ' ListHeights(x) is read right after each Add, which relies on
                ' lstLayers_MeasureItem having stored that item's height at index x.
                For Each LayerItemAsLayerItem In MyCurrentLoadOut.OrderedLayers
                    lstLayers.Items.Add(LayerItemAsLayerItem)
                    x += 1
                    xHeight += ListHeights(x)
                    ' Restores the previous selection by CollectionKey; Rebuild clears
                    ' SelectedArmor first, so this only has an effect when AdjustLayout runs from
                    ' Resize, Load or FontChanged.
                    If SelectedArmor Is Nothing = False Then
                        If LayerItemAsLayerItem.Item.CollectionKey = SelectedArmor.CollectionKey Then lstLayers.SelectedItem = LayerItemAsLayerItem
                    End If
                Next
            Else
                ' An empty loadout shows one disabled row: a new armor trait whose name is the
                ' message text, wrapped in a LayerItem.
                LayerItemAsLayerItem = New LayerItem
                ThisItemAsGCATrait = New GCATrait
                ThisItemAsGCATrait.ItemType = TraitTypes.Armor
                ThisItemAsGCATrait.Owner = MyChar
                ThisItemAsGCATrait.IDKey = 0
                ThisItemAsGCATrait.Name = "No applicable traits in this loadout."
                LayerItemAsLayerItem.Item = ThisItemAsGCATrait
                lstLayers.Items.Add(LayerItemAsLayerItem)
                xHeight += ListHeights(0)
                lstLayers.Enabled = False
            End If
            lstLayers.ResumeLayout()
            lstLayers.Location = New Point(0, ImageRect.Bottom)
            ' The client height is the sum of the row heights, so every row shows without
            ' scrolling and the control grows instead.
            lstLayers.ClientSize = New Size(maxWidth - nGlassHeight, xHeight)
            ArmorSize = lstLayers.Size
        Else
            xHeight = 0
            ReDim ListHeights(MyCurrentLoadOut.ArmorItems.Count)
            x = -1
            ' Column widths are set before items are added because lstArmor_MeasureItem reads
            ' ColWidths.
            SetListSizes()
            lstArmor.ItemHeight = RowHeight
            lstLayers.Items.Clear()
            lstLayers.Enabled = False
            lstLayers.Visible = False
            lstArmor.Enabled = True
            lstArmor.Visible = True
            lstArmor.SuspendLayout()
            lstArmor.Items.Clear()
            If MyCurrentLoadOut.ArmorItems.Count > 0 Then
                For Each ThisItemAsGCATrait In MyCurrentLoadOut.ArmorItems

                    ' Shields are left out of the armor list and shown in lstShields instead;
                    ' ListHeights has a slot for every armor item, which covers this subset.
                    If MyCurrentLoadOut.ShieldItems.Contains(ThisItemAsGCATrait.CollectionKey) = False Then
                        lstArmor.Items.Add(ThisItemAsGCATrait)

                        x += 1
                        xHeight += ListHeights(x)
                        If SelectedArmor Is Nothing = False Then
                            If ThisItemAsGCATrait.CollectionKey = SelectedArmor.CollectionKey Then lstArmor.SelectedItem = ThisItemAsGCATrait
                        End If
                    End If
                Next
            Else
                ' An empty loadout shows one disabled placeholder trait whose name is the message
                ' text.
                ThisItemAsGCATrait = New GCATrait
                ThisItemAsGCATrait.ItemType = TraitTypes.Armor
                ThisItemAsGCATrait.Owner = MyChar
                ThisItemAsGCATrait.IDKey = 0
                ThisItemAsGCATrait.Name = "No applicable traits in this loadout."
                lstArmor.Items.Add(ThisItemAsGCATrait)
                xHeight += ListHeights(0)
                lstArmor.Enabled = False
            End If
            lstArmor.ResumeLayout()
            lstArmor.Location = New Point(0, ImageRect.Bottom)
            lstArmor.ClientSize = New Size(maxWidth - nGlassHeight, xHeight)
            ArmorSize = lstArmor.Size
        End If

        StackMessage = ""
        ' Each allowed stacking option adds a sentence; Trim removes the trailing space after the
        ' last one.
        If MyChar.Settings.AllowStackingDeflect = True Then StackMessage += "Deflect stacking is allowed. "
        If MyChar.Settings.AllowStackingFortify = True Then StackMessage += "Fortify stacking is allowed. "
        StackMessage = StackMessage.Trim
        'Set TraitsBox height to the max height needed
        maxHeight = Padding.Bottom + Padding.Top + DrawBrushSize.Height + LineHeight + pickerHeight
        maxHeight += ArmorSize.Height
        ' Both lists move down one LineHeight, so the line CreateBackerImage draws just above
        ' lstArmor.Location.Y fits in either list mode.
        If StackMessage <> "" Then
            lstArmor.Location = New Point(0, ImageRect.Bottom + LineHeight)
            lstLayers.Location = New Point(0, ImageRect.Bottom + LineHeight)
            maxHeight = maxHeight + LineHeight
        End If

        ' lstShields is filled the same way, with its own column sizes and ShieldListHeights, and
        ' keeps the selected shield by CollectionKey.
        If MyCurrentLoadOut.ShieldItems.Count > 0 Then
            xHeight = 0
            ReDim ShieldListHeights(MyCurrentLoadOut.ShieldItems.Count)
            x = -1
            SetShieldListSizes()
            lstShields.Enabled = True
            lstShields.Visible = True
            lstShields.SuspendLayout()
            lstShields.Items.Clear()
            For Each ThisItemAsGCATrait In MyCurrentLoadOut.ShieldItems
                lstShields.Items.Add(ThisItemAsGCATrait)
                x += 1
                xHeight += ShieldListHeights(x)
                If SelectedArmor Is Nothing = False Then
                    If ThisItemAsGCATrait.CollectionKey = SelectedArmor.CollectionKey Then lstShields.SelectedItem = ThisItemAsGCATrait
                End If
            Next
            lstShields.ResumeLayout()
            ' Placed at the running maxHeight, which puts the shield list Padding.Bottom below the
            ' bottom of the armor list.
            lstShields.Location = New Point(0, maxHeight)
            lstShields.ClientSize = New Size(maxWidth - nGlassHeight, xHeight)
            ArmorSize = lstShields.Size
        Else
            xHeight = 0
            lstShields.Enabled = False
            lstShields.Visible = False
            ' With no shields the list is hidden and adds no height.
            ArmorSize.Height = xHeight
        End If

        maxHeight += ArmorSize.Height

        Me.Size = New Size(Me.Width, maxHeight)

        If Not MyChar Is Nothing Then
            ' The six-character HexMask picks the matching inset image; a mask not listed leaves
            ' MyInsetImage as it was.
            Select Case MyCurrentLoadOut.HexMask
                Case "++++++"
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
                Case Else
                    'megahex to draw is None
            End Select

        End If

        g.Dispose()
        ResumeLayout()
    End Sub

    ''' <summary>
    ''' Rebuilds the backer image and draws it straight to the screen, so selection changes appear
    ''' at once without waiting for Paint; failures are shown in a message box instead of being
    ''' thrown.
    ''' </summary>
    Private Sub UpdateBackerImage()
        Dim g As Graphics

        g = Me.CreateGraphics
        Try
            CreateBackerImage()

            g.DrawImage(BackerImage, 0, 0)
        Catch ex As Exception
            MsgBox("UpdateBackerImage: " & Err.Number & ": " & ex.Message & vbNewLine & "Stack Trace: " & vbNewLine & ex.StackTrace)
        End Try
        g.Dispose()
    End Sub

    ''' <summary>
    ''' Paints the whole background image. It draws the title strip and the loadout label and name,
    ''' records a hit rectangle per displayed body location and sets its glow flags. Then it draws
    ''' the scaled body graphic from the current loadout and, when set, the stacking message. With
    ''' no character it draws only the title and a notice.
    ''' </summary>
    Private Sub CreateBackerImage()
        Dim r As RectangleF
        Dim LocationRect As Rectangle
        Dim ThisCharItem As BodyItem
        Dim myBack As Brush
        Dim ThisFieldAsRefField As RefField
        Dim myBorder As Pen
        Dim nTextTop As Integer
        Dim TotalFont As Font
        Dim g As Graphics
        Dim ScreenGraphics As Graphics
        Dim DrawBrushLoc As Point
        Dim DrawBrushSize As SizeF
        Dim TextLabel As System.Drawing.StringFormat = New StringFormat
        Dim DataLabel As System.Drawing.StringFormat = New StringFormat
        Dim s As System.Drawing.StringFormat
        Dim FontSize As System.Drawing.SizeF
        Dim sText As String
        Dim x As Integer
        Dim i As Integer
        Dim sngScale As Double
        Dim sngX As Double
        Dim xWidth As Integer
        Dim sngY As Double
        Dim xHeight As Integer
        Dim nPower As Integer
        Dim nItem As Integer
        Dim nMin As Integer
        Dim nMax As Integer
        Dim xWidths() As Integer
        Dim sTextLine As String
        Dim myImage As Bitmap
        Dim col2Offset As Integer
        Dim imageMaxWidth As Integer
        Dim sngZoomScale As Single
        Dim z As Single
        Dim sCombinedText As String
        Dim nItemNumber As Integer
        Dim nBPOffsetX As Integer
        Dim nBPOffsetY As Integer
        Dim nBPFontHeight As Integer
        Dim BodyPartWidth As Integer
        Dim BodyPartHeight As Integer
        Dim BodyPartDimensions As Point
        Dim PPILevel As Single
        Dim parmOK As Boolean
        Dim CoverageArea As String
        Dim X1 As Integer
        Dim X2 As Integer
        Dim Y1 As Integer
        Dim Y2 As Integer
        Dim ThisRefField As RefField
        Dim z1 As Integer
        Dim z2 As Integer
        Dim BodyLocation As BodyItem
        Dim DefLocation As BodyItem
        Dim BodyLocationImage As Bitmap
        Dim DrawDimensions As Rectangle
        Dim ListBoxHeight As Integer
        Dim ListBoxWidth As Integer
        Dim DisplayText As String
        Dim DRTextMeasures As System.Drawing.SizeF
        Dim DRTextLineHeight As Single
        Dim DRTextFont As System.Drawing.Font
        Dim DRText As String
        Dim DRBrush As Brush
        Dim ImageParms As ProtectionBodyImageSettings

        myBack = Nothing
        myBorder = Nothing

        'create our "point"
        x = 0

        Try
        Catch ex As Exception
            MsgBox("XXXXXXXXXXX: " & Err.Number & ": " & ex.Message & vbNewLine & "Stack Trace: " & vbNewLine & ex.StackTrace)
        End Try


        'create the text label format objects
        TextLabel.Alignment = StringAlignment.Center
        TextLabel.LineAlignment = StringAlignment.Center
        TextLabel.FormatFlags = Drawing.StringFormatFlags.NoWrap
        DataLabel.Alignment = StringAlignment.Near
        DataLabel.LineAlignment = StringAlignment.Center
        DataLabel.FormatFlags = Drawing.StringFormatFlags.NoWrap


        ' A default profile keeps painting from failing when no character, and so no color
        ' profile, has been assigned yet.
        If MyColorProfile Is Nothing = True Then MyColorProfile = New BoxSettingsTraits

        'create our "backer" image that we "paint" the background to
        ScreenGraphics = Me.CreateGraphics
        ' The new bitmap replaces BackerImage before the old one is disposed, so the field never
        ' refers to a disposed image; the size follows the control's current size.
        Dim PreviousBackerImage As Bitmap = BackerImage
        BackerImage = New Bitmap(Me.Width, Me.Height, ScreenGraphics)
        If PreviousBackerImage Is Nothing = False Then PreviousBackerImage.Dispose()
        g = Graphics.FromImage(BackerImage)
        g.Clear(MyColorProfile.BackColor)
        ScreenGraphics.Dispose()

        x = MarginTop
        ' The title colors fall back to the header colors when the profile leaves them empty or
        ' transparent; SetBorder applies the same rule to the options button.
        If MyColorProfile.TitleBackColor = Color.Empty OrElse MyColorProfile.TitleBackColor = Color.Transparent Then
            myBack = New SolidBrush(MyColorProfile.HeaderBackColor)
        Else
            myBack = New SolidBrush(MyColorProfile.TitleBackColor)
        End If

        If MyColorProfile.TitleBorderColor = Color.Empty Then
            myBorder = New Pen(MyColorProfile.HeaderBorderColor)
        Else
            myBorder = New Pen(MyColorProfile.TitleBorderColor)
        End If
        DrawBrushLoc = New Point(MarginLeft, x)
        DrawBrushSize = New SizeF(maxWidth - MarginLeft - MarginRight, LineHeight)
        r = New RectangleF(DrawBrushLoc, DrawBrushSize)
        g.FillRectangle(myBack, r)
        g.DrawRectangle(myBorder, CType(DrawBrushLoc.X, Single), CType(DrawBrushLoc.Y, Single), DrawBrushSize.Width - myBorder.Width, DrawBrushSize.Height - myBorder.Width)

        'define title font
        DrawBrushLoc = New Point(MarginLeft, x)
        DrawBrushSize = New SizeF(maxWidth - MarginLeft, LineHeight)
        r = New RectangleF(DrawBrushLoc, DrawBrushSize)
        If MyColorProfile.TitleForeColor = Color.Empty OrElse MyColorProfile.TitleForeColor = Color.Transparent Then
            myBack = New SolidBrush(MyColorProfile.HeaderForeColor)
        Else
            myBack = New SolidBrush(MyColorProfile.TitleForeColor)
        End If
        ' A subdued title uses the control font; otherwise a bold font one point larger.
        If SubduedTitle = True Then
            TotalFont = Font
        Else
            TotalFont = New Font(Font.FontFamily, Font.Size + 1, FontStyle.Bold)
        End If
        g.DrawString(Title, TotalFont, myBack, r, DataLabel)

        x = x + LineHeight + Me.Padding.Bottom


        x = x + Me.Padding.Top + 1


        ' Without a character, a centered notice is drawn in the picker band and painting stops.
        If MyChar Is Nothing Then
            DrawBrushLoc = New Point(MarginLeft, pickerTop)
            DrawBrushSize = New SizeF(maxWidth - MarginLeft, LineHeight)
            r = New RectangleF(DrawBrushLoc, DrawBrushSize)
            myBack = New SolidBrush(MyColorProfile.TraitForeColor)
            g.DrawString("No character loaded.", Me.Font, myBack, r, TextLabel)
            g.Dispose()
            Exit Sub
        End If

        ' The "Loadout" label is centered in the band left of the combo box, and the current
        ' loadout name is drawn in the combo box's own rectangle.
        DrawBrushLoc = New Point(MarginLeft, pickerTop)
        DrawBrushSize = New SizeF(cmbLoadouts.Left, LineHeight)
        r = New RectangleF(DrawBrushLoc, DrawBrushSize)
        myBack = New SolidBrush(MyColorProfile.TraitForeColor)
        g.DrawString("Loadout", Me.Font, myBack, r, TextLabel)

        DrawBrushLoc = New Point(cmbLoadouts.Left, pickerTop)
        DrawBrushSize = New SizeF(cmbLoadouts.Width, LineHeight)
        r = New RectangleF(DrawBrushLoc, DrawBrushSize)
        g.DrawString(MyCurrentLoadOutName, Me.Font, myBack, r, TextLabel)

        ' Settings for the body graphic; the stacking message is excluded because StackMessage is
        ' drawn separately below the image.
        ImageParms = New ProtectionBodyImageSettings
        ImageParms.Character = MyChar
        ImageParms.LoadOut = MyCurrentLoadOut
        ImageParms.ColorSettings = MyColorProfile
        ImageParms.DesiredWidthInPixels = ImageRect.Width
        ImageParms.IncludeStackingMessage = False
        ImageParms.TextFont = Me.Font
        ImageParms.AllowGrowToFit = Me.ExpandLocationsToFit
        ImageParms.DoNotShowDRZero = Me.DoNotShowDRZero

        ' Fields is rebuilt from scratch, so hit-testing always matches the layout of the last
        ' painted image.
        Fields = New Collection
        For i = 1 To MyCurrentLoadOut.Body.Count
            ThisCharItem = MyCurrentLoadOut.Body.Item(i)
            ' Glow is reset for every body item, hidden ones included, so no glow from an earlier
            ' selection stays on.
            ThisCharItem.Glow = False
            If ThisCharItem.Display = True Then
                ' Locations with DR "" or "0" are skipped entirely when the option is on, so they
                ' get no hit rectangle and cannot be clicked.
                If DoNotShowDRZero = True Then
                    If ThisCharItem.DR = "" Then
                        Continue For
                    ElseIf ThisCharItem.DR = "0" Then
                        Continue For
                    End If
                End If

                'Make sure that the raw points are adjusted to the "image" factor BEFORE the location of the image is added
                'The point of the image location change is based on the image, not the screen object.
                LocationRect = GetProtectionBodyLocationBoxRect(g, ImageScaleFactor, ImageParms, ThisCharItem)
                ' The box comes back relative to the image and is moved down by ImageRect.Top; X
                ' needs no shift because the image starts at x 0.
                LocationRect.Location = New Point(LocationRect.Location.X, LocationRect.Location.Y + ImageRect.Top)

                ThisFieldAsRefField = New RefField
                ThisFieldAsRefField.Point = LocationRect.Location
                ThisFieldAsRefField.Size = LocationRect.Size
                ThisFieldAsRefField.Data = ThisCharItem
                Fields.Add(ThisFieldAsRefField)

                ' A location covering the selected armor's CollectionKey glows with gold RGB
                ' values.
                If SelectedArmor Is Nothing = False Then
                    If ThisCharItem.ArmorLayers Is Nothing = False Then
                        If ThisCharItem.ArmorLayers.Contains(SelectedArmor.CollectionKey) = True Then
                            ThisCharItem.Glow = True
                            ThisCharItem.GlowBorderColor = Color.FromArgb(0, 255, 215, 0)
                            ThisCharItem.GlowBorderExtension = GlowBorderExtension
                        End If
                    End If
                End If

                ' Checked after the armor glow, so the active body part's highlight color wins
                ' where both apply; parts are matched by Name.
                If MyActiveBodyPart Is Nothing = False AndAlso MyActiveBodyPart.Name = ThisCharItem.Name Then
                    ThisCharItem.Glow = True
                    ThisCharItem.GlowBorderColor = SystemPens.Highlight.Color
                    ThisCharItem.GlowBorderExtension = GlowBorderExtension
                End If
            End If

        Next

        ' The graphic is requested after all glow flags are set on the loadout's body items, then
        ' scaled into ImageRect.
        myImage = GetProtectionBodyGraphic(ImageParms)
        g.DrawImage(myImage, ImageRect)

        ' The message line sits just above lstArmor; AdjustLayout moves lstLayers to the same
        ' place, so the position holds in either list mode.
        If StackMessage <> "" Then
            DrawBrushLoc = New Point(MarginLeft, lstArmor.Location.Y - LineHeight)
            DrawBrushSize = New SizeF(maxWidth - MarginLeft, LineHeight)
            r = New RectangleF(DrawBrushLoc, DrawBrushSize)
            myBack = New SolidBrush(MyColorProfile.TraitForeColor)
            g.DrawString(StackMessage, Me.Font, myBack, r, TextLabel)
        End If

        g.Dispose()

    End Sub

    ''' <summary>
    ''' Pins the header buttons to the top-right corner and refreshes maxWidth. The one-argument
    ''' Point constructor takes x from the low 16 bits and y from the high 16 bits, so for widths
    ''' under 32768 btnOptions lands at y 0.
    ''' </summary>
    Public Sub PlaceControls()
        Me.SuspendLayout()
        btnOptions.Location = New Point(Me.Width - btnOptions.Width)
        If btnOptions.Visible = False Then
            btnBrowse.Location = New Point(Me.Width - btnBrowse.Width, 0)
        Else
            btnBrowse.Location = New Point(Me.Width - btnBrowse.Width - btnOptions.Width, 0)
        End If

        maxWidth = Me.Width

        Me.ResumeLayout()
    End Sub

    ''' <summary>
    ''' Builds the box's working loadouts. It copies each of the character's loadouts into a new
    ''' LoadOutManager, then creates or reuses an unassigned-items loadout. It fills that loadout
    ''' with armor that belongs to no loadout and sorts its DR or DB items into armor and shield
    ''' lists. Last it picks the current loadout, falling back to unassigned-items.
    ''' </summary>
    Private Sub CreateMyLoadOuts()
        Dim ThisItemsLayerItem As LayerItem
        Dim ThisItemsLayers As Collection
        Dim ArmorItemAsGCATrait As GCATrait
        Dim i As Integer
        Dim j As Integer
        Dim ThisList As SortedStringCollection
        Dim ArmorItemAsString As String
        Dim NewLoadOut As LoadOut

        ' Without a character the manager and name list are empty and MyCurrentLoadOut is left as
        ' it was; AdjustLayout returns before reading it.
        If MyChar Is Nothing Then
            AllMyLoadOuts = New LoadOutManager(MyChar)
            MyLoadOutsList = New SortedStringCollection
            Exit Sub
        End If

        '------------  build loadout names and ability lists
        MyLoadOutsList = New SortedStringCollection
        For i = 1 To MyChar.LoadOuts.Count
            ' Name serves as both key and value, so the names come back sorted for the combo box.
            MyLoadOutsList.Add(MyChar.LoadOuts(i).Name, MyChar.LoadOuts(i).Name)
        Next

        '------------  build the loadout list and the items
        AllMyLoadOuts = New LoadOutManager(MyChar)
        For i = 1 To MyLoadOutsList.Count
            ArmorItemAsString = MyLoadOutsList(i)
            NewLoadOut = New LoadOut
            ' The character's loadout is copied into a new LoadOut object, and the box works on
            ' that object.
            MyChar.LoadOuts(ArmorItemAsString).CopyTo(NewLoadOut)
            AllMyLoadOuts.Add(NewLoadOut)
            ' Active armor parts and shields are rebuilt only for loadouts that have such items.
            If NewLoadOut.ArmorItems.Count > 0 Then NewLoadOut.RebuildActiveArmorParts()
            If NewLoadOut.ShieldItems.Count > 0 Then NewLoadOut.RebuildActiveShields()
        Next

        '------------  create "All Unassigned Items" loadout
        ArmorItemAsString = AllUnassignedItemsText
        ' If a character loadout already has the unassigned name, that copy is reused and
        ' extended; otherwise a new one starts from the character's default body and is
        ' calculated.
        If AllMyLoadOuts.Contains(ArmorItemAsString) Then
            NewLoadOut = AllMyLoadOuts(ArmorItemAsString)
        Else
            NewLoadOut = New LoadOut
            NewLoadOut.Name = ArmorItemAsString
            NewLoadOut.Owner = MyChar
            MyChar.DefaultBody.CopyTo(NewLoadOut.Body)
            AllMyLoadOuts.Add(NewLoadOut)
            NewLoadOut.Calculate()
        End If

        '------------  load character items not in any loadout into the all unassigned list
        Dim ThisTraitCollection As SortedTraitCollection = New SortedTraitCollection
        ThisTraitCollection = MyChar.ItemsByType(TraitTypes.Armor)
        For j = 1 To ThisTraitCollection.Count
            ArmorItemAsGCATrait = ThisTraitCollection(j)
            ' Only armor traits that appear in no loadout are added to the unassigned loadout.
            If AllMyLoadOuts.ItemIsInALoadOut(ArmorItemAsGCATrait) = False Then
                NewLoadOut.Items.Add(ArmorItemAsGCATrait)
            End If
        Next

        ThisItemsLayers = NewLoadOut.AllPossibleArmorItems
        For j = 1 To ThisItemsLayers.Count
            ArmorItemAsGCATrait = CType(ThisItemsLayers.Item(j), GCATrait)
            ' Only items with a DR or DB tag are listed: the "aa" tag puts one in ArmorItems, the
            ' "shieldarc" tag in ShieldItems with its arc stored by CollectionKey. An item with
            ' both tags appears in both.
            If ArmorItemAsGCATrait.TagItem("chardr") <> "" OrElse ArmorItemAsGCATrait.TagItem("chardb") <> "" Then
                If ArmorItemAsGCATrait.TagItem("aa") <> "" Then
                    NewLoadOut.ArmorItems.Add(ArmorItemAsGCATrait)
                End If
                If ArmorItemAsGCATrait.TagItem("shieldarc") <> "" Then
                    NewLoadOut.ShieldItems.Add(ArmorItemAsGCATrait)
                    NewLoadOut.ShieldArcs.Add(ArmorItemAsGCATrait.TagItem("shieldarc"), ArmorItemAsGCATrait.CollectionKey)
                End If
            End If
        Next
        ' Active parts and shields are rebuilt once, after all items have been added.
        NewLoadOut.RebuildActiveArmorParts()
        NewLoadOut.RebuildActiveShields()

        '------------  determine current load out
        MyCurrentLoadOutName = MyChar.CurrentLoadout
        If MyCurrentLoadOutName = "" Then MyCurrentLoadOutName = AllUnassignedItemsText
        If AllMyLoadOuts.Contains(MyCurrentLoadOutName) = True Then
            'fine
        Else
            MyCurrentLoadOutName = AllUnassignedItemsText
        End If

        MyCurrentLoadOut = AllMyLoadOuts(MyCurrentLoadOutName)

    End Sub

    ''' <summary>
    ''' Switches to the loadout at a combo index and records it on the character. Index 0 maps to
    ''' the unassigned-items name; index i maps to MyLoadOutsList(i), matching the order
    ''' AdjustLayout filled the combo box in. The caller passes cmbLoadouts.SelectedIndex, so
    ''' NewIndex and the combo's selection agree.
    ''' </summary>
    Private Sub ChangeLoadOut(ByVal NewIndex As Integer)
        '++++++ change loadouts, raise loadoutchanged event to refresh protection box

        If NewIndex < 0 Then Exit Sub
        If MyChar Is Nothing Then Exit Sub

        ' Storing the name on the character is what lets the following Rebuild, through
        ' CreateMyLoadOuts, keep this loadout selected.
        MyChar.SetCurrentLoadout(CType(cmbLoadouts.Items(cmbLoadouts.SelectedIndex), String))
        If NewIndex = 0 Then
            MyCurrentLoadOutName = AllUnassignedItemsText
        Else
            MyCurrentLoadOutName = MyLoadOutsList(NewIndex)
        End If
        MyCurrentLoadOut = AllMyLoadOuts(MyCurrentLoadOutName)
        MyChar.Updated()
        RaiseEvent LoadoutChanged(Me)

    End Sub

    '==================================================================================================== ARMOR  SETTINGS
    Private Sub SetListSizes()
        ' Sets the row metrics and two column positions for lstArmor: an underlined caption font
        ' and height, the ellipsis width, a line height and a name column half the client width.
        ' SetDRNotesFont runs first so the notes font matches the current control font.
        Dim SpaceText As String
        Dim ValueText As String
        Dim TotalValueTextSize As System.Drawing.SizeF
        Dim TotalValueTextWidth As Integer


        Dim xWidth As Integer = 0
        Dim nColumn As Integer
        Dim g As System.Drawing.Graphics
        Dim TitleTextSize As System.Drawing.SizeF
        Dim nListBoxWidth As Integer
        Dim cw As Integer
        Dim nColumnCount As Integer

        SetDRNotesFont()

        'Get some things out of the way
        g = lstArmor.CreateGraphics
        nListBoxWidth = lstArmor.ClientSize.Width

        'Get the caption font (based on plain listbox font)
        CaptionFont = New Font(lstArmor.Font.Name, lstArmor.Font.Size, FontStyle.Underline)

        '+++++ caption height
        TitleTextSize = g.MeasureString("This is some text", CaptionFont, nListBoxWidth, StringFormat.GenericDefault)
        ' Caption height is the measured height of a sample line in the caption font, rounded down
        ' plus 1.
        CaptionHeight = CType(Int(TitleTextSize.Height) + 1, Int32)

        'Set width of an ellipsis
        TitleTextSize = g.MeasureString("...", lstArmor.Font)
        ellipsisWidth = CType(Int(TitleTextSize.Width) + 1, Int32)


        '+++++ row width
        cw = CType(nListBoxWidth * 0.5, Int32)

        '+++++ row vertical line height
        RowLineHeight = CType(Int(TitleTextSize.Height) + 1, Int32)
        RowHeight = CaptionHeight + RowLineHeight

        TotalValueTextSize = g.MeasureString("-99 pts", lstArmor.Font, nListBoxWidth, StringFormat.GenericDefault)
        TotalValueTextWidth = CType(TotalValueTextSize.Width, Int32)

        If nListBoxWidth > (cw * 2.2) + TotalValueTextWidth Then
            TotalValueTextWidth = CType(TotalValueTextWidth * 1.1, Int32)
            cw = CType(cw * 1.1, Int32)
        End If

        ' With a client width of 300, column 0 spans from IconColWidth for 150 pixels, and column
        ' 1 runs from there to pixel 300.
        nColumnCount = 1
        ReDim ColLefts(nColumnCount)
        ReDim ColWidths(nColumnCount)
        '+++++ column positions
        ColLefts(0) = IconColWidth
        ColWidths(0) = cw
        For nColumn = 1 To nColumnCount
            ColLefts(nColumn) = ColLefts(nColumn - 1) + ColWidths(nColumn - 1)
            ColWidths(nColumn) = nListBoxWidth - ColLefts(nColumn)
        Next
        g.Dispose()

    End Sub

    ''' <summary>
    ''' Sets the row metrics and three column positions for lstLayers: caption font and height,
    ''' ellipsis width, line height, a footnote column sized to "[MM]", a DR column sized to a long
    ''' sample DR summary, and a coverage column taking what remains.
    ''' </summary>
    Private Sub SetLayersListSizes()
        Dim SpaceText As String
        Dim ValueText As String
        Dim TotalValueTextSize As System.Drawing.SizeF
        Dim TotalValueTextWidth As Integer
        Dim xWidth As Integer = 0
        Dim nColumn As Integer
        Dim g As System.Drawing.Graphics
        Dim TitleTextSize As System.Drawing.SizeF
        Dim nListBoxWidth As Integer
        Dim cw As Integer
        Dim nColumnCount As Integer

        SetDRNotesFont()

        'Get some things out of the way
        g = lstLayers.CreateGraphics
        nListBoxWidth = lstLayers.ClientSize.Width

        'Get the caption font (based on plain listbox font)
        LayersCaptionFont = New Font(lstLayers.Font.Name, lstLayers.Font.Size, FontStyle.Underline)

        '+++++ caption height
        TitleTextSize = g.MeasureString("This is some text", LayersCaptionFont, nListBoxWidth, StringFormat.GenericDefault)
        LayersCaptionHeight = CType(Int(TitleTextSize.Height) + 1, Int32)

        'Set width of an ellipsis
        TitleTextSize = g.MeasureString("...", lstLayers.Font)
        LayersEllipsisWidth = CType(Int(TitleTextSize.Width) + 1, Int32)


        '+++++ row width
        TitleTextSize = g.MeasureString("DB: 5 DR: 25/15 (Def: 1 Fort: 5)", lstLayers.Font, nListBoxWidth, StringFormat.GenericDefault)
        ' The DR column is as wide as a full sample summary, so typical DR, DB, deflect and
        ' fortify values fit without an ellipsis.
        cw = CType(TitleTextSize.Width, Int32)

        '+++++ row vertical line height
        LayersLineHeight = CType(Int(TitleTextSize.Height) + 1, Int32)
        LayersRowHeight = LayersCaptionHeight + LayersLineHeight

        TotalValueTextSize = g.MeasureString("[MM]", lstLayers.Font, nListBoxWidth, StringFormat.GenericDefault)
        TotalValueTextWidth = CType(TotalValueTextSize.Width, Int32)

        ' When there is room, both widths grow by 10%: a 400-pixel list with cw 150 and a 40-pixel
        ' footnote width passes (330 + 40 < 400), so cw becomes 165 and the footnote column 44.
        If nListBoxWidth > (cw * 2.2) + TotalValueTextWidth Then
            TotalValueTextWidth = CType(TotalValueTextWidth * 1.1, Int32)
            cw = CType(cw * 1.1, Int32)
        End If

        ' Column 0 starts after the icon column, column 1 follows it, and column 2 runs to the
        ' client edge; lstLayers_DrawItem right-aligns the coverage text there.
        nColumnCount = 2
        ReDim LayersColLefts(nColumnCount)
        ReDim LayersColWidths(nColumnCount)
        '+++++ column positions
        LayersColLefts(0) = LayersIconColWidth
        LayersColWidths(0) = TotalValueTextWidth
        LayersColLefts(1) = LayersColLefts(0) + LayersColWidths(0)
        LayersColWidths(1) = cw
        LayersColLefts(2) = LayersColLefts(1) + LayersColWidths(1)
        LayersColWidths(2) = nListBoxWidth - LayersColLefts(2)
        g.Dispose()

    End Sub


    '==================================================================================================== SHIELDS RELATED
    Private Sub SetShieldListSizes()
        ' Sets the shield list metrics: ellipsis width, a right-hand arc column sized to " Right
        ' Arm", the line and row heights, and a name column between the icon area and the arc
        ' column.
        Dim SpaceText As String
        Dim ValueText As String
        Dim TotalValueTextSize As System.Drawing.SizeF
        Dim TotalValueTextWidth As Integer
        Dim xWidth As Integer = 0
        Dim nColumn As Integer
        Dim g As System.Drawing.Graphics
        Dim TitleTextSize As System.Drawing.SizeF
        Dim nListBoxWidth As Integer
        Dim cw As Integer
        Dim nColumnCount As Integer

        SetDRNotesFont()

        'Get some things out of the way
        g = lstShields.CreateGraphics
        nListBoxWidth = lstShields.ClientSize.Width

        'Set width of an ellipsis
        TitleTextSize = g.MeasureString("...", lstShields.Font)
        ShieldEllipsisWidth = CType(Int(TitleTextSize.Width) + 1, Int32)

        'Set value column width
        TitleTextSize = g.MeasureString(" Right Arm", lstShields.Font, nListBoxWidth, StringFormat.GenericDefault)
        cw = CType(TitleTextSize.Width, Int32)

        'Set height to contain change bar
        ShieldLineHeight = CType(Int(TitleTextSize.Height) + 1, Int32)
        ' The line is at least 16 pixels so the 16-pixel arc icon fits.
        If ShieldLineHeight < 16 Then ShieldLineHeight = 16
        ShieldRowHeight = ShieldLineHeight + CType(TitleTextSize.Height, Int32) + 1

        nColumnCount = 1
        ReDim ShieldColLefts(nColumnCount) 'Base Trait
        ReDim ShieldColWidths(nColumnCount)  'Base Trait

        ' The arc column ends at the client edge, and the name column fills the space from the
        ' icon area up to it.
        ShieldColLefts(1) = nListBoxWidth - cw
        ShieldColWidths(1) = cw

        ShieldColLefts(0) = ShieldIconColLeft + ShieldIconColWidth
        ShieldColWidths(0) = nListBoxWidth - cw - ShieldColLefts(0)
        g.Dispose()

    End Sub

    ''' <summary>
    ''' Host entry point for refreshing after character changes; it runs the full Rebuild.
    ''' </summary>
    Public Sub UpdateYourDirtyItems()
        Rebuild()
    End Sub
    ''' <summary>
    ''' Rebuilds everything from the current character. It picks the body image: the character's
    ''' BodyImage, else its BodyImageFile from the parts image folder, else the built-in resource
    ''' whenever loading fails. It then clears both selections, recreates the working loadouts and
    ''' re-lays out the control. The order matters: AdjustLayout needs MySourceImage and the
    ''' loadouts set here.
    ''' </summary>
    Public Sub Rebuild()
        'This call is differnet that in other GCA versions. Here we handle the loading within the control
        'THe calling code does not have to worry about this.

        If MyChar Is Nothing = False Then
            ' A non-embedded active body image is loaded first, before BodyImage is read.
            If MyChar.ActiveBodyImage.IsEmbedded = False Then
                MyChar.ActiveBodyImage.LoadImage()
            End If
            If MyChar.BodyImage Is Nothing Then
                If MyChar.BodyImageFile <> "" Then
                    Dim filepath As String
                    filepath = ReturnFileNameWithFullyQualifiedPath(DFTypes.PartsImage, UserOrSysTypes.SystemFile, MyChar.BodyImageFile)
                    If FileExists(filepath) Then
                        Try
                            MySourceImage = New Bitmap(filepath)
                        Catch ex As Exception
                            MySourceImage = New Bitmap(My.Resources.image_body_locations_small)
                        End Try
                    Else
                        MySourceImage = New Bitmap(My.Resources.image_body_locations_small)
                    End If
                Else
                    MySourceImage = New Bitmap(My.Resources.image_body_locations_small)
                End If
            Else
                Try
                    MySourceImage = MyChar.BodyImage
                Catch ex As Exception
                    MySourceImage = New Bitmap(My.Resources.image_body_locations_small)
                End Try
            End If
        Else
            MySourceImage = New Bitmap(My.Resources.image_body_locations_small)
        End If

        ' Selections are cleared, so each rebuild, including a loadout change, starts with nothing
        ' selected or highlighted.
        MyActiveBodyPart = Nothing
        SelectedArmor = Nothing
        CreateMyLoadOuts()
        AdjustLayout()
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Gives the options button the same background the title strip gets in CreateBackerImage,
    ''' falling back to the header color when the title color is empty or transparent.
    ''' </summary>
    Public Sub SetBorder()

        If MyColorProfile.TitleBackColor = Color.Empty OrElse MyColorProfile.TitleBackColor = Color.Transparent Then
            btnOptions.BackColor = MyColorProfile.HeaderBackColor
        Else
            btnOptions.BackColor = MyColorProfile.TitleBackColor
        End If

    End Sub

    ''' <summary>
    ''' Reloads the armor color profile and recolors the options button; the lists and backer image
    ''' pick up the new profile the next time they draw.
    ''' </summary>
    Public Sub RefreshColors()
        MyColorProfile = EngineConfig.SystemBoxColors.CharacterTraitColors(TraitTypes.Armor)
        SetBorder()
    End Sub

    Public Function GetSelectedArmor() As GCATrait
        Return SelectedArmor
    End Function

    ''' <summary>
    ''' Clears the selection in all three lists, repaints them and redraws the body graphic so no
    ''' location keeps the armor glow.
    ''' </summary>
    Public Sub ClearSelectedArmor()
        SelectedArmor = Nothing
        lstLayers.ClearSelected()
        lstArmor.ClearSelected()
        lstLayers.Invalidate()
        lstArmor.Invalidate()
        lstShields.ClearSelected()
        lstShields.Invalidate()
        UpdateBackerImage()
    End Sub

    ''' <summary>
    ''' Makes the double-clicked shield the SelectedArmor, raising ArmorSelected if it changed, then
    ''' raises EditArmor.
    ''' </summary>
    Private Sub lstShields_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstShields.DoubleClick
        Dim ArmorItemAsGCATrait As GCATrait

        If lstShields.SelectedItem Is Nothing Then Exit Sub
        ArmorItemAsGCATrait = CType(lstShields.SelectedItem, GCATrait)
        If ArmorItemAsGCATrait Is Nothing = True Then Exit Sub

        If ArmorItemAsGCATrait.IDKey <> SelectedArmor.IDKey Then
            SelectedArmor = ArmorItemAsGCATrait
            RaiseEvent ArmorSelected(SelectedArmor, Me)
        End If

        RaiseEvent EditArmor(SelectedArmor, Me)
    End Sub

    ''' <summary>
    ''' Owner-draws one shield row. The first line holds the name and, at the right, the arc name.
    ''' The second line has an arc icon at the left and the stats text with DB, DR, deflect, fortify
    ''' and block values, and any DR notes wrap below. Shield rows get no body-part highlight
    ''' colors.
    ''' </summary>
    Private Sub lstShields_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles lstShields.DrawItem
        Dim nLeft As Integer
        Dim nTop As Integer
        Dim nWidth As Integer
        Dim nHeight As Integer
        Dim nIconLeft As Integer
        Dim nIconTop As Integer
        Dim nIconWidth As Integer
        Dim myBack As Brush
        Dim myFore As Brush
        Dim myBorder As Pen
        Dim nColCount As Integer
        Dim nColPointer As Integer
        Dim IDKey As Long
        Dim ArmorItemAsGCATrait As GCATrait
        Dim ListItemHeight As Integer
        Dim nGlassHeight As Integer
        Dim DrawAsSelected As Boolean
        Dim TraitNotes() As String
        Dim nColLeft As Integer
        Dim nColWidth As Integer
        Dim sText As String
        Dim sTextLine As String
        Dim nTextTop As Integer
        Dim nextRow As Integer
        Dim GlyphText As String
        Dim TextFormat As StringFormat = New StringFormat
        Dim DRNoteFormat As StringFormat = New StringFormat
        Dim g As Graphics
        Dim MyRect As Rectangle
        Dim r As RectangleF
        Dim ShieldArcSet As String
        Dim sFontText As String
        Dim FontSize As System.Drawing.SizeF
        Dim IconImage As Bitmap
        Dim LayerIconImage As Bitmap
        Dim LayerFlexible As Boolean
        Dim DrawMyImage As Boolean
        Dim IconCenterOffset As Integer
        Dim IconPoint As Point
        Dim LayerIconAttributes As System.Drawing.Imaging.ImageAttributes
        Dim ShieldTextHeight As Integer
        Dim ShieldTitleHeight As Integer
        Dim ShieldDRHeight As Integer
        Dim NonTitleRowHeight As Integer
        Dim DRTextMeasures As System.Drawing.SizeF
        Dim LineLeft As Integer
        Dim LineWidth As Integer
        Dim BorderColor As Color
        Dim DrawBrushLoc As Point
        Dim DrawBrushSize As SizeF
        Dim DrawOptions As Boolean
        Dim TransOption As String
        Dim OptionsPoint As Point

        '------------------ Set the LEFT and TOP values for drawing the Item.
        With e.Bounds
            nLeft = .Left
            nTop = .Top
            nWidth = .Width
            nHeight = .Height
        End With

        '------------------ Set a default starting point for the 1st column
        With e
            nColLeft = 0
            nColWidth = 0
            sText = ""
            IDKey = 0
            nextRow = 0
            GlyphText = ""
            nIconLeft = 0
            ShieldTitleHeight = 0
        End With

        TextFormat = New StringFormat
        DRNoteFormat = New StringFormat

        '------------------ Exit if there is no Item to draw, or no
        ' ListItem object was provided.
        If e.Index = -1 Then Exit Sub
        If e.Index > (lstShields.Items.Count - 1) Then Exit Sub

        '------------------ Get the Item from the ListItem object.
        nColCount = UBound(ShieldColLefts)

        ' UBound gives 1 for the two shield columns set by SetShieldListSizes.
        ArmorItemAsGCATrait = CType(lstShields.Items.Item(e.Index), GCATrait)

        IconImage = Nothing

        'Create a "formatter" object that indicates how we want to
        ' format the text for the Lists Items:
        ' Left alignment, Vertically centered, no word wrapping
        TextFormat.Alignment = StringAlignment.Near
        TextFormat.LineAlignment = StringAlignment.Center
        TextFormat.FormatFlags = Drawing.StringFormatFlags.NoWrap
        '
        DRNoteFormat.Alignment = StringAlignment.Near
        DRNoteFormat.LineAlignment = StringAlignment.Center
        DRNoteFormat.FormatFlags = Drawing.StringFormatFlags.NoWrap
        g = e.Graphics

        '------------------ Set the brushes to use the current colors that are
        ' set for the BoxTraits object:
        e.DrawBackground()
        myFore = New SolidBrush(MyColorProfile.TraitForeColor)
        myBack = New SolidBrush(MyColorProfile.TraitBackColor)
        myBorder = New Pen(MyColorProfile.TraitBorderColor)

        '------------------ Store the LocationAndSize that we will need to draw
        ' the icon and text; and the brush
        DrawBrushLoc = New Point(0, nTop)
        DrawBrushSize = New SizeF(CType(nWidth, Single), CType(nHeight, Single))

        '------------------  the colors last!
        ' And finally, if the user has selected the list item,
        ' then drawing it with the system mselect color
        If ((e.State And DrawItemState.Selected) = DrawItemState.Selected) Then
            ' Draw the background and focus rectangle for a selected item.
            myFore = New SolidBrush(MyColorProfile.SelectedTraitForeColor)
            myBack = New SolidBrush(MyColorProfile.SelectedTraitBackColor)
            myBorder = New Pen(MyColorProfile.SelectedTraitBorderColor)
        Else
            '------------------ Check for even/odd rows for the alternation colors.
            If ((e.Index / 2) <> (e.Index \ 2)) Then
                myFore = New SolidBrush(MyColorProfile.AltTraitForeColor)
                myBack = New SolidBrush(MyColorProfile.AltTraitBackColor)
                myBorder = New Pen(MyColorProfile.AltTraitBorderColor)
            End If
        End If
        '------------------ Lay down the background
        g.FillRectangle(myBack, New RectangleF(DrawBrushLoc, DrawBrushSize))
        g.DrawRectangle(myBorder, CType(DrawBrushLoc.X, Single), CType(DrawBrushLoc.Y, Single), DrawBrushSize.Width - myBorder.Width, DrawBrushSize.Height - myBorder.Width)




        'make sure to draw row by row when setting the left margin for each row; change text to use display name instead of name to enable alternatives for this column and save space
        'draw the name in the first and second columns
        'draw the name as needed across multiple lines
        TextFormat.Alignment = StringAlignment.Near
        sText = ArmorItemAsGCATrait.DisplayName
        nColLeft = ShieldColLefts(0)
        nColWidth = ShieldColWidths(0)
        DrawBrushLoc = New Point(nColLeft, nTop) 'define here so it will work for all entries in all columns
        DrawBrushSize = New SizeF(CType(nColWidth, Single), CType(ShieldLineHeight, Single))

        FontSize = g.MeasureString(sText, sender.Font)
        ' An over-wide name is cut to the name column minus the ellipsis width, with "..." drawn
        ' right after it.
        If FontSize.Width > nColWidth Then
            FontSize = g.MeasureString(sText, sender.Font, nColWidth - ShieldEllipsisWidth, TextFormat)
            DrawBrushSize = New SizeF(FontSize.Width, CType(ShieldLineHeight, Single))
            g.DrawString("...", sender.font, myFore, New RectangleF(New Point(CType((nColLeft + DrawBrushSize.Width), Int32), nTop), New SizeF(CType(ShieldEllipsisWidth, Single), ShieldLineHeight)), DRNoteFormat)
        End If
        r = New RectangleF(DrawBrushLoc, DrawBrushSize)
        g.DrawString(sText, sender.Font, myFore, r, TextFormat)

        'draw the arc name in the "value" position
        ShieldArcSet = CType(MyCurrentLoadOut.ShieldArcs(ArmorItemAsGCATrait.CollectionKey), String)
        nColLeft = ShieldColLefts(1)
        nColWidth = ShieldColWidths(1)
        DrawBrushLoc = New Point(nColLeft, nTop)
        DrawBrushSize = New SizeF(CType(nColWidth, Single), CType(ShieldLineHeight, Single))
        r = New RectangleF(DrawBrushLoc, DrawBrushSize)
        g.DrawString(ShieldArcSet, sender.Font, myFore, r, TextFormat)

        'SECOND ROW
        NonTitleRowHeight = nTop + ShieldLineHeight
        'draw the icon if one is available for this item
        nGlassHeight = 0
        ' Centers the 16-pixel arc icon vertically, 4 pixels from the left edge: a 36-pixel row
        ' gives an offset of 10.
        If nHeight > 16 Then
            nGlassHeight = (nHeight - 16) \ 2
        End If

        DrawBrushLoc = New Point(4, nTop + nGlassHeight)
        LayerIconAttributes = New System.Drawing.Imaging.ImageAttributes()
        LayerIconAttributes.SetColorKey(Color.Magenta, Color.Magenta)

        ' The arc name, in lowercase, chooses the icon: "back", "left arm" or "right arm", with
        ' any other arc getting the none icon.
        sText = ShieldArcSet.ToLower
        If sText = "back" Then
            LayerIconImage = New Bitmap(My.Resources.megahex_16_back)
        ElseIf sText = "left arm" Then
            LayerIconImage = New Bitmap(My.Resources.megahex_16_leftarc)
        ElseIf sText = "right arm" Then
            LayerIconImage = New Bitmap(My.Resources.megahex_16_rightarc)
        Else
            LayerIconImage = New Bitmap(My.Resources.megahex_16_none)
        End If

        g.DrawImage(LayerIconImage, New Rectangle(DrawBrushLoc.X, DrawBrushLoc.Y, LayerIconImage.Width, LayerIconImage.Height), 0, 0, LayerIconImage.Width, LayerIconImage.Height, GraphicsUnit.Pixel, LayerIconAttributes)
        LayerIconImage.Dispose()
        LayerIconAttributes.Dispose()
        sTextLine = ""
        sText = ""
        ' chardr "3", chardb "2" and a block score of "9" produce "DB: 2 DR: 3 Block: 9"; deflect
        ' and fortify, when present, go in parentheses before " Block:".
        If ArmorItemAsGCATrait.TagItem("chardr") <> "" Then
            sText = "DR: " & ArmorItemAsGCATrait.TagItem("chardr")
        Else
            If ArmorItemAsGCATrait.ItemType = TraitTypes.Stats Then
                sText = "DR: " & ArmorItemAsGCATrait.Score.ToString
            End If
        End If

        If ArmorItemAsGCATrait.TagItem("chardb") <> "" Then
            sText = "DB: " & ArmorItemAsGCATrait.TagItem("chardb") & " " & sText
        End If
        sTextLine = ""
        If ArmorItemAsGCATrait.TagItem("chardeflect") <> "" Then
            sTextLine = "Def: " & ArmorItemAsGCATrait.TagItem("chardeflect")
        End If
        If ArmorItemAsGCATrait.TagItem("charfortify") <> "" Then
            If sTextLine = "" Then
                sTextLine = "Fort: " & ArmorItemAsGCATrait.TagItem("charfortify")
            Else
                sTextLine += " Fort: " & ArmorItemAsGCATrait.TagItem("charfortify")
            End If
        End If
        If sTextLine <> "" Then
            sText += " (" & sTextLine & ")"
        End If
        ' The block score is added only for items with a DB value and is read through
        ' DamageModeTagItem with mode 1.
        If ArmorItemAsGCATrait.TagItem("chardb") <> "" Then
            sTextLine = " Block: "
            sTextLine += ArmorItemAsGCATrait.DamageModeTagItem(1, "charblockscore")
            sText += sTextLine
        End If
        FontSize = g.MeasureString(sText, sender.Font)
        ' The stats line takes its own measured height, so the notes below start right after it.
        ShieldTitleHeight = CType(FontSize.Height, Int32) + 1
        nColLeft = ShieldColLefts(0)
        nColWidth = ShieldColWidths(0)
        DrawBrushLoc = New Point(nColLeft, NonTitleRowHeight) 'define here so it will work for all entries in all columns
        DrawBrushSize = New SizeF(CType(nColWidth, Single), CType(ShieldTitleHeight, Single))

        If FontSize.Width > nColWidth Then
            FontSize = g.MeasureString(sText, sender.Font, nColWidth - ShieldEllipsisWidth, TextFormat)
            DrawBrushSize = New SizeF(FontSize.Width, CType(ShieldTitleHeight, Single))
            g.DrawString("...", sender.font, myFore, New RectangleF(New Point(CType((nColLeft + DrawBrushSize.Width), Int32), NonTitleRowHeight), New SizeF(CType(ShieldEllipsisWidth, Single), ShieldTitleHeight)), DRNoteFormat)
        End If

        r = New RectangleF(DrawBrushLoc, DrawBrushSize)

        g.DrawString(sText, sender.Font, myFore, r, TextFormat)

        NonTitleRowHeight += ShieldTitleHeight



        If ArmorItemAsGCATrait.DRNotesCount > 0 Then
            TextFormat.Alignment = StringAlignment.Near
            ' Clearing the flags turns off NoWrap, so the DR notes wrap across both shield
            ' columns.
            TextFormat.FormatFlags = 0
            nColLeft = ShieldColLefts(0)
            nColWidth = ShieldColWidths(0) + ShieldColWidths(1)
            sText = ArmorItemAsGCATrait.DRNotesText(" • ")
            FontSize = g.MeasureString(sText, DRNotesFont, nColWidth, TextFormat)

            DrawBrushLoc = New Point(nColLeft, NonTitleRowHeight)
            DrawBrushSize = New SizeF(CType(nColWidth, Single), FontSize.Height)
            r = New RectangleF(DrawBrushLoc, DrawBrushSize)
            g.DrawString(sText, DRNotesFont, myFore, r, TextFormat)
        End If


        '---draw the border around a selected item.
        e.DrawFocusRectangle()

    End Sub

    ''' <summary>
    ''' Row height is the name line (at least 16) plus one stats line, measured on a fixed sample
    ''' string, plus the wrapped DR notes over both columns. The result goes into ShieldListHeights
    ''' for AdjustLayout.
    ''' </summary>
    Private Sub lstShields_MeasureItem(ByVal sender As Object, ByVal e As System.Windows.Forms.MeasureItemEventArgs) Handles lstShields.MeasureItem
        Dim sText As String
        Dim ThisItem As Object
        Dim ArmorItemAsGCATrait As GCATrait
        Dim sngWidth As Single
        Dim g As Graphics
        Dim TextSize As SizeF
        Dim sngMaxHeight As Single
        Dim nColCount As Integer
        Dim nTextHeight As Integer
        Dim sFontText As String

        '------------------ Exit if there is no Item to draw, or no
        ' ListItem object was provided.
        If e.Index = -1 Then Exit Sub
        If e.Index > (lstShields.Items.Count - 1) Then Exit Sub

        '------------------ Get the Item from the ListItem object.
        nColCount = UBound(ShieldColLefts)
        ArmorItemAsGCATrait = CType(lstShields.Items.Item(e.Index), GCATrait)
        g = e.Graphics
        sngMaxHeight = 0
        nTextHeight = 0
        sFontText = ""

        sFontText = ArmorItemAsGCATrait.DisplayName
        TextSize = g.MeasureString(sFontText, sender.Font)
        ' This overwrites the shared ShieldLineHeight for each measured item, so
        ' lstShields_DrawItem uses the value from the most recent measurement.
        ShieldLineHeight = CType(TextSize.Height, Int32) + 1
        If ShieldLineHeight < 16 Then ShieldLineHeight = 16
        sngMaxHeight = ShieldLineHeight


        ' The stats line height is taken from a fixed sample string, not from the item's actual
        ' stats text.
        sFontText = "(qM)"
        TextSize = g.MeasureString(sFontText, sender.Font)
        sngMaxHeight += CType(TextSize.Height, Int32) + 1

        With ArmorItemAsGCATrait
            '---check if there are any notes for this item
            If .DRNotesCount > 0 Then
                sngWidth = ShieldColWidths(0) + ShieldColWidths(1)
                TextSize = g.MeasureString(.DRNotesText(" • "), DRNotesFont, sngWidth)
                sngMaxHeight += TextSize.Height
                e.ItemHeight = CType(sngMaxHeight, Int32)
                ShieldListHeights(e.Index) = e.ItemHeight
            Else
                e.ItemHeight = CType(sngMaxHeight, Int32)
                ShieldListHeights(e.Index) = e.ItemHeight
            End If

        End With

    End Sub

    ''' <summary>
    ''' Selecting a shield clears the layers and armor selections and any active body part, then
    ''' raises ArmorSelected with the shield.
    ''' </summary>
    Private Sub lstShields_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstShields.SelectedIndexChanged
        Dim NeedToRedrawLists As Boolean

        NeedToRedrawLists = False
        If lstShields.SelectedItem Is Nothing = False Then
            If lstLayers.SelectedIndex >= 0 Then lstLayers.ClearSelected()
            If lstArmor.SelectedIndex >= 0 Then lstArmor.ClearSelected()
            If MyActiveBodyPart Is Nothing = False Then MyActiveBodyPart = Nothing : NeedToRedrawLists = True
            SelectedArmor = CType(lstShields.SelectedItem, GCATrait)
            RaiseEvent ArmorSelected(SelectedArmor, Me)
        End If

        If NeedToRedrawLists = True Then
            lstLayers.Invalidate()
            lstArmor.Invalidate()
            lstShields.Invalidate()
        End If

        ' Always redraws the body graphic so the glow matches the new selection.
        UpdateBackerImage()
    End Sub


    ''' <summary>
    ''' The DR notes font is a little smaller than the control font: 0.5 point smaller up to 9
    ''' points, 1 point above that. For example, 8.25 gives 7.75 and 10 gives 9.
    ''' </summary>
    Private Sub SetDRNotesFont()
        If Font.Size <= 9 Then
            DRNotesFont = New Font(Me.Font.Name, CType(Font.Size - 0.5, Single))
        Else
            DRNotesFont = New Font(Me.Font.Name, Font.Size - 1)
        End If


    End Sub

End Class
