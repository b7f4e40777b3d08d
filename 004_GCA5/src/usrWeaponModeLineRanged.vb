''' <summary>
''' Draws one ranged-weapon mode as a single row of columns and reports edits to its damage basis
''' through ValuesChanged. AdjustLayout reads the Mode into the parallel arrays ColValues, ColLefts
''' and ColWidths, taking each column's position from the matching designer label. It then measures
''' the row height, places the optional damage-basis combo and the notes label, and sets the
''' control's own size. Paint only draws those cached arrays, so any change must run AdjustLayout
''' before Invalidate, as Rebuild, Resize and FontChanged do. The Loading flag stops the combo's
''' handlers from reporting the item list AdjustLayout fills in.
''' </summary>
Public Class usrWeaponModeLineRanged

    Public Event ValuesChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    Dim maxWidth As Integer = 0
    Dim LineHeight As Integer = 0
    ''' <summary>
    ''' Height of the tallest column after word-wrapping, never below LineHeight; Paint uses it for
    ''' every cell and the combo sits just below it.
    ''' </summary>
    Dim maxLineHeight As Single = 0
    Dim tf As New StringFormat()
    ''' <summary>
    ''' Vertical space taken by the combo including its margins, or 0 when the damage-basis row is
    ''' hidden.
    ''' </summary>
    Dim BasedOnHeights As Integer = 0
    ''' <summary>
    ''' Highest column index, not a count: the arrays below are sized 0..NumCols, so 9 means ten
    ''' columns, and LC and Malf each add one.
    ''' </summary>
    Dim NumCols As Integer = 10
    Dim ColValues(NumCols) As String
    Dim ColLefts(NumCols) As Integer
    Dim ColWidths(NumCols) As Integer
    ''' <summary>
    ''' True only while AdjustLayout refills cmbDamageBasedOn, so the two combo handlers ignore the
    ''' events that refill raises.
    ''' </summary>
    Dim Loading As Boolean = False

    Dim MyMode As GCA5Engine.Mode

    ''' <summary>
    ''' Setting Mode rebuilds the layout but does not repaint; call Rebuild to do both. A Nothing
    ''' value is replaced by an empty Mode inside AdjustLayout.
    ''' </summary>
    Public Property Mode As GCA5Engine.Mode
        Get
            Return MyMode
        End Get
        Set(value As GCA5Engine.Mode)
            MyMode = value
            AdjustLayout()
        End Set
    End Property

    Dim pShowDamageBasedOn As Boolean = False
    Public Property ShowDamageBasedOn As Boolean
        Get
            Return pShowDamageBasedOn
        End Get
        Set(value As Boolean)
            pShowDamageBasedOn = value
            AdjustLayout()
        End Set
    End Property
    Dim pDamageBasedOn As String = ""
    Public Property DamageBasedOn As String
        Get
            Return pDamageBasedOn
        End Get
        Set(value As String)
            pDamageBasedOn = value
            AdjustLayout()
        End Set
    End Property
    ''' <summary>
    ''' These auto-properties do not call AdjustLayout. After changing ModeNumber, ShowMalf, ShowLC
    ''' or the colours, call Rebuild so the column arrays and size match.
    ''' </summary>
    Public Property ModeNumber As Integer = 0
    Public Property BackgroundColor As Color = Color.Black
    Public Property TextColor As Color = Color.Black
    Public Property BorderColor As Color = Color.AliceBlue
    Public Property ShadeColor As Color = Color.AliceBlue
    Public Property ShowMalf As Boolean = False
    Public Property ShowLC As Boolean = False

    Private Sub usrWeaponModeLineRanged_FontChanged(sender As Object, e As System.EventArgs) Handles Me.FontChanged
        AdjustLayout()
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Paints only from the arrays and heights that AdjustLayout last computed; it measures nothing
    ''' itself.
    ''' </summary>
    Private Sub usrWeaponModeLineRanged_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint

        Dim hGr As Graphics
        Dim LineNum As Integer

        Dim GoodParsings As Integer = 0 'number of characters on this line that fit sucessfully at this width
        Dim GoodLines As Integer = 0 'number of lines that fit successfully at this width
        Dim RectYPos As Integer = 0
        Dim ItemText As String = ""
        Dim LineWidth As Integer

        ' The shaded band is as wide as lblLC's right edge, not the last drawn column.
        LineWidth = lblLC.Left + lblLC.Width
        hGr = e.Graphics
        hGr.Clear(ShadeColor)

        RectYPos = Padding.Top

        Dim tbr As Brush = New SolidBrush(TextColor)
        Dim rp As New Point(0, RectYPos)
        Dim sz As SizeF = New SizeF(CSng(LineWidth), maxLineHeight)
        ' With the damage-basis row shown, the band and border grow to include the combo's height.
        If pShowDamageBasedOn Then sz = New SizeF(CSng(LineWidth), maxLineHeight + Me.BasedOnHeights)
        Dim br As Brush = New SolidBrush(ShadeColor)
        Dim bp As Pen = New Pen(BorderColor, 1)
        With hGr
            .FillRectangle(br, New RectangleF(rp, sz))
            ' The pen width is subtracted so the 1-pixel border stays inside the control and the
            ' band instead of being clipped on the right and bottom.
            .DrawRectangle(bp, rp.X, rp.Y, Me.Width - bp.Width, sz.Height - bp.Width)
            Dim rect As RectangleF
            ' Walks every index up to NumCols, so the arrays must already have been ReDim'd to
            ' that size; AdjustLayout and the constructor both do this.
            For LineNum = 0 To NumCols
                rp = New Point(ColLefts(LineNum), RectYPos)
                sz = New SizeF(CSng(ColWidths(LineNum)), maxLineHeight)
                rect = New RectangleF(rp, sz)
                .DrawString(ColValues(LineNum), Font, tbr, rect, tf)
            Next LineNum
            If pShowDamageBasedOn Then
                ' The caption goes in the name column of the second row, 6 pixels below the first
                ' row. The combo itself starts at column 1.
                rp = New Point(ColLefts(0), RectYPos + (maxLineHeight + 6))
                sz = New SizeF(CSng(ColWidths(0)), maxLineHeight)
                rect = New RectangleF(rp, sz)
                .DrawString("Damage Based On", Font, tbr, rect, tf)
            End If
        End With
        tbr.Dispose()
        br.Dispose()
        bp.Dispose()

    End Sub

    Private Sub usrWeaponModeLineRanged_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        AdjustLayout()
    End Sub

    Private Sub usrWeaponModeLineRanged_Resize(sender As Object, e As System.EventArgs) Handles Me.Resize
        AdjustLayout()
        Me.Invalidate()
    End Sub


''' <summary>
''' Handles text typed into the combo. "&lt;default&gt;" in any case is stored as an empty string,
''' and the event is raised only if the stored value actually changed.
''' </summary>
Private Sub cmbDamageBasedOn_LostFocus(sender As Object, e As System.EventArgs) Handles cmbDamageBasedOn.LostFocus
    If Loading Then Exit Sub
    Dim tstr As String = cmbDamageBasedOn.Text
    If tstr.ToLower = "<default>" Then tstr = ""
    If pDamageBasedOn = tstr Then Exit Sub
    pDamageBasedOn = tstr
    RaiseEvent ValuesChanged(Me, New System.EventArgs)
End Sub

''' <summary>
''' Unlike LostFocus, this raises ValuesChanged on every selection, even when the value is the same.
''' </summary>
Private Sub cmbDamageBasedOn_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cmbDamageBasedOn.SelectedIndexChanged
    If Loading Then Exit Sub
    pDamageBasedOn = cmbDamageBasedOn.SelectedItem
    If pDamageBasedOn.ToLower = "<default>" Then pDamageBasedOn = ""
    RaiseEvent ValuesChanged(Me, New System.EventArgs)
