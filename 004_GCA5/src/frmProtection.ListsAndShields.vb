Imports System.Math
Imports GCA5Engine
Imports GCA5.Interfaces
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Command

Partial Public Class frmProtection
    Inherits System.Windows.Forms.Form

    Private Sub RefreshHitTablesGrid()
        Dim i As Integer
        Dim objLine As HitLocationLine

        ' Row 0 is the header row, so the grid needs one row per hit-table line plus one, and data
        ' rows start at 1.
        flexHitTable.Rows.Count = MyCurrentLoadOut.HitTable.Lines.Count + 1
        i = 0
        ' i is advanced before each write, so the first line lands in row 1 and the last in row
        ' Lines.Count.
        For Each objLine In MyCurrentLoadOut.HitTable.Lines
            i = i + 1
            flexHitTable.Item(i, 0) = objLine.Roll
            flexHitTable.Item(i, 1) = objLine.Location
            flexHitTable.Item(i, 2) = objLine.Penalty
            flexHitTable.Item(i, 3) = objLine.Notes
        Next objLine
    End Sub

    ''' <summary>
    ''' Fills column 1 of each row from the BodyItem held in that row's UserData. The label in
    ''' column 0 decides which property is shown, compared in lower case.
    ''' </summary>
    Private Sub RefreshLocationsGrid()
        Dim i As Integer
        Dim curItem As BodyItem

        ' Every row, including row 0, must carry a BodyItem in UserData. Rows whose label matches
        ' no case keep their old column 1 value.
        For i = 0 To flexgrid.Rows.Count - 1
            curItem = flexgrid.Rows(i).UserData
            ' Freeze is cleared on every row's item, even on rows whose label matches no case.
            curItem.Freeze = False
            Select Case flexgrid.Item(i, 0).ToString.ToLower
                Case "group"
                    flexgrid.Item(i, 1) = curItem.Group
                Case "dr"
                    flexgrid.Item(i, 1) = curItem.DR
                Case "db"
                    flexgrid.Item(i, 1) = curItem.DB
                Case "hp"
                    flexgrid.Item(i, 1) = curItem.HP
                Case "display"
                    flexgrid.Item(i, 1) = curItem.Display
                Case "x"
                    flexgrid.Item(i, 1) = curItem.PosX
                Case "y"
                    flexgrid.Item(i, 1) = curItem.PosY
                Case "base dr"
                    flexgrid.Item(i, 1) = curItem.BaseDR
                Case "base db"
                    flexgrid.Item(i, 1) = curItem.BaseDB
                Case "base hp"
                    flexgrid.Item(i, 1) = curItem.BaseHP
            End Select
        Next i
    End Sub

    ' Refreshes the display to reflect any changes made in other units
    Public Sub RefreshDisplay()

        ' Nothing is redrawn while the form is still loading.
        If Loading = True Then Exit Sub

        ' An empty loadout name means the unassigned-items set, shown by its display text.
        If MyChar.CurrentLoadout = "" Then
            txtCharacterLoadout.Text = AllUnassignedItemsText
        Else
            txtCharacterLoadout.Text = MyChar.CurrentLoadout
        End If

        txtDRBonus.Text = MyDRBonus
        txtDBBonus.Text = MyDBBonus
        txtOtherDR.Text = MyOtherDR
        txtOtherDB.Text = MyOtherDB
        txtParryBonus.Text = MyParryBonus
        txtBlockBonus.Text = MyBlockBonus

        ' Refreshing is True only around this assignment, so the description box's change event
        ' runs while the flag is set.
        Refreshing = True
        txtBodyDescription.Text = MyCurrentLoadOut.Body.Description
        Refreshing = False

        ' Refresh hit table grid
        RefreshHitTable()

        ' Refresh the body display; 
        RefreshBody()

    End Sub

    ''' <summary>
    ''' Highlights the body parts that carry the selected other-source traits and sends those traits
    ''' to the info panel.
    ''' </summary>
    Public Sub ShowOtherSourcesInfo()
        Dim objPart As BodyItem
        Dim objBP As usrProtectionPart
        Dim objTrait As GCATrait
        Dim intCtr As Integer

        ' Determine which aids to display are associated with this piece of equipment; call routine to display info if necessary
        ' Key point: aids don't apply to the character/equipment's location, they apply to the specific body part
        Dim objNeedsEval As New Collection    ' A collection of those traits to display
        Dim blnAdded As Boolean = False     ' Remains false if no items were added; saves some time
        ' Any active body part is dropped before the highlights are recomputed.
        MyActiveBodyPart = Nothing          ' Resets body part

        ' Initialize display
        lstArmor.Invalidate()
        lstOtherSources.Invalidate()
        lstLayers.Invalidate()
        RefreshBodyParts()

        ' Each selected trait first clears the highlight on every displayed part and then sets its
        ' own. With several traits selected, only the last one's parts stay highlighted.
        For Each objTrait In lstOtherSources.SelectedItems
            objNeedsEval.Add(objTrait)
            blnAdded = True

            ' Highlite body parts the equipment is connected to
            If MyBodyPartDisplays.Count > 0 Then
                ' Body items are read with 1-based indexes. Only parts marked Display that also
                ' have a display control under the same name are touched.
                For intCtr = 1 To MyCurrentLoadOut.Body.Count()
                    objPart = MyCurrentLoadOut.Body.Item(intCtr)
                    If objPart.Display Then
                        If MyBodyPartDisplays.Contains(objPart.Name) Then
                            objBP = MyBodyPartDisplays.Item(objPart.Name)
                            objBP.IsHilited = False
                            If objPart.ArmorLayers.Contains(objTrait.CollectionKey) Then
                                objBP.IsHilited = True
                            End If
                        End If
                    End If
                Next intCtr
            End If
        Next objTrait

        ' Display info if information exists
        If blnAdded Then My.Forms.frmMain.InfoPrint(objNeedsEval)
    End Sub

    ''' <summary>
    ''' Same as ShowOtherSourcesInfo, but driven by the selection in lstArmor.
    ''' </summary>
    Public Sub ShowCharacterInfo()
        Dim objPart As BodyItem
        Dim objBP As usrProtectionPart
        Dim objTrait As GCATrait
        Dim intCtr As Integer

        ' Determine which aids to display are associated with this piece of equipment; call routine to display info if necessary
        ' Key point: aids don't apply to the character/equipment's location, they apply to the specific body part
        Dim objNeedsEval As New Collection    ' A collection of those traits to display
        Dim blnAdded As Boolean = False     ' Remains false if no items were added; saves some time
        MyActiveBodyPart = Nothing          ' Resets body part

        ' Initialize display
        lstArmor.Invalidate()
        lstOtherSources.Invalidate()
        lstLayers.Invalidate()
        RefreshBodyParts()

        ' As in ShowOtherSourcesInfo, each trait resets all highlights before setting its own, so
        ' the last selected trait wins.
        For Each objTrait In lstArmor.SelectedItems
            objNeedsEval.Add(objTrait)
            blnAdded = True

            ' Highlite body parts the equipment is connected to
            If MyBodyPartDisplays.Count > 0 Then
                For intCtr = 1 To MyCurrentLoadOut.Body.Count()
                    objPart = MyCurrentLoadOut.Body.Item(intCtr)
                    If objPart.Display Then
                        If MyBodyPartDisplays.Contains(objPart.Name) Then
                            objBP = MyBodyPartDisplays.Item(objPart.Name)
                            objBP.IsHilited = False
                            If objPart.ArmorLayers.Contains(objTrait.CollectionKey) Then
                                objBP.IsHilited = True
                            End If
                        End If
                    End If
                Next intCtr
            End If
        Next objTrait

        ' Display info if information exists
        If blnAdded Then My.Forms.frmMain.InfoPrint(objNeedsEval)
    End Sub

    ' Set the value for font, row height, and column left and width for lstOther...duh
    Private Sub SetOtherListSizes()
        Dim intMaxZero As Integer = 0
        Dim intMax1 As Integer
        Dim objGraphics As Graphics
        Dim intTotWidth As Integer
        Dim sizScratch As SizeF
        Dim intMax1Width As Integer

        objGraphics = lstOtherSources.CreateGraphics
        intTotWidth = lstOtherSources.ClientSize.Width  ' Width available for listing items in list box

        ' Get caption size
        CaptionFont = New Font(Me.Font.Name, Me.Font.Size, Drawing.FontStyle.Underline)
        sizScratch = objGraphics.MeasureString("This is some text", CaptionFont, intTotWidth, StringFormat.GenericDefault)
        ' Int truncates and the +1 rounds up, so a measured height of 15.3 gives 16.
        CaptionHeight = Int(sizScratch.Height) + 1

        ' Get 1 to show it's truncated text
        sizScratch = objGraphics.MeasureString("...", lstOtherSources.Font)
        ellipsisWidth = Int(sizScratch.Width) + 1

        ' Get the size of 0 text + box, not rounding up
        sizScratch = objGraphics.MeasureString("DB: 5; DR: 25/15 + 7", lstOtherSources.Font, intTotWidth, StringFormat.GenericDefault)
        ' CInt rounds to the nearest integer, so this width can be up to half a pixel short of the
        ' text.
        intMaxZero = CInt(sizScratch.Width)
        LineHeight = Int(sizScratch.Height) + 1
        RowHeight = CaptionHeight + LineHeight

        ' Get the size of 1 text + box, not rounding up
        sizScratch = objGraphics.MeasureString("-99 pts", lstOtherSources.Font, intTotWidth, StringFormat.GenericDefault)
        intMax1Width = sizScratch.Width
        ' Adjust columns if the widest item is very wide
        If intTotWidth > (intMaxZero * 2.2) + intMax1Width Then
            intMax1Width = intMax1Width * 1.1
            intMaxZero = intMaxZero * 1.1
        End If

        intMax1 = 1
        ' ReDim takes the upper bound, so intMax1 = 1 gives two columns, indexes 0 and 1.
        ReDim OtherColLefts(intMax1 + 0)
        ReDim OtherColWidths(intMax1 + 0)

        OtherColLefts(0) = IconColWidth
        OtherColWidths(0) = intMaxZero
        OtherColLefts(1) = OtherColLefts(0) + OtherColWidths(0)
        ' The last column gets the rest of the client width. It goes to zero or below if the icon
        ' and DR columns already fill the list.
        OtherColWidths(1) = intTotWidth - OtherColLefts(1)
        objGraphics.Dispose()
    End Sub

    ' Set the value for font, row height, and column left and width for lstLayers
    Private Sub SetLayersListSizes()
        Dim intMaxZero As Integer = 0
        Dim intMax1 As Integer
        Dim objGraphics As Graphics
        Dim intTotWidth As Integer
        Dim sizScratch As SizeF
        Dim intMax1Width As Integer

        SetDRNotesFont()

        objGraphics = lstLayers.CreateGraphics
        intTotWidth = lstLayers.ClientSize.Width  ' Width available for listing items in list box

        ' Get caption size
        LayersCaptionFont = New Font(Me.Font.Name, Me.Font.Size, Drawing.FontStyle.Underline)
        sizScratch = objGraphics.MeasureString("This is some text", LayersCaptionFont, intTotWidth, StringFormat.GenericDefault)
        LayersCaptionHeight = Int(sizScratch.Height) + 1

        ' Get 1 to show it's truncated text
        sizScratch = objGraphics.MeasureString("...", lstLayers.Font)
        LayersEllipsisWidth = Int(sizScratch.Width) + 1

        ' Get the size of 0 text + box, not rounding up
        sizScratch = objGraphics.MeasureString("DB: 5 DR: 25/15 (Def: 1 Fort: 5)", lstLayers.Font, intTotWidth, StringFormat.GenericDefault)
        intMaxZero = CInt(sizScratch.Width)
        LayersLineHeight = Int(sizScratch.Height) + 1
        LayersRowHeight = LayersCaptionHeight + LayersLineHeight

        ' Get the size of 1 text + box, not rounding up
        sizScratch = objGraphics.MeasureString("[MM]", lstLayers.Font, intTotWidth, StringFormat.GenericDefault)
        intMax1Width = sizScratch.Width

        ' Adjust columns if the widest item is very wide
        If intTotWidth > (intMaxZero * 2.2) + intMax1Width Then
            intMax1Width = intMax1Width * 1.1
            intMaxZero = intMaxZero * 1.1
        End If

        ' Upper bound 2 gives three columns, indexes 0 to 2.
        intMax1 = 2
        ReDim LayersColLefts(intMax1 + 0)
        ReDim LayersColWidths(intMax1 + 0)

        LayersColLefts(0) = LayersIconColWidth
        LayersColWidths(0) = intMax1Width
        LayersColLefts(1) = LayersColLefts(0) + LayersColWidths(0)
        LayersColWidths(1) = intMaxZero
        LayersColLefts(2) = LayersColLefts(1) + LayersColWidths(1)
        LayersColWidths(2) = intTotWidth - LayersColLefts(2)
        objGraphics.Dispose()
    End Sub

    ' Set the value for font, row height, and column left and width
    ' NOTE: Current assumption is that the right hand column contains DR and notes and commands to open /
    ' edit other items; these items will overflow to an edit line below the listbox
    ' Left hand column contains an icon
    Private Sub SetListSizes()
        Dim intMaxZero As Integer = 0
        Dim intMax1 As Integer
        Dim objGraphics As Graphics
        Dim intTotWidth As Integer
        Dim sizScratch As SizeF
        Dim intMax1Width As Integer

        SetDRNotesFont()

        objGraphics = lstArmor.CreateGraphics
        intTotWidth = lstArmor.ClientSize.Width  ' Width available for listing items in list box

        ' Get caption size
        CaptionFont = New Font(Me.Font.Name, Me.Font.Size, Drawing.FontStyle.Underline)
        sizScratch = objGraphics.MeasureString("This is some text", CaptionFont, intTotWidth, StringFormat.GenericDefault)
        CaptionHeight = Int(sizScratch.Height) + 1

        ' Get 1 to show it's truncated text
        sizScratch = objGraphics.MeasureString("...", lstArmor.Font)
        ellipsisWidth = Int(sizScratch.Width) + 1

        ' In the armor list, column 0 is fixed at half the client width instead of being measured
        ' from sample text.
        intMaxZero = CInt(intTotWidth * 0.5)

        ' Get the size of 0 text + box, not rounding up
        LineHeight = Int(sizScratch.Height) + 1
        RowHeight = CaptionHeight + LineHeight

        ' Get the size of 1 text + box, not rounding up
        sizScratch = objGraphics.MeasureString("-99 pts", lstArmor.Font, intTotWidth, StringFormat.GenericDefault)
        intMax1Width = sizScratch.Width
        ' Adjust columns if the widest item is very wide
        If intTotWidth > (intMaxZero * 2.2) + intMax1Width Then
            intMax1Width = intMax1Width * 1.1
            intMaxZero = intMaxZero * 1.1
        End If

        intMax1 = 1
        ReDim ColLefts(intMax1 + 0)
        ReDim ColWidths(intMax1 + 0)

        ColLefts(0) = IconColWidth
        ColWidths(0) = intMaxZero
        ColLefts(1) = ColLefts(0) + ColWidths(0)
        ColWidths(1) = intTotWidth - ColLefts(1)
        objGraphics.Dispose()
    End Sub

    Private Sub CreateArmorList()
        Dim objTrait As GCATrait

        ' The layout is suspended while the items are replaced, so the list is laid out once at
        ' the end.
        lstArmor.SuspendLayout()

        lstArmor.Items.Clear()
        If MyApplicableTraits.Count > 0 Then
            With lstArmor
                For Each objTrait In MyApplicableTraits
                    .Items.Add(objTrait)
                Next objTrait
            End With

            ' Reenable splitter control
            splitArmor.Enabled = True
        Else
            ' With no applicable traits, a placeholder GCATrait keeps every list item the same
            ' type, and the splitter is disabled.
            objTrait = New GCATrait
            objTrait.ItemType = TraitTypes.Advantage
            ' Needed to properly position the item's text in the listbox
            objTrait.Owner = MyChar
            objTrait.Name = "No applicable traits in this loadout."
            lstArmor.Items.Add(objTrait)

            ' Disable the splitter control
            splitArmor.Enabled = False
        End If
        lstArmor.ResumeLayout()
    End Sub

    Private Sub CreateActiveShields()
        Dim objShield As GCATrait
        Dim intLocY As Integer = 0
        Dim intCtr As Integer
        Dim cmbShieldArc As ComboBox
        Dim lblShieldName As Label

        ' Rows start 3 pixels from the top of the panel.
        intLocY = 3

        Refreshing = True
        ' Create combo control for each shield item
        Dim intMaxX As Integer = pnlActiveShields.Width
        ' With more than one shield, 18 pixels are held back at the right edge.
        If MyCurrentLoadOut.ShieldItems.Count > 1 Then intMaxX = intMaxX - 18

        pnlActiveShields.SuspendLayout()

        pnlActiveShields.Controls.Clear()
        ' The scroll position is reset before adding controls, so the row locations below are
        ' measured from the panel's top.
        pnlActiveShields.AutoScrollPosition = New Drawing.Point(0, 0)
        If MyCurrentLoadOut.ShieldItems.Count > 0 Then
            For intCtr = 1 To MyCurrentLoadOut.ShieldItems.Count
                objShield = MyCurrentLoadOut.ShieldItems.Item(intCtr)

                cmbShieldArc = New ComboBox

                ' Set combobox properties; add the possible choices for shield arcs
                cmbShieldArc.DropDownStyle = ComboBoxStyle.DropDownList
                ' The item order must match the index mapping in ChangeShieldArc (0 None, 1 Left
                ' Arm, 2 Right Arm, 3 Back).
                cmbShieldArc.Items.Add("None")
                cmbShieldArc.Items.Add("Left Arm")
                cmbShieldArc.Items.Add("Right Arm")
                cmbShieldArc.Items.Add("Back")

                cmbShieldArc.Size = New Size(94, 21)
                cmbShieldArc.Location = New Point(intMaxX - cmbShieldArc.Width - cmbShieldArc.Margin.Right, intLocY)
                cmbShieldArc.Tag = objShield

                ' Every shield needs an arc entry under its CollectionKey. A stored value outside
                ' these four leaves the combo with no selection.
                Select Case MyCurrentLoadOut.ShieldArcs.Item(objShield.CollectionKey).tolower
                    Case "none"
                        cmbShieldArc.SelectedIndex = 0
                    Case "left arm"
                        cmbShieldArc.SelectedIndex = 1
                    Case "right arm"
                        cmbShieldArc.SelectedIndex = 2
                    Case "back"
                        cmbShieldArc.SelectedIndex = 3
                End Select
                ' The handler is attached after the initial selection, so restoring the saved arc
                ' does not call ChangeShieldArc.
                AddHandler cmbShieldArc.SelectedIndexChanged, AddressOf cmbActiveShieldArc_SelectedIndexChanged

                lblShieldName = New Label
                lblShieldName.Text = objShield.DisplayName

                ' The label ends where the combo begins, less the label's own margins.
                lblShieldName.Size = New Size(cmbShieldArc.Left - lblShieldName.Margin.Left - lblShieldName.Margin.Right, 18)
                lblShieldName.Location = New Point(3, intLocY + 3)

                pnlActiveShields.Controls.Add(cmbShieldArc)
                pnlActiveShields.Controls.Add(lblShieldName)

                ' The next row starts below this combo plus its vertical margins. For example, top
                ' 3, height 21 and margins 3 + 3 give 30.
                intLocY = cmbShieldArc.Top + cmbShieldArc.Height + cmbShieldArc.Margin.Top + cmbShieldArc.Margin.Bottom
            Next intCtr
        Else
            lblShieldName = New Label
            lblShieldName.Text = "No active shields."
            lblShieldName.Location = New Point(3, intLocY + 3)

            pnlActiveShields.Controls.Add(lblShieldName)
        End If
        pnlActiveShields.ResumeLayout()
        Refreshing = False

    End Sub

    ''' <summary>
    ''' Draws the inset image at the bottom-left of pnlDisplay, titled "Shield Arcs", with the six
    ''' FacingDB values around it.
    ''' </summary>
    Private Sub PaintShieldArcs(g As Graphics)
        Dim myBitmap As Bitmap = MyInsetImage
        Dim myBitmapSize As New Size(CInt(myBitmap.Width * ImageScaleFactor), CInt(myBitmap.Height * ImageScaleFactor))
        ' The image sits 1 pixel above the panel's bottom edge, at its scaled size.
        Dim myBitmapLoc As Point = New Point(0, pnlDisplay.ClientSize.Height - myBitmapSize.Height - 1)

        ' Draw image
        g.DrawImage(myBitmap, New Rectangle(myBitmapLoc, myBitmapSize), 0, 0, myBitmap.Width, myBitmap.Height, GraphicsUnit.Pixel)

        ' Draw shield arcs
        Dim objStringFormat As New StringFormat
        Dim objPen As Pen = Pens.Black
        Dim brushBrushToUse As Brush = Brushes.Black
        Dim brushDefault As Brush = Brushes.Black
        ' Used to set the left and right protection areas in the images
        Dim intLeft As Integer
        Dim intCenter As Integer
        Dim intRight As Integer

        Dim pntScratch As New Point
        Dim sizScratch As SizeF
        Dim strScratch As String
        Dim rectScratch As RectangleF
        Dim intAttr As Integer = 0
        Dim fontToUse As Font = pnlDisplay.Font

        objStringFormat.Alignment = StringAlignment.Center
        objStringFormat.LineAlignment = StringAlignment.Center
        objStringFormat.FormatFlags = StringFormatFlags.NoWrap

        brushBrushToUse = New SolidBrush(Color.Black)

        Dim intY As Integer = myBitmapLoc.Y
        Dim intX As Integer = myBitmapLoc.X
        Dim intW As Integer = myBitmapSize.Width
        Dim intH As Integer = myBitmapSize.Height
        Dim intStep As Integer = CInt(intH / 3)
        Dim intHalfStep As Integer = CInt(intH / 6)

        ' 33 and 112 are the left and right text columns in unscaled image pixels, so they scale
        ' with the image.
        intLeft = CInt(33 * ImageScaleFactor)
        intCenter = CInt(intW / 2)
        intRight = CInt(112 * ImageScaleFactor)

        ' Draw protection text information
        ' First item
        strScratch = "Shield Arcs"
        ' A width of 0 means the measurement is not limited to any width.
        sizScratch = g.MeasureString(strScratch, fontToUse, intAttr, objStringFormat)
        ' The title is centred horizontally and ends 2 pixels above the image.
        pntScratch = New Point(intCenter - CInt(sizScratch.Width / 2), intY - CInt(sizScratch.Height) - 2)
        sizScratch = New SizeF(sizScratch.Width, sizScratch.Height)
        rectScratch = New RectangleF(pntScratch, sizScratch)
        g.DrawString(strScratch, fontToUse, brushBrushToUse, rectScratch, objStringFormat)

        ' Front
        strScratch = MyCurrentLoadOut.FacingDB(6).ToString
        sizScratch = g.MeasureString(strScratch, fontToUse, intAttr, objStringFormat)
        pntScratch = New Point(intCenter - CInt(sizScratch.Width / 2), intY + (intHalfStep * 5) - CInt(sizScratch.Height / 2))
        sizScratch = New SizeF(sizScratch.Width, sizScratch.Height)
        rectScratch = New RectangleF(pntScratch, sizScratch)
        g.DrawString(strScratch, fontToUse, brushBrushToUse, rectScratch, objStringFormat)

        ' Back
        strScratch = MyCurrentLoadOut.FacingDB(3).ToString
        sizScratch = g.MeasureString(strScratch, fontToUse, intAttr, objStringFormat)
        pntScratch = New Point(intCenter - CInt(sizScratch.Width / 2), intY + (intHalfStep) - CInt(sizScratch.Height / 2))
        sizScratch = New SizeF(sizScratch.Width, sizScratch.Height)
        rectScratch = New RectangleF(pntScratch, sizScratch)
        g.DrawString(strScratch, fontToUse, brushBrushToUse, rectScratch, objStringFormat)

        ' FrontLeft
        strScratch = MyCurrentLoadOut.FacingDB(2).ToString
        sizScratch = g.MeasureString(strScratch, fontToUse, intAttr, objStringFormat)
        ' The side values use two rows, at one and two half-steps down from the image top.
        pntScratch = New Point(intLeft - CInt(sizScratch.Width / 2), intY + intHalfStep - CInt(sizScratch.Height / 2))
        sizScratch = New SizeF(sizScratch.Width, sizScratch.Height)
        rectScratch = New RectangleF(pntScratch, sizScratch)
        g.DrawString(strScratch, fontToUse, brushBrushToUse, rectScratch, objStringFormat)

        ' BackLeft
        strScratch = MyCurrentLoadOut.FacingDB(1).ToString
        sizScratch = g.MeasureString(strScratch, fontToUse, intAttr, objStringFormat)
        pntScratch = New Point(intLeft - CInt(sizScratch.Width / 2), intY + intHalfStep * 2 - CInt(sizScratch.Height / 2))
        sizScratch = New SizeF(sizScratch.Width, sizScratch.Height)
        rectScratch = New RectangleF(pntScratch, sizScratch)
        g.DrawString(strScratch, fontToUse, brushBrushToUse, rectScratch, objStringFormat)

        ' FrontRight
        strScratch = MyCurrentLoadOut.FacingDB(4).ToString
        sizScratch = g.MeasureString(strScratch, fontToUse, intAttr, objStringFormat)
        pntScratch = New Point(intRight - CInt(sizScratch.Width / 2), intY + intHalfStep - CInt(sizScratch.Height / 2))
        sizScratch = New SizeF(sizScratch.Width, sizScratch.Height)
        rectScratch = New RectangleF(pntScratch, sizScratch)
        g.DrawString(strScratch, fontToUse, brushBrushToUse, rectScratch, objStringFormat)

        ' BackRight
        strScratch = MyCurrentLoadOut.FacingDB(5).ToString
        sizScratch = g.MeasureString(strScratch, fontToUse, intAttr, objStringFormat)
        pntScratch = New Point(intRight - CInt(sizScratch.Width / 2), intY + intHalfStep * 2 - CInt(sizScratch.Height / 2))
        sizScratch = New SizeF(sizScratch.Width, sizScratch.Height)
        rectScratch = New RectangleF(pntScratch, sizScratch)
        g.DrawString(strScratch, fontToUse, brushBrushToUse, rectScratch, objStringFormat)

        ' The Graphics passed in is disposed here, so callers must not draw with it after this
        ' call.
        g.Dispose()
    End Sub

    ' Changes whether an item is worn or not
    Private Sub ChangeArmorItemStatus()
        ' This needs a selection whose index is still inside the list.
        If lstArmor.SelectedIndex = -1 Then Exit Sub
        If lstArmor.SelectedIndex > lstArmor.Items.Count - 1 Then Exit Sub

        Dim intMax As Integer
        Dim objTrait As GCATrait

        ' The armor count before toggling decides below whether the body must be rebuilt.
        intMax = MyCurrentLoadOut.ArmorItems.Count

        For Each objTrait In lstArmor.SelectedItems
            ' Each selected trait is toggled: removed from the worn set if present, otherwise
            ' added.
            If MyCurrentLoadOut.ArmorItems.Contains(objTrait.CollectionKey) Then
                MyCurrentLoadOut.ArmorItemsRemove(objTrait.CollectionKey)
            Else
                MyCurrentLoadOut.ArmorItemsAdd(objTrait)
            End If
        Next objTrait

        ' Refresh lists
        lstArmor.Invalidate()

        ' Rebuild active layers of armor and other parts of the display
        MyCurrentLoadOut.RebuildActiveArmorParts()
        MyCurrentLoadOut.RebuildActiveShields()

        ' Update display of armor
        If (intMax = 0 And MyCurrentLoadOut.ArmorItems.Count <> 0) OrElse (intMax > 0 And MyCurrentLoadOut.ArmorItems.Count = 0) Then
            CreateBody()
            ' Updates the LocationsGrid
            CreateLocationsGrid()
        End If

        CreateActiveShields()

        RefreshBody()

        ' Refresh armor layer list box
        CreateLayersListbox()
    End Sub

    Private Sub ChangeShieldArc(ByVal curItem As GCATrait, ByVal NewArcIndex As Integer)
        ' The entry is removed and added again under the same key rather than changed in place.
        ' Any index other than 0 to 3 leaves the shield with no arc entry.
        MyCurrentLoadOut.ShieldArcs.Remove(curItem.CollectionKey)
        Select Case NewArcIndex
            Case 0
                MyCurrentLoadOut.ShieldArcs.Add("None", curItem.CollectionKey, , )
            Case 1
                MyCurrentLoadOut.ShieldArcs.Add("Left Arm", curItem.CollectionKey, , )
            Case 2
                MyCurrentLoadOut.ShieldArcs.Add("Right Arm", curItem.CollectionKey, , )
            Case 3
                MyCurrentLoadOut.ShieldArcs.Add("Back", curItem.CollectionKey, , )
        End Select

        ' Rebuild active shield facing variables
        MyCurrentLoadOut.RebuildActiveShields()

        ' Rearrange display
        RefreshBody()
    End Sub

    ''' <summary>
    ''' Writes the bonuses and the unassigned-items loadout back to the character. Other loadouts
    ''' are not written here.
    ''' </summary>
    Private Sub SaveEverything()
        Dim objTrait As GCATrait
        Dim objLoadOut As LoadOut
        Dim intCtr As Integer

        ' Puts the current other DR, DB into effect for transfer to character sheet
        MyChar.OtherDR = MyOtherDR
        MyChar.OtherDB = MyOtherDB

        ' Puts the parry and block bonus in effect. All other effects are contained in a trait
        If MyParryTrait Is Nothing Then
            MyChar.ParryIDKey = 0
        Else
            MyChar.ParryIDKey = MyParryTrait.IDKey
        End If
        If MyBlockTrait Is Nothing Then
            MyChar.BlockIDKey = 0
        Else
            MyChar.BlockIDKey = MyBlockTrait.IDKey
        End If

        ' Puts the current loadouts in effect for the GCA5 file
        ' First, the default definitions
        If AllMyLoadOuts.Contains(AllUnassignedItemsText) Then
            objLoadOut = AllMyLoadOuts.Item(AllUnassignedItemsText)
            ' This also replaces MyApplicableTraits with every possible armor item of that
            ' loadout.
            MyApplicableTraits = objLoadOut.AllPossibleArmorItems
            For intCtr = 1 To MyApplicableTraits.Count
                objTrait = MyApplicableTraits.Item(intCtr)
                If objLoadOut.ContainsItemOrParent(objTrait) Then
                    If objLoadOut.ArmorItems.Contains(objTrait.CollectionKey) Then
                        ' The "aa" tag set to 1 marks a worn item, and "shieldarc" holds the arc
                        ' text. Both tags are deleted when they do not apply.
                        objTrait.TagItem("aa") = 1
                    Else
                        objTrait.DeleteTag("aa")
                    End If
                    If objLoadOut.ShieldItems.Contains(objTrait.CollectionKey) Then
                        objTrait.TagItem("shieldarc") = objLoadOut.ShieldArcs.Item(objTrait.CollectionKey)
                    Else
                        objTrait.DeleteTag("shieldarc")
                    End If
                End If
                If objLoadOut.ArmorItems.Contains(objTrait.CollectionKey) Then
                    objTrait.TagItem("aa") = 1
                Else
                    objTrait.DeleteTag("aa")
                End If
                If objLoadOut.ShieldItems.Contains(objTrait.CollectionKey) Then
                    objTrait.TagItem("shieldarc") = objLoadOut.ShieldArcs.Item(objTrait.CollectionKey)
                Else
                    objTrait.DeleteTag("shieldarc")
                End If
            Next intCtr

            ' Then, the personal definitions
            objLoadOut.Body.CopyTo(MyChar.DefaultBody)
            CharacterDefaultBodyImage = objLoadOut.BodyImage
            CharacterUnassignedItemsLoadout = objLoadOut
        End If
    End Sub

    Private Sub ResetLocationInfoToDefaults()
        Dim strNewBodyTypeName As String
        Dim strName As String = ""
        Dim strDesc As String = ""

        ' Only Yes resets. No and Cancel leave the body unchanged.
        If MsgBox("Are you sure you want to reset all body parts to their default Library values?" & vbLf & vbLf _
                    & "If you do this you will have to re-enter any values you changed.", MsgBoxStyle.YesNoCancel + MsgBoxStyle.Exclamation, "Reposition Boxes") = vbYes Then
            strNewBodyTypeName = cmbBodyTypes.SelectedItem
            ' The name and description are kept across the reset. Every other body value comes
            ' from the selected body type.
            strName = MyCurrentLoadOut.Body.Name
            strDesc = MyCurrentLoadOut.Body.Description
            MyCurrentLoadOut.Body = New Body
            MyChar.InitBody(MyCurrentLoadOut.Body, strNewBodyTypeName)
            MyCurrentLoadOut.Body.Name = strName
            MyCurrentLoadOut.Body.Description = strDesc
            ' The loadout is recalculated before the body list, body, grid and display are rebuilt
            ' from it.
            MyCurrentLoadOut.Calculate()
            CreateAvailableBodyTypes()
            CreateBody()
            CreateLocationsGrid()
            RefreshDisplay()
        End If
    End Sub
End Class
