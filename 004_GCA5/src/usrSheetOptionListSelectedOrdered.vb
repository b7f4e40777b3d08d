' Lets the user build an ordered list of text entries on a sheet option by picking from a fixed
' system list (lstSystem) into a user list (lstUser) and reordering them, then writes the result
' back into the option's Value. Setting SheetOption runs UpdateDisplay, which copies the option's
' List and Value into arrays, fills lstSystem and calls RebuildUserDisplay to turn each user entry
' into a Sled row. Every edit (buttons, double-click, drag and drop) changes lstUser.Items first,
' then calls GetMyValuesFromList and RebuildUserDisplay in that order, because the rebuild reads
' the arrays the first call fills. Drags use two private data formats, one carrying text from
' lstSystem and one carrying Sled rows from lstUser. The class-level Fields list mirrors the
' lstUser rows with pixel offsets, so the drag handlers can repaint just the rows where the drop
' bar appears or disappears.
Imports GCA5Engine
Imports System.Windows.Forms
Imports System.Windows.Forms.DragDropEffects
Imports System.Drawing.Text.TextRenderingHint
Public Class usrSheetOptionListSelectedOrdered
    Implements Interfaces.ISheetOptionControl

    ''' <summary>
    ''' Wraps one lstUser row so that rows with identical text stay distinct objects; ToString
    ''' returns Text so the list box shows it, and Top and Height hold the row's pixel offset from
    ''' the first row, filled in by RebuildUserDisplay.
    ''' </summary>
    Private Class Sled
        Private pIDKey As Long = 0 'used to generate a key value.

        Public Sub New()
            Text = ""
            Top = 0
            Height = 0
            Selected = False
            ' The value from NewTempKey is what Key exposes, and drop-target drawing, reselection
            ' and MoveItemsTo all compare rows by Key rather than by text.
            pIDKey = NewTempKey()
        End Sub

        ''' <summary>
        ''' Also used as the key string when rows are stored in a VB Collection, so the move and add
        ''' routines can later test which rows to reselect with Contains.
        ''' </summary>
        Public Function Key() As String
            Return "k" & pIDKey.ToString
        End Function

        Public Overrides Function ToString() As String
            Return Me.Text
        End Function

        Public Property [Text]() As String
        Public Property Top() As Integer
        Public Property Height() As Integer
        Public Property [Selected]() As Boolean
    End Class
    Private MyOption As New SheetOption
    ''' <summary>
    ''' Set by lstUser_DragOver when the pointer is below the last row; lstUser_DrawItem then draws
    ''' the drop bar under the last row instead of above a target row.
    ''' </summary>
    Dim DropUnder As Boolean = False
    ''' <summary>
    ''' Records where a mouse press and release happened, both in client pixels and as the list
    ''' index under the pointer, so the MouseMove handlers can tell whether the pointer is still on
    ''' the row that was pressed.
    ''' </summary>
    Private Class MouseTrack
        Public DownLocation As New Point
        Public DownListIndex As Integer = 0
        Public UpLocation As New Point
        Public UpListIndex As Integer = 0
    End Class
    ''' <summary>
    ''' MousePoint tracks lstUser and MousePointSys tracks lstSystem.
    ''' </summary>
    Private MousePoint As New MouseTrack
    Private MousePointSys As New MouseTrack

    ''' <summary>
    ''' Set only by a left-button press in lstUser and cleared on release or after a drag; it is one
    ''' of the conditions lstUser_MouseMove checks before starting a drag.
    ''' </summary>
    Private m_MouseDown As Boolean = False
    Private m_X As Integer = 0
    Private m_Y As Integer = 0
    Private m_Clicking As Boolean = False
    ''' <summary>
    ''' True only while BeginDragging is inside DoDragDrop; lstUser_QueryContinueDrag cancels a drag
    ''' when it is False, and lstUser_DrawItem draws the bottom drop bar only while it is True.
    ''' </summary>
    Private m_Dragging As Boolean = False
    ''' <summary>
    ''' Set once the pointer leaves the pressed row, so sweeping across rows extends the selection
    ''' instead of starting a drag until the next press.
    ''' </summary>
    Private m_DoNotDrag As Boolean = False
    ''' <summary>
    ''' These format names tell the drop handlers where a drag came from: the system format carries
    ''' a String array, and the user format carries a Sled array.
    ''' </summary>
    Private m_DragDropFormatSys As String = "SelctedOrdered_Sys"
    Private m_DragDropFormatUser As String = "SelctedOrdered_User"

    Private Class TrackingItem
        Public Bounds As New Rectangle
        Public ListIndex As Integer = -1
        Public ActiveField As New Sled
    End Class
    ''' <summary>
    ''' The Sled whose top edge gets the black drop bar in lstUser_DrawItem; m_DropTargetIndex is
    ''' its row index, or -1 when there is no target row.
    ''' </summary>
    Private m_DropTargetField As Sled
    Private m_DropTargetIndex As Integer = -1

    ''' <summary>
    ''' Parallel to MyUserList and holds each row's selection state, so RebuildUserDisplay can
    ''' restore the selection after it recreates every row.
    ''' </summary>
    Private MyUserListSelected() As Boolean
    ''' <summary>
    ''' Keyed by system-list text, this counts how many lstUser rows carry that text, and
    ''' lstSystem_DrawItem shows the count; user entries whose text is not in the system list are
    ''' never counted.
    ''' </summary>
    Private CurrentlySelectedItemsCount As New Dictionary(Of String, Integer)
    Private MySystemList() As String
    Private MyUserList() As String
    ''' <summary>
    ''' Recreated by each RebuildUserDisplay with one Sled per displayed row, in display order, so
    ''' an index into it matches an lstUser index.
    ''' </summary>
    Private Fields As ArrayList

    Public Event ValueChanged(ByVal Sender As Interfaces.ISheetOptionControl) Implements Interfaces.ISheetOptionControl.ValueChanged

    ''' <summary>
    ''' When True, lstSystem reserves a right-hand column for the per-entry count.
    ''' </summary>
    Public Property MultiSelect As Boolean = True

    ''' <summary>
    ''' The getter returns the same object whose Value GetMyValuesFromList overwrites after each
    ''' edit.
    ''' </summary>
    Public Property SheetOption() As GCA5Engine.SheetOption Implements Interfaces.ISheetOptionControl.SheetOption
        Get
            Return MyOption
        End Get
        Set(ByVal value As GCA5Engine.SheetOption)
            ' Replacing the option discards the current display; UpdateDisplay rebuilds both lists
            ' from the new option.
            MyOption = value
            'set up stuff based on SheetOption.
            UpdateDisplay()
        End Set
    End Property

#Region "Control Events"
    ''' <summary>
    ''' Gathers the selected system texts in selection order; AddItems appends them to the end of
    ''' lstUser.
    ''' </summary>
    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Dim MyItem As String
        Dim NewItems As New Collection

        If lstSystem.SelectedItems.Count = 0 Then Exit Sub

        For Each MyItem In lstSystem.SelectedItems
            NewItems.Add(MyItem)
        Next

        AddItems(NewItems)
    End Sub

    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        If lstUser.SelectedItems.Count = 0 Then Exit Sub

        RemoveItems()
    End Sub

    ''' <summary>
    ''' A double-click on empty space leaves SelectedIndex at -1, so the guard keeps AddItem from
    ''' receiving nothing.
    ''' </summary>
    Private Sub lstSystem_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstSystem.DoubleClick
        If lstSystem.SelectedIndex < 0 OrElse lstSystem.SelectedIndex >= lstSystem.Items.Count Then Exit Sub

        AddItem(lstSystem.SelectedItem)
    End Sub

    ''' <summary>
    ''' RemoveItems acts on lstUser's current selection rather than the dragged payload; a user drag
    ''' is always built from that selection, so the two match.
    ''' </summary>
    Private Sub lstSystem_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstSystem.DragDrop
        If e.Data.GetDataPresent(m_DragDropFormatUser) Then
            RemoveItems()
        End If
    End Sub

    Private Sub lstSystem_DragLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstSystem.DragLeave
    End Sub

    ''' <summary>
    ''' Only user-format drags are accepted here, so dropping system entries back onto their own
    ''' list shows no drop effect.
    ''' </summary>
    Private Sub lstSystem_DragOver(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstSystem.DragOver
        If e.Data.GetDataPresent(m_DragDropFormatUser) Then
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Owner-draws each system row: even rows on WhiteSmoke and odd rows on the list's BackColor,
    ''' the name cut with "..." when too wide, and with MultiSelect a count column on the right.
    ''' </summary>
    Private Sub lstSystem_DrawItem(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles lstSystem.DrawItem
        Dim Check As Bitmap = Nothing   'Unchecked
        Dim Left As Integer = e.Bounds.Left
        Dim Top As Integer = e.Bounds.Top
        Dim Width As Integer = e.Bounds.Width
        Dim Height As Integer = e.Bounds.Height

        Dim CheckHeight As Integer = 0
        Dim CheckWidth As Integer = 0
        Dim Bg As Brush
        Dim Fg As Brush
        Dim Bord As Pen
        Dim NameLeft As Integer = 0
        Dim NameWidth As Integer = 0
        Dim TheName As String = ""
        Dim EllipseLeft As Integer = 0
        Dim EllipseWidth As Integer = 0
        Dim sf As New StringFormat
        Dim esf As New StringFormat
        Dim CountWidth As Integer

        ' Index is -1 when the list is empty or being cleared, and the two StringFormats are
        ' disposed before leaving.
        If e.Index = -1 Then sf.Dispose() : esf.Dispose() : Exit Sub
        If e.Index > lstSystem.Items.Count - 1 Then sf.Dispose() : esf.Dispose() : Exit Sub

        sf.Alignment = StringAlignment.Near
        sf.LineAlignment = StringAlignment.Center
        sf.FormatFlags = StringFormatFlags.NoWrap
        esf.Alignment = StringAlignment.Near
        esf.LineAlignment = StringAlignment.Center
        esf.FormatFlags = StringFormatFlags.NoWrap

        Dim g As Graphics = e.Graphics
        e.DrawBackground()

        Fg = New SolidBrush(lstSystem.ForeColor)
        Bg = New SolidBrush(lstSystem.BackColor)

        Dim MyStartPoint As New Point(0, Top)
        Dim MySize As New SizeF(Width, Height)

        ' Selected rows use the shared system highlight brushes, which must not be disposed; this
        ' is why the disposes below run only for rows that are not selected.
        If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
            Fg.Dispose() : Bg.Dispose()
            Fg = SystemBrushes.HighlightText
            Bg = SystemBrushes.Highlight
        ElseIf e.Index Mod 2 = 0 Then
            Fg.Dispose() : Bg.Dispose()
            Fg = New SolidBrush(lstSystem.ForeColor)
            Bg = New SolidBrush(Color.WhiteSmoke)
        End If

        ' The border pen uses the background brush, so the outline blends into the row fill.
        Bord = New Pen(Bg)

        g.FillRectangle(Bg, New RectangleF(MyStartPoint, MySize))
        g.DrawRectangle(Bord, MyStartPoint.X, MyStartPoint.Y, MySize.Width - Bord.Width, MySize.Height - Bord.Width)
        Bord.Dispose()
        If (e.State And DrawItemState.Selected) <> DrawItemState.Selected Then Bg.Dispose()

        Dim s As SizeF = g.MeasureString("...", lstSystem.Font)
        ' The ellipsis width and the count width (sized for two digits, "99") are rounded down and
        ' then increased by one pixel so that the text fits.
        EllipseWidth = Int(s.Width) + 1
        If MultiSelect Then
            s = g.MeasureString("99", lstSystem.Font)
            CountWidth = Int(s.Width) + 1
        End If

        sf.Alignment = StringAlignment.Near
        TheName = lstSystem.Items(e.Index)
        NameLeft = Left
        ' With MultiSelect off, CountWidth stays 0 and the name takes the full width minus 2; for
        ' example, Width 200 and CountWidth 17 give NameWidth 181.
        NameWidth = Width - CountWidth - 2

        MyStartPoint = New Point(NameLeft, Top)
        MySize = New SizeF(NameWidth, Height)

        s = g.MeasureString(TheName, lstSystem.Font)
        ' For a name that is too wide, it is measured again inside NameWidth minus EllipseWidth to
        ' find the width that fits. The name is clipped to that width and "..." is drawn just
        ' after it; for example, 181 minus 12 gives a box 169 pixels wide.
        If s.Width > NameWidth Then
            s = g.MeasureString(TheName, lstSystem.Font, NameWidth - EllipseWidth, sf)
            MySize = New SizeF(s.Width, Height)
            g.DrawString("...", sender.font, Fg, New RectangleF(New Point(NameLeft + MySize.Width, Top), New SizeF(EllipseWidth, Height)), esf)
        End If

        g.DrawString(TheName, lstSystem.Font, Fg, New RectangleF(MyStartPoint, MySize), sf)
        If MultiSelect Then
            MyStartPoint = New Point(NameLeft + NameWidth + 2, Top)
            MySize = New SizeF(CountWidth, Height)
            ' The count is shown when the text is a key in the dictionary, and "X" is shown
            ' otherwise.
            If CurrentlySelectedItemsCount.ContainsKey(TheName) Then
                g.DrawString(CStr(CurrentlySelectedItemsCount(TheName)), lstSystem.Font, Fg, New RectangleF(MyStartPoint, MySize), sf)
            Else
                g.DrawString("X", lstSystem.Font, Fg, New RectangleF(MyStartPoint, MySize), sf)
            End If
        End If
        If (e.State And DrawItemState.Selected) <> DrawItemState.Selected Then Fg.Dispose()
        sf.Dispose() : esf.Dispose()
        e.DrawFocusRectangle()
    End Sub

    Private Sub lstSystem_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstSystem.MouseDown
        MousePointSys.DownLocation = e.Location
        ' Records the row that was pressed; lstSystem_MouseMove starts a drag only while the
        ' pointer stays on that row.
        MousePointSys.DownListIndex = lstSystem.IndexFromPoint(New Point(e.X, e.Y))
    End Sub

    ''' <summary>
    ''' A drag begins when the left button is held on the pressed row and the horizontal movement
    ''' exceeds the system drag width; vertical movement alone never starts one.
    ''' </summary>
    Private Sub lstSystem_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstSystem.MouseMove
        Dim i, x As Integer
        Dim c As String
        ' Sized before the loop to the number of selected items, so it holds one slot per selected
        ' text.
        Dim Txt(lstSystem.SelectedItems.Count - 1) As String
        Dim XPosical, YPosical As Integer

        x = 0
        i = 0
        x = lstSystem.IndexFromPoint(New Point(e.X, e.Y))
        If x < 0 Then Exit Sub
        If x > lstSystem.Items.Count - 1 Then Exit Sub
        If e.Button = Windows.Forms.MouseButtons.Left AndAlso x = MousePointSys.DownListIndex Then
            XPosical = MousePointSys.DownLocation.X - e.X
            YPosical = MousePointSys.DownLocation.Y - e.Y
            If Math.Abs(XPosical) > SystemInformation.DragSize.Width Then
                For Each c In lstSystem.SelectedItems
                    Txt(i) = c  'used to create a clone object to drop in the target
                    i += 1
                Next
                ' DoDragDrop blocks until the drop ends, and the payload is the selected texts in
                ' selection order under the system format.
                lstSystem.DoDragDrop(New DataObject(m_DragDropFormatSys, Txt), DragDropEffects.Move)
                lstSystem.Invalidate()
            End If
        End If
    End Sub

    Private Sub lstSystem_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstSystem.SelectedIndexChanged
        If lstSystem.SelectedItems.Count > 0 Then
            btnAdd.Enabled = True
        Else
            btnAdd.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Clears the old drop-bar row, finds the row under the pointer and dispatches on the payload
    ''' format: Sleds are moved within lstUser, and system texts are inserted as new rows.
    ''' </summary>
    Private Sub lstUser_DragDrop(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstUser.DragDrop
        m_DropTargetField = Nothing

        Dim p As Point
        Dim MyVerticalOffset As Integer = 0

        If Not Me.Fields Is Nothing AndAlso Me.Fields.Count > 0 Then
            ' Sled.Top is measured from the first row, so subtracting the Top of the first visible
            ' row gives a client y; for example, with ItemHeight 15 and TopIndex 4 the offset is
            ' 60, and row 6 (Top 90) is drawn at y 30.
            MyVerticalOffset = CInt(Me.Fields.Item(Me.lstUser.TopIndex).Top)
        End If

        'draw over the old target highlight 
        If m_DropTargetIndex >= 0 Then
            Dim TargetField As Sled = CType(Me.Fields.Item(m_DropTargetIndex), Sled)
            With TargetField
                lstUser.Invalidate(New Rectangle(0, .Top - MyVerticalOffset, lstUser.ClientSize.Width, .Height))
            End With
        End If

        ' Drag event coordinates are in screen space and must be converted to client space before
        ' IndexFromPoint.
        p = lstUser.PointToClient(New Point(e.X, e.Y))
        If p.Y < 0 Then p.Y = 0 'move point into listbox in case point was at really top of listbox

        ' Determine the index of the item found at this location
        m_DropTargetIndex = Me.lstUser.IndexFromPoint(p)

        ' Determine if we are dealing with sce sheet items or system items
        If e.Data.GetDataPresent(m_DragDropFormatUser) Then
            Dim myfields() As Sled = CType(e.Data.GetData(m_DragDropFormatUser), Sled())

            ' IndexFromPoint returns -1 when the drop lands below the last row or the list is
            ' empty, so the rows go to the end.
            If m_DropTargetIndex = -1 Then
                ' If no target item was found, add the items at the end of the list
                MoveItemsToEnd(myfields)
            Else
                ' Move the items to the targeted index
                MoveItemsTo(myfields, m_DropTargetIndex)
                m_DropTargetIndex = -1 'set to somthing index should never be otherwise
            End If
        ElseIf e.Data.GetDataPresent(m_DragDropFormatSys) Then
            Dim sysitems() As String = CType(e.Data.GetData(m_DragDropFormatSys), String())
            ' AddSystemItemsAtIndex treats -1 as the end of the list.
            AddSystemItemsAtIndex(sysitems, m_DropTargetIndex)
            m_DropTargetIndex = -1 'set to somthing index should never be otherwise
        End If
    End Sub

    ''' <summary>
    ''' Accepts either drag format, then repaints the old and new rows so the drop bar follows the
    ''' pointer as it enters.
    ''' </summary>
    Private Sub lstUser_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstUser.DragEnter
        m_DropTargetField = Nothing
        If e.Data.GetDataPresent(m_DragDropFormatSys) OrElse e.Data.GetDataPresent(m_DragDropFormatUser) Then
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
            Exit Sub
        End If

        Dim iX As Integer = lstUser.IndexFromPoint(lstUser.PointToClient(New Point(e.X, e.Y)))
        Dim LastTarget As Sled = Nothing
        Dim Target As Sled = Nothing

        If Not m_DropTargetIndex = -1 Then LastTarget = CType(Me.Fields.Item(m_DropTargetIndex), Sled)
        If Not iX < 0 Then
            Target = CType(Me.Fields.Item(iX), Sled)
            ' Repaints only when the row under the pointer differs from the recorded target and a
            ' previous target exists.
            If Not iX = m_DropTargetIndex AndAlso Not m_DropTargetIndex < 0 Then

                Dim MyVerticalOffset As Integer = 0 'shift drop bar by the lstUser scroll positions
                If Not Me.Fields Is Nothing AndAlso Me.Fields.Count > 0 Then
                    MyVerticalOffset = CInt(Me.Fields.Item(Me.lstUser.TopIndex).Top)
                End If

                If Not LastTarget Is Nothing Then   'remove immediately selected item
                    With LastTarget
                        lstUser.Invalidate(New Rectangle(0, .Top - MyVerticalOffset, lstUser.ClientSize.Width, .Height))
                    End With
                End If
                With Target
                    lstUser.Invalidate(New Rectangle(0, .Top - MyVerticalOffset, lstUser.ClientSize.Width, .Height))
                End With
            End If
            ' The index is reset and the field is set to the row under the pointer;
            ' lstUser_DragOver, which runs repeatedly, sets both values again.
            m_DropTargetIndex = -1
            m_DropTargetField = lstUser.Items.Item(iX)
        End If

    End Sub

    ''' <summary>
    ''' Repaints the last target row so its drop bar is erased when the pointer leaves, then clears
    ''' the target state.
    ''' </summary>
    Private Sub lstUser_DragLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstUser.DragLeave
        m_DropTargetField = Nothing
        If m_DropTargetIndex >= 0 Then
            Dim MyVerticalOffset As Integer = 0 'shift drop bar by the lstUser scroll positions
            Dim TargetField As Sled = CType(Me.Fields.Item(m_DropTargetIndex), Sled)
            'draw over the old target highlight
            If Not Me.Fields Is Nothing AndAlso Me.Fields.Count > 0 Then
                MyVerticalOffset = CInt(Me.Fields.Item(Me.lstUser.TopIndex).Top)
            End If
            With TargetField
                lstUser.Invalidate(New Rectangle(0, .Top - MyVerticalOffset, lstUser.ClientSize.Width, .Height))
            End With
        End If
        m_DropTargetIndex = -1
        m_DropTargetField = Nothing
    End Sub

    ''' <summary>
    ''' Runs repeatedly during a drag: it scrolls the list near its edges, tracks the target row for
    ''' the drop bar and decides whether the pointer is below the last row.
    ''' </summary>
    Private Sub lstUser_DragOver(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstUser.DragOver
        m_DropTargetField = Nothing
        If e.Data.GetDataPresent(m_DragDropFormatSys) OrElse e.Data.GetDataPresent(m_DragDropFormatUser) Then
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
            Exit Sub
        End If

        ' Get the botton from the string collection. 
        Dim iX As Integer = lstUser.IndexFromPoint(lstUser.PointToClient(New Point(e.X, e.Y)))
        Dim myPoint As Point = lstUser.PointToClient(New Point(e.X, e.Y))
        Dim MyHeight As Integer = lstUser.ItemHeight
        ' Auto-scroll: within one item height of the bottom edge and not yet at the last row, the
        ' list scrolls down one row; near the top edge it scrolls up one row. After scrolling, the
        ' point and the index are read again because a different row now lies under the pointer.
        If myPoint.Y > lstUser.Bounds.Height - MyHeight AndAlso iX < Fields.Count - 1 Then
            lstUser.TopIndex += 1
            myPoint = lstUser.PointToClient(New Point(e.X, e.Y))
            iX = lstUser.IndexFromPoint(myPoint)
        End If
        If myPoint.Y < MyHeight AndAlso iX > 0 Then
            lstUser.TopIndex -= 1
            myPoint = lstUser.PointToClient(New Point(e.X, e.Y))
            iX = lstUser.IndexFromPoint(myPoint)
        End If

        ' Computed after any scrolling, so it reflects the new TopIndex.
        Dim MyVerticalOffset As Integer = 0 'shift drop bar by the lstUser scroll positions
        If Not Me.Fields Is Nothing AndAlso Me.Fields.Count > 0 Then
            MyVerticalOffset = CInt(Me.Fields.Item(Me.lstUser.TopIndex).Top)
        End If

        Dim LastTarget As Sled = Nothing
        Dim Target As Sled = Nothing

        If Not m_DropTargetIndex = -1 Then LastTarget = CType(Me.Fields.Item(m_DropTargetIndex), Sled)
        ' Over a row: the old and new rows are repainted only when the target changes, then the
        ' row is stored so that lstUser_DrawItem draws the bar above it.
        If Not iX < 0 Then
            Target = CType(Me.Fields.Item(iX), Sled)
            ' Cleared only while the pointer is over a row; in the other branch it is set only
            ' when the pointer is below the last row.
            DropUnder = False
            If Not iX = m_DropTargetIndex Then
                If Not LastTarget Is Nothing Then   'remove immediately selected item
                    With Me.lstUser.ClientRectangle
                        lstUser.Invalidate(New Rectangle(0, LastTarget.Top - MyVerticalOffset, lstUser.ClientSize.Width, LastTarget.Height))
                    End With
                End If
                With Me.lstUser.ClientRectangle
                    lstUser.Invalidate(New Rectangle(0, Target.Top - MyVerticalOffset, lstUser.ClientSize.Width, Target.Height))
                End With
            End If
            m_DropTargetIndex = iX
            m_DropTargetField = Target
        Else    'make sure that we clear the drop bar if not over an icon.
            m_DropTargetIndex = -1
            m_DropTargetField = Nothing
            Dim last As Sled
            If Not LastTarget Is Nothing Then 'remove the last high light
                With Me.lstUser.ClientRectangle
                    lstUser.Invalidate(New Rectangle(0, LastTarget.Top - MyVerticalOffset, lstUser.ClientSize.Width, LastTarget.Height))
                End With
            End If
            If Fields.Count > 0 Then
                last = CType(Fields.Item(Fields.Count - 1), Sled)
                If myPoint.Y > last.Top - MyVerticalOffset + last.Height Then
                    DropUnder = True
                    With Me.lstUser.ClientRectangle
                        lstUser.Invalidate(New Rectangle(0, last.Top - MyVerticalOffset, lstUser.ClientSize.Width, last.Height))
                    End With
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Draws user rows the same way as lstSystem_DrawItem but with the Sled's text and no count
    ''' column, and adds a 2-pixel black bar above the drop target or under the last row.
    ''' </summary>
    Private Sub lstUser_DrawItem(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles lstUser.DrawItem
        Dim Check As Bitmap = Nothing   'Unchecked
        Dim Left As Integer = e.Bounds.Left
        Dim Top As Integer = e.Bounds.Top
        Dim Width As Integer = e.Bounds.Width
        Dim Height As Integer = e.Bounds.Height

        Dim CheckHeight As Integer = 0
        Dim CheckWidth As Integer = 0
        Dim Bg As Brush
        Dim Fg As Brush
        Dim Bord As Pen
        Dim NameLeft As Integer = 0
        Dim NameWidth As Integer = 0
        Dim TheName As String = ""
        Dim EllipseLeft As Integer = 0
        Dim EllipseWidth As Integer = 0
        Dim CurrentSled As Sled
        Dim sf As New StringFormat
        Dim esf As New StringFormat

        If e.Index = -1 Then sf.Dispose() : esf.Dispose() : Exit Sub
        If e.Index > lstUser.Items.Count - 1 Then sf.Dispose() : esf.Dispose() : Exit Sub

        sf.Alignment = StringAlignment.Near
        sf.LineAlignment = StringAlignment.Center
        sf.FormatFlags = StringFormatFlags.NoWrap
        esf.Alignment = StringAlignment.Near
        esf.LineAlignment = StringAlignment.Center
        esf.FormatFlags = StringFormatFlags.NoWrap

        Dim g As Graphics = e.Graphics
        e.DrawBackground()

        Fg = New SolidBrush(lstUser.ForeColor)
        Bg = New SolidBrush(lstUser.BackColor)

        Dim MyStartPoint As New Point(0, Top)
        Dim MySize As New SizeF(Width, Height)

        If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
            Fg.Dispose() : Bg.Dispose()
            Fg = SystemBrushes.HighlightText
            Bg = SystemBrushes.Highlight
        ElseIf e.Index Mod 2 = 0 Then
            Fg.Dispose() : Bg.Dispose()
            Fg = New SolidBrush(lstUser.ForeColor)
            Bg = New SolidBrush(Color.WhiteSmoke)
        End If

        Bord = New Pen(Bg)

        g.FillRectangle(Bg, New RectangleF(MyStartPoint, MySize))
        g.DrawRectangle(Bord, MyStartPoint.X, MyStartPoint.Y, MySize.Width - Bord.Width, MySize.Height - Bord.Width)
        Bord.Dispose()
        If (e.State And DrawItemState.Selected) <> DrawItemState.Selected Then Bg.Dispose()

        Dim s As SizeF = g.MeasureString("...", lstUser.Font)
        EllipseWidth = Int(s.Width) + 1

        sf.Alignment = StringAlignment.Near
        CurrentSled = CType(lstUser.Items.Item(e.Index), Sled)
        TheName = CurrentSled.Text
        NameLeft = Left
        ' CheckWidth is never changed here, so the name spans the full width minus 2.
        NameWidth = Width - CheckWidth - 2

        MyStartPoint = New Point(NameLeft, Top)
        MySize = New SizeF(NameWidth, Height)

        s = g.MeasureString(TheName, lstUser.Font)
        If s.Width > NameWidth Then
            s = g.MeasureString(TheName, lstUser.Font, NameWidth - EllipseWidth, sf)
            MySize = New SizeF(s.Width, Height)
            g.DrawString("...", sender.font, Fg, New RectangleF(New Point(NameLeft + MySize.Width, Top), New SizeF(EllipseWidth, Height)), esf)
        End If

        g.DrawString(TheName, lstUser.Font, Fg, New RectangleF(MyStartPoint, MySize), sf)
        ' Compares by Key, so the bar marks that exact Sled instance even when other rows share
        ' its text.
        If Not m_DropTargetField Is Nothing AndAlso m_DropTargetField.Key() = CurrentSled.Key Then
            MySize = New SizeF(Width, 2)
            ' Brushes.Black is a shared brush and is never disposed; the earlier Bg has already
            ' been released for rows that are not selected.
            Bg = Brushes.Black
            g.FillRectangle(Bg, New RectangleF(MyStartPoint, MySize))
        End If

        ' m_Dragging is set True only in BeginDragging, so the bottom bar appears only for drags
        ' started from lstUser and not for system drags.
        If DropUnder AndAlso m_Dragging AndAlso e.Index = lstUser.Items.Count - 1 Then
            MyStartPoint = New Point(NameLeft, Top + Height - 2)
            MySize = New SizeF(Width, 2)
            Bg = Brushes.Black
            g.FillRectangle(Bg, New RectangleF(MyStartPoint, MySize))
        End If

        If (e.State And DrawItemState.Selected) <> DrawItemState.Selected Then Fg.Dispose()
        sf.Dispose() : esf.Dispose()
        e.DrawFocusRectangle()
    End Sub

    Private Sub lstUser_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstUser.MouseDown
        MousePoint.DownLocation = e.Location
        MousePoint.DownListIndex = lstUser.IndexFromPoint(New Point(e.X, e.Y))
        ' Only the left button can start a drag, and a fresh press clears m_DoNotDrag.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            m_MouseDown = True
            m_X = e.X
            m_Y = e.Y
            m_DoNotDrag = False
        End If
    End Sub

    Private Sub lstUser_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstUser.MouseMove
        Dim X As Integer = 0
        X = lstUser.IndexFromPoint(New Point(e.X, e.Y))
        If X < 0 Then Exit Sub
        If X > lstUser.Items.Count - 1 Then Exit Sub

        Dim MyVerticalOffset As Integer = 0 'shift drop bar by the lstUser scroll positions
        If Not Me.Fields Is Nothing AndAlso Me.Fields.Count > 0 Then
            MyVerticalOffset = CInt(Me.Fields.Item(Me.lstUser.TopIndex).Top)
        End If

        ' A drag is considered only after a left press, with no drag in progress and the drag not
        ' suppressed.
        If m_MouseDown AndAlso Not m_Dragging AndAlso Not m_Clicking AndAlso Not m_DoNotDrag Then
            ' Moving to a different row while the button is held suppresses dragging until
            ' release, so the list box's own multi-row selection happens instead.
            If X = MousePoint.DownListIndex Then
                Dim XPosical As Integer = MousePoint.DownLocation.X - e.X
                Dim YPosical As Integer = MousePoint.DownLocation.Y - e.Y
                If Math.Abs(XPosical) > System.Windows.Forms.SystemInformation.DragSize.Width Then
                    'OK This might start a drag drop but only if we have some
                    'items selected
                    BeginDragging()
                    Exit Sub
                End If
            Else
                m_DoNotDrag = True
            End If
        End If
        m_Dragging = False
    End Sub

    ''' <summary>
    ''' Release ends any drag or suppression, so the next press starts again from a clean state.
    ''' </summary>
    Private Sub lstUser_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstUser.MouseUp
        If m_Dragging Then
            m_MouseDown = False
            m_Dragging = False
        End If
        MousePoint.UpLocation = e.Location
        MousePoint.UpListIndex = lstUser.IndexFromPoint(New Point(e.X, e.Y))

        m_DoNotDrag = False
        m_MouseDown = False
    End Sub

    Private Sub lstUser_QueryContinueDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.QueryContinueDragEventArgs) Handles lstUser.QueryContinueDrag
        ' Returns Cancel once m_Dragging is False, which stops a drag that lstUser itself started.
        If Not m_Dragging Then 'Should be the end of our drag action.
            e.Action = DragAction.Cancel
        End If
    End Sub

    Private Sub lstUser_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstUser.SelectedIndexChanged
        If lstUser.SelectedItems.Count > 0 Then
            'some items selected
            btnRemove.Enabled = True
        Else
            btnRemove.Enabled = False
        End If
    End Sub

    Private Sub btnMoveUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoveUp.Click
        MoveSelectedUp()
    End Sub

    Private Sub btnMoveDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoveDown.Click
        MoveSelectedDown()
    End Sub

    Private Sub lblPrompt_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblPrompt.SizeChanged
        SetHeight()
    End Sub

    Private Sub usrSheetOptionListOrdered_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        SetHeight()
    End Sub

    Private Sub usrSheetOptionListOrdered_BackColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.BackColorChanged
        Me.pnlBackground.BackColor = Me.BackColor
        Me.lblPrompt.BackColor = Me.BackColor
    End Sub

    Private Sub usrSheetOptionListOrdered_ForeColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ForeColorChanged
        Me.pnlBackground.ForeColor = Me.ForeColor
        Me.lblPrompt.ForeColor = Me.ForeColor
        Me.lblPrompt.Refresh()
    End Sub

    Private Sub usrSheetOptionListOrdered_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.FontChanged
        Me.lblPrompt.Font = Me.Font
        SetHeight()
    End Sub
