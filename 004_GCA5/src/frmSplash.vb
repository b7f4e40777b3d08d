''' <summary>
''' The splash screen of My.Application: the program name, its version and the copyright line,
''' shown while frmMain loads.
''' </summary>
Public Class frmSplash
    Inherits System.Windows.Forms.Form

    Private lblTitle As New Label
    Private lblCopyright As New Label

    Public Sub New()
        FormBorderStyle = FormBorderStyle.None
        StartPosition = FormStartPosition.CenterScreen
        ShowInTaskbar = False
        BackColor = Color.White
        ClientSize = New Size(420, 140)
        lblTitle.Dock = DockStyle.Top
        lblTitle.Height = 70
        lblTitle.TextAlign = ContentAlignment.MiddleCenter
        lblTitle.Font = New Font(Font.FontFamily, 14, FontStyle.Bold)
        lblTitle.Text = modConstants.ProgramName & vbNewLine & "Version " & My.Application.Info.Version.ToString
        lblCopyright.Dock = DockStyle.Fill
        lblCopyright.TextAlign = ContentAlignment.MiddleCenter
        lblCopyright.Text = My.Resources.ShortCopyrightMessage
        Controls.Add(lblCopyright)
        Controls.Add(lblTitle)
    End Sub

    ''' <summary>Closes the splash, from any thread.</summary>
    Public Sub CloseForm()
        If InvokeRequired Then
            Invoke(New MethodInvoker(AddressOf CloseForm))
        Else
            Close()
        End If
    End Sub

End Class
