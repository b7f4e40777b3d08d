Partial Public Class usrProtectionPart

    ''' <summary>
    ''' Re-measures the title for the current part and font, then repaints the content. Does nothing
    ''' until a body part is assigned, and ignores calls made while it runs.
    ''' </summary>
    Private Sub RefreshDisplay()
        If MyBodyPart Is Nothing OrElse Refreshing Then Exit Sub
        Refreshing = True
        SetTitleHeight()
        pnlContent.Invalidate()
        Refreshing = False
    End Sub

    ''' <summary>
    ''' A left press on the content starts a click, which MouseMove turns into a drag of the part once
    ''' the mouse passes the system drag size; the press point is what the drag measures against.
    ''' </summary>
    Private Sub pnlContent_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlContent.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            m_MouseDown = True
            m_MouseClicking = True
            m_MousePoint = e.Location
        End If
    End Sub

    ''' <summary>
    ''' A left press on the border (where pnlContent doesn't cover) starts a resize, which MouseMove
    ''' begins once the mouse passes the system drag size; MouseUp ends it.
    ''' </summary>
    Private Sub usrProtectionPart_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            m_MouseDown = True
            m_MousePoint = e.Location
        End If
    End Sub

End Class
