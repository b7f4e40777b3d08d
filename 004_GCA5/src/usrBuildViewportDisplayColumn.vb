''' <summary>
''' Edits one viewport display column: the DisplayColumn setter stores the column object, and
''' RefreshData copies its subhead, sort field, width text, tag, two flags and alignment into the
''' controls. Each control's change handler writes its value straight back to that same object and
''' raises ValueChanged, so the host sees every edit as it happens. The Refreshing flag shared by
''' these handlers keeps RefreshData's own control updates from being written back or reported. The
''' delete and shift buttons only raise events that carry this control, and the host decides what to
''' do with them. The control turns gold while it holds focus.
''' </summary>
Public Class usrBuildViewportDisplayColumn
  ''' <summary>
  ''' True only while RefreshData is filling the controls; every change handler exits early while it
  ''' is set.
  ''' </summary>
  Private Refreshing As Boolean = False
  Private MyColumn As GCA5Engine.TraitViewportDisplayColumn
  Public Event DeleteMe(ByVal sender As Object)
  Public Event ShiftColumnLeft(ByVal sender As Object)
  Public Event ShiftColumnRight(ByVal sender As Object)
  Public Event ValueChanged(ByVal sender As Object)

  Public Sub New()
    InitializeComponent()
  End Sub

  Public Property DisplayColumn() As GCA5Engine.TraitViewportDisplayColumn
    Set(ByVal value As GCA5Engine.TraitViewportDisplayColumn)
      ' RefreshData reads the new object's members at once, so the value assigned here must not be
      ' Nothing.
      MyColumn = value
      RefreshData()
    End Set
    Get
      Return MyColumn
    End Get
  End Property

  Private Sub btnDeleteMe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteMe.Click
    RaiseEvent DeleteMe(Me)
  End Sub

  Private Sub btnShiftLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShiftLeft.Click
    RaiseEvent ShiftColumnLeft(Me)
  End Sub

  Private Sub btnShiftRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShiftRight.Click
    RaiseEvent ShiftColumnRight(Me)
  End Sub

  Private Sub usrBuildViewportDisplayColumn_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Enter
    Me.BackColor = Color.Gold
  End Sub

  Private Sub usrBuildViewportDisplayColumn_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave
    ' Assigning Nothing resets BackColor to empty, so the control shows its parent's colour again.
    Me.BackColor = Nothing
  End Sub

  Private Sub txtSubhead_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSubhead.TextChanged
    ' Without this check, each assignment in RefreshData would write the same value back to
    ' MyColumn and raise ValueChanged.
    If Refreshing Then Exit Sub
    MyColumn.Subhead = txtSubhead.Text
    RaiseEvent ValueChanged(Me)
  End Sub

  Private Sub txtSortField_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSortField.TextChanged
    If Refreshing Then Exit Sub
    MyColumn.SortField = txtSortField.Text
    RaiseEvent ValueChanged(Me)
  End Sub

  Private Sub txtWidth_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtWidth.TextChanged
    If Refreshing Then Exit Sub
    MyColumn.WidthText = txtWidth.Text
    RaiseEvent ValueChanged(Me)
  End Sub

  Private Sub cmbAlignment_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbAlignment.SelectedIndexChanged
    If Refreshing Then Exit Sub
    ' An index of -1 means no item is selected, and casting it would give no valid alignment.
    If cmbAlignment.SelectedIndex < 0 Then Exit Sub
    ' The item order matches StringAlignment's values: index 0 is Near, 1 is Center and 2 is Far,
    ' so picking index 2 stores Far.
    MyColumn.Alignment = CType(cmbAlignment.SelectedIndex, System.Drawing.StringAlignment)
    RaiseEvent ValueChanged(Me)
  End Sub

  Private Sub txtTag_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTag.TextChanged
    If Refreshing Then Exit Sub
    MyColumn.Tag = txtTag.Text
    RaiseEvent ValueChanged(Me)
  End Sub

  Private Sub chkSortIsNumeric_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSortIsNumeric.CheckedChanged
    If Refreshing Then Exit Sub
    If chkSortIsNumeric.Checked Then
      MyColumn.SortFieldIsNumeric = True
    Else
      MyColumn.SortFieldIsNumeric = False
    End If
    RaiseEvent ValueChanged(Me)
  End Sub

  Private Sub chkTagIsFormatted_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkTagIsFormatted.CheckedChanged
    If Refreshing Then Exit Sub
    If chkTagIsFormatted.Checked Then
      MyColumn.TagIsFormatted = True
    Else
      MyColumn.TagIsFormatted = False
    End If
    RaiseEvent ValueChanged(Me)
  End Sub

  Public Sub RefreshData()
    Refreshing = True
    With MyColumn
      txtSubhead.Text = .Subhead
      txtSortField.Text = .SortField
      txtWidth.Text = .WidthText
      txtTag.Text = .Tag
      If .TagIsFormatted Then
        chkTagIsFormatted.Checked = True
      Else
        chkTagIsFormatted.Checked = False
      End If
      If .SortFieldIsNumeric Then
        chkSortIsNumeric.Checked = True
      Else
        chkSortIsNumeric.Checked = False
      End If
      ' Inverse of the cast in cmbAlignment_SelectedIndexChanged; Far, or any value other than
      ' Near or Center, lands on index 2.
      Select Case .Alignment
        Case Drawing.StringAlignment.Near
          cmbAlignment.SelectedIndex = 0
        Case Drawing.StringAlignment.Center
          cmbAlignment.SelectedIndex = 1
        Case Else
          cmbAlignment.SelectedIndex = 2
      End Select

    End With
    ' Cleared only after every control is set, so user edits from here on reach MyColumn.
    Refreshing = False
  End Sub

End Class
