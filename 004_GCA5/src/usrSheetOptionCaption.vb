' Shows a sheet option's prompt as a caption that takes no input, and sizes the control so the
' wrapped prompt fits. Assigning SheetOption copies the option's colors, border and prompt onto
' the control, then calls SetHeight. SetHeight measures the prompt with the shared StringFormat
' tf, resizes the control and puts the text into lblPrompt. Resize, font and label-text changes
' all lead back to SetHeight. lblPrompt's Paint handler draws the prompt itself with the same tf,
' so the drawn text matches the measured height.
Option Strict On
Option Explicit On

Public Class usrSheetOptionCaption
    Implements Interfaces.ISheetOptionControl
    Private MyOption As New GCA5Engine.SheetOption
    Private PromptText As String = ""
    ''' <summary>
    ''' Shared by SetHeight and lblPrompt_Paint so that measuring and drawing wrap the text the same
    ''' way; it is set up in New.
    ''' </summary>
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


    Private Sub lblPrompt_TextChanged(sender As Object, e As System.EventArgs) Handles lblPrompt.TextChanged
        Me.SetHeight()
    End Sub

    Private Sub usrSheetOptionCaption_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        Me.SetHeight()
    End Sub

    Private Sub usrSheetOptionCaption_BackColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.BackColorChanged
        pnlBackground.BackColor = Me.BackColor
        lblPrompt.BackColor = Me.BackColor
    End Sub

    Private Sub usrSheetOptionCaption_ForeColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ForeColorChanged
        pnlBackground.ForeColor = Me.ForeColor
        lblPrompt.ForeColor = Me.ForeColor
        lblPrompt.Refresh()
    End Sub

    Private Sub usrSheetOptionCaption_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.FontChanged
        lblPrompt.Font = Me.Font
        Me.SetHeight()
    End Sub

    Private Sub RefreshDisplay()
        lblPrompt.Text = PromptText

    End Sub

    Private Sub UpdateDisplay()
        Me.ForeColor = MyOption.DisplayFormat.ForeColor
        Me.BackColor = MyOption.DisplayFormat.BackColor
        Me.BorderStyle = MyOption.DisplayFormat.BorderStyle
        ' SetHeight measures and the label shows PromptText, not UserPrompt, so the ReplaceAll
        ' call on PromptText happens before any measuring.
        Me.PromptText = MyOption.UserPrompt
        GCA5Engine.modTools.ReplaceAll(Me.PromptText, "[p]", vbNewLine)
        ' CaptionLeadSpace pushes the label down, and SetHeight adds lblPrompt.Top to the height,
        ' so this space is counted in the control's size.
        Me.lblPrompt.Top = MyOption.DisplayFormat.CaptionLeadSpace + Me.lblPrompt.Margin.Top
        Me.SetHeight()
    End Sub

    Private Sub SetHeight()
        Dim g As Graphics = lblPrompt.CreateGraphics()
        Dim ideal_height As Integer
        Dim line_height As Single
        Dim line_count As Integer
        Dim alt_height As Integer = 0
        Dim controlSize As New SizeF

        ' One line's height comes from a sample with a capital and a descender, so it covers a
        ' full line box.
        controlSize = g.MeasureString("Xj", lblPrompt.Font, lblPrompt.Width, tf)
        line_height = controlSize.Height
        controlSize = g.MeasureString(PromptText, lblPrompt.Font, lblPrompt.Width, tf)

        ideal_height = CInt(Int(controlSize.Height) + 1)
        ' Rounding to whole lines keeps the label an exact multiple of one line: text measured at
        ' 47.6 with a 15.9 line gives 2.99, which rounds to 3 lines and a height of CInt(47.7) =
        ' 48.
        line_count = CInt(Math.Round(controlSize.Height / line_height, 0, MidpointRounding.AwayFromZero))
        ideal_height = CInt(line_count * line_height)
        alt_height = ideal_height + Me.lblPrompt.Top
        g.Dispose()

        ' CaptionFollowSpace adds room below the text. Changing ClientSize raises Resize, which
        ' runs SetHeight again, and this stops once the computed size equals the current one.
        Me.ClientSize = New Size((ClientSize.Width), alt_height + Me.pnlBackground.Top + Me.pnlBackground.Margin.Bottom + MyOption.DisplayFormat.CaptionFollowSpace)
        Me.lblPrompt.Height = ideal_height

        Me.RefreshDisplay()
    End Sub

    Private Sub lblPrompt_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles lblPrompt.Paint
        Dim g As Graphics = e.Graphics
        Dim gsize As SizeF = g.MeasureString(PromptText, lblPrompt.Font, lblPrompt.Width, tf)
        Dim labelbrush As New SolidBrush(MyOption.DisplayFormat.ForeColor)
        ' A transparent CaptionLocalBackColor means there is no caption-specific color, so the
        ' DisplayFormat background is used instead.
        If MyOption.DisplayFormat.CaptionLocalBackColor = Color.Transparent Then
            g.Clear(MyOption.DisplayFormat.BackColor)
        Else
            g.Clear(MyOption.DisplayFormat.CaptionLocalBackColor)
        End If
        g.DrawString(PromptText, lblPrompt.Font, labelbrush, New RectangleF(New PointF(0, 0), New SizeF(CSng(lblPrompt.Width), gsize.Height)), tf)
        labelbrush.Dispose()
    End Sub
End Class
