' A WinForms user control that draws one body part's protection summary onto an inner content
' panel and lets the user move and resize the control with the mouse. Assigning BodyPart picks the
' colour set, calls RefreshDisplay and builds the eight edge and corner sizing zones. Resize
' rebuilds those zones, and SizeChanged runs FixSize to hold the size at the floor. Mouse moves
' over the panel drag the whole control. Mouse moves over the control's border either resize it
' through the active zone or choose the zone under the pointer. PaintBackerImage, called from the
' panel's Paint event, lays out a title row, then the DR block below it, then an optional DB block
' pinned to the bottom.
Imports GCA5Engine

Public Class usrProtectionPart
    ''' <summary>
    ''' The BorderWidth setter rejects any value below this, so the previous width and padding stay
    ''' in place.
    ''' </summary>
    Private Const MinimumBorderWidth As Integer = 4

    ''' <summary>
    ''' Each value doubles as an index into SizingZones, because SetSizingZones stores every zone at
    ''' SizingZones(Direction). The values must therefore stay distinct and within 0 to 7.
    ''' </summary>
    Private Enum ZoneDirection
        NE = 0
        SE = 1
        SW = 2
        NW = 3
        N = 4
        E = 5
        S = 6
        W = 7
    End Enum
    ''' <summary>
    ''' A hit rectangle in the control's client coordinates, paired with the edge or corner it
    ''' resizes.
    ''' </summary>
    Private Class SizingZone
        Public Property Rect As Rectangle = New Rectangle(0, 0, 0, 0)
        Public Property Direction As ZoneDirection = ZoneDirection.N
    End Class

    Public Event ValueChanged(ByVal sender As Object)
    Public Event Clicked(ByVal sender As Object)

    ''' <summary>
    ''' Eight slots, indexed by ZoneDirection. SetSizingZones fills them, and the hover loop in
    ''' MouseMove scans them from index 0 upward.
    ''' </summary>
    Private SizingZones(7) As SizingZone
    ''' <summary>
    ''' The zone found under the pointer while hovering. Once sizing starts, the sizing branch of
    ''' MouseMove reads its Direction.
    ''' </summary>
    Private ActiveSizingZone As SizingZone
    Private MyBodyPart As BodyItem
    Private Refreshing As Boolean
    ''' <summary>
    ''' This is set only while FixSize assigns Me.Size. The SizeChanged and Resize handlers then
    ''' return early instead of re-entering FixSize or rebuilding the zones a second time.
    ''' </summary>
    Private SizeFixing As Boolean
    Private MyColors As BoxSettingsTraits
    Private pShowDB As Boolean
    Private pEditable As Boolean
    Private m_MouseDown As Boolean
    Private m_MouseClicking As Boolean
    ''' <summary>
    ''' The reference point, in client coordinates, that drag offsets, sizing offsets and the
    ''' drag-threshold distances are measured from.
    ''' </summary>
    Private m_MousePoint As Point
    Private m_Dragging As Boolean
    Private m_Sizing As Boolean
    ''' <summary>
    ''' The unscaled minimum size. MinimumWidth and MinimumHeight expose it directly, and
    ''' ScaledMinWidth and ScaledMinHeight multiply it by ScaleFactor.
    ''' </summary>
    Private FloorSize As Size
    ''' <summary>
    ''' The title row height in pixels. PaintBackerImage and SetTitleHeight write it, and it is
    ''' reset to 0 whenever the content panel changes size.
    ''' </summary>
    Private MyTitleHeight As Integer
    Private _ScaleFactor As Single
    Private _FontScaleFactor As Single
    Private pIsSelected As Boolean
    Private pIsHilited As Boolean
    Private pBorderWidth As Integer

    Public Property ScaleFactor() As Single
        Get
            Return _ScaleFactor
        End Get
        Set(ByVal Value As Single)
            _ScaleFactor = Value
        End Set
    End Property
    Public Property FontScaleFactor() As Single
        Get
            Return _FontScaleFactor
        End Get
        Set(ByVal Value As Single)
            _FontScaleFactor = Value
        End Set
    End Property
    Public ReadOnly Property MyName() As String
        Get
            If MyBodyPart Is Nothing Then Return "(No Part Assigned)"
            Return MyBodyPart.Name
        End Get
    End Property
    Public ReadOnly Property MinimumHeight() As Integer
        Get
            Return FloorSize.Height
        End Get
    End Property
    Public ReadOnly Property MinimumWidth() As Integer
        Get
            Return FloorSize.Width
        End Get
    End Property
    ''' <summary>
    ''' The floor multiplied by ScaleFactor, but never less than the unscaled floor. For a floor of
    ''' 40, a factor of 0.5 gives 20, which is below 40, so the result is 40. A factor of 1.5 gives
    ''' 60. Factors below 1 therefore cannot shrink the minimum.
    ''' </summary>
    Public ReadOnly Property ScaledMinHeight() As Single
        Get
            If FloorSize.Height * ScaleFactor < FloorSize.Height Then Return FloorSize.Height
            Return FloorSize.Height * ScaleFactor
        End Get
    End Property
    Public ReadOnly Property ScaledMinWidth() As Single
        Get
            If FloorSize.Width * ScaleFactor < FloorSize.Width Then Return FloorSize.Width
            Return FloorSize.Width * ScaleFactor
        End Get
    End Property
    Public Property BodyPart() As BodyItem
        Get
            Return MyBodyPart
        End Get
        Set(ByVal Value As BodyItem)
            MyBodyPart = Value
            ' Colour set 11 is applied each time a part is assigned and replaces any earlier set.
            ' PaintBackerImage reads MyColors unconditionally, so this must happen before the
            ' first paint.
            MyColors = EngineConfig.SystemBoxColors.CharacterTraitColors(11)
            RefreshDisplay()
            ' The zones are rebuilt from the current Width and Height.
            SetSizingZones()
        End Set
    End Property
    Public Property ShowDB() As Boolean
        Get
            Return pShowDB
        End Get
        Set(ByVal Value As Boolean)
            pShowDB = Value
            RefreshDisplay()
        End Set
    End Property
    Public Property Editable() As Boolean
        Get
            Return pEditable
        End Get
        Set(ByVal Value As Boolean)
            pEditable = Value
            RefreshDisplay()
        End Set
    End Property
    Public Property IsSelected() As Boolean
        Get
            Return pIsSelected
        End Get
        Set(ByVal Value As Boolean)
            ' Comparing before assigning means setting the same value again causes no redraw.
            If pIsSelected <> Value Then
                pIsSelected = Value
                RefreshDisplay()
            End If
        End Set
    End Property
    Public Property IsHilited() As Boolean
        Get
            Return pIsHilited
        End Get
        Set(ByVal Value As Boolean)
            If pIsHilited <> Value Then
                pIsHilited = Value
                RefreshDisplay()
            End If
        End Set
    End Property
    Public Property BorderWidth() As Integer
        Get
            Return pBorderWidth
        End Get
        Set(ByVal Value As Integer)
            ' A uniform Padding of the border width insets pnlContent. FixSize later sizes the
            ' panel from this Padding.
            If Value >= MinimumBorderWidth Then
                pBorderWidth = Value
                Padding = New Padding(pBorderWidth)
            End If
        End Set
    End Property

    ''' <summary>
    ''' The hand cursor over the content panel marks it as clickable and draggable. MouseLeave
    ''' restores the default cursor.
    ''' </summary>
    Private Sub pnlContent_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlContent.MouseEnter
        Me.Cursor = Cursors.Hand
    End Sub
    Private Sub pnlContent_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlContent.MouseLeave
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' While dragging, the pointer's offset from m_MousePoint is added to Location. Because e is
    ''' relative to the panel, which moves with the control, each move shifts the control by that
    ''' offset.
    ''' </summary>
    Private Sub pnlContent_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlContent.MouseMove
        If m_Dragging Then
            Me.Location = New Point(Me.Location.X + e.X - m_MousePoint.X, Me.Location.Y + e.Y - m_MousePoint.Y)
            Me.Refresh()
        ElseIf m_MouseDown Then
            Dim xDif As Integer = m_MousePoint.X - e.X
            Dim yDif As Integer = m_MousePoint.Y - e.Y
            If Math.Abs(xDif) > SystemInformation.DragSize.Width Then
                m_Dragging = True
                m_MouseClicking = False
            End If
            If Math.Abs(yDif) > SystemInformation.DragSize.Height Then
                m_Dragging = True
                m_MouseClicking = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' Clicked is raised on left release only if the press was never turned into a drag, which is
    ''' when m_MouseClicking is still True.
    ''' </summary>
    Private Sub pnlContent_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlContent.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            m_MouseDown = False
            m_Dragging = False
            If m_MouseClicking Then
                RaiseEvent Clicked(Me)
            End If
        End If
    End Sub
    Private Sub pnlContent_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlContent.Paint
        PaintBackerImage(e.Graphics)
    End Sub
    ''' <summary>
    ''' Zeroing the title height forces it to be recomputed. Invalidate(True) repaints the control
    ''' and its child panel at the new size.
    ''' </summary>
    Private Sub pnlContent_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlContent.SizeChanged
        If MyBodyPart Is Nothing Then Exit Sub
        MyTitleHeight = 0
        Me.Invalidate(True)
        RefreshDisplay()
    End Sub
    Private Sub usrProtectionPart_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.FontChanged
        If MyBodyPart Is Nothing Then Exit Sub
        ' The factor is the font size relative to 8.25 points, so 8.25 gives 1.0 and 12 gives
        ' about 1.45.
        FontScaleFactor = (Font.Size / 8.25)
    End Sub
    Private Sub usrProtectionPart_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        If MyBodyPart Is Nothing Then Exit Sub
        ' SizeChanged enforces the minimum size, and Resize rebuilds the zones. Both skip while
        ' FixSize is running, because FixSize rebuilds the zones itself.
        If SizeFixing Then Exit Sub
        FixSize()
    End Sub
    Private Sub usrProtectionPart_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If MyBodyPart Is Nothing Then Exit Sub
        If SizeFixing Then Exit Sub
        SetSizingZones()
    End Sub
    Private Sub usrProtectionPart_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave
        Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' A left release on the border ends every mouse mode: press, drag and sizing.
    ''' </summary>
    Private Sub usrProtectionPart_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            m_MouseDown = False
            m_Dragging = False
            m_Sizing = False
        End If
    End Sub
    ''' <summary>
    ''' The branches are checked in priority order: dragging, then sizing, then a pressed button
    ''' that has not yet moved far enough, then plain hover.
    ''' </summary>
    Private Sub usrProtectionPart_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        If m_Dragging Then
            ' Handles Me.MouseMove makes sender this control, so sender.Location is the control's
            ' own location, read late-bound.
            Location = New Point(sender.Location.X + e.X - m_MousePoint.X, sender.Location.Y + e.Y - m_MousePoint.Y)
            Refresh()
        ElseIf m_Sizing Then
            Dim ScaledSize As Size = Me.Size
            Dim ScaledLoc As Point = Me.Location
            Dim MyMinHeight As Single = ScaledMinHeight
            Dim MyMinWidth As Single = ScaledMinWidth
            If Not ActiveSizingZone Is Nothing Then
                Select Case ActiveSizingZone.Direction
                    Case ZoneDirection.E
                        ' For example, with a scaled minimum width of 80, a pointer at X=150 gives
                        ' a width of 150 and a pointer at X=30 gives 80.
                        Dim NewWidth As Integer = e.X
                        If NewWidth < MyMinWidth Then NewWidth = MyMinWidth
                        Me.Size = New Size(NewWidth, ScaledSize.Height)
                    Case ZoneDirection.N
                        ' In this branch NewTop holds the unchanged left X and NewLeft holds the
                        ' new top Y. The bottom stays fixed. With Location (100,200) and a height
                        ' of 90, the bottom is 290. A sum of -10 moves the top to 190 and the
                        ' height becomes 100. A sum of 50 puts the top at 250 and the height at
                        ' 40; with a minimum of 60, the top is pinned to 230 so the height is 60.
                        Dim NewHeight As Integer = m_MousePoint.Y + e.Y
                        Dim NewTop As Integer = ScaledLoc.X
                        Dim NewLeft As Integer = ScaledLoc.Y + NewHeight
                        Dim OriginalRight As Integer = ScaledSize.Width + ScaledLoc.X
                        Dim OriginalBottom As Integer = ScaledSize.Height + ScaledLoc.Y
                        NewHeight = OriginalBottom - NewLeft
                        If NewHeight < MyMinHeight Then NewLeft = OriginalBottom - MyMinHeight
                        Me.Location = New Point(NewTop, NewLeft)
                        Me.Size = New Size(OriginalRight - NewTop, OriginalBottom - NewLeft)
                    Case ZoneDirection.S
                        Dim NewHeight As Integer = e.Y
                        If NewHeight < MyMinHeight Then NewHeight = MyMinHeight
                        Me.Size = New Size(ScaledSize.Width, NewHeight)
                    Case ZoneDirection.W
                        ' The mirror of the N case on the horizontal axis. NewTop holds the new
                        ' left X, the right edge stays fixed, and the left edge is pinned at the
                        ' right edge minus the minimum width when the result would be too narrow.
                        Dim NewWidth As Integer = m_MousePoint.X + e.X
                        Dim NewTop As Integer = ScaledLoc.X + NewWidth
                        Dim NewLeft As Integer = ScaledLoc.Y
                        Dim OriginalRight As Integer = ScaledSize.Width + ScaledLoc.X
                        Dim OriginalBottom As Integer = ScaledSize.Height + ScaledLoc.Y
                        NewWidth = OriginalRight - NewTop
                        If NewWidth < MyMinWidth Then NewTop = OriginalRight - MyMinWidth
                        Me.Location = New Point(NewTop, NewLeft)
                        Me.Size = New Size(OriginalRight - NewTop, OriginalBottom - NewLeft)
                    Case ZoneDirection.NE
                        ' The width follows the pointer's X directly. OriginalRight is computed
                        ' from that clamped width, so here it is the new right edge, while the top
                        ' moves as in the N case.
                        Dim NewWidth As Integer = e.X
                        If NewWidth < MyMinWidth Then NewWidth = MyMinWidth
                        Dim NewHeight As Integer = m_MousePoint.Y + e.Y
                        Dim NewTop As Integer = ScaledLoc.X
                        Dim NewLeft As Integer = ScaledLoc.Y + NewHeight
                        Dim OriginalRight As Integer = NewTop + NewWidth
                        Dim OriginalBottom As Integer = ScaledSize.Height + ScaledLoc.Y
                        NewHeight = OriginalBottom - NewLeft
                        If NewHeight < MyMinHeight Then NewLeft = OriginalBottom - MyMinHeight
                        Me.Location = New Point(NewTop, NewLeft)
                        Me.Size = New Size(OriginalRight - NewTop, OriginalBottom - NewLeft)
                    Case ZoneDirection.NW
                        ' Combines the W and N logic. Both the left and top edges move, the right
                        ' and bottom edges stay fixed, and each axis is clamped to its scaled
                        ' minimum separately.
                        Dim NewWidth As Integer = m_MousePoint.X + e.X
                        Dim NewHeight As Integer = m_MousePoint.Y + e.Y
                        Dim NewTop As Integer = ScaledLoc.X + NewWidth
                        Dim NewLeft As Integer = ScaledLoc.Y + NewHeight
                        Dim OriginalRight As Integer = ScaledSize.Width + ScaledLoc.X
                        Dim OriginalBottom As Integer = ScaledSize.Height + ScaledLoc.Y
                        NewWidth = OriginalRight - NewTop
                        If NewWidth < MyMinWidth Then NewTop = OriginalRight - MyMinWidth
                        NewHeight = OriginalBottom - NewLeft
                        If NewHeight < MyMinHeight Then NewLeft = OriginalBottom - MyMinHeight
                        Me.Location = New Point(NewTop, NewLeft)
                        Me.Size = New Size(OriginalRight - NewTop, OriginalBottom - NewLeft)
                    Case ZoneDirection.SE
                        ' Both dimensions come straight from the pointer position, and each is
                        ' clamped to its scaled minimum.
                        Dim NewWidth As Integer = e.X
                        Dim NewHeight As Integer = e.Y
                        If NewWidth < MyMinWidth Then NewWidth = MyMinWidth
                        If NewHeight < MyMinHeight Then NewHeight = MyMinHeight
                        Me.Size = New Size(NewWidth, NewHeight)
                    Case ZoneDirection.SW
                        ' The height comes from the pointer's Y and is clamped first. The bottom
                        ' is then derived from it, while the left edge moves as in the W case.
                        Dim NewHeight As Integer = e.Y
                        If NewHeight < MyMinHeight Then NewHeight = MyMinHeight
                        Dim NewWidth As Integer = m_MousePoint.X + e.X
                        Dim NewTop As Integer = ScaledLoc.X + NewWidth
                        Dim NewLeft As Integer = ScaledLoc.Y
                        Dim OriginalRight As Integer = ScaledSize.Width + ScaledLoc.X
                        Dim OriginalBottom As Integer = NewLeft + NewHeight
                        NewWidth = OriginalRight - NewTop
                        If NewWidth < MyMinWidth Then NewTop = OriginalRight - MyMinWidth
                        Me.Location = New Point(NewTop, NewLeft)
                        Me.Size = New Size(OriginalRight - NewTop, OriginalBottom - NewLeft)
                End Select
                ' The panel is invalidated so its content is repainted at the new size.
                pnlContent.Invalidate()
            End If
        ElseIf m_MouseDown Then
            ' Sizing starts only when the pointer travels beyond the system drag size, so small
            ' jitter on a press does not resize the control.
            Dim xDif As Integer = m_MousePoint.X - e.X
            Dim yDif As Integer = m_MousePoint.Y - e.Y
            If Math.Abs(xDif) > SystemInformation.DragSize.Width Then
                m_Sizing = True
            End If
            If Math.Abs(yDif) > SystemInformation.DragSize.Height Then
                m_Sizing = True
            End If
        Else
            ' Hover mode finds the first zone containing the pointer and shows the matching resize
            ' cursor. The corners occupy indexes 0 to 3 and are tested before the edges, so where
            ' a corner rectangle overlaps an edge strip, such as SE with E, the corner wins.
            Dim MyPoint As Point = New Point(e.X, e.Y)
            ActiveSizingZone = Nothing
            Me.Cursor = Cursors.Default
            For I As Integer = 0 To UBound(SizingZones)
                ActiveSizingZone = SizingZones(I)
                If ActiveSizingZone.Rect.Contains(MyPoint) Then
                    Select Case ActiveSizingZone.Direction
                        Case ZoneDirection.E, ZoneDirection.W
                            Me.Cursor = Cursors.SizeWE
                        Case ZoneDirection.N, ZoneDirection.S
                            Me.Cursor = Cursors.SizeNS
                        Case ZoneDirection.SE, ZoneDirection.NW
                            Me.Cursor = Cursors.SizeNWSE
                        Case ZoneDirection.NE, ZoneDirection.SW
                            Me.Cursor = Cursors.SizeNESW
                    End Select
                    Exit For
                End If
            Next I
        End If
    End Sub
    ''' <summary>
    ''' Draws the whole panel in three parts: a title row at the top, a DR block below it, and, when
    ''' ShowDB is on, a DB block anchored to the panel's bottom edge. MyBodyPart and MyColors must
    ''' already be set, since Layers is read immediately.
    ''' </summary>
    Private Sub PaintBackerImage(ByVal g As Graphics)
        Dim DF As New StringFormat()
        Dim DFS As New StringFormat()
        Dim m_Pen As Pen = Pens.Black
        Dim m_Brush As Brush = Brushes.Black
        Dim m_BorderBrush As Brush = Brushes.Black
        Dim m_BackerImage As Bitmap = Nothing
        Dim m_back_X As Integer = 0
        Dim m_back_Y As Integer = 0
        ' m_out_X is the width available for text and is narrowed to make room for icons.
        ' StringWidth keeps the full panel width for the box fills and outlines.
        Dim m_out_X = pnlContent.ClientSize.Width
        Dim m_out_Y = pnlContent.ClientSize.Height
        Dim StringWidth As Integer = m_out_X

        Dim TitleHeight As Integer = 16
        Dim StringHeight As Integer = 16
        Dim EndPiece As New RectangleF(0.0F, 0.0F, 0.0F, 0.0F)
        Dim EndPieceBrush As SolidBrush = CType(Brushes.Red, SolidBrush)
        Dim ThereAreOmittedItemsInList As Boolean = False
        Dim WorkingBrush As New SolidBrush(Color.Gray)
        Dim WorkingFront As New SolidBrush(Color.White)
        Dim DeflectNotFortify As Boolean = False

        ' A part with more than one layer gets a layer icon and an "(n)" count at the right of the
        ' title. Its title also turns red unless it is selected or highlighted.
        If MyBodyPart.Layers > 1 Then DeflectNotFortify = True

        Dim TraitFont As Font = Font

        g.Clear(pnlContent.BackColor)

        Dim SS As SizeF
        ' TITLE BLOCK
        Dim TraitPoint As Point

        ' Measuring a single "X" gives the height of one line. It is floored at 16 so that each
        ' row can hold a 16x16 icon.
        SS = g.MeasureString("X", TraitFont, m_out_X, DF)
        StringHeight = CInt(SS.Height)

        If StringHeight < 16 Then
            StringHeight = 16
        End If
        DF.Alignment = StringAlignment.Near
        DF.LineAlignment = StringAlignment.Center
        DF.FormatFlags = StringFormatFlags.MeasureTrailingSpaces

        DFS.Alignment = StringAlignment.Near
        DFS.LineAlignment = StringAlignment.Near
        DFS.FormatFlags = StringFormatFlags.NoWrap

        Dim top As Integer = 0

        top = m_back_Y
        Dim MyDB As String
        Dim MyDR As String

        If DeflectNotFortify Then
            ' Reserves 18 pixels at the right of the title for the 16-pixel layer icon and its
            ' margin.
            m_out_X = m_out_X - 18
        End If

        Dim LayersString As String = ""
        If DeflectNotFortify Then LayersString = "(" & MyBodyPart.Layers & ")"
        Dim TitleName As String = MyBodyPart.Name
        ' The name plus "(" is measured at the narrowed width, so a long name wraps and makes the
        ' title taller. The result is floored at 18.
        Dim BoxSize As SizeF = g.MeasureString(TitleName & "(", TraitFont, m_out_X, DF)
        TitleHeight = CInt(BoxSize.Height)

        If TitleHeight < 18 Then TitleHeight = 18
        MyTitleHeight = TitleHeight

        m_Brush = New SolidBrush(MyColors.HeaderBackColor)
        m_Pen = New Pen(MyColors.HeaderBorderColor)
        m_BorderBrush = New SolidBrush(MyColors.HeaderForeColor)

        ' Colour precedence is selected, then highlighted, then multi-layer red, and otherwise the
        ' header colours. The header objects are disposed before each replacement.
        If pIsSelected Then
            m_Brush.Dispose()
            m_Pen.Dispose()
            m_BorderBrush.Dispose()
            m_Brush = New SolidBrush(MyColors.SelectedTraitBackColor)
            m_Pen = New Pen(pnlContent.BackColor)
            m_BorderBrush = New SolidBrush(MyColors.SelectedTraitForeColor)
        ElseIf pIsHilited Then
            m_Brush.Dispose()
            m_Pen.Dispose()
            m_BorderBrush.Dispose()
            m_Brush = New SolidBrush(Color.Gold)
            m_Pen = New Pen(pnlContent.BackColor)
            m_BorderBrush = New SolidBrush(Color.White)
        ElseIf MyBodyPart.Layers > 1 Then
            m_Brush.Dispose()
            m_Pen.Dispose()
            m_BorderBrush.Dispose()
            m_Brush = New SolidBrush(Color.Red)
            m_Pen = New Pen(pnlContent.BackColor)
            m_BorderBrush = New SolidBrush(Color.White)
        End If

        If MyBodyPart.Layers > 1 Then
            EndPieceBrush = CType(Brushes.Red, SolidBrush)
        End If

        TraitPoint = New Point(m_back_X, top)
        BoxSize = New SizeF(StringWidth, TitleHeight)
        Dim TraitRect As New RectangleF(TraitPoint, BoxSize)
        g.FillRectangle(m_Brush, TraitRect)
        ' The outline is inset by the pen width so its right and bottom lines stay inside the
        ' filled box.
        g.DrawRectangle(m_Pen, m_back_X, top, BoxSize.Width - m_Pen.Width, BoxSize.Height - m_Pen.Width)
        TraitPoint = New Point(m_back_X, top)
        BoxSize = New SizeF(m_out_X, TitleHeight)
        TraitRect = New RectangleF(TraitPoint, BoxSize)
        ' The text is confined to m_out_X so it does not run under the layer icon.
        g.DrawString(TitleName, TraitFont, m_BorderBrush, TraitRect, DF)
        If DeflectNotFortify Then
            Dim ArmorAttr As New Imaging.ImageAttributes
            ' A colour key from white to white makes pure white pixels transparent, so the fill
            ' drawn underneath shows through the icon's background.
            ArmorAttr.SetColorKey(Color.White, Color.White)
            TraitPoint = New Point(m_out_X + 1, top + 1)
            BoxSize = New SizeF(16, 16)
            TraitRect = New RectangleF(TraitPoint, BoxSize)
            g.FillRectangle(EndPieceBrush, TraitRect)
            TraitPoint = New Point(m_out_X + 1, top)
            Dim MyImage As Bitmap = GetResourceImage("alpha_16_layers")
            g.DrawImage(MyImage, New Rectangle(TraitPoint.X, TraitPoint.Y, 16, 16), 0, 0, MyImage.Width, MyImage.Height, GraphicsUnit.Pixel, ArmorAttr)
            ArmorAttr.Dispose()
            ' The "(n)" text is right-aligned against the icon, on a patch filled with the title
            ' brush so it covers any title text beneath it. For example, with a text width of 20
            ' and m_out_X of 182, the patch starts at 162.
            Dim SizeLayers As SizeF = g.MeasureString(LayersString, TraitFont, m_out_X, DF)
            Dim FinalBoxSize As Integer = CInt(SizeLayers.Width)
            Dim FinalBoxStart As Integer = m_out_X - FinalBoxSize
            TraitPoint = New Point(FinalBoxStart, top + 1)
            BoxSize = New SizeF(FinalBoxSize, TitleHeight - 2)
            TraitRect = New RectangleF(TraitPoint, BoxSize)
            g.FillRectangle(m_Brush, TraitRect)
            TraitPoint = New Point(FinalBoxStart, top)
            BoxSize = New SizeF(FinalBoxSize + 1, TitleHeight)
            TraitRect = New RectangleF(TraitPoint, BoxSize)
            g.DrawString(LayersString, TraitFont, m_BorderBrush, TraitRect, DF)
        End If
        top = top + TitleHeight

        ' The full width is restored after the title. It is narrowed by 17 only when there are
        ' unstacked items to flag; deflect items count only if DB is shown. In that case the end
        ' stripe turns MistyRose.
        m_out_X = pnlContent.ClientSize.Width

        If (MyBodyPart.ThereAreUnstackedDeflectItems AndAlso pShowDB) OrElse MyBodyPart.ThereAreUnstackedFortifyItems Then
            m_out_X = pnlContent.ClientSize.Width - 17
            ThereAreOmittedItemsInList = True
            EndPieceBrush = CType(Brushes.MistyRose, SolidBrush)
        End If

        Dim NeedsEllipse As Boolean = False
        Dim NeedsEllipseDB As Boolean = False
        Dim Shift As Integer = 0
        Dim DRBoxHeight As Integer
        Dim DBBoxHeight As Integer
        ' RemSpace is the height left below the title. One pixel is taken off when DB is shown,
        ' for the separator line.
        Dim RemSpace As Integer = m_out_Y - top
        If pShowDB Then
            MyDB = "DB: " & MyBodyPart.DB
            SS = g.MeasureString(MyDB, TraitFont, m_out_X, DF)
            DBBoxHeight = CInt(SS.Height)
            If DBBoxHeight < StringHeight Then DBBoxHeight = StringHeight
            RemSpace = RemSpace - 1
        Else
            DBBoxHeight = 0
        End If
        MyDR = MyBodyPart.DR
        SS = g.MeasureString(MyDR, TraitFont, m_out_X, DF)
        DRBoxHeight = CInt(SS.Height)
        If DRBoxHeight < StringHeight Then DRBoxHeight = StringHeight
        ' When DR and DB do not fit, DB is first cut to one line and the height freed (Shift) goes
        ' to DR. If they still do not fit, DR takes all the remaining space. For example, with
        ' RemSpace 50, StringHeight 16, DB 32 and DR 48: DB becomes 16, DR becomes 64, DR is then
        ' cut to 34, and it is re-measured as whole lines.
        If DBBoxHeight + DRBoxHeight > RemSpace Then
            If DBBoxHeight > StringHeight Then
                Shift = DBBoxHeight - StringHeight
                DBBoxHeight = StringHeight
                NeedsEllipseDB = True
            End If
            If DBBoxHeight + DRBoxHeight >= RemSpace Then
                DRBoxHeight = DRBoxHeight + Shift
                If DBBoxHeight + DRBoxHeight >= RemSpace Then
                    DRBoxHeight = RemSpace - DBBoxHeight
                    ' LineLimit makes the measurement count only lines that fit completely. The
                    ' measured height plus one becomes the DR row height, for example 32 becomes
                    ' 33.
                    DF.FormatFlags = StringFormatFlags.LineLimit
                    Dim PartialBox As New SizeF(m_out_X, DRBoxHeight)
                    SS = g.MeasureString(MyDR, TraitFont, PartialBox, DF)
                    DRBoxHeight = CInt(Int(SS.Height) + 1)
                    NeedsEllipse = True
                    DF.FormatFlags = StringFormatFlags.MeasureTrailingSpaces
                End If
            End If
        End If
        ' DR BLOCK

        Dim ModifiedName As String = MyDR
        ' From here on, StringHeight holds the height of the DR row.
        StringHeight = DRBoxHeight

        m_Brush.Dispose()
        m_Pen.Dispose()
        m_BorderBrush.Dispose()
        m_Brush = New SolidBrush(MyColors.TraitBackColor)
        m_Pen = New Pen(MyColors.TraitBorderColor)
        m_BorderBrush = New SolidBrush(MyColors.TraitForeColor)

        TraitPoint = New Point(m_back_X, top)
        BoxSize = New SizeF(StringWidth, StringHeight)
        TraitRect = New RectangleF(TraitPoint, BoxSize)
        g.FillRectangle(m_Brush, TraitRect)
        g.DrawRectangle(m_Pen, m_back_X, top, BoxSize.Width - m_Pen.Width, BoxSize.Height - m_Pen.Width)

        ' The end stripe, 18 pixels wide, runs from the top of this row to the bottom of the panel
        ' at the narrowed text edge.
        If ThereAreOmittedItemsInList Then
            EndPiece = New RectangleF(m_out_X, top, 18, m_out_Y - top)
            g.FillRectangle(EndPieceBrush, EndPiece)
        End If
        BoxSize = New SizeF(m_out_X, StringHeight)
        TraitRect = New RectangleF(TraitPoint, BoxSize)
        ' LineLimit applies while drawing truncated DR text as well, so a partly visible last line
        ' is left out.
        If NeedsEllipse Then
            DF.FormatFlags = StringFormatFlags.LineLimit
        Else
            DF.FormatFlags = StringFormatFlags.MeasureTrailingSpaces
        End If
        g.DrawString(ModifiedName, TraitFont, m_BorderBrush, TraitRect, DF)
        If NeedsEllipse Then
            ' The "..." marker is drawn white on gray at the bottom right of the DR box. It is
            ' measured with NoWrap so it stays on a single line.
            Dim MySize As SizeF = g.MeasureString("...", TraitFont, m_out_X, DFS)
            Dim EllipsisPoint As New Point(m_out_X - CInt(Int(MySize.Width)) - 1, CInt(top + StringHeight - MySize.Height))
            Dim EllipsisSize As New SizeF(MySize.Width, MySize.Height)
            Dim EllipsisBrush As New RectangleF(EllipsisPoint, EllipsisSize)
            g.FillRectangle(WorkingBrush, EllipsisBrush)
            g.DrawString("...", TraitFont, WorkingFront, EllipsisBrush, DFS)
        End If
        If MyBodyPart.ThereAreUnstackedFortifyItems Then
            Dim ArmorAttr As New Imaging.ImageAttributes
            ArmorAttr.SetColorKey(Color.White, Color.White)
            ' The 16-pixel icon is centred vertically in the row. A row 34 pixels high puts it at
            ' top + 9.
            TraitPoint = New Point(m_out_X, top + (StringHeight - 16) \ 2)
            BoxSize = New SizeF(16, 16)
            TraitRect = New RectangleF(TraitPoint, BoxSize)
            g.FillRectangle(EndPieceBrush, TraitRect)
            Dim MyImage As Bitmap = GetResourceImage("alpha_16_physical")
            g.DrawImage(MyImage, New Rectangle(TraitPoint.X, TraitPoint.Y, 16, 16), 0, 0, MyImage.Width, MyImage.Height, GraphicsUnit.Pixel, ArmorAttr)
            ArmorAttr.Dispose()
        End If
        top = top + StringHeight

        If pShowDB Then
            MyDB = "DB: " & MyBodyPart.DB

            StringHeight = DBBoxHeight
            ' The DB row is anchored to the bottom of the panel rather than placed below DR, so
            ' any spare height shows as a gap above the one-pixel separator.
            top = m_out_Y - StringHeight - 1
            m_Pen.Dispose()
            m_Pen = New Pen(MyColors.BorderColor)
            g.DrawLine(m_Pen, m_back_X, top, StringWidth, top)
            top = top + 1

            m_Brush.Dispose()
            m_Pen.Dispose()
            m_BorderBrush.Dispose()
            m_Brush = New SolidBrush(MyColors.AltTraitBackColor)
            m_Pen = New Pen(MyColors.AltTraitBorderColor)
            m_BorderBrush = New SolidBrush(MyColors.AltTraitForeColor)

            TraitPoint = New Point(m_back_X, top)
            BoxSize = New SizeF(StringWidth, StringHeight)
            TraitRect = New RectangleF(TraitPoint, BoxSize)
            g.FillRectangle(m_Brush, TraitRect)
            g.DrawRectangle(m_Pen, m_back_X, top, BoxSize.Width - m_Pen.Width, BoxSize.Height - m_Pen.Width)

            If ThereAreOmittedItemsInList Then
                EndPiece = New RectangleF(m_out_X, top, 18, m_out_Y - top)
                g.FillRectangle(EndPieceBrush, EndPiece)
            End If
            BoxSize = New SizeF(m_out_X, StringHeight)
            TraitRect = New RectangleF(TraitPoint, BoxSize)
            If NeedsEllipseDB Then
                DF.FormatFlags = StringFormatFlags.LineLimit
            Else
                DF.FormatFlags = StringFormatFlags.MeasureTrailingSpaces
            End If
            g.DrawString(MyDB, TraitFont, m_BorderBrush, TraitRect, DF)
            If NeedsEllipseDB Then
                Dim MySize As SizeF = g.MeasureString("...", TraitFont, m_out_X, DFS)
                ' Unlike the DR marker, the DB ellipsis covers the full row height from the top of
                ' the DB row.
                Dim EllipsisPoint As New Point(CInt(m_out_X - Int(MySize.Width) - 1), top)
                Dim EllipsisSize As New SizeF(MySize.Width, StringHeight)
                Dim EllipsisBrush As New RectangleF(EllipsisPoint, EllipsisSize)
                g.FillRectangle(WorkingBrush, EllipsisBrush)
                g.DrawString("...", TraitFont, WorkingFront, EllipsisBrush, DFS)
            End If
            ' The deflect icon sits in the DB row, centred the same way as the physical icon in
            ' the DR row.
            If MyBodyPart.ThereAreUnstackedDeflectItems Then
                Dim ArmorAttr As New Imaging.ImageAttributes
                ArmorAttr.SetColorKey(Color.White, Color.White)
                TraitPoint = New Point(m_out_X, top + (StringHeight - 16) \ 2)
                BoxSize = New SizeF(16, 16)
                TraitRect = New RectangleF(TraitPoint, BoxSize)
                g.FillRectangle(EndPieceBrush, TraitRect)
                Dim MyImage As Bitmap = GetResourceImage("alpha_16_deflect")
                g.DrawImage(MyImage, New Rectangle(TraitPoint.X, TraitPoint.Y, 16, 16), 0, 0, MyImage.Width, MyImage.Height, GraphicsUnit.Pixel, ArmorAttr)
                ArmorAttr.Dispose()
            End If
            top = top + StringHeight
        End If
        ' Only the objects created in this method are disposed. EndPieceBrush always refers to a
        ' shared Brushes instance, so it is left alone.
        m_Brush.Dispose()
        m_Pen.Dispose()
        m_BorderBrush.Dispose()
        WorkingBrush.Dispose()
        WorkingFront.Dispose()
        DF.Dispose()
        DFS.Dispose()
    End Sub
    ''' <summary>
    ''' Computes MyTitleHeight without painting, by measuring a title that includes the layer count
    ''' and an "s" marker. For example, three layers with unstacked items gives "Name (3L-s)". The
    ''' result is floored at 18 like the painted title.
    ''' </summary>
    Private Sub SetTitleHeight()
        Dim DF As New StringFormat()
        DF.Alignment = StringAlignment.Near
        DF.LineAlignment = StringAlignment.Center
        DF.FormatFlags = StringFormatFlags.MeasureTrailingSpaces
        Dim TraitFont As Font = Font
        ' A Graphics object from CreateGraphics must be disposed, which happens straight after the
        ' measurement.
        Dim MeasurementGraphics As Graphics = pnlContent.CreateGraphics
        Dim TitleName As String = ""
        If MyBodyPart.Layers > 1 Then
            TitleName = MyBodyPart.Name & " (" & MyBodyPart.Layers & "L)"
            If MyBodyPart.ThereAreUnstackedDeflectItems OrElse MyBodyPart.ThereAreUnstackedFortifyItems Then
                TitleName = MyBodyPart.Name & " (" & MyBodyPart.Layers & "L-s)"
            End If
        Else
            TitleName = MyBodyPart.Name
            If MyBodyPart.ThereAreUnstackedDeflectItems OrElse MyBodyPart.ThereAreUnstackedFortifyItems Then
                TitleName = MyBodyPart.Name & " (s)"
            End If
        End If
        Dim BoxSize As SizeF = MeasurementGraphics.MeasureString(TitleName, TraitFont, pnlContent.ClientSize.Width, DF)
        MeasurementGraphics.Dispose()
        MyTitleHeight = CInt(BoxSize.Height)
        If MyTitleHeight < 18 Then MyTitleHeight = 18
    End Sub
    ''' <summary>
    ''' Corner zones are 10x10 squares, and edge strips are 5 pixels thick and start 10 pixels in
    ''' from the corners. With Width 200 and Height 100, N covers x from 10 to 190 and y from 0 to
    ''' 5, and W starts at (0,10).
    ''' </summary>
    Private Sub SetSizingZones()
        Dim SZ As SizingZone
        Dim ZoneSize As Integer = 10
        Dim SideSize As Integer = 5
        SZ = New SizingZone
        SZ.Rect = New Rectangle(New Point(ZoneSize, 0), New Size(Width - ZoneSize * 2, SideSize))
        SZ.Direction = ZoneDirection.N
        ' Each zone is stored at the index equal to its Direction value. That index is the order
        ' the hover loop tests them in.
        SizingZones(SZ.Direction) = SZ
        SZ = New SizingZone
        SZ.Rect = New Rectangle(New Point(ZoneSize, Height - SideSize), New Size(Width - ZoneSize * 2, Height))
        SZ.Direction = ZoneDirection.S
        SizingZones(SZ.Direction) = SZ
        SZ = New SizingZone
        SZ.Rect = New Rectangle(New Point(0, ZoneSize), New Size(SideSize, Height - ZoneSize))
        SZ.Direction = ZoneDirection.W
        SizingZones(SZ.Direction) = SZ
        SZ = New SizingZone
        SZ.Rect = New Rectangle(New Point(Width - SideSize, ZoneSize), New Size(Width, Height - ZoneSize))
        SZ.Direction = ZoneDirection.E
        SizingZones(SZ.Direction) = SZ
        SZ = New SizingZone
        SZ.Rect = New Rectangle(New Point(0, 0), New Size(ZoneSize, ZoneSize))
        SZ.Direction = ZoneDirection.NW
        SizingZones(SZ.Direction) = SZ
        SZ = New SizingZone
        SZ.Rect = New Rectangle(New Point(Width - ZoneSize, 0), New Size(Width, ZoneSize))
        SZ.Direction = ZoneDirection.NE
        SizingZones(SZ.Direction) = SZ
        SZ = New SizingZone
        SZ.Rect = New Rectangle(New Point(0, Height - ZoneSize), New Size(ZoneSize, Height))
        SZ.Direction = ZoneDirection.SW
        SizingZones(SZ.Direction) = SZ
        SZ = New SizingZone
        SZ.Rect = New Rectangle(New Point(Width - ZoneSize, Height - ZoneSize), New Size(Width, Height))
        SZ.Direction = ZoneDirection.SE
        SizingZones(SZ.Direction) = SZ
    End Sub
    ''' <summary>
    ''' If the current size is below the scaled minimum in either axis, that axis alone is set to
    ''' FloorSize. The control and content panel are then resized and the zones rebuilt, all under
    ''' the SizeFixing guard.
    ''' </summary>
    Private Sub FixSize()
        Dim NeedToFix As Boolean = False
        Dim MySize As Size = New Size(Width, Height)

        If ScaledMinWidth > Size.Width Then
            MySize.Width = FloorSize.Width
            NeedToFix = True
        End If
        If ScaledMinHeight > Size.Height Then
            MySize.Height = FloorSize.Height
            NeedToFix = True
        End If
        If NeedToFix Then
            ' Assigning Me.Size raises SizeChanged and Resize again. The guard makes those
            ' handlers return without acting.
            SizeFixing = True
            Me.Size = MySize
            ' The panel fills the client area minus the padding on each side. A 200x100 client
            ' area with a padding of 4 gives a 192x92 panel.
            pnlContent.Size = New Size((Me.ClientSize.Width - Padding.Left) - Padding.Right, (Me.ClientSize.Height - Padding.Top) - Padding.Bottom)
            SetSizingZones()
            SizeFixing = False
        End If
    End Sub
End Class
