''' <summary>Shows the program's credits (My.Resources.gca5_credits) with a Close button.</summary>
Public Class frmCredits
    Inherits Form

    Friend WithEvents txtCredits As New TextBox With {.Dock = DockStyle.Fill, .Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Vertical, .BackColor = SystemColors.Window}
    Friend WithEvents btnClose As New Button With {.Text = "&Close", .Dock = DockStyle.Bottom, .DialogResult = DialogResult.OK}

    Public Sub New()
        Me.Text = "Credits"
        Me.ClientSize = New Size(420, 320)
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ShowInTaskbar = False
        Me.MinimizeBox = False
        txtCredits.Text = My.Resources.gca5_credits
        Me.Controls.Add(txtCredits)
        Me.Controls.Add(btnClose)
        Me.AcceptButton = btnClose
        Me.CancelButton = btnClose
    End Sub
End Class
