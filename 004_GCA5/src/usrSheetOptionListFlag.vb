''' <summary>
''' A Windows Forms user control that edits a SheetOption whose Value is a bit mask over the
''' option's List, where item i stands for bit 2^i, for up to 64 items. Assigning SheetOption copies
''' Value into MyCurValue and rebuilds the checked list from those bits. Checking an item, or
''' pressing the All or None button, writes a new mask back to the option's Value and raises
''' ValueChanged. The Loading flag stops ItemCheck from changing the value while the list is
''' rebuilt. The control's height is recomputed from the measured prompt whenever the prompt text,
''' font or size changes, and the prompt is painted by hand with the shared StringFormat tf.
''' </summary>
Public Class usrSheetOptionListFlag
    Implements Interfaces.ISheetOptionControl

    Dim MyOption As New GCA5Engine.SheetOption
    ''' <summary>
    ''' Shared by SetHeight and lblPrompt_Paint, so the prompt is measured and drawn with the same
    ''' flags and wraps the same way in both.
    ''' </summary>
    Dim tf As New StringFormat

    Public Event ValueChanged(ByVal sender As GCA5.Interfaces.ISheetOptionControl) Implements GCA5.Interfaces.ISheetOptionControl.ValueChanged
    Public Property SheetOption As GCA5Engine.SheetOption Implements GCA5.Interfaces.ISheetOptionControl.SheetOption
        Get
            Return MyOption
        End Get
        Set(ByVal value As GCA5Engine.SheetOption)
            MyOption = value
            MyCurValue = CULng(MyOption.Value)
            UpdateDisplay()
        End Set
    End Property

    ''' <summary>
    ''' Both arrays are resized to the list's upper bound whenever the list is rebuilt, and
    ''' FlagValues(i) holds 2^i for item i.
    ''' </summary>
    Dim Flags(0) As Boolean
    Dim FlagValues(0) As ULong
    ''' <summary>
    ''' True only while items are being re-added, so any ItemCheck events raised during the rebuild
    ''' leave the value alone.
    ''' </summary>
    Dim Loading As Boolean = False
    Dim MyCurValue As ULong = 0

    Private Sub CheckedList_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles CheckedList.ItemCheck
        If Loading Then Exit Sub
        If e.NewValue = CheckState.Checked Then
            Flags(e.Index) = True
            ' Adds the item's bit to the option's current Value; for example, with Value 5 (items
            ' 0 and 2 checked), checking item 1 gives 5 + 2 = 7.
            MyCurValue = MyOption.Value + FlagValues(e.Index)
            MyOption.Value = MyCurValue
        Else
            Flags(e.Index) = False
            ' Subtracts the item's bit; for example, unchecking item 2 from 7 gives 7 - 4 = 3.
            MyCurValue = MyOption.Value - FlagValues(e.Index)
            MyOption.Value = MyCurValue
        End If

        RaiseEvent ValueChanged(Me)
    End Sub

    Private Sub lblPrompt_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblPrompt.TextChanged
        SetHeight()
    End Sub

    Private Sub usrSheetOptionListFlag_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        SetHeight()
    End Sub

    Private Sub usrSheetOptionListFlag_BackColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.BackColorChanged
        pnlBackground.BackColor = Me.BackColor
        lblPrompt.BackColor = Me.BackColor
    End Sub

    Private Sub usrSheetOptionListFlag_ForeColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.ForeColorChanged
        pnlBackground.ForeColor = Me.ForeColor
        lblPrompt.ForeColor = Me.ForeColor
        lblPrompt.Refresh()
    End Sub

    Private Sub usrSheetOptionListFlag_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.FontChanged
        lblPrompt.Font = Me.Font
        SetHeight()
    End Sub

    Private Sub RefreshDisplay()
        lblPrompt.Text = Me.MyOption.UserPrompt
    End Sub

    Private Sub UpdateDisplay()
        Me.BackColor = MyOption.DisplayFormat.BackColor
        Me.ForeColor = MyOption.DisplayFormat.ForeColor
        Me.BorderStyle = MyOption.DisplayFormat.BorderStyle

        ' ReDim without Preserve resets every flag to False, so only the bits set in MyCurValue
        ' end up checked.
        ReDim Flags(UBound(MyOption.List))
        ReDim FlagValues(UBound(MyOption.List))

        Loading = True
        CheckedList.BeginUpdate()
        CheckedList.Items.Clear()
        For i As Integer = 0 To UBound(MyOption.List)
            ' A ULong has 64 bits, so items after index 63 are not added to the list.
            If i > 63 Then Exit For
            ' The Double result of 2 ^ i is converted to ULong; for example, i = 3 gives 8.
            FlagValues(i) = (2 ^ i)
            ' Any nonzero And result counts as True; for example, 5 And 4 = 4, so item 2 is
            ' checked.
            If (MyCurValue And FlagValues(i)) Then
                Flags(i) = True
            End If
            CheckedList.Items.Add(MyOption.List(i), Flags(i))
        Next
        CheckedList.EndUpdate()
        Loading = False

        RefreshDisplay()
    End Sub

    Private Sub SetHeight()
        ' Sets the height of this control based on the text
        Dim g As System.Drawing.Graphics = lblPrompt.CreateGraphics
        Dim lblHeight As Integer
        Dim StringHeight As Single
        Dim MyLines As Integer
        Dim NewHeight As Integer = 0

        ' Measures one line of text, using letters with both an ascender and a descender, to get
        ' the line height.
        StringHeight = g.MeasureString("Xj", _
                            lblPrompt.Font, _
                            lblPrompt.Width, _
                            tf).Height()

        ' Initialize the heights based on the letters
        Dim PromptSize As SizeF = g.MeasureString(MyOption.UserPrompt, _
                            lblPrompt.Font, _
                            lblPrompt.Width, _
                            tf)
        lblHeight = Int(PromptSize.Height()) + 1
        ' Rounds the prompt height to a whole number of lines; for example, a height of 44.6 with
        ' a 15-pixel line gives 3 lines, so lblHeight becomes 45.
        MyLines = Math.Round(PromptSize.Height() / StringHeight, 0, MidpointRounding.AwayFromZero)

        lblHeight = MyLines * StringHeight

        NewHeight = lblHeight + lblPrompt.Top
        ' The height is set by whichever ends lower, the prompt or the checked list.
        If NewHeight < CheckedList.Top + CheckedList.Height Then NewHeight = CheckedList.Top + CheckedList.Height
        g.Dispose()

        ' Add the height of other controls on the form
        NewHeight = NewHeight + btnGeneralAll.Height + 6

        Me.ClientSize = New System.Drawing.Size(Me.ClientSize.Width, NewHeight + pnlBackground.Top + pnlBackground.Margin.Bottom)
        RefreshDisplay()
    End Sub

    Private Sub lblPrompt_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles lblPrompt.Paint
        Dim MyG As Graphics
        Dim mybs As New SolidBrush(MyOption.DisplayFormat.ForeColor)
        Dim r As SizeF
        MyG = e.Graphics
        ' Clears to the label's back colour before drawing the prompt in the option's own fore
        ' colour.
        MyG.Clear(lblPrompt.BackColor)

        With MyG
            r = .MeasureString(Me.MyOption.UserPrompt, _
                            lblPrompt.Font, _
                            lblPrompt.Width, _
                            tf)
            .DrawString(Me.MyOption.UserPrompt, _
                                lblPrompt.Font, mybs, New RectangleF(New PointF(0, 0), New SizeF(lblPrompt.Width, r.Height)), tf)
        End With
        mybs.Dispose()
    End Sub

    Public Sub New()


        ' This call is required by the designer.
        InitializeComponent()


        tf.Alignment = StringAlignment.Near
        tf.LineAlignment = StringAlignment.Near
        Dim tm As StringFormatFlags = StringFormatFlags.FitBlackBox
        tm = tm Or StringFormatFlags.MeasureTrailingSpaces
        tf.FormatFlags = tm

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub btnGeneralAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGeneralAll.Click
        ReDim Flags(UBound(MyOption.List))
        ReDim FlagValues(UBound(MyOption.List))
        ' Starts the mask at zero and then adds every bit; for example, three items give 1 + 2 + 4
        ' = 7.
        MyCurValue = 0

        Loading = True
        CheckedList.BeginUpdate()
        CheckedList.Items.Clear()
        For i As Integer = 0 To UBound(MyOption.List)
            If i > 63 Then Exit For
            FlagValues(i) = (2 ^ i)
            Flags(i) = True
            MyCurValue += FlagValues(i)
            CheckedList.Items.Add(MyOption.List(i), Flags(i))
        Next
        CheckedList.EndUpdate()
        Loading = False

        MyOption.Value = MyCurValue
        RaiseEvent ValueChanged(Me)
    End Sub

    Private Sub btnGeneralNone_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGeneralNone.Click
        ReDim Flags(UBound(MyOption.List))
        ReDim FlagValues(UBound(MyOption.List))
        ' Sets the mask to zero and unchecks every item before storing the value and raising
        ' ValueChanged.
        MyCurValue = 0

        Loading = True
        CheckedList.BeginUpdate()
        CheckedList.Items.Clear()
        For i As Integer = 0 To UBound(MyOption.List)
            If i > 63 Then Exit For
            FlagValues(i) = (2 ^ i)
            Flags(i) = False
            CheckedList.Items.Add(MyOption.List(i), Flags(i))
        Next
        CheckedList.EndUpdate()
        Loading = False

        MyOption.Value = MyCurValue
        RaiseEvent ValueChanged(Me)
    End Sub
End Class
