''' <summary>
''' A small "please wait" window shown (modeless, over its owner) while long work runs on the UI
''' thread. It paints itself as soon as it is shown, since the caller keeps the thread busy.
''' </summary>
Public Class frmWorking

    Private Sub frmWorking_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Not Me.Visible Then Exit Sub
        If Me.Owner IsNot Nothing Then
            Me.Location = New Point(Owner.Left + (Owner.Width - Width) \ 2, Owner.Top + (Owner.Height - Height) \ 2)
        End If
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Mono's Form ignores WM_CLOSE while another form is the active modal dialog, and the callers
    ''' close this window from inside modal dialogs; then it is disposed here, as Close does on Windows.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        MyBase.WndProc(m)
        If m.Msg = &H10 AndAlso Not IsDisposed Then Dispose()
    End Sub
End Class
