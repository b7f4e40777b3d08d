' Presents one sheet option whose value is a font, with a prompt label, a label that shows the
' font's size and name, and a button that opens a font dialog. Assigning SheetOption applies the
' option's display format and refreshes both labels. A font chosen in the dialog is written back
' into the option before ValueChanged is raised. SetHeight and the prompt's Paint handler measure
' text with the same StringFormat, so the height reserved for the wrapped prompt matches the text
' that is drawn.
Imports GCA5Engine

Public Class usrSheetOptionFont
    Implements Interfaces.ISheetOptionControl

#Region "Variables"
    Private MyOption As New SheetOption
    ''' <summary>
    ''' Configured in the constructor and shared by SetHeight and lblPrompt_Paint.
    ''' </summary>
    Private tf As New StringFormat
#End Region

    Event ValueChanged(ByVal sender As Interfaces.ISheetOptionControl) Implements Interfaces.ISheetOptionControl.ValueChanged

    Public Property SheetOption() As SheetOption Implements Interfaces.ISheetOptionControl.SheetOption
        Get
            Return Me.MyOption
        End Get
        Set(ByVal value As SheetOption)
            MyOption = value
            UpdateDisplay()
        End Set
    End Property

    Private Sub btnFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFont.Click
        Dim FontChooser As New FontDialog

        FontChooser.ShowEffects = True
        FontChooser.FontMustExist = True
        FontChooser.AllowScriptChange = False
        FontChooser.AllowVectorFonts = False
        FontChooser.AllowSimulations = False
        ' The dialog opens on the current value. Any result other than Cancel accepts the returned
        ' font.
        FontChooser.Font = MyOption.Value
        Try
            If FontChooser.ShowDialog <> Windows.Forms.DialogResult.Cancel Then
                Try
                    MyOption.Value = FontChooser.Font
                Catch ex As Exception
                    Notify("An invalid font was somehow selected. The font selection was not changed.", Priority.Normal)
                End Try
            End If
        Catch ex As Exception
            Notify("The font selection dialog is a standard Microsoft dialog. Unfortunately, Microsoft has seen fit to display, and allow you to choose, fonts that do not actually satisfy the dialog's own requirements. Therefore, some fonts, such as the one you just chose, are not actually capable of being returned to the requesting program. As a result, it's not possible to know what font you just chose. The font selection for this option was set to 10pt Arial instead.", Priority.Normal)
            MyOption.Value = New Font("Arial", 10)
        End Try
        ' The display is refreshed and ValueChanged is raised on every path, Cancel included.
        FontChooser.Dispose()
        RefreshDisplay()
        RaiseEvent ValueChanged(Me)
    End Sub

    Private Sub lblPrompt_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblPrompt.TextChanged
        SetHeight()
    End Sub

    Private Sub usrSheetOptionFont_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        SetHeight()
    End Sub

    Private Sub usrSheetOptionFont_BackColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.BackColorChanged
        pnlBackground.BackColor = Me.BackColor
        lblPrompt.BackColor = Me.BackColor
    End Sub

    Private Sub usrSheetOptionFont_ForeColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ForeColorChanged
        pnlBackground.ForeColor = Me.ForeColor
        lblPrompt.ForeColor = Me.ForeColor
        lblPrompt.Refresh()
    End Sub

    Private Sub usrSheetOptionFont_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.FontChanged
        lblPrompt.Font = Me.Font
        SetHeight()
    End Sub

#Region "Functions"
    Private Sub RefreshDisplay()
        lblPrompt.Text = MyOption.UserPrompt
        Try
            If TypeOf MyOption.Value Is System.Drawing.Font Then
                Dim f As System.Drawing.Font = MyOption.Value
                ' The size is rounded to whole points, half away from zero, so 10.5pt Arial shows
                ' as "11pt Arial".
                lblFont.Text = CStr(Math.Round(f.SizeInPoints, 0, MidpointRounding.AwayFromZero)) & "pt " & f.Name
                ' The preview label is drawn in the chosen font itself.
                lblFont.Font = MyOption.Value
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub UpdateDisplay()
        Me.BackColor = MyOption.DisplayFormat.BackColor
        Me.ForeColor = MyOption.DisplayFormat.ForeColor
        Me.BorderStyle = MyOption.DisplayFormat.BorderStyle
        RefreshDisplay()
    End Sub

    Private Sub SetHeight()
        Dim oGraphics As System.Drawing.Graphics = lblPrompt.CreateGraphics
        Dim iTextHeight As Integer
        Dim sngLineHeight As Single
        Dim iNewLabelHeight As Integer
        Dim iNewControlHeight As Integer = 0

        ' The height of "Xj" gives one line's height, for example 15. If the wrapped prompt
        ' measures 44, then 44 / 15 = 2.93 rounds to 3 lines, giving 45 pixels of text plus
        ' lblPrompt.Top.
        sngLineHeight = oGraphics.MeasureString("Xj", lblPrompt.Font, lblPrompt.Width, tf).Height
        Dim oSize As SizeF = oGraphics.MeasureString(MyOption.UserPrompt, lblPrompt.Font, lblPrompt.Width, tf)
        iTextHeight = Int(oSize.Height) + 1
        iNewLabelHeight = Math.Round(oSize.Height / sngLineHeight, 0, MidpointRounding.AwayFromZero)
        iTextHeight = iNewLabelHeight * sngLineHeight
        iNewControlHeight = iTextHeight + lblPrompt.Top
        ' The control is never shorter than the bottom of lblFont, so the preview stays visible
        ' even with a short or empty prompt.
        If iNewControlHeight < lblFont.Top + lblFont.Height Then iNewControlHeight = lblFont.Top + lblFont.Height
        oGraphics.Dispose()
        ' Only the height changes; the width is kept.
        Me.ClientSize = New System.Drawing.Size(Me.ClientSize.Width, iNewControlHeight + pnlBackground.Top + pnlBackground.Margin.Bottom)
        RefreshDisplay()
    End Sub

#End Region

    Private Sub lblPrompt_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles lblPrompt.Paint
        With e.Graphics
            ' The prompt is drawn with the option's own fore color and tf, inside the label width
            ' and the measured height, so the wrapping matches what SetHeight reserved.
            Dim oTextBrush As New System.Drawing.SolidBrush(MyOption.DisplayFormat.ForeColor)
            .Clear(lblPrompt.BackColor)
            Dim oSize As SizeF = .MeasureString(MyOption.UserPrompt, lblPrompt.Font, lblPrompt.Width, tf)
            .DrawString(MyOption.UserPrompt, lblPrompt.Font, oTextBrush, New RectangleF(New PointF(0, 0), New SizeF(CType(lblPrompt.Width, Single), oSize.Height)), tf)
            oTextBrush.Dispose()
        End With

    End Sub

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        tf.Alignment = StringAlignment.Near
        ' Text is anchored top-left. FitBlackBox allows glyphs to overhang the layout box, and
        ' MeasureTrailingSpaces includes trailing spaces when text is measured.
        tf.LineAlignment = StringAlignment.Near
        tf.FormatFlags = StringFormatFlags.FitBlackBox Or StringFormatFlags.MeasureTrailingSpaces
    End Sub
End Class
