' Lets the user reorder the active plugin controls, toggle each one's visibility and edit general
' display settings (border widths, column widths, gutter widths), with the option to undo all of
' it. The ActiveControlPlugins setter must run before the form loads, because it takes the
' rollback snapshot of order and per-control settings and Load fills the list from that
' dictionary. The constructor snapshots the display options held by frmMain. Reordering, whether
' by the buttons or by drag and drop, rebuilds the dictionary through MoveItemToPosition and then
' refills the list. Callers should read ActiveControlPlugins again after closing, since the field
' is replaced rather than edited. Cancel, and any close not started by the user, restores all
' three snapshots.
Imports GCA5Engine
Imports GCA5Engine.modTools

Public Class frmUnifiedLayout
  Inherits System.Windows.Forms.Form


  ''' <summary>
  ''' Where the last press and release happened, both as a client point and as the list row under
  ''' it. The Nothing initialisers give Point.Empty and 0.
  ''' </summary>
  Private Class MouseTrack
    Public DownLocation As Point = Nothing
    Public DownListIndex As Integer = Nothing
    Public UpLocation As Point = Nothing
    Public UpListIndex As Integer = Nothing
  End Class

  Private MousePoint As New MouseTrack()

  ''' <summary>
  ''' Drag state flags. Mouse handlers and BeginDragging set them, MouseCaptureChanged clears all of
  ''' them, and together they decide when a press over a row becomes a drag.
  ''' </summary>
  Private m_MouseDown As Boolean = False
  Private m_X As Integer = 0
  Private m_Y As Integer = 0

  Private m_Clicking As Boolean = False
  Private m_DoubleClicking As Boolean = False
  Private m_Dragging As Boolean = False
  Private m_DoNotDrag As Boolean = False

  ''' <summary>
  ''' Private clipboard format; drag and drop events only accept data carrying it, so drags from
  ''' other sources get no drop effect.
  ''' </summary>
  Private m_DragDropFormat As String = ""
  Private m_DropTargetIndex As Integer = -1

  ''' <summary>
  ''' Row height in pixels, set by SetListSizes and shared with the Invalidate rectangles that
  ''' repaint single rows during a drag.
  ''' </summary>
  Private LineHeight As Integer = 16
  Private ellipsisWidth As Integer = 0

  Private Refreshing As Boolean = False

  ''' <summary>
  ''' Rollback snapshots: key order as a comma-joined string, a copy of the display options, and
  ''' copies of each control's settings keyed like the dictionary.
  ''' </summary>
  Private MyRollbackDisplayOrderList As String
  Private MyRollbackDisplayOptions As ConfigDisplay
  Private MyRollbackControlSettings As Collection

  Private MyDefaultDisplayOptions As ConfigDisplay
  Private MyDisplayOptions As ConfigDisplay
  Private CurrentlySelectedControl As ActivePluginControl
  Private pCanceled As Boolean = False

  Public Sub New()

        MyBase.New()

        'This call is required by the designer.
        InitializeComponent()

        MyDisplayOptions = New ConfigDisplay
        MyDefaultDisplayOptions = New ConfigDisplay
        MyRollbackDisplayOptions = New ConfigDisplay
        m_DragDropFormat = "GCA5.UIPrefs"
        ' Both working and default options come from frmMain, so edits made on this form act on
        ' whatever object DisplayConfig returns.
        MyDisplayOptions = frmMain.DisplayConfig
        MyDefaultDisplayOptions = frmMain.DisplayConfigDefaults
        ' Taken before any edit so Rollback can hand these values back to frmMain.
        MyDisplayOptions.CopyTo(MyRollbackDisplayOptions)

    End Sub

  Public ReadOnly Property Canceled As Boolean
    Get
      Return pCanceled
    End Get
  End Property

  Private MyActiveControlPlugins As Generic.Dictionary(Of String, ActivePluginControl)
  Public Property ActiveControlPlugins As Generic.Dictionary(Of String, ActivePluginControl)
    Get
      Return MyActiveControlPlugins
    End Get
    Set(value As Generic.Dictionary(Of String, ActivePluginControl))
      Dim Key As String
      Dim RollbackEntrySetting As ActiveControlPluginSettings

      ' Takes the snapshot on every assignment, so assigning again after edits makes those edits
      ' the new rollback point.
      MyActiveControlPlugins = value

      'Cache our rollback settings
      Key = ""
      For Each kvp In MyActiveControlPlugins
        ' Each key is wrapped by EncloseInBraces and joined with commas; RollbackDisplayOrder
        ' parses this string back into keys.
        Key &= EncloseInBraces(kvp.Key) & ","
      Next

      Key = RemoveFromEnd(Key, ",", True)
      MyRollbackDisplayOrderList = Key
      MyRollbackControlSettings = New Collection
      For Each kvp In MyActiveControlPlugins
        RollbackEntrySetting = New ActiveControlPluginSettings
        ' Copies into new settings objects, so later changes to the live settings leave the
        ' snapshot untouched.
        kvp.Value.Settings.CopyTo(RollbackEntrySetting)
        MyRollbackControlSettings.Add(RollbackEntrySetting, kvp.Key)
      Next

    End Set
  End Property


  Private Sub frmDisplayOrder_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
    ' Window placement is saved only outside tablet mode, and bounds only while Normal, so a
    ' maximized size never replaces the restored bounds.
    If Not frmMain.DisplayConfig.InTabletMode Then
      frmMain.WindowsConfig.UnifiedLayoutState = Me.WindowState
      If Me.WindowState = FormWindowState.Normal Then
        frmMain.WindowsConfig.UnifiedLayoutLocation = Me.Location
        frmMain.WindowsConfig.UnifiedLayoutSize = Me.Size
      End If
    End If

    ' OK and the title bar close keep changes because pCanceled is False. Cancel has already
    ' rolled back and rolls back again here. Any other close reason, such as the owner or the
    ' application shutting down, always discards edits.
    Select Case e.CloseReason
      Case CloseReason.UserClosing
        If Canceled Then Rollback()
      Case Else
        Rollback()
    End Select
  End Sub

  Private Sub frmDisplayOrder_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
    ' In tablet mode the form exactly covers the main window. Otherwise a saved size with a zero
    ' width or height is treated as never saved, and only the window state is restored.
    If frmMain.DisplayConfig.InTabletMode = True Then
      Me.WindowState = FormWindowState.Normal
      Me.Location = frmMain.Location
      Me.Size = frmMain.Size
    Else
      If frmMain.WindowsConfig.UnifiedLayoutSize.Width > 0 Then
        If frmMain.WindowsConfig.UnifiedLayoutSize.Height > 0 Then
          Me.Location = frmMain.WindowsConfig.UnifiedLayoutLocation
          Me.Size = frmMain.WindowsConfig.UnifiedLayoutSize
        End If
      End If
      Me.WindowState = frmMain.WindowsConfig.UnifiedLayoutState
    End If

    btnMoveDown.Enabled = False
    btnMoveUp.Enabled = False

    ' Must come before RefreshListBox so the item height and ellipsis width are known when rows
    ' are first drawn.
    SetListSizes()
    RefreshListBox()
    RefreshForm()
  End Sub

  Private Sub btnOK_Click(sender As System.Object, e As System.EventArgs) Handles btnOK.Click
    pCanceled = False
    Me.Close()
  End Sub

  Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
    pCanceled = True
    Rollback()
    Me.Close()
  End Sub


  Private Sub chkShowBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkShowBox.CheckedChanged
    ' Edits go straight to the selected control's settings; with nothing selected there is nothing
    ' to write.
    If CurrentlySelectedControl Is Nothing Then Exit Sub

    If chkShowBox.Checked Then
      CurrentlySelectedControl.Settings.Visible = True
    Else
      CurrentlySelectedControl.Settings.Visible = False
    End If
  End Sub

  Private Sub btnResetGeneral_Click(sender As System.Object, e As System.EventArgs) Handles btnResetGeneral.Click
    ResetGeneral()
  End Sub

  Private Sub btnMoveUp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMoveUp.Click
    Dim selectedControl As ActivePluginControl = CType(lstBox.SelectedItem, ActivePluginControl)
    Dim oldIndex As Integer = lstBox.SelectedIndex
    Dim newIndex As Integer
    Dim wasMoved As Boolean = False

    ' Example: rows A,B,C with C selected at 2 gives newIndex 1, and MoveItemToPosition yields
    ' A,C,B. The top row cannot move up.
    If oldIndex <> 0 Then
      newIndex = oldIndex - 1
      Dim swapItem As ActivePluginControl = CType(lstBox.Items(newIndex), ActivePluginControl)
      ' With several rows selected, a selected neighbour blocks the move so two selected items
      ' never swap places.
      If lstBox.SelectedItems.Contains(swapItem) Then Exit Sub
      MoveItemToPosition(selectedControl, newIndex)
      wasMoved = True
    End If

    If wasMoved Then
      ' The refill clears selection, so the moved control is found again by reference and
      ' reselected.
      RefreshListBox()              'Forces ActivePlugins and listbox to remain in synch
      lstBox.ClearSelected()
      newIndex = lstBox.Items.IndexOf(selectedControl)
      lstBox.SetSelected(newIndex, True)
    End If
  End Sub

  Private Sub btnMoveDown_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMoveDown.Click
    Dim selectedControl As ActivePluginControl = CType(lstBox.SelectedItem, ActivePluginControl)
    Dim oldIndex As Integer = lstBox.SelectedIndex
    Dim newIndex As Integer
    Dim wasMoved As Boolean = False

    ' Mirrors btnMoveUp_Click; the last row cannot move down.
    If oldIndex <> lstBox.Items.Count - 1 Then
      newIndex = oldIndex + 1
      Dim swapItem As ActivePluginControl = CType(lstBox.Items(newIndex), ActivePluginControl)
      If lstBox.SelectedItems.Contains(swapItem) Then Exit Sub
      MoveItemToPosition(selectedControl, newIndex)
      wasMoved = True
    End If

    If wasMoved Then
      RefreshListBox()              'Forces ActivePlugins and listbox to remain in synch
      lstBox.ClearSelected()
      newIndex = lstBox.Items.IndexOf(selectedControl)
      lstBox.SetSelected(newIndex, True)
    End If
  End Sub

  Private Sub lstBox_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles lstBox.DrawItem
    Dim sf As New StringFormat
    Dim sfEllipse As New StringFormat
    Dim itemText As String
    Dim textBrush As Brush
    Dim boundsF As RectangleF

    Dim itemLeft As Integer
    Dim itemTop As Integer
    Dim itemWidth As Integer
    Dim itemHeight As Integer

    ' Drawing can be requested for an index of -1 or one past the end after the list is refilled,
    ' so those are ignored.
    If e.Index < 0 Then Exit Sub
    If e.Index > lstBox.Items.Count - 1 Then Exit Sub

    itemLeft = e.Bounds.Left
    itemTop = e.Bounds.Top
    itemWidth = e.Bounds.Width
    itemHeight = e.Bounds.Height

    itemText = (CType(lstBox.Items(e.Index), ActivePluginControl)).ControlName

    sf.Alignment = StringAlignment.Near
    sf.LineAlignment = StringAlignment.Center
    sf.FormatFlags = StringFormatFlags.NoWrap

    sfEllipse.Alignment = StringAlignment.Near
    sfEllipse.LineAlignment = StringAlignment.Center
    sfEllipse.FormatFlags = StringFormatFlags.NoWrap


    Dim textLoc As Point
    Dim textSize As SizeF
    Dim stringSize As SizeF

    With e.Graphics
      e.DrawBackground()
      textLoc = New Point(itemLeft, itemTop)
      textSize = New SizeF(itemWidth, itemHeight)
      ' The current drop target shows a 2-pixel black bar along its top edge to mark where the
      ' dragged item will land.
      If m_DropTargetIndex = e.Index Then
        textSize = New SizeF(itemWidth, 2)
        textBrush = Brushes.Black
        .FillRectangle(textBrush, New RectangleF(textLoc, textSize))
      End If

      textBrush = New SolidBrush(lstBox.ForeColor)
      If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
        textBrush = New SolidBrush(SystemColors.HighlightText)
      End If
      textLoc = New Point(itemLeft, itemTop)
      textSize = New SizeF(itemWidth, itemHeight)
      stringSize = .MeasureString(itemText, sender.Font)
      ' Text wider than the row is clipped to the row width minus the ellipsis width, and "..." is
      ' drawn just after the clipped text. Example: itemWidth 200 and ellipsisWidth 12 allow 188
      ' pixels; if the clipped text measures 185, the dots start at left+185.
      If stringSize.Width > itemWidth Then
        stringSize = .MeasureString(itemText, sender.Font, itemWidth - ellipsisWidth, sf)
        textSize = New SizeF(stringSize.Width, itemHeight)
        .DrawString("...", sender.Font, textBrush, New RectangleF(New Point(CInt(itemLeft + textSize.Width), itemTop), New SizeF(ellipsisWidth, itemHeight)), sfEllipse)
      End If

      boundsF = New RectangleF(textLoc, textSize)
      .DrawString(itemText, sender.Font, textBrush, boundsF, sf)

      e.DrawFocusRectangle()
    End With
  End Sub

  Private Sub lstBox_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstBox.DragEnter
    If e.Data.GetDataPresent(m_DragDropFormat) Then
      e.Effect = DragDropEffects.Move
    Else
      e.Effect = DragDropEffects.None
      Exit Sub
    End If

    ' Rows are repainted by rectangle: y = (index - TopIndex) * LineHeight. With TopIndex 3, index
    ' 5 and LineHeight 16 that is y = 32. This relies on ItemHeight equalling LineHeight.
    Dim index = lstBox.IndexFromPoint(lstBox.PointToClient(New Point(e.X, e.Y)))
    If index >= 0 Then
      If index <> m_DropTargetIndex AndAlso m_DropTargetIndex >= 0 Then
        lstBox.Invalidate(New Rectangle(0, (m_DropTargetIndex - lstBox.TopIndex) * LineHeight, lstBox.ClientSize.Width, LineHeight))
        lstBox.Invalidate(New Rectangle(0, (index - lstBox.TopIndex) * LineHeight, lstBox.ClientSize.Width, LineHeight))
      End If
      m_DropTargetIndex = 0
    End If
  End Sub

  Private Sub lstBox_DragLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstBox.DragLeave
    If m_DropTargetIndex >= 0 Then
      lstBox.Invalidate(New Rectangle(0, (m_DropTargetIndex - lstBox.TopIndex) * LineHeight, lstBox.ClientSize.Width, LineHeight))
    End If
    m_DropTargetIndex = -1
  End Sub

  Private Sub lstBox_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstBox.DragDrop
    ' Removes the drop bar before the list is rebuilt.
    If m_DropTargetIndex >= 0 Then
      lstBox.Invalidate(New Rectangle(0, (m_DropTargetIndex - lstBox.TopIndex) * LineHeight, lstBox.ClientSize.Width, LineHeight))
    End If
    m_DropTargetIndex = -1

    Dim removeIndex As Integer
    Dim draggedItem As ActivePluginControl
    Dim wasMoved As Boolean
    Dim insertIndex As Integer
    If e.Data.GetDataPresent(m_DragDropFormat) Then
      wasMoved = False

      ' IndexFromPoint gives -1 when dropped below the last row, and then nothing moves.
      insertIndex = lstBox.IndexFromPoint(lstBox.PointToClient(New Point(e.X, e.Y)))
      draggedItem = CType(e.Data.GetData(m_DragDropFormat), ActivePluginControl)
      removeIndex = lstBox.Items.IndexOf(draggedItem)

      ' Dropping below the item's own position shifts the target up one, because removing the item
      ' moves later rows up. Example: A,B,C,D with A dropped on C (2) gives insertIndex 1, so the
      ' order becomes B,A,C,D and A sits just before the row it was dropped on.
      If removeIndex < insertIndex Then
        insertIndex -= 1
        If insertIndex < 0 Then insertIndex = 0
      End If

      If insertIndex >= 0 Then
        Dim swapItem As ActivePluginControl = CType(lstBox.Items(insertIndex), ActivePluginControl)
        ' Dropping an item onto its own final position is skipped as a no-op.
        If swapItem.CollectionKey <> draggedItem.CollectionKey Then
          MoveItemToPosition(draggedItem, insertIndex)
          wasMoved = True
        End If
      End If

      m_MouseDown = False
      m_Dragging = False

      If wasMoved Then
        RefreshListBox()              'Forces ActivePlugins and listbox to remain in synch
        lstBox.ClearSelected()
        insertIndex = lstBox.Items.IndexOf(draggedItem)
        lstBox.SetSelected(insertIndex, True)
      End If
    End If
  End Sub

  ''' <summary>
  ''' Keeps m_DropTargetIndex on the row under the pointer, repainting the old and new rows so the
  ''' bar follows the pointer.
  ''' </summary>
  Private Sub lstBox_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstBox.DragOver
    If e.Data.GetDataPresent(m_DragDropFormat) Then
      e.Effect = DragDropEffects.Move
    Else
      e.Effect = DragDropEffects.None
      Exit Sub
    End If

    Dim index = lstBox.IndexFromPoint(lstBox.PointToClient(New Point(e.X, e.Y)))
    If index >= 0 Then
      If index <> m_DropTargetIndex AndAlso m_DropTargetIndex >= 0 Then
        lstBox.Invalidate(New Rectangle(0, (m_DropTargetIndex - lstBox.TopIndex) * LineHeight, lstBox.ClientSize.Width, LineHeight))
        lstBox.Invalidate(New Rectangle(0, (index - lstBox.TopIndex) * LineHeight, lstBox.ClientSize.Width, LineHeight))
      End If
      m_DropTargetIndex = index
    End If
  End Sub

  ''' <summary>
  ''' Losing capture ends any press, drag or click sequence, so every flag is cleared.
  ''' </summary>
  Private Sub lstBox_MouseCaptureChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstBox.MouseCaptureChanged
    m_MouseDown = False
    m_Dragging = False
    m_DoNotDrag = False
    m_Clicking = False
    m_DoubleClicking = False
  End Sub

  Private Sub lstBox_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstBox.MouseDown
    ' Position and row are recorded for any button, but only the left button arms a possible drag.
    MousePoint.DownLocation = e.Location
    MousePoint.DownListIndex = lstBox.IndexFromPoint(New Point(e.X, e.Y))
    If e.Button = Windows.Forms.MouseButtons.Left Then
      m_MouseDown = True
      m_X = e.X
      m_Y = e.Y
      m_DoNotDrag = False
    End If
  End Sub

  Private Sub lstBox_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstBox.MouseMove
    Dim index As Integer = 0
    Dim xDiff As Integer

    index = lstBox.IndexFromPoint(New Point(e.X, e.Y))
    If index < 0 Then Exit Sub
    If index > lstBox.Items.Count - 1 Then Exit Sub

    ' A drag starts only while the pointer stays on the pressed row and moves horizontally more
    ' than the system drag width. Moving onto another row first sets m_DoNotDrag until release, so
    ' vertical motion keeps the normal list selection behaviour.
    If m_MouseDown AndAlso Not m_Dragging AndAlso Not m_Clicking AndAlso Not m_DoNotDrag Then
      If index = MousePoint.DownListIndex Then
        xDiff = MousePoint.DownLocation.X - e.X
        If Math.Abs(xDiff) > SystemInformation.DragSize.Width Then
          ' BeginDragging blocks in DoDragDrop until the drop finishes, so the handler returns
          ' right after it.
          BeginDragging()
          Exit Sub
        End If
      Else
        m_DoNotDrag = True
      End If
    End If
    m_Dragging = False
  End Sub

  Private Sub lstBox_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstBox.MouseUp
    If m_Dragging Then
      'It happens on occasion that the sequence of events in a drag
      'and drop operation can leave the m_Dragging flag set to True
      m_MouseDown = False
      m_Dragging = False
    End If

    ' The release point is recorded before the click check, so it is always available even when
    ' the handler exits early.
    MousePoint.UpLocation = e.Location
    MousePoint.UpListIndex = lstBox.IndexFromPoint(New Point(e.X, e.Y))

    If m_Clicking Then
      m_Clicking = False
      m_DoubleClicking = False
      Exit Sub
    End If

    m_DoNotDrag = False
    m_MouseDown = False
  End Sub


  Private Sub lstBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstBox.SelectedIndexChanged
     ' With multiple rows selected, SelectedItem is the first selected one, and that control
     ' becomes the one edited in the group box.
     If lstBox.SelectedItems.Count > 0 Then
      btnMoveDown.Enabled = True
      btnMoveUp.Enabled = True
      CurrentlySelectedControl = CType(lstBox.SelectedItem, ActivePluginControl)
    Else
      btnMoveDown.Enabled = False
      btnMoveUp.Enabled = False
      CurrentlySelectedControl = Nothing
    End If

    RefreshControlOptions()
  End Sub


  Private Sub cmbBorderWidths_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbBorderWidths.SelectedIndexChanged
    ' The combo index is stored as the BorderWidths value, and RefreshForm uses the same mapping,
    ' so item order must match those values.
    MyDisplayOptions.BorderWidths = cmbBorderWidths.SelectedIndex
  End Sub

  Private Sub btnReset_Click(sender As System.Object, e As System.EventArgs) Handles btnReset.Click
    ResetSettings()
  End Sub


  Private Sub edtColumnWidths_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles edtColumnWidths.Validating
    ' Column widths are clamped to 250–800; input the editor cannot parse falls back to the
    ' default, and only Validated writes the value.
    If edtColumnWidths.Value < 250 Then edtColumnWidths.Value = 250
    If edtColumnWidths.Value > 800 Then edtColumnWidths.Value = 800
  End Sub

  Private Sub edtColumnWidths_ValidationError(sender As Object, e As C1.Win.C1Input.ValidationErrorEventArgs) Handles edtColumnWidths.ValidationError
    edtColumnWidths.Value = MyDefaultDisplayOptions.ColumnWidths
  End Sub

  Private Sub edtColumnWidths_Validated(sender As Object, e As System.EventArgs) Handles edtColumnWidths.Validated
    MyDisplayOptions.ColumnWidths = CInt(edtColumnWidths.Value)
  End Sub

  Private Sub edtGutters_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles edtGutters.Validating
    ' A negative gutter becomes 1 and anything above 30 becomes 30.
    If edtGutters.Value < 0 Then edtGutters.Value = 1
    If edtGutters.Value > 30 Then edtGutters.Value = 30
  End Sub

  Private Sub edtGutters_ValidationError(sender As Object, e As C1.Win.C1Input.ValidationErrorEventArgs) Handles edtGutters.ValidationError
    edtGutters.Value = MyDefaultDisplayOptions.GutterWidth
  End Sub

  Private Sub edtGutters_Validated(sender As Object, e As System.EventArgs) Handles edtGutters.Validated
    MyDisplayOptions.GutterWidth = CInt(edtGutters.Value)
  End Sub

  Private Sub BeginDragging()
    Dim DraggedItem As ActivePluginControl = CType(lstBox.SelectedItem, ActivePluginControl)
    m_Dragging = True
    m_DoNotDrag = False
    ' DoDragDrop blocks until the drop or cancel; the Invalidate afterward clears any leftover
    ' drop bar.
    lstBox.DoDragDrop(New DataObject(m_DragDropFormat, DraggedItem), DragDropEffects.Move)
    lstBox.Invalidate()
  End Sub

  Private Sub RefreshListBox()
    ' Clearing selection first resets CurrentlySelectedControl and disables the group box, since
    ' the old item objects may be dropped from the list.
    ClearSelectedControl()
    lstBox.SuspendLayout()
    lstBox.Items.Clear()

    ' List rows follow the dictionary's enumeration order, so every reorder builds a fresh
    ' dictionary in the wanted order.
    For Each kvp In MyActiveControlPlugins
      lstBox.Items.Add(kvp.Value)
    Next
    lstBox.ResumeLayout()
  End Sub

  Private Sub RefreshForm()
    ' Setting these controls raises their change handlers, which write the same values back to
    ' MyDisplayOptions.
    cmbBorderWidths.SelectedIndex = MyDisplayOptions.BorderWidths
    edtColumnWidths.Value = MyDisplayOptions.ColumnWidths
    edtGutters.Value = MyDisplayOptions.GutterWidth
    RefreshControlOptions()
  End Sub

  ''' <summary>
  ''' Restores only order and per-control settings from the snapshots; general display options are
  ''' reset separately by ResetGeneral.
  ''' </summary>
  Private Sub ResetSettings()
    RollbackDisplayOrder()
    RollbackControlSettings()
    ClearSelectedControl()
    RefreshForm()
    RefreshListBox()
  End Sub


  Private Sub ResetGeneral()
    ' Copies the defaults into the working options object rather than replacing it, so the
    ' reference held by frmMain sees the new values.
    MyDefaultDisplayOptions.CopyTo(MyDisplayOptions)
    RefreshForm()
  End Sub


  Private Sub SetListSizes()
    Dim g As Graphics = lstBox.CreateGraphics
    Dim s As SizeF
    ' Example: a measured height of 14.6 becomes Int 14 plus 1, which is 15, then is raised to the
    ' 16-pixel minimum. The ellipsis width is rounded up the same way.
    s = g.MeasureString("Variablage", lstBox.Font, lstBox.Width, StringFormat.GenericDefault)
    LineHeight = CInt(Int(s.Height) + 1)
    If LineHeight < 16 Then LineHeight = 16
    s = g.MeasureString("...", lstBox.Font)
    ellipsisWidth = CInt(Int(s.Width) + 1)
    lstBox.ItemHeight = LineHeight
    g.Dispose()
  End Sub

  ''' <summary>
  ''' Builds a new dictionary with draggedItem at newIndex and the others kept in their relative
  ''' order. Example: A,B,C,D moving A to 2 removes A, then adds B, C, A, D. Moving A to 3 never
  ''' meets index 3 in the shorter loop, so A is appended: B,C,D,A.
  ''' </summary>
  Private Sub MoveItemToPosition(ByVal draggedItem As ActivePluginControl, ByVal newIndex As Integer)
    ' Out-of-range targets leave the order unchanged.
    If newIndex < 0 Then Exit Sub
    If newIndex > MyActiveControlPlugins.Count - 1 Then Exit Sub

    Dim oldIndex As Integer
    Dim currentControl As ActivePluginControl
    Dim removed As Boolean
    Dim newList As New Generic.Dictionary(Of String, ActivePluginControl)

    ' Delete the dragged item from the collection
    MyActiveControlPlugins.Remove(draggedItem.CollectionKey)

    ' Reinsert the dragged item at the correct location.
    removed = False
    For oldIndex = 0 To MyActiveControlPlugins.Count - 1       'Example Count = 3, MaxIndex = 2
      If oldIndex = newIndex Then
        currentControl = draggedItem
        newList.Add(currentControl.CollectionKey, currentControl)
        removed = True
      End If
      currentControl = MyActiveControlPlugins.ElementAt(oldIndex).Value
      newList.Add(currentControl.CollectionKey, currentControl)             'Add the old item
    Next
    If removed = False Then
      'This is only executed if newIndex is higher than the current MaxIndex
      newList.Add(draggedItem.CollectionKey, draggedItem)
    End If

    ' Replaces the field, so references obtained from ActiveControlPlugins before this point no
    ' longer reflect the order.
    MyActiveControlPlugins = newList
  End Sub

  Private Sub Rollback()
    ' Hands frmMain the snapshot object itself, not a copy, along with the order and per-control
    ' settings.
    frmMain.DisplayConfig = MyRollbackDisplayOptions
    RollbackDisplayOrder()
    RollbackControlSettings()
  End Sub

  Private Sub RollbackControlSettings()
    Dim rbSettings As ActiveControlPluginSettings

    For Each kvp In MyActiveControlPlugins
      ' Every current key must exist in the snapshot collection, because a missing key makes the
      ' Collection lookup throw.
      rbSettings = CType(MyRollbackControlSettings(kvp.Key), ActiveControlPluginSettings)
      rbSettings.CopyTo(kvp.Value.Settings)
    Next
  End Sub


  Private Sub RollbackDisplayOrder()
    Dim currentPlugin As ActivePluginControl
    Dim tempList As Generic.Dictionary(Of String, ActivePluginControl)
    Dim originalData As New Collection
    Dim key As String
    Dim itemArray() As String

    ' With an empty snapshot string no keys are parsed, and the second loop just copies the
    ' current order.
    If MyRollbackDisplayOrderList <> "" Then
      'If the list is empty, ignore this stuff since there is nothing
      'to roll back to (and we don't want to potentially screw up the
      'Display Order screen's data.
      itemArray = ParseArray(MyRollbackDisplayOrderList, ",", ParserMatch.CaseInsensitive)
      For Each key In itemArray
        RemoveBraces(key)
        key = key.Trim
        If key.Trim <> "" Then
          originalData.Add(key, key)
        End If
      Next
    End If

    tempList = New Generic.Dictionary(Of String, ActivePluginControl)
    ' Keys from the snapshot that are still present come first, in snapshot order. Any control not
    ' in the snapshot follows in its current order. Example: snapshot {b},{a} with current a,c,b
    ' gives b,a,c.
    For Each key In originalData
      If MyActiveControlPlugins.ContainsKey(key) = True Then
        currentPlugin = MyActiveControlPlugins(key)
        tempList.Add(currentPlugin.CollectionKey, currentPlugin)
        MyActiveControlPlugins.Remove(key)
      End If
    Next

    For Each kvp In MyActiveControlPlugins
      currentPlugin = kvp.Value
      tempList.Add(currentPlugin.CollectionKey, currentPlugin)
    Next

    MyActiveControlPlugins = tempList
  End Sub

  Private Sub RefreshControlOptions()
    ' With no selection the group box is disabled and the checkbox keeps its last value.
    If CurrentlySelectedControl Is Nothing Then
      grpCurrent.Enabled = False
      grpCurrent.Text = "No control selected"
      Exit Sub
    End If

    grpCurrent.Text = CurrentlySelectedControl.ControlName
    chkShowBox.Checked = CurrentlySelectedControl.Settings.Visible
    grpCurrent.Enabled = True
  End Sub

  Private Sub ClearSelectedControl()
    ' Setting the index to -1 raises SelectedIndexChanged, which already clears the selection; the
    ' explicit reset covers the case where nothing was selected and the event does not fire.
    lstBox.SelectedIndex = -1
    CurrentlySelectedControl = Nothing
    RefreshControlOptions()
  End Sub

End Class
