''' <summary>
''' Edits an object's settings in a PropertyGrid. Each change raises ValueChanged with the edited
''' object, so the caller can show it at once; Canceled tells whether the dialog was left with OK.
''' </summary>
Public Class frmPropertyGrid

    Public Event ValueChanged(ByVal GridObject As Object)
    Public Property Canceled As Boolean = True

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
