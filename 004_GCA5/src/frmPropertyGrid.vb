''' <summary>
''' Edits an object's settings in a PropertyGrid. Each change raises ValueChanged with the edited
''' object, so the caller can show it at once; Canceled tells whether the dialog was left with OK.
''' </summary>
Public Class frmPropertyGrid
    Inherits Form

    Public Event ValueChanged(ByVal GridObject As Object)
    Public Property Canceled As Boolean = True

    Friend WithEvents PropertyGrid As New PropertyGrid With {.Dock = DockStyle.Fill}
    Friend WithEvents pnlButtons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .AutoSize = True}
    Friend WithEvents btnCancel As New Button With {.Text = "&Cancel", .DialogResult = DialogResult.Cancel}
    Friend WithEvents btnOK As New Button With {.Text = "&OK"}

    Public Sub New()
        Me.Text = "Settings"
        Me.ClientSize = New Size(380, 460)
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ShowInTaskbar = False
        pnlButtons.Controls.AddRange(New Control() {btnCancel, btnOK})
        Me.Controls.Add(PropertyGrid)
        Me.Controls.Add(pnlButtons)
        Me.AcceptButton = btnOK
        Me.CancelButton = btnCancel
    End Sub

    Private Sub PropertyGrid_PropertyValueChanged(ByVal s As Object, ByVal e As PropertyValueChangedEventArgs) Handles PropertyGrid.PropertyValueChanged
        RaiseEvent ValueChanged(PropertyGrid.SelectedObject)
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        Canceled = False
        Me.Hide()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        Canceled = True
        Me.Hide()
    End Sub
End Class