#End Region

#Region "Functions"

#Region "Start drag drop"
    ''' <summary>
    ''' Collects the selected Sled instances themselves, so the drop handler can remove those exact
    ''' objects from lstUser. DoDragDrop blocks until the drop completes, after which the flags are
    ''' reset and the list is repainted to erase any drop bar.
    ''' </summary>
    Private Sub BeginDragging()
        Dim NewField As Sled
        Dim Txt(lstUser.SelectedItems.Count - 1) As Sled
        Dim i As Integer = 0
        For Each NewField In lstUser.SelectedItems
            Txt(i) = NewField
            i += 1
        Next
        m_Dragging = True
        m_DoNotDrag = False
        Dim myEffect As DragDropEffects = lstUser.DoDragDrop(New DataObject(m_DragDropFormatUser, Txt), DragDropEffects.Move)
        m_MouseDown = False
        m_Dragging = False
        lstUser.Invalidate()
    End Sub
#End Region

    ''' <summary>
    ''' Copies the rows' texts and selection flags into MyUserList and MyUserListSelected, stores
    ''' the texts as the option's Value and raises ValueChanged. An empty list yields a one-element
    ''' array holding "", which RebuildUserDisplay skips, so the empty state survives a round trip.
    ''' </summary>
    Private Sub GetMyValuesFromList()
        Dim ValueCount As Integer
        Dim i As Integer
        Dim Field As Sled
        If lstUser.Items.Count = 0 Then
            ReDim MyUserList(0)
            ReDim MyUserListSelected(0)
            MyUserList(0) = ""
            MyUserListSelected(0) = False
        Else
            ReDim MyUserList(lstUser.Items.Count - 1)
            ReDim MyUserListSelected(lstUser.Items.Count - 1)
            For i = 0 To lstUser.Items.Count - 1
                Field = CType(lstUser.Items.Item(i), Sled)
                MyUserList(i) = Field.Text
                MyUserListSelected(i) = False
                If lstUser.SelectedItems.Contains(Field) Then MyUserListSelected(i) = True
            Next
        End If
        MyOption.Value = MyUserList
        RaiseEvent ValueChanged(Me)
    End Sub

    Private Sub RefreshDisplay()

    End Sub

    ''' <summary>
    ''' Applies the option's colors, border and prompt, then rebuilds both lists from the option's
    ''' List and Value.
    ''' </summary>
    Private Sub UpdateDisplay()
        '* Set up the sheet - depends on the user prompt and the layout fields.

        'Setting the local varient to the sheets List option values
        Me.BackColor = MyOption.DisplayFormat.BackColor
        Me.ForeColor = MyOption.DisplayFormat.ForeColor
        Me.BorderStyle = MyOption.DisplayFormat.BorderStyle

        lblPrompt.ForeColor = MyOption.DisplayFormat.ForeColor
        lblPrompt.BackColor = MyOption.DisplayFormat.BackColor
        lblPrompt.Text = MyOption.UserPrompt

        CurrentlySelectedItemsCount.Clear()

        'Set up the list of selected and unselected options
        ReDim MySystemList(UBound(MyOption.List)) : Dim i As Integer
        ' Each List entry becomes a dictionary key starting at 0; Dictionary.Add throws on a
        ' repeated key, so List entries must be distinct.
        For i = 0 To UBound(MyOption.List)
            MySystemList(i) = MyOption.List(i)
            CurrentlySelectedItemsCount.Add(MySystemList(i), 0)
        Next i

        ' Value must be a String array for these casts; ReDim leaves every MyUserListSelected
        ' entry False, so no user row starts selected.
        ReDim MyUserList(UBound(CType(MyOption.Value, String()))) : ReDim MyUserListSelected(UBound(CType(MyOption.Value, String())))
        For i = 0 To UBound(CType(MyOption.Value, String()))
            MyUserList(i) = CStr(MyOption.Value(i))
        Next

        'update the options Display onject
        lstSystem.BeginUpdate()
        lstSystem.Items.Clear()
        For i = 0 To UBound(MySystemList)
            lstSystem.Items.Add(MySystemList(i))
        Next i
        lstSystem.EndUpdate()

        RebuildUserDisplay()

        RefreshDisplay()

    End Sub

    ''' <summary>
    ''' Recreates every lstUser row as a new Sled from MyUserList, skipping blank or whitespace
    ''' entries, restores the selection, sets cumulative Tops and recounts the system entries.
    ''' Because the Sleds are new, earlier references such as m_DropTargetField no longer match any
    ''' row; for example, three rows of height 15 get Tops 0, 15 and 30.
    ''' </summary>
    Private Sub RebuildUserDisplay()
        Dim myTop As Integer = 0
        Dim CurrentSled As Sled
        Dim i As Integer
        Fields = New ArrayList

        'clear the selected elements
        For i = 0 To UBound(MySystemList)
            If CurrentlySelectedItemsCount.ContainsKey(MySystemList(i)) Then
                CurrentlySelectedItemsCount(MySystemList(i)) = 0
            End If
        Next i

        lstUser.BeginUpdate()
        lstUser.Items.Clear()
        If TypeOf (MyOption.Value) Is Array Then
            For i = 0 To UBound(MyUserList)
                If Not MyUserList(i).Trim = "" Then
                    CurrentSled = New Sled()
                    CurrentSled.Text = MyUserList(i)
                    lstUser.Items.Add(CurrentSled)
                    ' Uses the original index i, so the selection stays aligned with MyUserList
                    ' even when blank entries are skipped.
                    lstUser.SetSelected(lstUser.Items.Count - 1, MyUserListSelected(i))
                    CurrentSled.Top = myTop
                    CurrentSled.Height = lstUser.ItemHeight
                    Fields.Add(CurrentSled)

                    ' Only texts that exist as system keys are counted; other user texts are shown
                    ' but not tallied.
                    If CurrentlySelectedItemsCount.ContainsKey(MyUserList(i)) Then
                        CurrentlySelectedItemsCount(MyUserList(i)) = CurrentlySelectedItemsCount(MyUserList(i)) + 1
                    End If

                    myTop += CurrentSled.Height

                End If
            Next
        End If
        lstUser.EndUpdate()

    End Sub

    ''' <summary>
    ''' The control's client height is set to the split container plus the prompt, plus the panel's
    ''' top offset and bottom margin.
    ''' </summary>
    Private Sub SetHeight()

        RefreshDisplay()
        Dim myHeight As Integer = 0
        myHeight = Me.splitLists.Height + Me.lblPrompt.Height
        Me.ClientSize = New Size(Me.ClientSize.Width, myHeight + pnlBackground.Top + pnlBackground.Margin.Bottom)
    End Sub
