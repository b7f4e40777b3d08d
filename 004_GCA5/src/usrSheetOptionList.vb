' A user control that edits a sheet option by choosing from a drop-down list, with the option's
' prompt drawn wrapped in a label beside it. Assigning SheetOption copies the option's colours and
' border onto the control, refills the combo box and selects the current value. Picking an item
' writes back either the index or the item text, depending on AsListNumber, and then raises
' ValueChanged. The control's height is recalculated when the prompt, the font or the size
' changes. AsListNumber should be set before SheetOption, because the list is only filled when an
' option is assigned.
Option Explicit On
Imports GCA5.Interfaces
Public Class usrSheetOptionList
    Implements ISheetOptionControl

    Private MyOption As New GCA5Engine.SheetOption

    ''' <summary>
    ''' SetHeight uses this format to measure the prompt and lblPrompt_Paint uses it to draw, so the
    ''' measured height matches the drawn text.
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

    Public Event ValueChanged(ByVal sender As ISheetOptionControl) Implements ISheetOptionControl.ValueChanged


    Public Property SheetOption() As GCA5Engine.SheetOption Implements ISheetOptionControl.SheetOption
        Get
            Return MyOption
        End Get
        Set(ByVal value As GCA5Engine.SheetOption)
            MyOption = value
            ' Later changes to the option object appear only after it is assigned again.
            UpdateDisplay()
        End Set
    End Property

    Private Sub cmbList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbList.SelectedIndexChanged
        ' Setting SelectedIndex in UpdateDisplay also runs this handler, so assigning an option
        ' writes its value back and raises ValueChanged.
        If AsListNumber Then
            MyOption.Value = cmbList.SelectedIndex
        Else
            MyOption.Value = cmbList.SelectedItem
        End If
        RaiseEvent ValueChanged(Me)
    End Sub

    Private Sub lblPrompt_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblPrompt.TextChanged
        SetHeight()
    End Sub


    Private Sub usrSheetOptionList_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        SetHeight()
    End Sub

    Private Sub usrSheetOptionList_BackColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.BackColorChanged
        pnlBackground.BackColor = Me.BackColor
        lblPrompt.BackColor = Me.BackColor
    End Sub

    Private Sub usrSheetOptionList_ForeColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ForeColorChanged
        pnlBackground.ForeColor = Me.ForeColor
        lblPrompt.ForeColor = Me.ForeColor
        lblPrompt.Refresh()
    End Sub

    Private Sub usrSheetOptionList_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.FontChanged
        lblPrompt.Font = Me.Font
        SetHeight()
    End Sub

    Private Sub RefreshDisplay()
        ' Changing the text raises TextChanged, which runs SetHeight, which calls back here. The
        ' second call sets identical text and raises no event, so the cycle stops.
        lblPrompt.Text = MyOption.UserPrompt
    End Sub

    Private Sub UpdateDisplay()
        Me.ForeColor = MyOption.DisplayFormat.ForeColor
        Me.BackColor = MyOption.DisplayFormat.BackColor
        Me.BorderStyle = MyOption.DisplayFormat.BorderStyle

        cmbList.BeginUpdate()
        cmbList.Items.Clear()
        ' Stays 0 when no item matches, so the first item is selected.
        Dim sCurrent As Integer = 0

        If Me.AsListNumber Then
            If MyOption.List.Count > 0 Then
                For n As Integer = 0 To UBound(MyOption.List)
                    cmbList.Items.Add(MyOption.List(n))
                Next
                ' The stored value is used directly as a zero-based index and must lie within the
                ' list.
                cmbList.SelectedIndex = CType(MyOption.Value, Integer)
            End If
        Else
            'list by string
            If MyOption.List.Count > 0 AndAlso TypeOf MyOption.Value Is String Then
                For n As Integer = 0 To UBound(MyOption.List)
                    cmbList.Items.Add(MyOption.List(n))
                    ' The match ignores case, and the loop never exits early, so with duplicates
                    ' the last match wins.
                    If MyOption.List(n).ToLower = MyOption.Value.ToLower Then
                        sCurrent = n
                    End If
                Next
                cmbList.SelectedIndex = sCurrent
            End If
        End If
        cmbList.EndUpdate()
        RefreshDisplay()
    End Sub

    Private Sub SetHeight()
        Dim g As Graphics = Me.lblPrompt.CreateGraphics

        Dim iEffectiveHeight As Integer
        Dim iSingleLineHeight As Single
        Dim iDisplayLines As Integer
        Dim size As New SizeF
        Dim iHeight As Integer = 0
        ' "Xj" covers both ascender and descender, giving the height of one full line.
        size = g.MeasureString("Xj", lblPrompt.Font, lblPrompt.Width, tf)
        iSingleLineHeight = size.Height

        size = g.MeasureString(MyOption.UserPrompt, lblPrompt.Font, lblPrompt.Width, tf)
        iEffectiveHeight = CType(Int(size.Height) + 1, Integer)
        ' For example, a prompt measuring 40.6 with a line height of 13.2 gives 3.08, which rounds
        ' to 3 lines, and 3 × 13.2 gives a height of 39.
        iDisplayLines = CType(Math.Round(size.Height / iSingleLineHeight, 0, MidpointRounding.AwayFromZero), Integer)
        iEffectiveHeight = CType(iDisplayLines * iSingleLineHeight, Integer)

        iHeight = iEffectiveHeight + lblPrompt.Top

        'Adjust for height of combo box
        If iHeight < cmbList.Top + cmbList.Height Then
            iHeight = cmbList.Top + cmbList.Height
        End If
        g.Dispose()
        ' The resize from this line runs SetHeight again, which computes the same size, so no
        ' further resize follows.
        Me.ClientSize = New Size(Me.ClientSize.Width, iHeight + Me.pnlBackground.Top + Me.pnlBackground.Margin.Bottom)
        RefreshDisplay()
    End Sub

    Private Sub lblPrompt_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles lblPrompt.Paint
        'Draws the prompt wrapped to the width of the label

        Dim g As Graphics = e.Graphics
        Dim size As New SizeF
        Dim br1 As SolidBrush

        ' The brush uses the option's own foreground colour, not the label's ForeColor.
        br1 = New SolidBrush(MyOption.DisplayFormat.ForeColor)

        'Tidy up the image
        g.Clear(lblPrompt.BackColor)

        'Measure the text block
        size = g.MeasureString(MyOption.UserPrompt, lblPrompt.Font, lblPrompt.Width, tf)

        Dim rct As New RectangleF(New PointF(0, 0), New SizeF(CType(lblPrompt.Width, Single), size.Height))
        g.DrawString(MyOption.UserPrompt, lblPrompt.Font, br1, rct, tf)
        br1.Dispose()
    End Sub
    ''' <summary>
    ''' False means the option stores item text, and true means it stores the selected index.
    ''' </summary>
    Public Property AsListNumber() As Boolean = False
End Class
