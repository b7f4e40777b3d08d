''' <summary>
''' A color picker: a swatch of the current color that, when clicked, expands to a grid of color
''' swatches (and a "More..." button for the color dialog). Picking a color collapses it again and
''' raises ColorChanged.
''' </summary>
Public Class MiserColorSwatchBox

    Public Delegate Sub ColorChangedEventHandler(ByVal NewColor As Color)
    ''' <summary>
    ''' Raised only from SetNewColor, so setting Color in code updates the swatch without raising
    ''' it.
    ''' </summary>
    Public Event ColorChanged As ColorChangedEventHandler

    Private Shared ReadOnly Swatches As Color() = {Color.Black, Color.DimGray, Color.Gray, Color.DarkGray, Color.Silver, Color.LightGray, Color.Gainsboro, Color.White,
        Color.DarkRed, Color.Red, Color.OrangeRed, Color.Orange, Color.Gold, Color.Yellow, Color.LightYellow, Color.Beige,
        Color.DarkGreen, Color.Green, Color.ForestGreen, Color.LimeGreen, Color.LightGreen, Color.Olive, Color.Teal, Color.Aquamarine,
        Color.Navy, Color.DarkBlue, Color.Blue, Color.RoyalBlue, Color.SteelBlue, Color.SkyBlue, Color.LightBlue, Color.AliceBlue,
        Color.Indigo, Color.Purple, Color.DarkViolet, Color.Magenta, Color.Orchid, Color.Plum, Color.Brown, Color.Tan}
    ''' <summary>
    ''' Each swatch button is 20 pixels wide with a 1-pixel margin on each side, 22 in all. This is
    ''' why ArrangeControls makes the grid at least Columns * 22 wide, enough for the 40 colors to
    ''' fall in rows of eight.
    ''' </summary>
    Private Const Columns As Integer = 8

    Private pColor As Color = Color.Black
    Private pExpanded As Boolean = False

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ' One swatch button per color, then the More button after them.
        For Each c As Color In Swatches
            ' The color is stored in Tag, so one shared handler can serve every swatch button.
            Dim b As New Button With {.FlatStyle = FlatStyle.Flat, .BackColor = c, .Size = New Size(20, 20), .Margin = New Padding(1), .Tag = c}
            AddHandler b.Click, AddressOf Swatch_Click
            pnlGrid.Controls.Add(b)
        Next
        ' Added after the loop so that More comes last in the grid's order.
        pnlGrid.Controls.Add(btnMore)
        ArrangeControls()
    End Sub

    Public Property Color() As Color
        Get
            Return pColor
        End Get
        Set(ByVal value As Color)
            pColor = value
            btnCurrent.BackColor = value
            ' Dark text goes on light colors and light text on dark ones, split at a brightness of
            ' 0.5.
            btnCurrent.ForeColor = If(value.GetBrightness > 0.5, Drawing.Color.Black, Drawing.Color.White)
            ' Named colors show their name. Other colors show their RGB value in hex with the
            ' alpha masked off, so ARGB FF102030 shows "#102030".
            btnCurrent.Text = If(value.IsNamedColor, value.Name, "#" & (value.ToArgb And &HFFFFFF).ToString("X6"))
        End Set
    End Property

    Public Property IsExpanded() As Boolean
        Get
            Return pExpanded
        End Get
        Set(ByVal value As Boolean)
            pExpanded = value
            ArrangeControls()
        End Set
    End Property

    Private Sub ArrangeControls()
        btnCurrent.Size = New Size(ClientSize.Width, 20)
        pnlGrid.Visible = pExpanded
        pnlGrid.Location = New Point(0, btnCurrent.Bottom + 2)
        ' Runs at construction, on every resize and on every expand change. The grid stays wide
        ' enough for eight swatches even when the control is narrower.
        pnlGrid.Width = Math.Max(ClientSize.Width, Columns * 22)
        ' The height is what the grid asks for at that width, so the grid grows by whole rows of
        ' swatches.
        pnlGrid.Height = pnlGrid.GetPreferredSize(New Size(pnlGrid.Width, 0)).Height
        Dim h As Integer = If(pExpanded, pnlGrid.Bottom, btnCurrent.Bottom)
        ' The guard matters because setting ClientSize raises Resize, which calls back here; once
        ' the height matches, the calls stop.
        If ClientSize.Height <> h Then ClientSize = New Size(ClientSize.Width, h)
    End Sub

    Private Sub SetNewColor(ByVal NewColor As Color)
        Me.Color = NewColor
        ' Collapses before raising the event, so handlers see the closed box already showing the
        ' new color.
        IsExpanded = False
        RaiseEvent ColorChanged(NewColor)
    End Sub

    Private Sub Swatch_Click(ByVal sender As Object, ByVal e As EventArgs)
        SetNewColor(CType(CType(sender, Button).Tag, Color))
    End Sub

    Private Sub btnCurrent_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCurrent.Click
        IsExpanded = Not pExpanded
    End Sub

    Private Sub btnMore_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnMore.Click
        Using dlg As New ColorDialog With {.Color = pColor, .FullOpen = True}
            ' Cancel leaves both the color and the expanded state as they were.
            If dlg.ShowDialog(Me) = DialogResult.OK Then SetNewColor(dlg.Color)
        End Using
    End Sub

    Private Sub MiserColorSwatchBox_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
        ArrangeControls()
    End Sub
End Class
