''' <summary>
''' The splash screen of My.Application: the program name, its version and the copyright line,
''' shown while frmMain loads.
''' </summary>
Public Class frmSplash

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        lblTitle.Text = modConstants.ProgramName & vbNewLine & "Version " & My.Application.Info.Version.ToString
        lblCopyright.Text = My.Resources.ShortCopyrightMessage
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
