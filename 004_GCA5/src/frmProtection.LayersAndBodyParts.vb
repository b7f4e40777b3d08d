' Handles the owner-drawn layers list, edits made in the body-part grid, and events raised by the
' body-part boxes on the display panel. A grid edit writes into the BodyItem stored in the row's
' UserData, recalculates the loadout, and then refreshes the grid and the boxes. Dragging or
' resizing a box writes its unscaled position or size back into the BodyItem and into the matching
' grid rows. Clicking a box sets MyActiveBodyPart, which the layer draw routine reads to highlight
' armored rows. The Refreshing flag lets handlers ignore changes the form makes itself, and the
' DrawItem and MeasureItem handlers must agree on row layout.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports GCA5Engine
Imports GCA5Engine.modUtility
Imports GCA5Engine.modDice
Imports GCA5Engine.modFileAccess
Imports GCA5Engine.modExtensions
Imports GCA5Engine.modCharacterSheetPrinting
Imports GCA5Engine.modConstants
Imports GCA5Engine.modEnumerations
Imports GCA5Engine.modAdditionalEnumerations
Imports GCA5Engine.modUIAssistance
Imports GCA5Engine.modCharacterDisplay
Imports C1.Win.C1FlexGrid

Partial Public Class frmProtection
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws one layer row in three bands: a caption line after the icon column, a line of columns
    ''' placed by LayersColLefts and LayersColWidths, and optional wrapped DR notes. The band
    ''' heights match what lstLayers_MeasureItem reserves.
    ''' </summary>
    Private Sub lstLayers_DrawItem(sender As Object, e As System.Windows.Forms.DrawItemEventArgs) Handles lstLayers.DrawItem
        Dim bm As Bitmap = Nothing
        Dim myLoc As Point
        Dim LeftEdge As Integer = e.Bounds.Left
        Dim TopEdge As Integer = e.Bounds.Top
        Dim RectWidth As Integer = e.Bounds.Width
        Dim RectHeight As Integer = e.Bounds.Height
        Dim SelectionBrush As Brush
        Dim TextBrush As Brush
        Dim RectanglePen As Pen
        Dim XStart As Integer = 0
        Dim XWidth As Integer = 0
        Dim TextToDraw As String = ""
        Dim CurrentLocation As Integer = 0

        Dim myRect As RectangleF
        Dim SText As SizeF

        'This can be used either to attach to an enchancement or to an ability
        Dim CurrentTraitItem As GCATrait

        Dim MyItem As LayerItem
        Dim myStringFormat As New StringFormat
        Dim dummyFormat As New StringFormat

        Dim ArmoredPart As Boolean

        ' Guards against index -1, which occurs when the list is empty, and against an index
        ' beyond the item count.
        If e.Index = -1 Then Exit Sub
        If e.Index > lstLayers.Items.Count - 1 Then Exit Sub

        ' ColumnText is sized from this bound, and the loop reads LayersColWidths at every index
        ' up to it. Both arrays must therefore be at least that long, and the code writes
        ' ColumnText(2), so the bound must be 2 or more.
        Dim numcols As Integer = UBound(LayersColLefts)

        'Figure out what we have
        MyItem = lstLayers.Items.Item(e.Index)
        CurrentTraitItem = MyItem.Item

        ' A row counts as armoring the selected box when that body part has a name and its
        ' ArmorLayers contain this trait's CollectionKey.
        ArmoredPart = False
        If MyActiveBodyPart IsNot Nothing Then
            If MyActiveBodyPart.Name <> "" AndAlso MyActiveBodyPart.ArmorLayers.Contains(CurrentTraitItem.CollectionKey) Then
                ArmoredPart = True
            End If
        End If

        myStringFormat.Alignment = StringAlignment.Near
        myStringFormat.LineAlignment = StringAlignment.Center
        myStringFormat.FormatFlags = StringFormatFlags.NoWrap

        dummyFormat.Alignment = StringAlignment.Near
        dummyFormat.LineAlignment = StringAlignment.Center
        dummyFormat.FormatFlags = StringFormatFlags.NoWrap

        Dim thisgraphic As Graphics = e.Graphics
        'This writes the background color
        e.DrawBackground()
        ' The fill starts at x = 0 rather than LeftEdge, so the highlight covers the whole row
        ' width.
        myLoc = New Point(0, TopEdge)
        Dim mySize As New SizeF(RectWidth, RectHeight)

        'Now we set our background and text colors
        If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
            TextBrush = SystemBrushes.HighlightText
            SelectionBrush = SystemBrushes.Highlight
            RectanglePen = SystemPens.Highlight

            thisgraphic.FillRectangle(SelectionBrush, New RectangleF(myLoc, mySize))
            ' The pen width is subtracted so the outline stays inside the item bounds instead of
            ' bleeding into the next row.
            thisgraphic.DrawRectangle(RectanglePen, myLoc.X, myLoc.Y, mySize.Width - RectanglePen.Width, mySize.Height - RectanglePen.Width)
        Else
            TextBrush = SystemBrushes.ControlText
            If Not lstLayers.Enabled Then TextBrush = SystemBrushes.GrayText

            ' Detects odd rows: "/" is floating division and "\" is integer division, so for index
            ' 3, 1.5 <> 1. Odd rows get a ControlLight stripe, or Gold if armored. Even rows keep
            ' the plain background unless armored, in which case they get Yellow.
            If e.Index / 2 <> e.Index \ 2 Then
                SelectionBrush = SystemBrushes.ControlLight
                RectanglePen = SystemPens.ControlLight
                If ArmoredPart Then
                    SelectionBrush = Brushes.Gold
                    RectanglePen = Pens.Gold
                End If
                thisgraphic.FillRectangle(SelectionBrush, New RectangleF(myLoc, mySize))
                thisgraphic.DrawRectangle(RectanglePen, myLoc.X, myLoc.Y, mySize.Width - RectanglePen.Width, mySize.Height - RectanglePen.Width)
            ElseIf ArmoredPart Then
                SelectionBrush = Brushes.Yellow
                RectanglePen = Pens.Yellow

                thisgraphic.FillRectangle(SelectionBrush, New RectangleF(myLoc, mySize))
                thisgraphic.DrawRectangle(RectanglePen, myLoc.X, myLoc.Y, mySize.Width - RectanglePen.Width, mySize.Height - RectanglePen.Width)
            End If
        End If

        myStringFormat.Alignment = StringAlignment.Near

        TextToDraw = CurrentTraitItem.DisplayName
        ' The caption starts after the icon column and uses the remaining row width, on a band
        ' LayersCaptionHeight tall.
        XStart = LeftEdge + LayersIconColWidth
        XWidth = RectWidth - LayersIconColWidth
        myLoc = New Point(XStart, TopEdge)
        mySize = New SizeF(XWidth, LayersCaptionHeight)

        SText = thisgraphic.MeasureString(TextToDraw, LayersCaptionFont)

        If SText.Width > XWidth Then
            'We can add the smaller width because the draw function will add a newline whether a space is there or not
            SText = thisgraphic.MeasureString(TextToDraw, LayersCaptionFont, XWidth - LayersEllipsisWidth, myStringFormat)
            ' The box is shrunk to the measured width of the text that fits in the reduced width,
            ' and the ellipsis is drawn right after it. For example, with XWidth 200 and an
            ' ellipsis width of 15, the text is measured in 185 and "..." starts at XStart plus
            ' the measured width.
            mySize = New SizeF(SText.Width, LayersCaptionHeight)

            thisgraphic.DrawString("...", sender.font, TextBrush, New RectangleF(New Point(XStart + mySize.Width, TopEdge), New SizeF(LayersEllipsisWidth, LayersCaptionHeight)), dummyFormat)
        End If
        myRect = New RectangleF(myLoc, mySize)
        thisgraphic.DrawString(TextToDraw, LayersCaptionFont, TextBrush, myRect, myStringFormat)

        'ALL OTHER STUFF
        Dim ColumnText(numcols) As String
        ' Column 0 holds the footnote marker, column 1 the protection summary, and column 2 the
        ' location.
        ColumnText(0) = MyItem.FootnoteSymbol

        'Fill the DR-related line
        If CurrentTraitItem.TagItem("chardr") <> "" Then
            ColumnText(1) = "DR: " & CurrentTraitItem.TagItem("chardr")
        ElseIf CurrentTraitItem.ItemType = TraitTypes.Ability_Adv Then
            ColumnText(1) = "DR: " & CurrentTraitItem.Score.ToString
        End If

        ' DB goes in front of the DR text. For example, chardb "2" with chardr "3" gives "DB: 2
        ' DR: 3".
        If CurrentTraitItem.TagItem("chardb") <> "" Then ColumnText(1) = "DB: " & CurrentTraitItem.TagItem("chardb") & " " & ColumnText(1)

        Dim Temp As String = ""
        ' Deflect and fortify values are joined into one parenthesised suffix. For example,
        ' chardeflect "1" and charfortify "2" turn "DR: 3" into "DR: 3 (Def: 1 Fort: 2)".
        If CurrentTraitItem.TagItem("chardeflect") <> "" Then Temp = "Def: " & CurrentTraitItem.TagItem("chardeflect")
        If CurrentTraitItem.TagItem("charfortify") <> "" Then
            If Temp = "" Then
                Temp = "Fort: " & CurrentTraitItem.TagItem("charfortify")
            Else
                Temp = Temp & " Fort: " & CurrentTraitItem.TagItem("charfortify")
            End If
        End If
        If Temp <> "" Then ColumnText(1) &= " (" & Temp & ")"

        'Fill in location
        If CurrentTraitItem.TagItem("locationcoverage") <> "" Then
            ColumnText(2) = CurrentTraitItem.TagItem("locationcoverage")
        ElseIf CurrentTraitItem.TagItem("location") <> "" Then
            ColumnText(2) = CurrentTraitItem.TagItem("location")
        ElseIf CurrentTraitItem.ItemType = TraitTypes.Ability_Adv Then
            ColumnText(2) = "overall DR bonus"
        End If

        'Cycle through and write the text
        CurrentLocation = TopEdge + LayersCaptionHeight
        For i As Integer = 0 To numcols
            Select Case i
                ' Only the location column is right-aligned, so it hugs the right edge of its
                ' cell.
                Case 2 'Location
                    myStringFormat.Alignment = StringAlignment.Far
                Case Else
                    myStringFormat.Alignment = StringAlignment.Near
            End Select

            TextToDraw = ColumnText(i)
            XStart = LayersColLefts(i)
            XWidth = LayersColWidths(i)
            myLoc = New Point(XStart, CurrentLocation)

            mySize = New SizeF(XWidth, LayersLineHeight)
            ' Column text is measured and drawn with the list's own font, while the caption uses
            ' LayersCaptionFont.
            SText = thisgraphic.MeasureString(TextToDraw, sender.Font)
            If SText.Width > XWidth Then
                SText = thisgraphic.MeasureString(TextToDraw, sender.Font, XWidth - LayersEllipsisWidth, myStringFormat)
                mySize = New SizeF(SText.Width, LayersLineHeight)

                thisgraphic.DrawString("...", sender.Font, TextBrush, New RectangleF(New Point(XStart + mySize.Width, CurrentLocation), New SizeF(LayersEllipsisWidth, LayersLineHeight)), dummyFormat)
            End If
            myRect = New RectangleF(myLoc, mySize)
            thisgraphic.DrawString(TextToDraw, sender.Font, TextBrush, myRect, myStringFormat)
        Next

        'Now I'll try drawing the graphic if there is one

        'This is necessary because I want to center a 24x24 graphic in my square
        Dim TopOffset As Integer = 0
        ' Centers a 24-pixel icon vertically. For example, a 40-pixel row gives (40 - 24) \ 2 = 8;
        ' rows 24 pixels high or less get no offset.
        If RectHeight > 24 Then TopOffset = (RectHeight - 24) \ 2

        myLoc = New Point(0, TopEdge + TopOffset)

        'The following are for image processing
        Dim attr As New Imaging.ImageAttributes
        ' Pixels that are exactly magenta are treated as transparent when the icon is drawn.
        attr.SetColorKey(Color.Magenta, Color.Magenta)

        'If it's layer, I want to draw an appropriate icon
        If MyItem.CountAsLayer Then
            'If the armor is flexible, draw a different icon
            If MyItem.IsFlexible Then
                bm = My.Resources.alpha_24_layer_flexible
                thisgraphic.DrawImage(
                    bm, New Rectangle(myLoc.X, myLoc.Y, bm.Width, bm.Height),
                    0, 0, bm.Width, bm.Height, GraphicsUnit.Pixel, attr)
            Else
                bm = My.Resources.alpha_24_layer_rigid
                thisgraphic.DrawImage(
                    bm, New Rectangle(myLoc.X, myLoc.Y, bm.Width, bm.Height),
                    0, 0, bm.Width, bm.Height, GraphicsUnit.Pixel, attr)
            End If
        End If
        If bm IsNot Nothing Then bm.Dispose()
        attr.Dispose()

        'Finally, I will finish doing drnotes, text-wrapped on another line
        If CurrentTraitItem.DRNotesCount > 0 Then
            CurrentLocation += LayersLineHeight
            myStringFormat.Alignment = StringAlignment.Near
            ' LineLimit replaces NoWrap so the notes can wrap while only whole lines are shown.
            myStringFormat.FormatFlags = StringFormatFlags.LineLimit

            TextToDraw = CurrentTraitItem.DRNotesText(" • ")

            'For The location, we can start at the same left as the icon
            '(but above the text)
            'For the width, I think it'd be the width of the first three columns
            XStart = LeftEdge + LayersIconColWidth
            XWidth = LayersColWidths(0) + LayersColWidths(1) + LayersColWidths(2)

            SText = thisgraphic.MeasureString(TextToDraw, DRNotesFont, XWidth)

            myLoc = New Point(XStart, CurrentLocation)
            mySize = New SizeF(XWidth, SText.Height)

            myStringFormat.Alignment = StringAlignment.Near
            myRect = New RectangleF(myLoc, mySize)
            thisgraphic.DrawString(TextToDraw, DRNotesFont, TextBrush, myRect, myStringFormat)
        End If

        e.DrawFocusRectangle()
    End Sub

    ''' <summary>
    ''' Sets each row's height to the caption band plus one column line, plus the wrapped height of
    ''' the DR notes when there are any. For example, a caption of 20, a line of 16 and notes
    ''' measuring 30 give a height of 66.
    ''' </summary>
    Private Sub lstLayers_MeasureItem(sender As Object, e As System.Windows.Forms.MeasureItemEventArgs) Handles lstLayers.MeasureItem
        If e.Index = -1 Then Exit Sub
        If e.Index > lstLayers.Items.Count - 1 Then Exit Sub

        Dim numcols As Integer = UBound(ColLefts)
        Dim MyItem As LayerItem
        Dim CurrentTraitItem As GCATrait
        Dim thisgraphic As Graphics
        Dim myStringSize As SizeF

        MyItem = lstLayers.Items.Item(e.Index)
        CurrentTraitItem = MyItem.Item

        thisgraphic = e.Graphics

        If CurrentTraitItem.DRNotesCount > 0 Then
            Dim width As Integer = LayersColWidths(0) + LayersColWidths(1) + LayersColWidths(2)

            ' The notes are measured with the same separator, font and width that DrawItem uses,
            ' so the row height matches the drawn text.
            myStringSize = thisgraphic.MeasureString(CurrentTraitItem.DRNotesText(" • "), DRNotesFont, width)

            e.ItemHeight = LayersCaptionHeight + LayersLineHeight + myStringSize.Height

        Else
            e.ItemHeight = LayersCaptionHeight + LayersLineHeight
        End If
    End Sub

    ''' <summary>
    ''' Column geometry depends on the list width, so sizes are recomputed first and the list is
    ''' then repainted with the new values.
    ''' </summary>
    Private Sub lstLayers_Resize(sender As Object, e As System.EventArgs) Handles lstLayers.Resize
        SetLayersListSizes()
        lstLayers.Invalidate()
    End Sub

    Private Sub lstLayers_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstLayers.SelectedIndexChanged
        ShowLayersCharacterInfo()
    End Sub

    ''' <summary>
    ''' In each grid row, column 0 holds a field label, column 1 holds its value, and UserData holds
    ''' the owning BodyItem. Labels are compared in lower case, and labels that don't match any case
    ''' change nothing before the recalculation.
    ''' </summary>
    Private Sub flexgrid_AfterEdit(sender As Object, e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flexgrid.AfterEdit
        Dim myBodypart As BodyItem
        Dim PassReDisplay As Boolean = False
        Dim ReDisplayBodyPart As Boolean
        Dim PartToDisplay As usrProtectionPart

        'Take the edited field and update that value in the bodypart object before redrawing
        myBodypart = CType(flexgrid.Rows(e.Row).UserData, BodyItem)

        'I can safely take this off, since I'm editing by hand
        myBodypart.Freeze = False

        ' The Display value is saved before the edit so that an actual toggle can be detected,
        ' which then requires a full body rebuild instead of a refresh.
        ReDisplayBodyPart = myBodypart.Display

        Select Case flexgrid.Item(e.Row, 0).ToString.ToLower
            Case "group"
                myBodypart.Group = CStr(flexgrid.Item(e.Row, 1))
            Case "dr"
                myBodypart.DR = CStr(flexgrid.Item(e.Row, 1))
            Case "db"
                myBodypart.DB = CStr(flexgrid.Item(e.Row, 1))
            Case "hp"
                myBodypart.HP = CStr(flexgrid.Item(e.Row, 1))
            Case "display"
                myBodypart.Display = CBool(flexgrid.Item(e.Row, 1))

                If ReDisplayBodyPart <> myBodypart.Display Then
                    PassReDisplay = True
                End If
            Case "x"
                myBodypart.PosX = CInt(flexgrid.Item(e.Row, 1))
            Case "y"
                myBodypart.PosY = CInt(flexgrid.Item(e.Row, 1))
            Case "width"
                myBodypart.Width = CInt(flexgrid.Item(e.Row, 1))
            Case "height"
                myBodypart.Height = CInt(flexgrid.Item(e.Row, 1))
            Case "base dr"
                myBodypart.BaseDR = CStr(flexgrid.Item(e.Row, 1))
            Case "base db"
                myBodypart.BaseDB = CStr(flexgrid.Item(e.Row, 1))
            Case "base hp"
                myBodypart.BaseHP = CStr(flexgrid.Item(e.Row, 1))
            Case Else
        End Select

        'I moved this one function down so that it triggers after the userdata is changed
        MyCurrentLoadOut.Calculate()

        ' A displayed part cannot be smaller than its box's minimum size, found by part name in
        ' MyBodyPartDisplays. The clamp runs after Calculate and before the grid refresh, so the
        ' grid shows the clamped values.
        If myBodypart.Display Then
            'Here is an attempt at getting the minimum widths
            If MyBodyPartDisplays.Contains(myBodypart.Name) Then
                PartToDisplay = MyBodyPartDisplays.Item(myBodypart.Name)
                If myBodypart.Width < PartToDisplay.MinimumWidth Then myBodypart.Width = PartToDisplay.MinimumWidth
                If myBodypart.Height < PartToDisplay.MinimumHeight Then myBodypart.Height = PartToDisplay.MinimumHeight
            End If

        End If

        'Whenever I change these values, update my locations grid
        RefreshLocationsGrid()

        ' Toggling Display adds or removes a box, so the body is recreated. Any other edit only
        ' refreshes the existing boxes.
        If PassReDisplay Then
            CreateBody()
        Else
            RefreshBodyParts()
        End If
    End Sub

    ''' <summary>
    ''' Refreshing makes this handler ignore check changes the form makes itself. A loadout is
    ''' treated as empty when auto-calc is off and it has no armor items.
    ''' </summary>
    Private Sub chkAutoCalc_CheckedChanged(sender As Object, e As EventArgs) Handles chkAutoCalc.CheckedChanged
        If Refreshing Then Exit Sub

        Dim PreviousEmpty As Boolean = True
        Dim CurrentEmpty As Boolean = True

        If MyCurrentLoadOut.AlwaysAutoCalcArmor OrElse MyCurrentLoadOut.ArmorItems.Count > 0 Then
            PreviousEmpty = False
        End If

        If chkAutoCalc.Checked Then
            MyCurrentLoadOut.AlwaysAutoCalcArmor = True
        Else
            MyCurrentLoadOut.AlwaysAutoCalcArmor = False
        End If

        'Now redo everything
        MyCurrentLoadOut.Calculate()

        If MyCurrentLoadOut.AlwaysAutoCalcArmor OrElse MyCurrentLoadOut.ArmorItems.Count > 0 Then
            CurrentEmpty = False
        End If

        ' If emptiness is unchanged, a refresh is enough. If it flips, the body and the locations
        ' grid are rebuilt before refreshing.
        If CurrentEmpty = PreviousEmpty Then
            RefreshBody()
            RefreshBodyParts()
        Else
            CreateBody()
            CreateLocationsGrid()
            RefreshBody()
            RefreshBodyParts()
        End If

    End Sub

    ''' <summary>
    ''' Copies the grid node's collapsed state into the BodyItem's Expanded flag.
    ''' </summary>
    Private Sub flexgrid_AfterCollapse(sender As Object, e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flexgrid.AfterCollapse
        Dim MyNode As Row
        Dim MyBodyitem As BodyItem

        MyNode = flexgrid.Rows(e.Row)
        MyBodyitem = CType(MyNode.UserData, BodyItem)

        If MyNode.Node.Collapsed Then
            MyBodyitem.Expanded = False
        Else
            MyBodyitem.Expanded = True
        End If
    End Sub

    Private Sub btnLayers_Click(sender As Object, e As EventArgs) Handles btnLayers.Click
        DoUserLayerOrdering()
    End Sub

    ''' <summary>
    ''' Copies a box's DR and DB into the grid rows of the body part with the same name. The label
    ''' test here is case-sensitive, unlike the lower-cased match in flexgrid_AfterEdit.
    ''' </summary>
    Private Sub BoxValueChanged(sender As Object)
        Dim mybody As BodyItem
        Dim RowBody As BodyItem

        mybody = CType(sender, usrProtectionPart).BodyPart

        For i As Integer = 0 To flexgrid.Rows.Count - 1
            RowBody = CType(flexgrid.Rows(i).UserData, BodyItem)
            If mybody.Name = RowBody.Name Then
                'ONLY update dr and db fields
                If flexgrid.Item(i, 0) = "DR" Then
                    flexgrid.Item(i, 1) = mybody.DR
                End If

                If flexgrid.Item(i, 0) = "DB" Then
                    flexgrid.Item(i, 1) = mybody.DB
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Converts the box's on-screen size back to unscaled units, rounded to two decimals, and
    ''' mirrors it into that part's Width and Height grid rows. For example, a box 150 wide at
    ''' ImageScaleFactor 1.5 is stored as 100.
    ''' </summary>
    Private Sub BoxSizeChanged(sender As Object, e As EventArgs)
        If Refreshing Then Exit Sub

        'I need to update the location's height and width in the body item
        Dim curpart As usrProtectionPart
        Dim mybody As BodyItem
        Dim RowBody As BodyItem

        curpart = CType(sender, usrProtectionPart)
        mybody = curpart.BodyPart

        'If I don't do this well, I'll be in a recursive loop
        mybody.Width = CSng(Math.Round(curpart.Width / ImageScaleFactor, 2))
        mybody.Height = CSng(Math.Round(curpart.Height / ImageScaleFactor, 2))

        For i As Integer = 0 To flexgrid.Rows.Count - 1
            RowBody = CType(flexgrid.Rows(i).UserData, BodyItem)
            If mybody.Name = RowBody.Name Then
                'ONLY update height and width
                If flexgrid.Item(i, 0) = "Width" Then
                    flexgrid.Item(i, 1) = mybody.Width
                End If

                If flexgrid.Item(i, 0) = "Height" Then
                    flexgrid.Item(i, 1) = mybody.Height
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Does the same as BoxSizeChanged for position. For example, a box at X = 75 with scale 1.5
    ''' stores PosX 50. The Refreshing guard skips moves the form makes while laying out boxes.
    ''' </summary>
    Private Sub BoxLocationChanged(sender As Object, e As EventArgs)
        If Refreshing Then Exit Sub

        'I need to update the location's position x and y in the body item
        Dim curpart As usrProtectionPart
        Dim mybody As BodyItem
        Dim RowBody As BodyItem

        curpart = CType(sender, usrProtectionPart)
        mybody = curpart.BodyPart

        'The positions are reported at the scaled level, so divide by the scale factor
        mybody.PosX = CSng(Math.Round(curpart.Location.X / ImageScaleFactor, 2))
        mybody.PosY = CSng(Math.Round(curpart.Location.Y / ImageScaleFactor, 2))

        For i As Integer = 0 To flexgrid.Rows.Count - 1
            RowBody = CType(flexgrid.Rows(i).UserData, BodyItem)
            If mybody.Name = RowBody.Name Then
                'ONLY update x and y
                If flexgrid.Item(i, 0) = "X" Then
                    flexgrid.Item(i, 1) = mybody.PosX
                End If

                If flexgrid.Item(i, 0) = "Y" Then
                    flexgrid.Item(i, 1) = mybody.PosY
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Brings the clicked box to the front and makes its body part the active one. The three lists
    ''' are then invalidated so their rows repaint with the new armored highlighting before the
    ''' boxes are refreshed.
    ''' </summary>
    Private Sub BoxClicked(sender As Object)
        Dim capturedobject As usrProtectionPart
        Dim mybody As BodyItem
        Dim boxIndex As Integer

        capturedobject = CType(sender, usrProtectionPart)
        mybody = capturedobject.BodyPart

        boxIndex = pnlDisplay.Controls.IndexOf(capturedobject)
        capturedobject.BringToFront()

        ClearSelected()
        MyActiveBodyPart = mybody

        lstLayers.Invalidate()
        lstArmor.Invalidate()
        lstOtherSources.Invalidate()

        RefreshBodyParts()
    End Sub

    ''' <summary>
    ''' Clears the selection in all three lists before making the entered box active, so no list
    ''' item stays selected alongside the box.
    ''' </summary>
    Private Sub BoxEnter(sender As Object, e As EventArgs)
        lstArmor.SelectedIndex = -1
        lstOtherSources.SelectedIndex = -1
        lstLayers.SelectedIndex = -1

        BoxClicked(sender)
    End Sub

    ''' <summary>
    ''' Fills the body-type combo from a collection indexed from 1 and finds MyBodyTypeName with a
    ''' case-insensitive match. If no match is found, index 0 is selected and an error is reported.
    ''' </summary>
    Private Sub CreateAvailableBodyTypes()
        Dim BodyTypes As SortedStringCollection
        Dim SelectString As Integer = 0
        Dim StringFound As Boolean = False

        BodyTypes = AllMyBodyTypes()

        cmbBodyTypes.SuspendLayout()
        cmbBodyTypes.Items.Clear()

        For i As Integer = 1 To BodyTypes.Count
            cmbBodyTypes.Items.Add(BodyTypes.Item(i))
            If MyBodyTypeName.ToLower = BodyTypes.Item(i).ToLower Then
                SelectString = cmbBodyTypes.Items.IndexOf(BodyTypes.Item(i))
                StringFound = True
            End If
        Next
        cmbBodyTypes.ResumeLayout()

        ' Refreshing is raised only while the selection is set, the same flag other handlers in
        ' this form check before acting.
        Refreshing = True
        If cmbBodyTypes.Items.Count > 0 Then cmbBodyTypes.SelectedIndex = SelectString
        Refreshing = False

        If Not StringFound Then Notify("Somehow failed to find body type '" & MyBodyTypeName & "' in our collection of bodies.", Priority.Error)
    End Sub
End Class
