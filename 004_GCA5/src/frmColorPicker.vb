''' <summary>
''' A small color picker shown where the caller places it: a grid of swatches (MiserColorSwatchBox,
''' kept open) with OK and Cancel. Color is the color in and out; Canceled is True unless OK was used.
''' </summary>
Public Class frmColorPicker
    Inherits Form

    Public Property Canceled As Boolean = True

    Friend WithEvents Swatches As New MiserColorSwatchBox With {.Dock = DockStyle.Top, .Width = 180}
    Friend WithEvents pnlButtons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .AutoSize = True}
    Friend WithEvents btnCancel As New Button With {.Text = "&Cancel", .DialogResult = DialogResult.Cancel}
    Friend WithEvents btnOK As New Button With {.Text = "&OK"}

    Public Sub New()
        Me.Text = "Color"
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.StartPosition = FormStartPosition.Manual
        Me.ShowInTaskbar = False
        pnlButtons.Controls.AddRange(New Control() {btnCancel, btnOK})
        Me.Controls.Add(Swatches)
        Me.Controls.Add(pnlButtons)
        Swatches.IsExpanded = True
        Me.ClientSize = New Size(190, Swatches.Height + 40)
        Me.AcceptButton = btnOK
        Me.CancelButton = btnCancel
    End Sub

    Public Property Color() As Color
        Get
            Return Swatches.Color
        End Get
        Set(ByVal value As Color)
            Swatches.Color = value
        End Set
    End Property

    Private Sub Swatches_ColorChanged(ByVal NewColor As Color) Handles Swatches.ColorChanged
        ' A picked swatch is the answer; keep the grid open for another pick.
        Swatches.IsExpanded = True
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