#End Region

#Region "Add/Remove items to/from list"
    Private Sub AddItem(ByVal NewItem As String)
        Dim NewItems As New Collection
        NewItems.Add(NewItem)
        AddItems(NewItems)
    End Sub
    ''' <summary>
    ''' Clears the selection, appends a new Sled for each text and selects only the new rows. The
    ''' write-back and rebuild then keep that selection through MyUserListSelected, and lstSystem is
    ''' repainted so its counts update.
    ''' </summary>
    Private Sub AddItems(ByVal NewItems As Collection)
        Dim myIndex As Integer = 0
        Dim myItem As String
        Dim myField As Sled
        Dim mySelectedIndexes As New Collection
        lstUser.ClearSelected()
        For Each myItem In NewItems
            myField = New Sled
            myField.Text = myItem
            lstUser.Items.Add(myField)
            myIndex = lstUser.Items.Count - 1
            mySelectedIndexes.Add(myIndex)
        Next
        For Each myIndex In mySelectedIndexes
            lstUser.SetSelected(myIndex, True)
        Next
        GetMyValuesFromList()
        RebuildUserDisplay()
        lstSystem.Refresh()
    End Sub

    ''' <summary>
    ''' Walks backward so RemoveAt does not shift rows that are still to be visited; for example,
    ''' with rows 1 and 3 selected, 3 is removed before 1.
    ''' </summary>
    Private Sub RemoveItems()
        Dim i As Integer

        If lstUser.SelectedItems.Count = 0 Then Exit Sub

        For i = lstUser.Items.Count - 1 To 0 Step -1
            If lstUser.GetSelected(i) Then
                Dim Field As Sled = CType(lstUser.Items.Item(i), Sled)
                Dim F As String = Field.Text

                lstUser.Items.RemoveAt(i)
            End If
        Next i
        GetMyValuesFromList()
        RebuildUserDisplay()
        lstSystem.Refresh()
    End Sub
#End Region

#Region "Functions to change the order of items in the lstUser"
    ''' <summary>
    ''' Walks from the bottom so a run of selected rows moves down as one block; a selected row
    ''' whose lower neighbour is also selected stays put, so a run already at the bottom does not
    ''' move. For example, A B C D with B and C selected becomes A D B C.
    ''' </summary>
    Private Sub MoveSelectedDown()
        Dim i As Integer
        Dim NewIndex As Integer
        Dim Field As Sled

        For i = lstUser.Items.Count - 1 To 0 Step -1
            If lstUser.SelectedItems.Contains(Me.lstUser.Items.Item(i)) AndAlso Not i = lstUser.Items.Count - 1 Then
                NewIndex = i + 1
                If lstUser.SelectedItems.Contains(Me.lstUser.Items.Item(NewIndex)) Then

                Else
                    Field = CType(lstUser.Items.Item(i), Sled)
                    lstUser.Items.Remove(Field)
                    lstUser.Items.Insert(NewIndex, Field)
                    ' Removing a row drops it from the selection, so it is added back after being
                    ' reinserted.
                    lstUser.SelectedItems.Add(Field)
                End If
            End If
        Next
        GetMyValuesFromList()
        RebuildUserDisplay()
    End Sub

    ''' <summary>
    ''' Mirror of MoveSelectedDown, walking from the top so a selected run moves up one row as a
    ''' block.
    ''' </summary>
    Private Sub MoveSelectedUp()
        Dim i As Integer
        Dim NewIndex As Integer
        Dim Field As Sled

        For i = 0 To lstUser.Items.Count - 1
            If lstUser.SelectedItems.Contains(Me.lstUser.Items.Item(i)) AndAlso Not i = 0 Then
                NewIndex = i - 1
                If lstUser.SelectedItems.Contains(Me.lstUser.Items.Item(NewIndex)) Then

                Else
                    Field = CType(lstUser.Items.Item(i), Sled)
                    lstUser.Items.Remove(Field)
                    lstUser.Items.Insert(NewIndex, Field)
                    lstUser.SelectedItems.Add(Field)
                End If
            End If
        Next
        GetMyValuesFromList()
        RebuildUserDisplay()
    End Sub

    ''' <summary>
    ''' Removes every dragged row except the target, finds where the target now sits and inserts the
    ''' dragged rows in reverse so they end up in their original order just before it. For example,
    ''' dragging B and D onto A in A B C D E gives B D A C E. The local Fields collection shadows
    ''' the class-level list.
    ''' </summary>
    Private Sub MoveItemsTo(ByVal myItems() As Sled, ByVal Index As Integer)
        Dim i As Integer
        Dim f As Sled
        Dim Fields As New Collection

        'Get the target sled. 
        Dim Target As Sled
        Dim TopTarget As Integer
        TopTarget = lstUser.TopIndex
        Target = CType(lstUser.Items.Item(Index), Sled)

        'remove all of the items to be moved from the list
        For i = 0 To UBound(myItems)
            f = myItems(i)
            ' When the target is itself among the dragged rows, it stays in place and the others
            ' gather before it; for example, dragging B and C onto C leaves A B C D E.
            If f.Key = Target.Key Then Continue For
            lstUser.Items.Remove(f)
        Next

        'get the index of the target
        Index = lstUser.Items.IndexOf(Target)

        'add the items in list order before the target Sled
        For i = UBound(myItems) To 0 Step -1
            f = myItems(i)
            If f.Key = Target.Key Then

            Else
                lstUser.Items.Insert(Index, f)
            End If
            ' The target's key is also recorded, so it is reselected along with the moved rows.
            Fields.Add(f, f.Key)
        Next


        'reselect previously selected items
        If Fields.Count > 0 Then
            For i = 0 To lstUser.Items.Count - 1
                f = CType(lstUser.Items.Item(i), Sled)
                If Fields.Contains(f.Key) Then
                    lstUser.SetSelected(i, True)
                    f.Selected = True
                End If
            Next i
        End If

        GetMyValuesFromList()
        RebuildUserDisplay()
        ' The rebuild reloads the rows, so the scroll position saved before the move is restored
        ' afterwards.
        lstUser.TopIndex = TopTarget
    End Sub

    ''' <summary>
    ''' Removes the dragged rows and appends them in array order, then selects only them before the
    ''' write-back and rebuild.
    ''' </summary>
    Private Sub MoveItemsToEnd(ByVal myItems() As Sled)
        Dim IndexOfTheObjectAtTheInsertionPoint As Integer

        Dim i As Integer
        Dim f As Sled
        Dim fields As New Collection
        lstUser.ClearSelected()

        'remove all of the items to be moved from the list
        For i = 0 To UBound(myItems)
            f = myItems(i)

            lstUser.Items.Remove(f)
        Next

        'add the items in list order at the end of the list
        For i = 0 To UBound(myItems)
            f = myItems(i)
            lstUser.Items.Add(f)
            fields.Add(f, f.Key)
        Next

        'reselect previously selected items
        If fields.Count > 0 Then
            For i = 0 To lstUser.Items.Count - 1
                f = CType(lstUser.Items.Item(i), Sled)
                If fields.Contains(f.Key) Then
                    lstUser.SetSelected(i, True)
                    f.Selected = True
                End If
            Next i
        End If

        GetMyValuesFromList()
        RebuildUserDisplay()
    End Sub

    ''' <summary>
    ''' Inserts a new Sled for each dropped system text at Index, or at the end when Index is -1.
    ''' The texts go in reverse so they keep their order; for example, X and Y inserted at 2 into A
    ''' B C give A B X Y C. Only the new rows are then selected, the scroll position is restored and
    ''' lstSystem is repainted so its counts update.
    ''' </summary>
    Private Sub AddSystemItemsAtIndex(ByVal myItems() As String, ByVal Index As Integer)
        Dim i As Integer
        Dim f As Sled
        Dim fields As New Collection

        Dim myTop As Integer = lstUser.TopIndex

        lstUser.ClearSelected()

        'no target item, so add the items at the end of the list
        If Index < 0 Then Index = lstUser.Items.Count

        'insert the new items at the target index
        For i = UBound(myItems) To 0 Step -1
            f = New Sled()
            f.Text = myItems(i)
            lstUser.Items.Insert(Index, f)
            fields.Add(f, f.Key)
        Next

        'select the newly added items
        If fields.Count > 0 Then
            For i = 0 To lstUser.Items.Count - 1
                f = CType(lstUser.Items.Item(i), Sled)
                If fields.Contains(f.Key) Then
                    lstUser.SetSelected(i, True)
                    f.Selected = True
                End If
            Next i
        End If
        GetMyValuesFromList()
        RebuildUserDisplay()
        lstUser.TopIndex = myTop
        lstSystem.Refresh()
    End Sub
#End Region

End Class
