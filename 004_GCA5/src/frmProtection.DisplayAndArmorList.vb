' Draws and drives the protection form's body-image panel and its two owner-drawn trait lists. The
' display panel either keeps a fixed size (the image times ImageScaleFactor) or is left to
' fit-to-window scaling, and it scrolls its container when dragged: MouseDown, MouseMove and
' MouseUp share m_MouseDown, the anchor m_MouseDownX/Y in screen coordinates, and
' m_ActionPerformed. lstArmor and lstOtherSources draw each row as a caption line plus a column
' line laid out by ColLefts/ColWidths (or OtherColLefts/OtherColWidths), with ellipsis truncation
' and icons. Button and checkbox handlers change the current loadout or scaling and then rebuild
' shields, layers and body. The Refreshing flag makes combo and resize handlers exit while those
' rebuilds run.
Imports System.Drawing.Imaging
Imports GCA5Engine

Partial Public Class frmProtection
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each of the panel's three size events asks for a repaint of the form itself; no
    ''' child-control argument is passed.
    ''' </summary>
    Private Sub pnlDisplay_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlDisplay.ClientSizeChanged, pnlDisplay.SizeChanged, pnlDisplay.Resize
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Applies only when fit-to-window scaling is off: the panel's client area is pinned to the
    ''' source image times ImageScaleFactor. For example, a 400 x 600 image at factor 1.2 gives
    ''' Int(480)+1 = 481 by Int(720)+1 = 721. When ImageScaling is True the panel size is left alone
    ''' here.
    ''' </summary>
    Private Sub pnlDisplay_Layout(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles pnlDisplay.Layout
        If ImageScaling = False Then
            Dim img As Bitmap
            Dim newH, newW As Integer

            img = MySourceImage

            ' Int drops the fraction, and the +1 keeps the panel from being a pixel short of the
            ' scaled image.
            newW = Int(img.Size.Width * ImageScaleFactor) + 1
            newH = Int(img.Size.Height * ImageScaleFactor) + 1

            pnlDisplay.ClientSize = New Size(newW, newH)

            Me.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Starts a drag by storing the press point in screen coordinates. Scrolling the container
    ''' moves this panel under the cursor, so panel-relative coordinates would drift while dragging;
    ''' screen coordinates stay stable.
    ''' </summary>
    Private Sub pnlDisplay_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlDisplay.MouseDown
        Dim loc As System.Drawing.Point
        m_MouseDown = True
        loc = pnlDisplay.PointToScreen(e.Location)
        m_MouseDownX = loc.X
        m_MouseDownY = loc.Y
        ' Stays False for a press with no movement and is set to True by MouseMove once a drag has
        ' scrolled.
        m_ActionPerformed = False
    End Sub

    ''' <summary>
    ''' Ends the drag; m_ActionPerformed keeps whatever MouseMove set during this press.
    ''' </summary>
    Private Sub pnlDisplay_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlDisplay.MouseUp
        m_MouseDown = False
    End Sub

    ''' <summary>
    ''' Drag-to-scroll: the container scrolls by the pointer's movement since the last event,
    ''' reversed, so the image follows the pointer. Moving the mouse 10 px left gives dx = +10,
    ''' raising the horizontal scroll value by 10 before clamping to the bar's Minimum..Maximum.
    ''' </summary>
    Private Sub pnlDisplay_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlDisplay.MouseMove
        Dim loc As System.Drawing.Point
        Dim dx As Integer
        Dim dy As Integer
        Dim x_min As Integer
        Dim x_max As Integer
        Dim y_min As Integer
        Dim y_max As Integer
        Dim x_current As Integer
        Dim y_current As Integer

        With pnlContainer
            If m_MouseDown Then
                loc = pnlDisplay.PointToScreen(e.Location)
                ' Mouse-move events with no real change in screen position do nothing.
                If m_MouseDownX <> loc.X OrElse m_MouseDownY <> loc.Y Then
                    .SuspendLayout()
                    dx = m_MouseDownX - loc.X
                    dy = m_MouseDownY - loc.Y

                    x_min = .HorizontalScroll.Minimum
                    x_max = .HorizontalScroll.Maximum
                    y_min = .VerticalScroll.Minimum
                    y_max = .VerticalScroll.Maximum

                    ' HorizontalScroll.Value and VerticalScroll.Value are read because they are
                    ' positive offsets, which is the form AutoScrollPosition expects when set; the
                    ' AutoScrollPosition getter would return negated values.
                    x_current = .HorizontalScroll.Value
                    y_current = .VerticalScroll.Value

                    x_current += dx
                    If x_current > x_max Then x_current = x_max
                    If x_current < x_min Then x_current = x_min
                    y_current += dy
                    If y_current > y_max Then y_current = y_max
                    If y_current < y_min Then y_current = y_min

                    ' Moving the anchor to the current point makes each event scroll only by the
                    ' step since the previous event; without it the distance from the original
                    ' press would be added again on every move.
                    m_MouseDownX = loc.X
                    m_MouseDownY = loc.Y

                    .AutoScrollPosition = New System.Drawing.Point(x_current, y_current)

                    .ResumeLayout()

                    m_ActionPerformed = True
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Paints one lstArmor row: a background showing selection, stripe and whether the trait is
    ''' layered on the active body part; the trait name in CaptionFont; a column line with
    ''' DB/DR/deflect/fortify and coverage; a loadout checkbox icon; and, when the trait has DR
    ''' notes, a wrapped notes block. Row heights come from lstArmor_MeasureItem, which sizes the
    ''' notes block with the same font and width.
    ''' </summary>
    Private Sub lstArmor_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles lstArmor.DrawItem
        Dim ItemWidth As Integer
        Dim ItemHeight As Integer
        Dim ItemLeft As Integer
        Dim ItemTop As Integer
        Dim il As Bitmap
        Dim MyBrush As Brush
        Dim MyTrait As GCATrait
        Dim MyPen As Pen
        Dim MyTextBrush As Brush
        Dim ColX As Integer
        Dim myStringFormat As StringFormat
        Dim myStringFormatEllipsis As StringFormat
        Dim myGraphic As Graphics
        Dim im_att As ImageAttributes
        Dim DestRectF As RectangleF
        Dim IconColY As Integer
        Dim TextSize As SizeF
        Dim TextLeft As Integer
        Dim TextWidth As Integer
        Dim colIdx As Integer
        Dim TextRect As Point
        Dim TextSizeF As SizeF
        Dim TextBlock As String
        Dim Additional As String
        Dim OutputCols() As String
        Dim TextTop As Integer
        Dim ij As Integer
        Dim isArmor As Boolean

        With e.Bounds
            ItemLeft = .Left
            ItemTop = .Top
            ItemWidth = .Width
            ItemHeight = .Height
        End With

        TextWidth = 0
        TextLeft = 0
        TextBlock = ""
        ColX = 0

        myStringFormat = New StringFormat

        myStringFormatEllipsis = New StringFormat

        ' Both checks skip draw requests that have no list item to read.
        If e.Index = -1 Then Exit Sub
        If e.Index > lstArmor.Items.Count - 1 Then Exit Sub

        ' colIdx is the last index of ColLefts, and ColWidths and OutputCols are indexed over the
        ' same range. OutputCols(1) and ColWidths(1) are used unconditionally, so the column
        ' arrays need at least two entries.
        colIdx = UBound(ColLefts)

        MyTrait = lstArmor.Items.Item(e.Index)

        isArmor = False

        ' isArmor is True only when there is an active body part with a non-empty name and an
        ' ArmorLayers collection that holds this trait's key; any missing piece leaves it False.
        If Not MyActiveBodyPart Is Nothing Then
            If MyActiveBodyPart.Name <> "" Then
                If Not MyActiveBodyPart.ArmorLayers Is Nothing Then
                    If MyActiveBodyPart.ArmorLayers.Contains(MyTrait.CollectionKey) = True Then
                        isArmor = True
                    End If
                End If
            End If
        End If
        il = Nothing

        myStringFormat.Alignment = StringAlignment.Near
        myStringFormat.LineAlignment = StringAlignment.Center
        myStringFormat.FormatFlags = StringFormatFlags.NoWrap

        myStringFormatEllipsis.Alignment = StringAlignment.Near
        myStringFormatEllipsis.LineAlignment = StringAlignment.Center
        myStringFormatEllipsis.FormatFlags = StringFormatFlags.NoWrap

        myGraphic = e.Graphics

        e.DrawBackground()

        TextRect = New Point(0, ItemTop)
        TextSizeF = New SizeF(ItemWidth, ItemHeight)

        ' Background rules: a selected row uses the highlight colours. Otherwise odd rows get a
        ' ControlLight stripe, or Gold if layered on the active part. Even rows keep
        ' DrawBackground's colour, or get Yellow if layered.
        If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
            MyTextBrush = System.Drawing.SystemBrushes.HighlightText
            MyBrush = SystemBrushes.Highlight
            MyPen = SystemPens.Highlight
            myGraphic.FillRectangle(MyBrush, New RectangleF(TextRect, TextSizeF))
            ' Subtracting the pen width keeps the outline inside the row bounds.
            myGraphic.DrawRectangle(MyPen, TextRect.X, TextRect.Y, TextSizeF.Width - MyPen.Width, TextSizeF.Height - MyPen.Width)
        Else
            MyTextBrush = SystemBrushes.ControlText
            ' Floating division differs from integer division only for odd indices: for index 3,
            ' 3/2 = 1.5 but 3\2 = 1.
            If (e.Index / 2) <> (e.Index \ 2) Then
                MyBrush = SystemBrushes.ControlLight
                MyPen = SystemPens.ControlLight
                If isArmor = True Then
                    MyBrush = Brushes.Gold
                    MyPen = Pens.Gold
                End If
                myGraphic.FillRectangle(MyBrush, New RectangleF(TextRect, TextSizeF))
                myGraphic.DrawRectangle(MyPen, TextRect.X, TextRect.Y, TextSizeF.Width - MyPen.Width, TextSizeF.Height - MyPen.Width)
            Else
                If isArmor = True Then
                    MyBrush = Brushes.Yellow
                    MyPen = Pens.Yellow
                    myGraphic.FillRectangle(MyBrush, New RectangleF(TextRect, TextSizeF))
                    myGraphic.DrawRectangle(MyPen, TextRect.X, TextRect.Y, TextSizeF.Width - MyPen.Width, TextSizeF.Height - MyPen.Width)
                End If
            End If
        End If

        ' The caption line sits right of the icon column and is CaptionHeight tall.
        myStringFormat.Alignment = StringAlignment.Near
        TextBlock = MyTrait.DisplayName

        TextLeft = ItemLeft + IconColWidth
        TextWidth = ItemWidth - IconColWidth

        TextRect = New Point(TextLeft, ItemTop)
        TextSizeF = New SizeF(TextWidth, CaptionHeight)

        TextSize = myGraphic.MeasureString(TextBlock, CaptionFont)

        ' Too wide: the text is measured again, limited to TextWidth - ellipsisWidth with NoWrap,
        ' to get the width that fits. The draw rectangle shrinks to that width and "..." is drawn
        ' right after it. With TextWidth 200 and ellipsisWidth 12, the name is clipped to at most
        ' 188 px. The dots use the list's font, not CaptionFont.
        If TextSize.Width > TextWidth Then
            TextSize = myGraphic.MeasureString(TextBlock, CaptionFont, TextWidth - ellipsisWidth, myStringFormat)
            TextSizeF = New SizeF(TextSize.Width, CaptionHeight)
            myGraphic.DrawString("...", sender.font, MyTextBrush, New RectangleF(New Point(TextLeft + TextSizeF.Width, ItemTop), New SizeF(ellipsisWidth, CaptionHeight)), myStringFormatEllipsis)
        End If

        DestRectF = New RectangleF(TextRect, TextSizeF)
        myGraphic.DrawString(TextBlock, CaptionFont, MyTextBrush, DestRectF, myStringFormat)

        ' Column 0 builds as DB, then DR, then a bracketed deflect/fortify part. Tags DB 2, DR 4,
        ' deflect 1, fortify 3 give "DB: 2 DR: 4 (Def: 1 Fort: 3)". DB alone gives "DB: 2 "
        ' because the unset entry concatenates as an empty string.
        ReDim OutputCols(colIdx)

        If MyTrait.TagItem("chardr") <> "" Then
            OutputCols(0) = "DR: " & MyTrait.TagItem("chardr")
        End If

        If MyTrait.TagItem("chardb") <> "" Then
            OutputCols(0) = "DB: " & MyTrait.TagItem("chardb") & " " & OutputCols(0)
        End If

        Additional = ""
        If MyTrait.TagItem("chardeflect") <> "" Then
            Additional = "Def: " & MyTrait.TagItem("chardeflect")
        End If
        If MyTrait.TagItem("charfortify") <> "" Then
            If Additional = "" Then
                Additional = "Fort: " & MyTrait.TagItem("charfortify")
            Else
                Additional = Additional & " Fort: " & MyTrait.TagItem("charfortify")
            End If
        End If

        If Additional <> "" Then
            OutputCols(0) = OutputCols(0) & " (" & Additional & ")"
        End If

        ' Column 1 shows the trait's location coverage tag as it stands, possibly empty.
        OutputCols(1) = MyTrait.TagItem("locationcoverage")

        TextTop = ItemTop + CaptionHeight

        ' The second line starts CaptionHeight below the row top. Column 1 is right-aligned and
        ' every other column left-aligned. Columns are placed at the absolute x positions in
        ' ColLefts, not offset by ItemLeft.
        For ij = 0 To colIdx
            Select Case ij
                Case 1
                    myStringFormat.Alignment = StringAlignment.Far
                Case Else
                    myStringFormat.Alignment = StringAlignment.Near
            End Select

            TextBlock = OutputCols(ij)
            TextLeft = ColLefts(ij)
            TextWidth = ColWidths(ij)

            TextRect = New Point(TextLeft, TextTop)
            TextSizeF = New SizeF(TextWidth, LineHeight)

            ' Same ellipsis truncation as the caption, but measured and drawn in the list's own
            ' font and LineHeight tall.
            TextSize = myGraphic.MeasureString(TextBlock, sender.Font)

            If TextSize.Width > TextWidth Then
                TextSize = myGraphic.MeasureString(TextBlock, sender.Font, TextWidth - ellipsisWidth, myStringFormat)
                TextSizeF = New SizeF(TextSize.Width, LineHeight)
                myGraphic.DrawString("...", sender.Font, MyTextBrush, New RectangleF(New Point(TextLeft + TextSizeF.Width, TextTop), New SizeF(ellipsisWidth, LineHeight)), myStringFormatEllipsis)
            End If

            DestRectF = New RectangleF(TextRect, TextSizeF)
            myGraphic.DrawString(TextBlock, sender.Font, MyTextBrush, DestRectF, myStringFormat)
        Next

        ' Centres the 24-pixel icon vertically: a 40-pixel row gives (40 - 24) \ 2 = 8. Rows 24
        ' pixels or shorter put the icon at the top.
        IconColY = 0
        If ItemHeight > 24 Then
            IconColY = (ItemHeight - 24) \ 2
        End If

        TextRect = New Point(0, ItemTop + IconColY)
        im_att = New ImageAttributes

        ' Magenta pixels in the icon are drawn transparent.
        im_att.SetColorKey(Color.Magenta, Color.Magenta)

        ' The checkbox icon is drawn only while the list is enabled. It is ticked when the current
        ' loadout's ArmorItems contains this trait's key. Each resource image is copied into a
        ' Bitmap inside Using, so the resource is disposed straight away and the copy after
        ' drawing.
        If lstArmor.Enabled = True Then
            If MyCurrentLoadOut.ArmorItems.Contains(MyTrait.CollectionKey) Then
                Using res As Image = My.Resources.alpha_24_checkbox_ticked
                    il = New Bitmap(res)
                End Using
                myGraphic.DrawImage(il, New System.Drawing.Rectangle(TextRect.X, TextRect.Y, il.Width, il.Height), 0, 0, il.Width, il.Height, GraphicsUnit.Pixel, im_att)
            Else
                Using res As Image = My.Resources.alpha_24_checkbox_clear
                    il = New Bitmap(res)
                End Using
                myGraphic.DrawImage(il, New System.Drawing.Rectangle(TextRect.X, TextRect.Y, il.Width, il.Height), 0, 0, il.Width, il.Height, GraphicsUnit.Pixel, im_att)
            End If
            il.Dispose()
        End If

        ' DR notes go on a third block one LineHeight below the column line, starting at the icon
        ' column and as wide as the first two columns. LineLimit draws only whole lines. This is
        ' the same text, font and width lstArmor_MeasureItem uses, so the block fits the measured
        ' row.
        If MyTrait.DRNotesCount > 0 Then
            TextTop = TextTop + LineHeight
            myStringFormat.Alignment = StringAlignment.Near
            myStringFormat.FormatFlags = StringFormatFlags.LineLimit
            TextLeft = ItemLeft + Me.IconColWidth
            TextWidth = ColWidths(0) + ColWidths(1)
            TextBlock = MyTrait.DRNotesText(" • ")
            TextSize = myGraphic.MeasureString(TextBlock, DRNotesFont, TextWidth)
            TextRect = New Point(TextLeft, TextTop)
            TextSizeF = New SizeF(TextWidth, TextSize.Height)
            DestRectF = New RectangleF(TextRect, TextSizeF)
            myGraphic.DrawString(TextBlock, DRNotesFont, MyTextBrush, DestRectF, myStringFormat)
        End If

        ' These objects were created for this row only, so they are released once the row is
        ' drawn.
        im_att.Dispose()
        myStringFormat.Dispose()
        myStringFormatEllipsis.Dispose()

        e.DrawFocusRectangle()
    End Sub

    Private Sub lstArmor_MeasureItem(ByVal sender As Object, ByVal e As System.Windows.Forms.MeasureItemEventArgs) Handles lstArmor.MeasureItem
        Dim MyTrait As GCATrait
        Dim mygraphic As Graphics
        Dim x As SizeF
        Dim drNW As Integer
        Dim colIdx As Integer

        If e.Index = -1 Then Exit Sub
        If e.Index > lstArmor.Items.Count - 1 Then Exit Sub

        colIdx = UBound(ColLefts)

        MyTrait = lstArmor.Items.Item(e.Index)

        mygraphic = e.Graphics

        If MyTrait.DRNotesCount > 0 Then
            drNW = ColWidths(0) + ColWidths(1)
            x = mygraphic.MeasureString(MyTrait.DRNotesText(" • "), DRNotesFont, drNW)

            e.ItemHeight = CaptionHeight + LineHeight + x.Height
        Else
            e.ItemHeight = CaptionHeight + LineHeight
        End If
    End Sub

    ''' <summary>
    ''' Ignored while Refreshing is set, so filling the combo during a rebuild does not change the
    ''' arc. The trait comes from the combo's Tag, and the selected index is passed as the new arc.
    ''' </summary>
    Private Sub cmbActiveShieldArc_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbActiveShieldArc.SelectedIndexChanged
        Dim MyTrait As GCATrait

        If Refreshing = True Then Exit Sub

        MyTrait = sender.tag

        ChangeShieldArc(MyTrait, sender.SelectedIndex)
    End Sub

    ''' <summary>
    ''' Adds every applicable trait (a 1-based collection) to the current loadout. It then repaints
    ''' the list so the checkboxes update, and rebuilds the shields, layers list, body and body
    ''' parts from the new loadout.
    ''' </summary>
    Private Sub btnCheckAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCheckAll.Click
        Dim MyTrait As GCATrait
        Dim ij As Integer
        For ij = 1 To MyApplicableTraits.Count
            MyTrait = MyApplicableTraits.Item(ij)
            MyCurrentLoadOut.ArmorItemsAdd(MyTrait)
        Next
        lstArmor.Invalidate()
        CreateActiveShields()
        CreateLayersListbox()
        RefreshBody()
        RefreshBodyParts()
    End Sub

    ''' <summary>
    ''' Mirror of Check All: removes each applicable trait from the current loadout by its
    ''' collection key, then runs the same repaint and rebuild sequence.
    ''' </summary>
    Private Sub btnClearAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearAll.Click
        Dim MyTrait As GCATrait
        Dim ij As Integer
        For ij = 1 To MyApplicableTraits.Count
            MyTrait = MyApplicableTraits.Item(ij)
            MyCurrentLoadOut.ArmorItemsRemove(MyTrait.CollectionKey)
        Next
        lstArmor.Invalidate()
        CreateActiveShields()
        CreateLayersListbox()
        RefreshBody()
        RefreshBodyParts()
    End Sub

    ''' <summary>
    ''' Records the chosen parry trait, but only when a character is loaded, no refresh is running
    ''' and an item is selected.
    ''' </summary>
    Private Sub cmbParry_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbParry.SelectedIndexChanged
        If MyChar Is Nothing Then Exit Sub
        If Refreshing = True Then Exit Sub
        If cmbParry.SelectedIndex <> -1 Then
            MyParryTrait = cmbParry.SelectedItem
        End If
    End Sub

    ''' <summary>
    ''' Same as the parry combo, for the block trait.
    ''' </summary>
    Private Sub cmbBlock_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbBlock.SelectedIndexChanged
        If MyChar Is Nothing Then Exit Sub
        If Refreshing = True Then Exit Sub
        If cmbBlock.SelectedIndex <> -1 Then
            MyBlockTrait = cmbBlock.SelectedItem
        End If
    End Sub

    ''' <summary>
    ''' A click on the container outside the body parts clears the current selection.
    ''' </summary>
    Private Sub pnlContainer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlContainer.Click
        ClearSelected()
    End Sub

    ''' <summary>
    ''' Rescales the body to the container's new size. Refreshing is set around ScaleBody so
    ''' handlers it sets off, including this one, exit early. The body and parts are then refreshed,
    ''' and the form and all children repainted. Nothing happens during loading, an ongoing refresh,
    ''' or with no character.
    ''' </summary>
    Private Sub pnlContainer_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlContainer.SizeChanged
        If Loading = True Then Exit Sub
        If Refreshing = True Then Exit Sub
        If MyChar Is Nothing Then Exit Sub
        Refreshing = True
        ScaleBody()
        Refreshing = False
        RefreshBody()
        RefreshBodyParts()
        Me.Invalidate(True)
    End Sub

    ''' <summary>
    ''' Checked means fit-to-window scaling. Unchecked sets a fixed factor from the form font
    ''' relative to 8.25 pt: an 8.25 pt font gives 1.0, and 9.75 pt gives about 1.18. The body is
    ''' then rescaled and redrawn under the Refreshing guard, as on a resize.
    ''' </summary>
    Private Sub chkFitImage_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkFitImage.CheckedChanged
        If chkFitImage.Checked = True Then
            ImageScaling = True
        Else
            ImageScaling = False
            ImageScaleFactor = Me.Font.Size / 8.25
        End If
        Refreshing = True
        ScaleBody()
        Refreshing = False
        RefreshBody()
        RefreshBodyParts()
        pnlContainer.Invalidate(True)
    End Sub

    ''' <summary>
    ''' Opens the loadout editor modally, given the main display font and the current character. The
    ''' character is marked updated only if the dialog was not canceled. Every rebuild after
    ''' disposal runs in either case, so this form always reloads loadouts, layers, shields, other
    ''' sources, body and grid from the character.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim newFrm As frmLoadout

        newFrm = New frmLoadout

        Cursor = Cursors.WaitCursor

        newFrm.Hide()

        newFrm.Font = frmMain.DisplayConfig.DisplayFont
        newFrm.Character = frmMain.Sys.CurChar
        Cursor = Cursors.Default
        newFrm.ShowDialog(frmMain)

        If newFrm.Canceled = False Then
            frmMain.Sys.CurChar.Updated()
        End If

        newFrm.Dispose()
        frmMain.RefreshCharDisplay()
        CreateMyProtectionWindow()
        GatherAllMyLoadOuts()
        CreateLoadOutsListBox()
        CreateLayersListbox()
        CreateActiveShields()
        CreateOtherSourcesListings()
        CreateBody()
        CreateLocationsGrid()
        RefreshDisplay()
    End Sub

    ''' <summary>
    ''' Paints one lstOtherSources row in the same layout as lstArmor_DrawItem, with these
    ''' differences: columns come from OtherColLefts/OtherColWidths; column 1 falls back to the
    ''' location tag; there is no deflect/fortify part and no DR-notes block; white is the
    ''' transparent colour; and the icons are a shield plus a pin.
    ''' </summary>
    Private Sub lstOtherSources_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles lstOtherSources.DrawItem
        Dim ItemWidth As Integer
        Dim ItemHeight As Integer
        Dim ItemLeft As Integer
        Dim ItemTop As Integer
        Dim il As Bitmap
        Dim MyBrush As Brush
        Dim MyTrait As GCATrait
        Dim MyPen As Pen
        Dim MyTextBrush As Brush
        Dim ColX As Integer
        Dim myStringFormat As StringFormat
        Dim myStringFormatEllipsis As StringFormat
        Dim myGraphic As Graphics
        Dim im_att As ImageAttributes
        Dim DestRectF As RectangleF
        Dim IconColY As Integer
        Dim TextSize As SizeF
        Dim TextLeft As Integer
        Dim TextWidth As Integer
        Dim colIdx As Integer
        Dim TextRect As Point
        Dim TextSizeF As SizeF
        Dim TextBlock As String
        Dim TextTop As Integer
        Dim ij As Integer
        Dim OutputCols() As String
        Dim isArmor As Boolean

        With e.Bounds
            ItemLeft = .Left
            ItemTop = .Top
            ItemWidth = .Width
            ItemHeight = .Height
        End With

        TextWidth = 0
        TextLeft = 0
        TextBlock = ""
        ColX = 0

        myStringFormat = New StringFormat

        myStringFormatEllipsis = New StringFormat

        If e.Index = -1 Then Exit Sub
        If e.Index > lstOtherSources.Items.Count - 1 Then Exit Sub

        ' OutputCols(1) is always written, so OtherColLefts and OtherColWidths need at least two
        ' entries.
        colIdx = UBound(OtherColLefts)

        MyTrait = lstOtherSources.Items.Item(e.Index)

        isArmor = False

        If Not MyActiveBodyPart Is Nothing Then
            If MyActiveBodyPart.Name <> "" Then
                If Not MyActiveBodyPart.ArmorLayers Is Nothing Then
                    If MyActiveBodyPart.ArmorLayers.Contains(MyTrait.CollectionKey) Then
                        isArmor = True
                    End If
                End If
            End If
        End If
        il = Nothing

        myStringFormat.Alignment = StringAlignment.Near
        myStringFormat.LineAlignment = StringAlignment.Center
        myStringFormat.FormatFlags = StringFormatFlags.NoWrap

        myStringFormatEllipsis.Alignment = StringAlignment.Near
        myStringFormatEllipsis.LineAlignment = StringAlignment.Center
        myStringFormatEllipsis.FormatFlags = StringFormatFlags.NoWrap

        myGraphic = e.Graphics

        e.DrawBackground()

        TextRect = New Point(0, ItemTop)
        TextSizeF = New SizeF(ItemWidth, ItemHeight)


        If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
            MyTextBrush = System.Drawing.SystemBrushes.HighlightText
            MyBrush = SystemBrushes.Highlight
            MyPen = SystemPens.Highlight
            myGraphic.FillRectangle(MyBrush, New RectangleF(TextRect, TextSizeF))
            myGraphic.DrawRectangle(MyPen, TextRect.X, TextRect.Y, TextSizeF.Width - MyPen.Width, TextSizeF.Height - MyPen.Width)
        Else
            MyTextBrush = SystemBrushes.ControlText
            If (e.Index / 2) <> (e.Index \ 2) Then
                MyBrush = SystemBrushes.ControlLight
                MyPen = SystemPens.ControlLight
                If isArmor = True Then
                    MyBrush = Brushes.Gold
                    MyPen = Pens.Gold
                End If
                myGraphic.FillRectangle(MyBrush, New RectangleF(TextRect, TextSizeF))
                myGraphic.DrawRectangle(MyPen, TextRect.X, TextRect.Y, TextSizeF.Width - MyPen.Width, TextSizeF.Height - MyPen.Width)
            Else
                If isArmor = True Then
                    MyBrush = Brushes.Yellow
                    MyPen = Pens.Yellow
                    myGraphic.FillRectangle(MyBrush, New RectangleF(TextRect, TextSizeF))
                    myGraphic.DrawRectangle(MyPen, TextRect.X, TextRect.Y, TextSizeF.Width - MyPen.Width, TextSizeF.Height - MyPen.Width)
                End If
            End If
        End If

        myStringFormat.Alignment = StringAlignment.Near
        TextBlock = MyTrait.DisplayName

        TextLeft = ItemLeft + IconColWidth
        TextWidth = ItemWidth - IconColWidth

        TextRect = New Point(TextLeft, ItemTop)
        TextSizeF = New SizeF(TextWidth, CaptionHeight)

        TextSize = myGraphic.MeasureString(TextBlock, CaptionFont)

        If TextSize.Width > TextWidth Then
            TextSize = myGraphic.MeasureString(TextBlock, CaptionFont, TextWidth - ellipsisWidth, myStringFormat)
            TextSizeF = New SizeF(TextSize.Width, CaptionHeight)
            myGraphic.DrawString("...", sender.font, MyTextBrush, New RectangleF(New Point(TextLeft + TextSizeF.Width, ItemTop), New SizeF(ellipsisWidth, CaptionHeight)), myStringFormatEllipsis)
        End If

        DestRectF = New RectangleF(TextRect, TextSizeF)
        myGraphic.DrawString(TextBlock, CaptionFont, MyTextBrush, DestRectF, myStringFormat)

        ReDim OutputCols(colIdx)

        If MyTrait.TagItem("chardr") <> "" Then
            OutputCols(0) = "DR: " & MyTrait.TagItem("chardr")
        End If

        If MyTrait.TagItem("chardb") <> "" Then
            OutputCols(0) = "DB: " & MyTrait.TagItem("chardb") & " " & OutputCols(0)
        End If

        ' Coverage is preferred; if it is empty, the plain location tag is shown instead.
        If MyTrait.TagItem("locationcoverage") <> "" Then
            OutputCols(1) = MyTrait.TagItem("locationcoverage")
        Else
            OutputCols(1) = MyTrait.TagItem("location")
        End If

        TextTop = ItemTop + CaptionHeight

        For ij = 0 To colIdx
            Select Case ij
                Case 1
                    myStringFormat.Alignment = StringAlignment.Far
                Case Else
                    myStringFormat.Alignment = StringAlignment.Near
            End Select

            TextBlock = OutputCols(ij)
            TextLeft = OtherColLefts(ij)
            TextWidth = OtherColWidths(ij)

            TextRect = New Point(TextLeft, TextTop)
            TextSizeF = New SizeF(TextWidth, LineHeight)

            TextSize = myGraphic.MeasureString(TextBlock, sender.Font)

            If TextSize.Width > TextWidth Then
                TextSize = myGraphic.MeasureString(TextBlock, sender.Font, TextWidth - ellipsisWidth, myStringFormat)
                TextSizeF = New SizeF(TextSize.Width, LineHeight)
                myGraphic.DrawString("...", sender.Font, MyTextBrush, New RectangleF(New Point(TextLeft + TextSizeF.Width, TextTop), New SizeF(ellipsisWidth, LineHeight)), myStringFormatEllipsis)
            End If

            DestRectF = New RectangleF(TextRect, TextSizeF)
            myGraphic.DrawString(TextBlock, sender.Font, MyTextBrush, DestRectF, myStringFormat)
        Next

        IconColY = 0
        If ItemHeight > 24 Then
            IconColY = (ItemHeight - 24) \ 2
        End If

        TextRect = New Point(0, ItemTop + IconColY)
        im_att = New ImageAttributes

        ' Here white pixels become transparent, unlike the magenta key used for the armor list's
        ' checkboxes.
        im_att.SetColorKey(Color.White, Color.White)

        ' While the list is enabled, the shield is drawn first if the trait is layered on the
        ' active body part. The blue pin is always drawn after it at the same spot, so the pin
        ' sits on top of the shield.
        If lstOtherSources.Enabled = True Then
            If isArmor = True Then
                Using res As Image = My.Resources.alpha_24_shield
                    il = New Bitmap(res)
                End Using
                myGraphic.DrawImage(il, New System.Drawing.Rectangle(TextRect.X, TextRect.Y, il.Width, il.Height), 0, 0, il.Width, il.Height, GraphicsUnit.Pixel, im_att)
                il.Dispose()
            End If

            Using res As Image = My.Resources.alpha_24_pin_blue
                il = New Bitmap(res)
            End Using

            myGraphic.DrawImage(il, New System.Drawing.Rectangle(TextRect.X, TextRect.Y, il.Width, il.Height), 0, 0, il.Width, il.Height, GraphicsUnit.Pixel, im_att)
            il.Dispose()
        End If

        im_att.Dispose()
        myStringFormat.Dispose()
        myStringFormatEllipsis.Dispose()

        e.DrawFocusRectangle()
    End Sub
End Class
