''' <summary>Shows the program's credits (My.Resources.gca5_credits) with a Close button.</summary>
Public Class frmCredits

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        txtCredits.Text = My.Resources.gca5_credits
    End Sub
End Class
