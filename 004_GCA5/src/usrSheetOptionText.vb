''' <summary>
''' A user control that shows one sheet option as a wrapped prompt beside a text box, for use
''' through ISheetOptionControl. Assigning SheetOption applies the option's colors and border, then
''' loads its prompt and value. Each text edit is copied into the option's Value and raises
''' ValueChanged. Changes to the prompt, size or font recompute the height, so the whole prompt and
''' the text box fit. The prompt is painted by hand with the same StringFormat used to measure it.
''' </summary>
Public Class usrSheetOptionText
    Implements [GCA5].Interfaces.ISheetOptionControl

    Public Event ValueChanged(ByVal sender As GCA5.Interfaces.ISheetOptionControl) Implements GCA5.Interfaces.ISheetOptionControl.ValueChanged
    Private MyOption As New GCA5Engine.SheetOption
    ''' <summary>
    ''' Shared by SetHeight and lblPrompt_Paint, so the measured height and the drawn text use the
    ''' same layout rules.
    ''' </summary>
    Private tf As New Drawing.StringFormat

    Public Property SheetOption() As GCA5Engine.SheetOption Implements GCA5.Interfaces.ISheetOptionControl.SheetOption
        Get
            Return MyOption
        End Get
        Set(ByVal value As GCA5Engine.SheetOption)
            MyOption = value
            ' The color assignments in UpdateDisplay fire the BackColorChanged and
            ' ForeColorChanged handlers, which pass the colors on to the panel and the label.
            UpdateDisplay()
        End Set
    End Property

    Private Sub txtText_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtText.TextChanged
        ' This also runs when RefreshDisplay loads a different value, so ValueChanged can fire
        ' without the user typing.
        MyOption.Value = txtText.Text
        RaiseEvent ValueChanged(Me)
    End Sub
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        tf.Alignment = Drawing.StringAlignment.Near
        tf.LineAlignment = Drawing.StringAlignment.Near
        ' FitBlackBox lets glyphs overhang the layout box, and MeasureTrailingSpaces counts
        ' trailing spaces when measuring.
        tf.FormatFlags = Drawing.StringFormatFlags.FitBlackBox Or Drawing.StringFormatFlags.MeasureTrailingSpaces

    End Sub

    Private Sub lblPrompt_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblPrompt.TextChanged
        SetHeight()

    End Sub

    Private Sub usrSheetOptionText_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        SetHeight()
    End Sub

    Private Sub usrSheetOptionText_BackColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.BackColorChanged
        pnlBackground.BackColor = Me.BackColor
        lblPrompt.BackColor = Me.BackColor
    End Sub

    Private Sub usrSheetOptionText_ForeColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ForeColorChanged
        pnlBackground.ForeColor = Me.ForeColor
        lblPrompt.ForeColor = Me.ForeColor
        lblPrompt.Refresh()
    End Sub

    Private Sub usrSheetOptionText_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.FontChanged
        lblPrompt.Font = Me.Font
        SetHeight()
    End Sub

    Private Sub RefreshDisplay()
        lblPrompt.Text = MyOption.UserPrompt
        txtText.Text = MyOption.Value.ToString

    End Sub
    Private Sub UpdateDisplay()

        Me.ForeColor = MyOption.DisplayFormat.ForeColor
        Me.BackColor = MyOption.DisplayFormat.BackColor
        Me.BorderStyle = MyOption.DisplayFormat.BorderStyle
        RefreshDisplay()
    End Sub

    Private Sub SetHeight()
        Dim OneLine As Integer, OneLineF As Single, TextHeight As Integer, g As Drawing.Graphics
        Dim TextSize As Drawing.SizeF
        Dim CurrentHeight As Integer = 0
        g = lblPrompt.CreateGraphics

        OneLineF = g.MeasureString("Xj", lblPrompt.Font, lblPrompt.Width, tf).Height
        TextSize = g.MeasureString(MyOption.UserPrompt, lblPrompt.Font, lblPrompt.Width, tf)
        ' This value is overwritten two lines down.
        OneLine = Int(TextSize.Height) + 1
        ' Rounds to a whole line count. For example, a 31 px prompt with 15 px lines gives 2.07,
        ' which rounds to 2 lines, or 30 px.
        TextHeight = Math.Round(TextSize.Height / OneLineF, 0, MidpointRounding.AwayFromZero)
        OneLine = TextHeight * OneLineF
        ' Adds the label's top offset. The If below then raises the height to the text box's
        ' bottom edge if that is lower.
        CurrentHeight = OneLine + lblPrompt.Top
        'Ensure that the txtbox that is displayed to the right is also visible
        If CurrentHeight < (txtText.Top + txtText.Height) Then CurrentHeight = (txtText.Top + txtText.Height)
        g.Dispose()
        ' The panel's top offset and bottom margin are added so the content is not clipped.
        Me.ClientSize = New System.Drawing.Size(ClientSize.Width, CurrentHeight + pnlBackground.Top + pnlBackground.Margin.Bottom)
        RefreshDisplay()
    End Sub

    Private Sub lblPrompt_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles lblPrompt.Paint
        Dim g As Drawing.Graphics = e.Graphics
        Dim BackColorBrush As New Drawing.SolidBrush(MyOption.DisplayFormat.ForeColor)
        ' The label is painted by hand, so its background must be cleared first.
        g.Clear(lblPrompt.BackColor)

        Dim textbounds As Drawing.SizeF = g.MeasureString(MyOption.UserPrompt, lblPrompt.Font, lblPrompt.Width, tf)
        Dim rect As New Drawing.RectangleF(New Drawing.PointF(0, 0), New Drawing.SizeF(lblPrompt.Width, textbounds.Height))

        g.DrawString(MyOption.UserPrompt, lblPrompt.Font, BackColorBrush, rect, tf)
        BackColorBrush.Dispose()
    End Sub
End Class
