''' <summary>
''' A user control that edits one column of a console layout: a width box plus a stack of block
''' controls, one for each item in the column's Blocks. Setting ColumnData or changing the font
''' calls RefreshForm, which disposes the old block controls, builds new ones and routes each
''' block's DeleteMe and BuildChanged events back here. Adding or deleting a block, a block's own
''' change, or a committed new width each raise BuildChanged for the container. The delete and shift
''' buttons only raise events, leaving the action to the container.
''' </summary>
Public Class usrBuildPartyColumn
    ''' <summary>
    ''' While True, txtWidth_Validated skips writing the box back to the column.
    ''' </summary>
    Private Refreshing As Boolean = False
    Private curTop As Integer = 0
    ''' <summary>
    ''' Set by txtWidth_KeyDown and read by txtWidth_KeyPress, which runs next for the same
    ''' keystroke and discards the character when this is True.
    ''' </summary>
    Private nonNumberEntered As Boolean = False
    Public Event DeleteMe(ByVal sender As Object)
    Public Event BuildChanged(ByVal sender As Object)
    Public Event ShiftColumnLeft(ByVal sender As Object)
    Public Event ShiftColumnRight(ByVal sender As Object)

    Private MyColumn As New GCA5Engine.GMConsoleColumn
    Public Property ColumnData() As GCA5Engine.GMConsoleColumn
        Get
            Return MyColumn
        End Get
        Set(ByVal value As GCA5Engine.GMConsoleColumn)
            MyColumn = value
            RefreshForm()
        End Set
    End Property

    Private Sub btnDeleteMe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteMe.Click
        RaiseEvent DeleteMe(Me)
    End Sub

    Private Sub btnAddBlock_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddBlock.Click
        AddBlock()
    End Sub

    Private Sub usrBuildPartyColumn_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Enter
        Me.BackColor = Color.Gold
    End Sub

    Private Sub btnShiftLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShiftLeft.Click
        RaiseEvent ShiftColumnLeft(Me)
    End Sub

    Private Sub btnShiftRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShiftRight.Click
        RaiseEvent ShiftColumnRight(Me)
    End Sub

    Private Sub usrBuildPartyColumn_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.FontChanged
        RefreshForm()
    End Sub

    Private Sub usrBuildPartyColumn_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave
        ' An empty Color makes BackColor fall back to the parent's color, undoing the gold set on
        ' Enter.
        Me.BackColor = New Color
    End Sub

    Private Sub txtWidth_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtWidth.Enter
        Dim W As TextBox = sender
        W.SelectionStart = 0
        W.SelectionLength = W.Text.Length
    End Sub

    Private Sub txtWidth_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtWidth.KeyDown
        nonNumberEntered = False
        ' Only top-row digits, keypad digits and Backspace pass. Keys such as Delete or arrows
        ' raise no KeyPress, so the flag does not block them.
        If e.KeyCode < Keys.D0 OrElse e.KeyCode > Keys.D9 Then
            If e.KeyCode < Keys.NumPad0 OrElse e.KeyCode > Keys.NumPad9 Then
                If e.KeyCode <> Keys.Back Then
                    nonNumberEntered = True
                End If
            End If
        End If
        ' Shift with a top-row digit types a symbol, so any key pressed with Shift held is
        ' rejected.
        If Control.ModifierKeys = Keys.Shift Then nonNumberEntered = True
    End Sub

    Private Sub txtWidth_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtWidth.KeyPress
        If nonNumberEntered = True Then
            e.Handled = True
        End If
    End Sub

    Private Sub txtWidth_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtWidth.Validated
        If Refreshing = True Then Exit Sub
        SetMinimumWidth()
    End Sub

    Public Sub AddBlock()
        Dim B As New GCA5Engine.GMConsoleItem
        MyColumn.AddBlock(B)
        RefreshForm()
        ' RefreshForm has just created the control and stored it in CurrentControl, so it can take
        ' focus now.
        B.CurrentControl.Focus()
        RaiseEvent BuildChanged(Me)
    End Sub

    Private Sub DeleteBlock(ByVal sender As Object)
        Dim S As usrBuildPartyBlock = sender
        Dim B As GCA5Engine.GMConsoleItem = S.BlockData
        ' Unlinks the item from its control, which RefreshForm is about to dispose.
        B.CurrentControl = Nothing
        MyColumn.RemoveBlock(B)
        RefreshForm()
        RaiseEvent BuildChanged(Me)
    End Sub

    Private Sub BlockBuildChanged(ByVal sender As Object)
        ResizeContents()
        RaiseEvent BuildChanged(Me)
    End Sub

    Private Sub RefreshForm()
        If MyColumn Is Nothing Then Exit Sub
        If MyColumn.Blocks Is Nothing Then Exit Sub
        btnDeleteMe.Left = pnlHeader.Padding.Left
        ' The shift buttons are right-aligned inside the header's padding, with left placed just
        ' before right.
        btnShiftRight.Left = pnlHeader.Width - pnlHeader.Padding.Right - btnShiftRight.Width
        btnShiftLeft.Left = btnShiftRight.Left - btnShiftLeft.Width
        ' The current images are kept so they can be disposed once the new bitmaps replace them.
        Dim OldLeft As Image = btnShiftLeft.Image
        Dim OldRight As Image = btnShiftRight.Image
        ' Buttons wider than 24 pixels get the 24-pixel arrows; narrower ones get the 16-pixel
        ' arrows.
        If btnShiftLeft.Width > 24 Then
            btnShiftLeft.Image = New Bitmap(My.Resources.alpha_24_left)
        Else
            btnShiftLeft.Image = New Bitmap(My.Resources.alpha_16_left)
        End If
        If btnShiftRight.Width > 24 Then
            btnShiftRight.Image = New Bitmap(My.Resources.alpha_24_right)
        Else
            btnShiftRight.Image = New Bitmap(My.Resources.alpha_16_right)
        End If
        If OldLeft IsNot Nothing Then OldLeft.Dispose()
        If OldRight IsNot Nothing Then OldRight.Dispose()
        txtWidth.Text = MyColumn.MinimumWidth
        ' Focus is noted before the blocks are rebuilt and restored afterwards.
        Dim F As Control = Me.ActiveControl
        ' Takes a snapshot of the block controls so they can still be disposed after Clear empties
        ' the panel.
        Dim OldBlocks(Me.pnlContent.Controls.Count - 1) As Control
        Me.pnlContent.Controls.CopyTo(OldBlocks, 0)
        Me.pnlContent.Controls.Clear()
        For Each C As Control In OldBlocks
            C.Dispose()
        Next
        For Each B As GCA5Engine.GMConsoleItem In MyColumn.Blocks
            Dim UI As New usrBuildPartyBlock
            ' Each item is pointed at its new control before it is added, so AddBlock can focus
            ' it.
            B.CurrentControl = UI
            Me.pnlContent.Controls.Add(UI)
            UI.BlockData = B
            AddHandler UI.DeleteMe, AddressOf DeleteBlock
            AddHandler UI.BuildChanged, AddressOf BlockBuildChanged
        Next
        If F IsNot Nothing Then
            F.Focus()
        End If
    End Sub

    Private Sub ResizeContents()
        If MyColumn Is Nothing Then Exit Sub
        If MyColumn.Blocks Is Nothing Then Exit Sub
    End Sub

    Private Sub SetMinimumWidth()
        ' Val reads the leading number, so "120px" gives 120 and an empty box gives 0. The result
        ' is clamped to 0–999, so 1500 becomes 999. BuildChanged is raised only when the stored
        ' width actually changes.
        Dim NewWidth As Integer = Val(Me.txtWidth.Text)
        If NewWidth < 0 Then NewWidth = 0
        If NewWidth > 999 Then NewWidth = 999
        If NewWidth <> MyColumn.MinimumWidth Then
            MyColumn.MinimumWidth = NewWidth
            RaiseEvent BuildChanged(Me)
        End If
    End Sub

End Class
