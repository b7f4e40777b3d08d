' Lets the user pick a color for a sheet option, with the option's prompt wrapped beside a color
' picker. Assigning SheetOption applies the display colors and border, then loads the prompt and
' the current color. A color chosen in usrColorPicker is written into the option's Value and
' announced through ValueChanged. SetHeight measures the prompt with the shared StringFormat tf
' and makes the control tall enough for both the text and the picker. lblPrompt's Paint handler
' draws the prompt with that same tf.
Option Strict On
Option Explicit On

Public Class usrSheetOptionColor
    Implements Interfaces.ISheetOptionControl
    Private MyOption As New GCA5Engine.SheetOption
    Private tf As New StringFormat

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        tf.Alignment = StringAlignment.Near
        tf.LineAlignment = StringAlignment.Near
        tf.FormatFlags = StringFormatFlags.FitBlackBox Or StringFormatFlags.MeasureTrailingSpaces

    End Sub

    Public Event ValueChanged(ByVal sender As Interfaces.ISheetOptionControl) Implements Interfaces.ISheetOptionControl.ValueChanged

    Public Property SheetOption() As GCA5Engine.SheetOption Implements Interfaces.ISheetOptionControl.SheetOption
        Get
            Return MyOption
        End Get
        Set(value As GCA5Engine.SheetOption)
            MyOption = value
            Me.UpdateDisplay()
        End Set
    End Property

    ''' <summary>
    ''' The option object is changed in place, so a listener gets the new color by reading the
    ''' sender's SheetOption.Value.
    ''' </summary>
    Private Sub usrColorPicker_ColorChanged(ByVal NewColor As System.Drawing.Color) Handles usrColorPicker.ColorChanged
        MyOption.Value = NewColor
        RaiseEvent ValueChanged(Me)
    End Sub

    Private Sub lblPrompt_TextChanged(sender As Object, e As System.EventArgs) Handles lblPrompt.TextChanged
        Me.SetHeight()
    End Sub

    Private Sub usrSheetOptionColor_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        Me.SetHeight()
    End Sub

    Private Sub usrSheetOptionColor_BackColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.BackColorChanged
        pnlBackground.BackColor = Me.BackColor
        lblPrompt.BackColor = Me.BackColor
    End Sub

    Private Sub usrSheetOptionColor_ForeColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ForeColorChanged
        pnlBackground.ForeColor = Me.ForeColor
        lblPrompt.ForeColor = Me.ForeColor
        lblPrompt.Refresh()
    End Sub

    Private Sub usrSheetOptionColor_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.FontChanged
        lblPrompt.Font = Me.Font
        Me.SetHeight()
    End Sub

    Private Sub RefreshDisplay()
        lblPrompt.Text = MyOption.UserPrompt
        Try
            ' Value is pushed into the picker only when it already holds a Color; any other value
            ' leaves the picker as it was.
            If TypeOf (MyOption.Value) Is Color Then usrColorPicker.Color = CType(MyOption.Value, Color)
        Catch e As Exception

        End Try
    End Sub

    Private Sub UpdateDisplay()
        Me.ForeColor = MyOption.DisplayFormat.ForeColor
        Me.BackColor = MyOption.DisplayFormat.BackColor
        Me.BorderStyle = MyOption.DisplayFormat.BorderStyle
        Me.RefreshDisplay()
    End Sub

    ''' <summary>
    ''' Sets the height of the control to best display the width 
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetHeight()
        Dim g As Graphics = lblPrompt.CreateGraphics()
        Dim ideal_height As Integer
        Dim line_height As Single
        Dim line_count As Integer
        Dim alt_height As Integer = 0
        Dim controlSize As New SizeF

        ' One line's height comes from measuring a capital and a descender at the label's width.
        controlSize = g.MeasureString("Xj", lblPrompt.Font, lblPrompt.Width, tf)
        line_height = controlSize.Height
        controlSize = g.MeasureString(MyOption.UserPrompt, lblPrompt.Font, lblPrompt.Width, tf)

        ideal_height = CInt(Int(controlSize.Height) + 1)
        ' Height is kept to whole lines: text measured at 31.5 with a 15.9 line gives 1.98, which
        ' rounds to 2 lines and CInt(31.8) = 32.
        line_count = CInt(Math.Round(controlSize.Height / line_height, 0, MidpointRounding.AwayFromZero))
        ideal_height = CInt(line_count * line_height)
        alt_height = ideal_height + Me.lblPrompt.Top
        ' The picker may be taller than a short prompt, so the lower of the two bottom edges sets
        ' the height and the picker is not clipped.
        alt_height = Math.Max(alt_height, Me.usrColorPicker.Top + Me.usrColorPicker.Height)
        g.Dispose()

        ' Setting ClientSize raises Resize, which calls SetHeight again until the size stops
        ' changing.
        Me.ClientSize = New Size((ClientSize.Width), alt_height + Me.pnlBackground.Top + Me.pnlBackground.Margin.Bottom)
        Me.RefreshDisplay()
    End Sub

    Private Sub lblPrompt_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles lblPrompt.Paint
        Dim g As Graphics = e.Graphics
        Dim gsize As SizeF = g.MeasureString(MyOption.UserPrompt, lblPrompt.Font, lblPrompt.Width, tf)
        Dim labelbrush As New SolidBrush(MyOption.DisplayFormat.ForeColor)
        g.Clear(lblPrompt.BackColor)
        g.DrawString(MyOption.UserPrompt, lblPrompt.Font, labelbrush, New RectangleF(New PointF(0, 0), New SizeF(CSng(lblPrompt.Width), gsize.Height)), tf)
        labelbrush.Dispose()
    End Sub
End Class
