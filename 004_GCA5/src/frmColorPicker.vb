''' <summary>
''' A small color picker shown where the caller places it: a grid of swatches (MiserColorSwatchBox,
''' kept open) with OK and Cancel. Color is the color in and out; Canceled is True unless OK was used.
''' </summary>
Public Class frmColorPicker

    Public Property Canceled As Boolean = True

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' The form's height follows the open swatch grid.
        Swatches.IsExpanded = True
        Me.ClientSize = New Size(190, Swatches.Height + 40)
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
