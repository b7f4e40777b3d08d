' A user control for editing a SheetOption whose Value is an array of booleans indexed in step
' with its List of item names, showing each item as a checkbox under a word-wrapped prompt.
' Assigning SheetOption copies colors, border and items into the child controls through
' UpdateDisplay. Ticking a box, or pressing the all or none button, writes into the option's Value
' array and raises ValueChanged. The Loading flag mutes the ItemCheck handler while the list is
' rebuilt. SetHeight sizes the control to the taller of the prompt text and the list, plus the
' button row.
Imports GCA5Engine
Imports GCA5.Interfaces

Public Class usrSheetOptionListArray
    Implements ISheetOptionControl

    Private MyOption As SheetOption = New SheetOption

    ''' <summary>
    ''' One format serves both measuring in SetHeight and drawing in lblPrompt_Paint, so the
    ''' measured height matches the painted text.
    ''' </summary>
    Private tf As New Drawing.StringFormat

    ''' <summary>
    ''' True while items are re-added, because adding a checked item can raise ItemCheck, which must
    ''' not write back or raise ValueChanged.
    ''' </summary>
    Private Loading As Boolean = False
    Public Event ValueChanged(ByVal Control As Interfaces.ISheetOptionControl) Implements Interfaces.ISheetOptionControl.ValueChanged

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        tf.Alignment = Drawing.StringAlignment.Near
        tf.LineAlignment = Drawing.StringAlignment.Near
        tf.FormatFlags = Drawing.StringFormatFlags.FitBlackBox Or Drawing.StringFormatFlags.MeasureTrailingSpaces
    End Sub

    Public Property SheetOption As SheetOption Implements Interfaces.ISheetOptionControl.SheetOption
        Get
            Return MyOption
        End Get
        Set(ByVal value As SheetOption)
            MyOption = value
            UpdateDisplay()

        End Set
    End Property

    Private Sub CheckedList_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles CheckedList.ItemCheck
        ' ItemCheck fires before the state changes, so e.NewValue is the state being applied;
        ' e.Index equals the array index because items are added in List order.
        If Loading Then Exit Sub
        If e.NewValue = CheckState.Checked Then
            MyOption.Value(e.Index) = True
        Else
            MyOption.Value(e.Index) = False
        End If

        RaiseEvent ValueChanged(Me)
    End Sub

    Private Sub lblPrompt_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblPrompt.TextChanged
        SetHeight()
    End Sub

    Private Sub usrSheetOptionListArray_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        SetHeight()
    End Sub

    Private Sub usrSheetOptionListArray_BackColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.BackColorChanged
        pnlBackground.BackColor = Me.BackColor
        lblPrompt.BackColor = Me.BackColor
    End Sub

    Private Sub usrSheetOptionListArray_ForeColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ForeColorChanged
        pnlBackground.ForeColor = Me.ForeColor
        lblPrompt.ForeColor = Me.ForeColor
        lblPrompt.Refresh()
    End Sub

    Private Sub usrSheetOptionListArray_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.FontChanged
        lblPrompt.Font = Me.Font
        SetHeight()
    End Sub

    Private Sub RefreshDisplay()
        lblPrompt.Text = MyOption.UserPrompt

    End Sub

    Private Sub UpdateDisplay()
        Dim i As Integer

        Me.BackColor = MyOption.DisplayFormat.BackColor
        Me.ForeColor = MyOption.DisplayFormat.ForeColor
        Me.BorderStyle = MyOption.DisplayFormat.BorderStyle
        ' Colors are applied before Loading is set; only the item rebuild below needs muting.
        Loading = True
        CheckedList.BeginUpdate()
        CheckedList.Items.Clear()
        ' If Value is not an array the list is left empty; List and Value are read with the same
        ' index.
        If TypeOf MyOption.Value Is Array Then
            For i = 0 To UBound(MyOption.List)
                CheckedList.Items.Add(MyOption.List(i), MyOption.Value(i))
            Next
        End If
        CheckedList.EndUpdate()
        Loading = False
        RefreshDisplay()
    End Sub

    Private Sub SetHeight()

        Dim G As Drawing.Graphics = Me.lblPrompt.CreateGraphics
        Dim SingleLine As Integer
        Dim LabelLineHeight As Single
        Dim LabelLines As Integer
        Dim Height As Integer = 0
        Dim Tsize As Drawing.SizeF

        ' "Xj" gives the height of one line including ascender and descender at this font.
        LabelLineHeight = G.MeasureString("Xj", lblPrompt.Font, lblPrompt.Width, tf).Height
        Tsize = G.MeasureString(MyOption.UserPrompt, lblPrompt.Font, lblPrompt.Width, tf)
        SingleLine = Int(Tsize.Height) + 1
        ' The prompt height is snapped to whole lines, e.g. 31.2 measured over a 15.6 line height
        ' gives 2 lines, so SingleLine becomes 31.2 stored as 31.
        LabelLines = Math.Round(Tsize.Height / LabelLineHeight, 0, MidpointRounding.AwayFromZero)
        SingleLine = LabelLines * LabelLineHeight

        Height = SingleLine + lblPrompt.Top
        ' The list's bottom edge is the minimum, so a short prompt never shrinks the control over
        ' the list.
        If Height < CheckedList.Top + CheckedList.Height Then Height = CheckedList.Top + CheckedList.Height

        G.Dispose()
        ' Room is added for the button row plus 6 pixels, then the panel's top offset and bottom
        ' margin.
        Height += btnGeneralAll.Height + 6
        Me.ClientSize = New System.Drawing.Size(Me.ClientSize.Width, Height + pnlBackground.Top + pnlBackground.Margin.Bottom)

        RefreshDisplay()
    End Sub

    Private Sub lblPrompt_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles lblPrompt.Paint
        Dim G As Drawing.Graphics = e.Graphics
        Dim B As New Drawing.SolidBrush(MyOption.DisplayFormat.ForeColor)

        ' The label is painted here with the option's ForeColor and the shared format, so wrapping
        ' matches SetHeight.
        G.Clear(lblPrompt.BackColor)

        Dim Tsize = G.MeasureString(MyOption.UserPrompt, lblPrompt.Font, lblPrompt.Width, tf)
        Dim rct As New Drawing.RectangleF(New Drawing.PointF(0, 0), _
                                          New Drawing.SizeF(lblPrompt.Width, Tsize.Height))
        G.DrawString(MyOption.UserPrompt, lblPrompt.Font, B, rct, tf)
        B.Dispose()
    End Sub

    Private Sub btnGeneralAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGeneralAll.Click
        ' here we set all the data members to true

        Dim i As Integer

        ' The list is rebuilt from the updated array instead of checking items one by one, so only
        ' one ValueChanged is raised after all values change.
        Loading = True
        CheckedList.BeginUpdate()
        CheckedList.Items.Clear()
        If TypeOf MyOption.Value Is Array Then
            For i = 0 To UBound(MyOption.List)
                MyOption.Value(i) = True
                CheckedList.Items.Add(MyOption.List(i), MyOption.Value(i))
            Next
        End If
        CheckedList.EndUpdate()
        Loading = False
        RaiseEvent ValueChanged(Me)

    End Sub

    Private Sub btnGeneralNone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGeneralNone.Click
        ' here we set all the data members to false

        Dim i As Integer

        ' Same rebuild as the all button, clearing every value instead.
        Loading = True
        CheckedList.BeginUpdate()
        CheckedList.Items.Clear()
        If TypeOf MyOption.Value Is Array Then
            For i = 0 To UBound(MyOption.List)
                MyOption.Value(i) = False
                CheckedList.Items.Add(MyOption.List(i), MyOption.Value(i))
            Next
        End If
        CheckedList.EndUpdate()
        Loading = False
        RaiseEvent ValueChanged(Me)

    End Sub
End Class