End Sub

    ''' <summary>
    ''' Order matters: columns are filled first, then the height is measured from their text, then
    ''' the combo and notes are placed below that height, and finally Width and Height are set.
    ''' </summary>
    Private Sub AdjustLayout()

        Dim LineNum As Integer = -1

        Dim GoodLines As Integer = 0 'number of lines that fit successfully at this width
        Dim RectYPos As Integer = 0
        Dim r, nr As Integer
        Dim sText As String
        Dim b As Integer
        Dim a As String
        Dim hGr As Graphics

        Me.BackColor = ShadeColor

        If MyMode Is Nothing Then
            MyMode = New GCA5Engine.Mode
        End If

        ' The arrays are re-created on every call, so toggling ShowLC or ShowMalf resizes them
        ' before the fill. LineNum must end at NumCols or Paint would read empty cells.
        NumCols = 9
        If ShowMalf Then NumCols += 1
        If ShowLC Then NumCols += 1
        ReDim ColValues(NumCols)
        ReDim ColLefts(NumCols)
        ReDim ColWidths(NumCols)

        'Name:
        If ModeNumber = 1 AndAlso MyMode.Name = "" Then
            ' The first mode shows the owning item's name when it has no name of its own.
            sText = MyMode.Owner.FullNameTL
        Else
            sText = MyMode.Name
        End If
        LineNum += 1
        ColValues(LineNum) = sText
        ColWidths(LineNum) = lblMode.Width
        ColLefts(LineNum) = lblMode.Left

        'Damage:
        sText = MyMode.DamageDisplayText
        LineNum += 1
        ColValues(LineNum) = sText
        ColWidths(LineNum) = lblDamage.Width
        ColLefts(LineNum) = lblDamage.Left

        'Acc:
        LineNum += 1
        ColValues(LineNum) = MyMode.TagItem("characc")
        ColWidths(LineNum) = lblAcc.Width
        ColLefts(LineNum) = lblAcc.Left

        'Range:
        sText = MyMode.TagItem("charrangehalfdam")
        ' If the half-damage range is empty, only the max range is shown. For example, half "100"
        ' and max "1500" give "100 / 1500".
        If sText = "" Then
            sText = MyMode.TagItem("charrangemax")
        Else
            sText &= " / " & MyMode.TagItem("charrangemax")
        End If
        LineNum += 1
        ColValues(LineNum) = sText
        ColWidths(3) = lblrange.Width
        ColLefts(3) = lblrange.Left

        'rof
        LineNum += 1
        ColValues(LineNum) = MyMode.TagItem("charrof")
        ColWidths(LineNum) = lblrof.Width
        ColLefts(LineNum) = lblRoF.Left

        'shots
        LineNum += 1
        ColValues(LineNum) = MyMode.TagItem("charshots")
        ColWidths(LineNum) = lblShots.Width
        ColLefts(LineNum) = lblshots.Left

        'level
        LineNum += 1
        ColValues(LineNum) = MyMode.TagItem("charskillscore")
        ColWidths(LineNum) = lblLevel.Width
        ColLefts(LineNum) = lblLevel.Left

        'ST
        LineNum += 1
        ColValues(LineNum) = MyMode.TagItem("charminst")
        ColWidths(LineNum) = lblST.Width
        ColLefts(LineNum) = lblst.Left

        'Bulk
        LineNum += 1
        ColValues(LineNum) = MyMode.TagItem("charbulk")
        ColWidths(LineNum) = lblbulk.Width
        ColLefts(LineNum) = lblBulk.Left

        'Rcl
        LineNum += 1
        ColValues(LineNum) = MyMode.TagItem("charrcl")
        ColWidths(LineNum) = lblRcl.Width
        ColLefts(LineNum) = lblRcl.Left

        If ShowLC Then
            LineNum += 1
            ColValues(LineNum) = MyMode.TagItem("lc")
            ColWidths(LineNum) = lblLC.Width
            ' The LC column has no fixed label position and is placed after the previous column
            ' plus lblLC's margins.
            ColLefts(LineNum) = ColLefts(LineNum - 1) + ColWidths(LineNum - 1) + lblLC.Margin.Left + lblLC.Margin.Right
        End If

        If ShowMalf Then
            LineNum += 1
            ColValues(LineNum) = MyMode.TagItem("charmalf")
            ColWidths(LineNum) = lblMalf.Width
            ' Malf follows LC when both are shown, or Rcl when only Malf is, using the same margin
            ' spacing.
            ColLefts(LineNum) = ColLefts(LineNum - 1) + ColWidths(LineNum - 1) + lblLC.Margin.Left + lblLC.Margin.Right
        End If

        'Width:
        maxWidth = ColLefts(LineNum) + ColWidths(LineNum)

        If pShowDamageBasedOn Then
            ' Rebuilds the fixed list each time. Setting Text to a stored value not in the list
            ' still shows it as free text.
            Loading = True
            cmbDamageBasedOn.Items.Clear()
            cmbDamageBasedOn.Items.Add("<default>")
            cmbDamageBasedOn.Items.Add("ST:Striking ST")
            cmbDamageBasedOn.Items.Add("ST:One Arm Striking ST")
            cmbDamageBasedOn.Items.Add("ST:Two Arm Striking ST")
            If pDamageBasedOn = "" Then
                cmbDamageBasedOn.Text = "<default>"
            Else
                cmbDamageBasedOn.Text = pDamageBasedOn
            End If
            Loading = False
        End If

        'Lineheight:
        'Work with the tallest
        tf.Alignment = StringAlignment.Near
        tf.LineAlignment = StringAlignment.Center
        hGr = Me.CreateGraphics
        ' Measures a sample with tall and descending letters at the full row width to get one text
        ' line's height, with a floor of 17 pixels.
        Dim Req As SizeF = hGr.MeasureString("TjpQ pts", Me.Font, maxWidth, tf)
        LineHeight = CInt(Req.Height)
        If LineHeight < 17 Then
            LineHeight = 17
        End If
        maxLineHeight = LineHeight
        ' A value that wraps inside its column width raises maxLineHeight. For example, a two-line
        ' damage text doubles the row height for every column.
        For r = 0 To NumCols
            Req = hGr.MeasureString(ColValues(r), Me.Font, ColWidths(r), tf)
            If maxLineHeight < Req.Height Then maxLineHeight = Req.Height
        Next r
        hGr.Dispose()

        'Second line: Based on
        BasedOnHeights = 0
        If pShowDamageBasedOn Then
            ' The combo goes one row down, aligned with the damage column, and stretches to the
            ' right edge of the last column.
            cmbDamageBasedOn.Location = New Point(ColLefts(1), CInt(Me.Padding.Top + maxLineHeight + cmbDamageBasedOn.Margin.Top))
            cmbDamageBasedOn.Width = ColLefts(Me.NumCols) + ColWidths(Me.NumCols) - cmbDamageBasedOn.Left
            cmbDamageBasedOn.Enabled = True
            cmbDamageBasedOn.Visible = True
            BasedOnHeights = cmbDamageBasedOn.Height + cmbDamageBasedOn.Margin.Top + cmbDamageBasedOn.Margin.Bottom
        Else
            cmbDamageBasedOn.Enabled = False
            cmbDamageBasedOn.Visible = False
        End If

        'Height:
        RectYPos = CInt(Me.Padding.Top + maxLineHeight + BasedOnHeights + Me.Padding.Bottom)

        'Notes:
        If MyMode.ItemNotesCount > 0 Then
            'this is the item's notes...
            If MyMode.ItemNote(1) = "" Then
                ' Notes are 1-based. An empty first note hides the label even if later notes have
                ' text.
                lblItemNotes.Text = ""
                lblItemNotes.Visible = False
            Else
                ' Each note gets a bullet and its own line, separated by vbLf.
                a = " • " & MyMode.ItemNote(1)
                For b = 2 To MyMode.ItemNotesCount
                    a &= vbLf & " • " & MyMode.ItemNote(b)
                Next b
                lblItemNotes.Text = a
                lblItemNotes.Width = lblLC.Left + lblLC.Width
                ' Subtracting Padding.Bottom puts the label directly under the row and combo; its
                ' height then extends the control's total height.
                lblItemNotes.Location = New Point(0, RectYPos - Me.Padding.Bottom)
                lblItemNotes.BackColor = Me.BackColor
                lblItemNotes.ForeColor = Me.ForeColor
                lblItemNotes.Visible = True
                lblItemNotes.Enabled = True
                lblItemNotes.Font = Me.Font
                ' The extra pixel keeps the last line from touching the control's bottom edge.
                lblItemNotes.Height += 1
                RectYPos += lblItemNotes.Height
            End If
        Else
            ' With no item notes but a non-empty "notes" tag, a fixed pointer to outside
            ' references is shown instead.
            If MyMode.TagItem("notes") <> "" Then
                lblItemNotes.Text = " • See item description in book, and/or weapon tables for weapons, for special notes."
                lblItemNotes.Width = lblLC.Left + lblLC.Width
                lblItemNotes.Location = New Point(0, RectYPos - Me.Padding.Bottom)
                lblItemNotes.BackColor = Me.BackColor
                lblItemNotes.ForeColor = Me.ForeColor
                lblItemNotes.Visible = True
                lblItemNotes.Enabled = True
                lblItemNotes.Font = Me.Font
                lblItemNotes.Height += 1
                RectYPos += lblItemNotes.Height
            Else
                lblItemNotes.Text = ""
                lblItemNotes.Visible = False
            End If
        End If

        'Width:
        Width = ColLefts(NumCols) + ColWidths(NumCols) + Margin.Right + lblST.Margin.Right

        ' RectYPos now holds top padding, row height, combo height, bottom padding and any notes
        ' height.
        Height = RectYPos
    End Sub

    ''' <summary>
    ''' Public entry point for callers after changing properties that do not rebuild on their own.
    ''' </summary>
    Public Sub Rebuild()
        AdjustLayout()
        Me.Invalidate()
    End Sub

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Gives Paint and AdjustLayout a Mode and arrays sized for the default nine-index layout
        ' before Load runs.
        MyMode = New GCA5Engine.Mode

        NumCols = 9
        If ShowMalf Then NumCols += 1
        If ShowLC Then NumCols += 1
        ReDim ColValues(NumCols)
        ReDim ColLefts(NumCols)
        ReDim ColWidths(NumCols)

        ' Add any initialization after the InitializeComponent() call.

    End Sub

End Class
