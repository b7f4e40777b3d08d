Partial Public Class frmMain
    ''' <summary>
    ''' Under Mono a form stays disabled after a dialog it showed ends by hiding itself, as this
    ''' program's dialogs end. Once the program is idle, the open forms are enabled again, except
    ''' those under a dialog that is still showing.
    ''' </summary>
    Private Sub EnableFormsAfterDialogs(ByVal sender As Object, ByVal e As EventArgs)
        Dim Top As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Modal AndAlso f.Visible)
        For Each f As Form In Application.OpenForms
            If Not f.Enabled AndAlso (Top Is Nothing OrElse f Is Top) Then f.Enabled = True
        Next
    End Sub

    Private Sub frmMain_Load_Dialogs(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        AddHandler Application.Idle, AddressOf EnableFormsAfterDialogs
    End Sub

    ''' <summary>
    ''' Under Mono a list box whose window was made while its parent had none stays outside that
    ''' parent and is never shown. Each list box below Parent is put back into its parent, in its place.
    ''' </summary>
    Private Shared Sub ReattachWindows(ByVal Parent As Control)
        For Each Child As Control In Parent.Controls.Cast(Of Control)().ToList()
            If TypeOf Child Is ListBox AndAlso Child.IsHandleCreated Then
                Dim Index As Integer = Parent.Controls.GetChildIndex(Child)
                Parent.Controls.Remove(Child)
                Parent.Controls.Add(Child)
                Parent.Controls.SetChildIndex(Child, Index)
            End If
            ReattachWindows(Child)
        Next
    End Sub
End Class
