''' <summary>
''' A checked list box built on an owner-drawn inner list box (lstBox) that draws its own check
''' icons. Each item is wrapped in a RowItem that holds the object, its display text and its checked
''' flag. MyItems, MyRowItems and lstBox.Items are kept in step, so the same position means the same
''' row in each. The two VB Collections are 1-based and lstBox is 0-based, which is why indexes are
''' shifted by one throughout. Clicks toggle a row's flag, repaint only its icon cell and raise
''' CheckChanged; RebuildList refills lstBox from MyRowItems whenever sizing or content changes,
''' unless BeginUpdate has suspended it.
''' </summary>
Public Class MiserCheckedListbox 'a bit like the bult-in version, but allows distinct rows

    ''' <summary>
    ''' Raised only when a click toggles a row, not by SetItemChecked or ItemChecked; IndexChanged
    ''' is the 1-based collection position, not the lstBox index.
    ''' </summary>
    Public Event CheckChanged(ByVal IndexChanged As Integer, ByVal sender As Object) 'ceh

    ''' <summary>
    ''' The unit stored in both MyRowItems and lstBox.Items, so drawing and toggling read the
    ''' checked flag from the same object the list box holds.
    ''' </summary>
    Private Class RowItem
        Property RowObject() As Object = Nothing
        Property Text As String = ""
        Property Checked As Boolean = False
    End Class
    ''' <summary>
    ''' 1-based collection of RowItem, parallel to MyItems; index n here is lstBox index n-1.
    ''' </summary>
    Private MyRowItems As New Collection
    Private IconColWidth As Integer = 16
    ''' <summary>
    ''' Column 0 is the check icon column and column 1 the text column; SetListSizes resizes both
    ''' arrays to two entries.
    ''' </summary>
    Private ColLefts(2) As Integer, ColWidths(2) As Integer
    Private RowHeight As Integer
    Private LineHeight As Integer
    Private ellipsisWidth As Integer
    Private UpdatesSuspended As Boolean = False

    Property ItemHeight() As Integer
        Get
            Return lstBox.ItemHeight
        End Get
        Set(ByVal value As Integer)
            lstBox.ItemHeight = value
        End Set
    End Property

    Private MyItems As Collection 'items
    ''' <summary>
    ''' Assigning a new collection rebuilds every RowItem from scratch, so all checked flags are
    ''' reset to unchecked.
    ''' </summary>
    Property Items() As Collection 'items
        Get
            Return MyItems
        End Get
        Set(value As Collection)
            MyItems = value
            SetMyRowItems()
            RebuildList()
        End Set
    End Property

    Private MyFixHeight As Boolean = False  'FixHeightToContents
    ''' <summary>
    ''' When True, RebuildList resizes the control so every row is visible without scrolling.
    ''' </summary>
    Property FixHeightToContents() As Boolean 'fhtc
        Get
            Return MyFixHeight
        End Get
        Set(ByVal value As Boolean)
            MyFixHeight = value
            RebuildList()
        End Set
    End Property

    Property AltRowColor As Color = SystemColors.ControlLight
    Property UseRoundBoxes As Boolean = False
    Property AllowSingleClickChecking As Boolean = True

    ''' <summary>
    ''' ItemIndex is 1-based. The getter reads the flag directly; the setter goes through
    ''' SetItemChecked so the icon is repainted.
    ''' </summary>
    Default Property ItemChecked(ByVal ItemIndex As Integer) As Boolean
        Get
            Return MyRowItems(ItemIndex).Checked
        End Get
        Set(ByVal value As Boolean)
            Me.SetItemChecked(ItemIndex, value)
        End Set
    End Property

    ''' <summary>
    ''' With single-click checking on, any click on a row toggles the selected row.
    ''' </summary>
    Private Sub lstBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstBox.Click
        If AllowSingleClickChecking = True Then
            ChangeItemStatus()
        End If
    End Sub

    ''' <summary>
    ''' With single-click checking off, a double-click anywhere on the row toggles it;
    ''' lstBox_MouseClick also allows a click inside the icon column.
    ''' </summary>
    Private Sub lstBox_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstBox.DoubleClick
        If AllowSingleClickChecking = False Then ChangeItemStatus()
    End Sub

    ''' <summary>
    ''' Paints one row: background (highlight, alternate shading or plain), the text column with
    ''' ellipsis clipping, then the checkbox or round check icon at the left.
    ''' </summary>
    Private Sub lstBox_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles lstBox.DrawItem
        Dim img As Bitmap = Nothing
        Dim x As Integer = e.Bounds.Left, y As Integer = e.Bounds.Top
        Dim w As Integer = e.Bounds.Width, h As Integer = e.Bounds.Height

        Dim DX As Integer = 0, DY As Integer = 0, ColText As String = ""
        Dim ColIndex As Integer = 0
        Dim sf As New StringFormat
        Dim sfEll As New StringFormat
        If e.Index = -1 Then Exit Sub
        If e.Index > lstBox.Items.Count - 1 Then Exit Sub
        'sometimes these eventargs get out of sync, for example they say the index is in a
        ' not-yet-existing 22nd item in a listbox when only 21 exist - can happen with some lists
        Dim RowIndex As Integer = e.Index + 1
        Dim UbColLefts As Integer = UBound(ColLefts)
        sf.Alignment = StringAlignment.Near
        sf.LineAlignment = StringAlignment.Center : sf.FormatFlags = StringFormatFlags.NoWrap
        sfEll.Alignment = StringAlignment.Near
        sfEll.LineAlignment = StringAlignment.Center : sfEll.FormatFlags = StringFormatFlags.NoWrap
        Dim g As Graphics = e.Graphics
        Dim sz As SizeF
        Dim fromY As Integer
        Dim brsh As Brush
        e.DrawBackground()

        Dim pt As Point = New Point(0, y)
        Dim sx As SizeF = New SizeF(w, h)

        ' Selected rows always use highlight colours, so the alternate-row shading and the
        ' disabled text colour apply only to unselected rows.
        Select Case (e.State And DrawItemState.Selected) = DrawItemState.Selected
            Case True
                'row item selected
                brsh = System.Drawing.SystemBrushes.HighlightText
                Dim bgBrush As Brush = System.Drawing.SystemBrushes.Highlight
                Dim bgPen As Pen = System.Drawing.SystemPens.Highlight 'For drawing the Rectangle
                g.FillRectangle(bgBrush, New RectangleF(pt, sx))
                g.DrawRectangle(bgPen, pt.X, pt.Y, sx.Width - bgPen.Width, sx.Height - bgPen.Width)
            Case Else
                'row item not selected
                'columns are drawn here
                brsh = System.Drawing.SystemBrushes.ControlText
                ' A disabled control draws text at partial alpha using a new brush, which is
                ' disposed at the end of this method.
                If Enabled = False Then brsh = New SolidBrush(Color.FromArgb(150, System.Drawing.SystemColors.ControlText))
                ' Real and integer division differ only for odd indexes; for example, index 3
                ' gives 1.5 against 1, so it is shaded, while index 4 gives 2 against 2, so it is
                ' not.
                If e.Index / 2 <> e.Index \ 2 Then
                    'odd rows get highlighted a bit
                    Dim bgBrush As Brush = New SolidBrush(AltRowColor)
                    Dim bgPen As Pen = New Pen(AltRowColor)
                    g.FillRectangle(bgBrush, New RectangleF(pt, sx))
                    g.DrawRectangle(bgPen, pt.X, pt.Y, sx.Width - bgPen.Width, sx.Height - bgPen.Width)
                    bgBrush.Dispose()
                    bgPen.Dispose()
                End If
        End Select

        ' Slot 0, the icon column, stays empty, so the loop below draws text only in column 1.
        Dim Coltext2(UbColLefts) As String
        Coltext2(1) = MyRowItems(RowIndex).Text
        fromY = y 'At the start position, we only want the position where the baseline of the text is drawn 
        For ColIndex = 0 To UbColLefts
            ColText = Coltext2(ColIndex)
            DX = ColLefts(ColIndex)
            DY = ColWidths(ColIndex)
            pt = New Point(DX, fromY)
            sx = New SizeF(DY, LineHeight)
            If ColText <> "" Then
                ' Measured with sender's font, which is lstBox, the same font SetListSizes used
                ' for ellipsisWidth and LineHeight.
                sz = g.MeasureString(ColText, sender.Font)
                If sz.Width > DY Then
                    'it's going to be clipped so add ellipsis
                    sz = g.MeasureString(ColText, sender.Font, DY - ellipsisWidth, sf)
                    sx = New SizeF(sz.Width, LineHeight)
                    g.DrawString("...", sender.Font, brsh, New RectangleF(New Point(DX + sx.Width, fromY), New SizeF(ellipsisWidth, LineHeight)), sfEll)
                End If
                g.DrawString(ColText, sender.Font, brsh, New RectangleF(pt, sx), sf)
            End If
        Next
        Dim xx As Integer = 0
        ' The icons are 16 px high, so taller rows centre them; a 20 px row gives an offset of 2.
        If h > 16 Then xx = (h - 16) \ 2

        pt = New Point(0, y + xx)
        Dim attr As New System.Drawing.Imaging.ImageAttributes
        ' Magenta pixels in the icon bitmaps are drawn as transparent.
        attr.SetColorKey(Color.Magenta, Color.Magenta)
        If UseRoundBoxes Then
            If MyRowItems(RowIndex).Checked = True Then
                img = My.Resources.alpha_16_checkround_ticked
                g.DrawImage(img, New Rectangle(pt.X, pt.Y, img.Width, img.Height), 0, 0, img.Width, img.Height, GraphicsUnit.Pixel, attr)
            Else
                img = My.Resources.alpha_16_checkround_clear
                g.DrawImage(img, New Rectangle(pt.X, pt.Y, img.Width, img.Height), 0, 0, img.Width, img.Height, GraphicsUnit.Pixel, attr)
            End If
        Else
            If MyRowItems(RowIndex).Checked = True Then
                img = My.Resources.alpha_16_checkbox_ticked
                g.DrawImage(img, New Rectangle(pt.X, pt.Y, img.Width, img.Height), 0, 0, img.Width, img.Height, GraphicsUnit.Pixel, attr)
            Else
                img = My.Resources.alpha_16_checkbox_clear
                g.DrawImage(img, New Rectangle(pt.X, pt.Y, img.Width, img.Height), 0, 0, img.Width, img.Height, GraphicsUnit.Pixel, attr)
            End If
        End If
        If img IsNot Nothing Then img.Dispose()
        ' Only the semi-transparent brush made for a disabled, unselected row is created here;
        ' system brushes are shared and must not be disposed.
        If Enabled = False AndAlso brsh IsNot System.Drawing.SystemBrushes.HighlightText Then brsh.Dispose()
        e.DrawFocusRectangle()

    End Sub

    Private Sub lstBox_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstBox.FontChanged
        RebuildList()
    End Sub


    Private Sub lstBox_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstBox.MouseClick
        If AllowSingleClickChecking = False Then
            ' Only clicks inside the 16 px icon column toggle the row in double-click mode.
            If e.X < IconColWidth Then
                ChangeItemStatus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Column widths depend on the client width, so a resize recomputes them and repaints every
    ''' row.
    ''' </summary>
    Private Sub lstBox_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstBox.Resize
        SetListSizes()
        lstBox.Invalidate()
    End Sub

    ''' <summary>
    ''' Toggles the currently selected row, invalidates just its icon cell instead of the whole
    ''' list, then raises CheckChanged.
    ''' </summary>
    Private Sub ChangeItemStatus()
        If lstBox.SelectedIndex = -1 Then Exit Sub
        If lstBox.SelectedIndex > lstBox.Items.Count - 1 Then Exit Sub
        'sometimes these eventargs get out of sync, for example they say the index is in a
        ' not-yet-existing 22nd item in a listbox when only 21 exist - can happen with some lists
        Dim RowIndex As Integer = lstBox.SelectedIndex + 1
        Dim ri As RowItem = DirectCast(MyRowItems(RowIndex), RowItem)
        ri.Checked = Not ri.Checked
        ' Repaints only the icon cell of this row, at its current scrolled position.
        Dim rc As New Rectangle(0, lstBox.GetItemRectangle(RowIndex - 1).Top, IconColWidth, LineHeight)
        lstBox.Invalidate(rc)
        RaiseEvent CheckChanged(RowIndex, Me)

    End Sub

    ''' <summary>
    ''' Derives ellipsisWidth, LineHeight (at least 16, so the icons fit) and the two column
    ''' rectangles from the list box font and client width.
    ''' </summary>
    Private Sub SetListSizes()
        'this very generous routine will set the widths of the two columns of this listbox, drawing twice per row
        'it will give 16pix for the first column, good enouogh for the checkbox image, 
        'and calculate its height roughly to match the rowHeight set in designer
        Dim g As Graphics = lstBox.CreateGraphics
        Dim w As Integer = lstBox.ClientSize.Width
        Dim sz As SizeF = g.MeasureString("...", lstBox.Font)
        ellipsisWidth = CInt(Int(sz.Width) + 1)
        ' "Wj" covers both a tall capital and a descender, so its height serves as the line
        ' height.
        sz = g.MeasureString("Wj", lstBox.Font)
        LineHeight = CInt(Int(sz.Height) + 1)
        If LineHeight < 16 Then LineHeight = 16
        'one extra col, for the check images
        Dim NumCols As Integer
        NumCols = 1
        ReDim ColLefts(NumCols), ColWidths(NumCols)
        ColLefts(0) = 0 : ColWidths(0) = IconColWidth
        ColLefts(1) = ColLefts(0) + ColWidths(0)
        ColWidths(1) = w - ColLefts(1)
        g.Dispose()

    End Sub


    ''' <summary>
    ''' Recreates MyRowItems from MyItems, with every flag unchecked; if MyItems is Nothing, it is
    ''' left as an empty collection.
    ''' </summary>
    Private Sub SetMyRowItems()
        MyRowItems = New Collection
        If MyItems Is Nothing Then Exit Sub
        'We now convert the items into a collection of RowItems 
        'each can look after the content AND its own checked/unchecked status
        Dim ri As RowItem
        Dim o As Object
        For Each o In MyItems
            ri = New RowItem
            ri.RowObject = o
            ri.Text = o.ToString
            MyRowItems.Add(ri)
        Next
    End Sub

    ''' <summary>
    ''' If JustAddingThis is given, only that row is appended to lstBox; otherwise lstBox is cleared
    ''' and refilled from MyRowItems. Does nothing while updates are suspended, because EndUpdate
    ''' performs a full rebuild.
    ''' </summary>
    Private Sub RebuildList(Optional ByVal JustAddingThis As RowItem = Nothing)
        If MyRowItems Is Nothing Then Exit Sub
        Dim FixH As Integer = 0 'sets a new height if FixHeight id set
        If UpdatesSuspended = True Then Exit Sub
        SetListSizes()
        lstBox.ItemHeight = LineHeight
        If MyFixHeight = True Then
            ' Starts with the list box border and non-client height, then adds one LineHeight per
            ' row, so all rows fit.
            FixH = lstBox.Bounds.Height - lstBox.ClientSize.Height
            FixH += (MyRowItems.Count * LineHeight)
            Me.ClientSize = New Size(Me.ClientSize.Width, FixH + Me.Padding.Vertical)
        End If
        If Not JustAddingThis Is Nothing Then
            lstBox.Items.Add(JustAddingThis)
            Exit Sub
        End If
        Dim ri As RowItem
        lstBox.BeginUpdate()
        lstBox.Items.Clear()
        For Each ri In MyRowItems
            lstBox.Items.Add(ri)
        Next
        lstBox.EndUpdate()
    End Sub

    ''' <summary>
    ''' Unchecks every row, not the list box selection, then does a full rebuild to redraw the
    ''' icons.
    ''' </summary>
    Public Sub ClearSelected() 'clrsel
        Dim ri As RowItem
        For Each ri In MyRowItems
            ri.Checked = False
        Next
        RebuildList()
    End Sub

    ''' <summary>
    ''' ItemIndex is 1-based. While updates are suspended, only the flag changes; EndUpdate's
    ''' rebuild repaints it later.
    ''' </summary>
    Public Sub SetItemChecked(ByVal ItemIndex As Integer, Optional ByVal IsChecked As Boolean = True)
        MyRowItems.Item(ItemIndex).Checked = IsChecked
        If UpdatesSuspended = False Then
            Dim rc As New Rectangle(0, lstBox.GetItemRectangle(ItemIndex - 1).Top, IconColWidth, LineHeight)
            lstBox.Invalidate(rc)
        End If
    End Sub

    ''' <summary>
    ''' Returns the original objects of checked rows, in list order; the result is empty if nothing
    ''' is checked.
    ''' </summary>
    Public Function SelectedItems() As Collection
        Dim coll As New Collection
        Dim ri As RowItem
        For Each ri In MyRowItems
            If ri.Checked = True Then
                coll.Add(ri.RowObject)
            End If
        Next
        Return coll
    End Function

    Public Function ItemCount() As Integer
        Return MyRowItems.Count
    End Function

    ''' <summary>
    ''' Resets all three parallel stores together so their positions stay aligned.
    ''' </summary>
    Public Sub ClearItems()

        MyItems = New Collection
        MyRowItems = New Collection
        lstBox.Items.Clear()
    End Sub

    Public Sub BeginUpdate()
        UpdatesSuspended = True
    End Sub

    ''' <summary>
    ''' Clears the suspension before rebuilding, because RebuildList returns early while
    ''' UpdatesSuspended is True.
    ''' </summary>
    Public Sub EndUpdate()
        UpdatesSuspended = False
        RebuildList()
    End Sub

    ''' <summary>
    ''' Adds to both collections and appends one row to lstBox; while updates are suspended, the row
    ''' reaches lstBox only at EndUpdate.
    ''' </summary>
    Public Sub AddItem(ByVal ItemToAdd As Object, Optional ByVal IsChecked As Boolean = False)
        If MyItems Is Nothing Then
            MyItems = New Collection
            MyRowItems = New Collection
        End If
        MyItems.Add(ItemToAdd)
        Dim ri As New RowItem
        ri.RowObject = ItemToAdd
        ri.Text = ItemToAdd.ToString
        ri.Checked = IsChecked
        MyRowItems.Add(ri)
        RebuildList(ri)

    End Sub

    ''' <summary>
    ''' ItemIndex is 1-based; an out-of-range index returns Nothing rather than throwing.
    ''' </summary>
    Public Function Item(ByVal ItemIndex As Integer) As Object 'itm
        If MyRowItems Is Nothing Then Return Nothing
        If ItemIndex < 1 Then Return Nothing
        If ItemIndex > MyRowItems.Count Then Return Nothing
        Dim ri As RowItem = DirectCast(MyRowItems.Item(ItemIndex), RowItem)
        Return ri.RowObject
    End Function

    ''' <summary>
    ''' Removes the same position from all three stores; lstBox takes the 0-based index.
    ''' </summary>
    Public Sub RemoveItem(ByVal ItemIndex As Integer)
        If MyRowItems Is Nothing Then Exit Sub
        If ItemIndex < 1 Then Exit Sub
        If ItemIndex > MyRowItems.Count Then Exit Sub

        MyItems.Remove(ItemIndex)
        MyRowItems.Remove(ItemIndex)
        lstBox.Items.RemoveAt(ItemIndex - 1)
    End Sub

    ''' <summary>
    ''' Height of the list box border and non-client area, the same overhead that
    ''' FixHeightToContents adds to the row heights.
    ''' </summary>
    Public Function InteriorBoxHeight() As Integer
        Return lstBox.Bounds.Height - lstBox.ClientSize.Height
    End Function


End Class
