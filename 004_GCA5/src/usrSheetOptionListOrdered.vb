Imports GCA5Engine

Public Class usrSheetOptionListOrdered
    Implements GCA5.Interfaces.ISheetOptionControl
    ''' <summary>
    ''' The default instance lets SetHeight and Paint run before the caller assigns a SheetOption.
    ''' </summary>
    Dim MyOption As New SheetOption 'this getss populated based on calling form.
#Region " Implemented Routines "
    Public Event ValueChanged(ByVal Sender As GCA5.Interfaces.ISheetOptionControl) _
      Implements GCA5.Interfaces.ISheetOptionControl.ValueChanged
    Property SheetOption() As GCA5Engine.SheetOption Implements GCA5.Interfaces.ISheetOptionControl.SheetOption
        Get
            Return MyOption
        End Get
        Set(ByVal value As GCA5Engine.SheetOption)
            MyOption = value
            UpdateDisplay()
        End Set
    End Property
#End Region
#Region " Controls that can't alter the sheet option """
    Private Sub btnMoveUp_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs) Handles btnMoveUp.Click
        Dim i As Integer
        Dim strTemp As String = ""
        For i = 0 To lstOptions.Items.Count - 1
            ' Goes top to bottom so each item's upper neighbour has already been handled. A
            ' selected block that touches the top stays where it is instead of closing up.
            If lstOptions.SelectedItems.Contains(lstOptions.Items(i)) AndAlso Not i = 0 Then
                Dim prev As Integer = i - 1
                ' The upper neighbour is also selected, so it either stays put (the block is at
                ' the top) or has already moved up. Skipping keeps a selected block together.
                If lstOptions.SelectedItems.Contains(lstOptions.Items(prev)) Then
                    'We are going to select this anyay in the add, so just continue
                    Continue For
                End If
                strTemp = lstOptions.Items(i)
                lstOptions.Items.Remove(strTemp)
                lstOptions.Items.Insert(prev, strTemp)
                ' Removing the item also drops it from the selection, so it is reselected here to
                ' be moved again next time.
                lstOptions.SelectedItems.Add(strTemp)
            End If
        Next
        GetMyValuesFromList()

    End Sub

    Private Sub btnMoveDown_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs) Handles btnMoveDown.Click
        Dim i As Integer
        Dim strTemp As String = ""
        ' Mirrors the up move, going bottom to top so each item's lower neighbour is handled
        ' first.
        For i = lstOptions.Items.Count - 1 To 0 Step -1
            If lstOptions.SelectedItems.Contains(lstOptions.Items(i)) AndAlso Not i = lstOptions.Items.Count - 1 Then
                'we don't do anything on the last page, as you can't
                'go any further
                Dim nxt As Integer = i + 1
                If lstOptions.SelectedItems.Contains(lstOptions.Items(nxt)) Then
                    'We are going to select this anyay in the add, so just continue
                    Continue For
                End If
                strTemp = lstOptions.Items(i)
                lstOptions.Items.Remove(strTemp)
                lstOptions.Items.Insert(nxt, strTemp)
                lstOptions.SelectedItems.Add(strTemp)
            End If
        Next
        GetMyValuesFromList()
    End Sub
    Private Sub GetMyValuesFromList()

        'Returns the elements from the list box as an array
        Dim i As Integer
        'Load the new Array
        For i = 0 To lstOptions.Items.Count - 1
            ' Only the order changes, so Value keeps the same number of elements and is
            ' overwritten by index. On an empty list nothing is written, but ValueChanged is still
            ' raised.
            MyOption.Value(i) = lstOptions.Items(i)
        Next

        RaiseEvent ValueChanged(Me)

    End Sub
#End Region
#Region " Events Affected by the Display property "


    Private Sub lblPrompt_TextChanged(ByVal sender As Object, _
                                          ByVal e As System.EventArgs) _
        Handles lblPrompt.TextChanged
        SetHeight()
    End Sub
    Private Sub usrSheetOptionListOrdered_Resize(ByVal sender As Object, _
                                                ByVal e As System.EventArgs) _
    Handles MyBase.Resize
        Call SetHeight()
    End Sub

    Private Sub usrSheetOptionListOrdered_BackColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.BackColorChanged
        pnlBackground.BackColor = Me.BackColor
        lblPrompt.BackColor = Me.BackColor

    End Sub

    Private Sub usrSheetOptionListOrdered_ForeColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ForeColorChanged
        pnlBackground.ForeColor = Me.ForeColor
        lblPrompt.ForeColor = Me.ForeColor
        lblPrompt.Refresh()

    End Sub

    Private Sub usrSheetOptionListOrdered_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.FontChanged
        lblPrompt.Font = Me.Font
        SetHeight()

    End Sub
#End Region
#Region " Regular Sub Routines "
    Private Sub RefreshDisplay()
        'does not cause verteical resizing.s
        lblPrompt.Text = MyOption.UserPrompt

    End Sub
    Private Sub UpdateDisplay()
        'Set UserControlProperties
        Me.BackColor = MyOption.DisplayFormat.BackColor
        Me.ForeColor = MyOption.DisplayFormat.ForeColor
        Me.BorderStyle = MyOption.DisplayFormat.BorderStyle
        Dim i As Integer

        lstOptions.BeginUpdate()
        lstOptions.Items.Clear()
        ' When Value is not an array, the list stays empty.
        If TypeOf (MyOption.Value) Is Array Then
            For i = 0 To UBound(MyOption.Value)
                lstOptions.Items.Add(MyOption.Value(i))
            Next
        End If
        lstOptions.EndUpdate()
        Call RefreshDisplay()
    End Sub


    Private Overloads Sub SetHeight()

        'This sub is designed to do everything that is necessary when the form is resized.
        'source c1 component
        Dim g As System.Drawing.Graphics = lblPrompt.CreateGraphics()
        Dim c1Height As Integer
        Dim LineHeight As Single
        Dim LineCount As Integer
        Dim intDesiredHeight As Integer = 0
        'get the height of a single line
        Dim SzChar As SizeF = g.MeasureString("Xj", lblPrompt.Font, lblPrompt.Width, tf)
        LineHeight = SzChar.Height
        'get the c1 (source) height from c1lblPrompt.Text
        Dim Sz As SizeF = g.MeasureString(MyOption.UserPrompt, lblPrompt.Font, lblPrompt.Width, tf)
        ' Snaps the height to whole lines. For example, a 40.5 measured height with a 13.6 line
        ' height gives 2.98, which rounds to 3 lines, and 3 × 13.6 = 40.8 stores as 41.
        c1Height = Int(Sz.Height) + 1
        LineCount = Math.Round(Sz.Height / LineHeight, 0, MidpointRounding.AwayFromZero)
        c1Height = LineCount * LineHeight
        'Same as above except but use our own label.
        'Not kosher, but what the hell
        intDesiredHeight = c1Height + lblPrompt.Top

        'we need to resize in such a way as to enclose our label
        If intDesiredHeight < (lstOptions.Top + lstOptions.Height) Then
            ' The height never drops below the list's bottom edge (105 at design size), so the
            ' list is not clipped for short prompts.
            intDesiredHeight = lstOptions.Top + lstOptions.Height
        End If

        g.Dispose()

        'now resize ourselves
        'height
        Me.ClientSize = New System.Drawing.Size(Me.ClientSize.Width, intDesiredHeight + pnlBackground.Top + pnlBackground.Margin.Bottom)
        ' Setting Text to its current value raises no TextChanged, so this re-enters SetHeight
        ' only when the prompt differs.
        Call RefreshDisplay()

    End Sub
#End Region
#Region " Initialise My Own Label """

    ''' <summary>
    ''' This is a field initializer, so it exists before InitializeComponent runs. That call's Text
    ''' and Size assignments already fire SetHeight.
    ''' </summary>
    Dim tf As New StringFormat
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        'Define punctuation alignment
        'Initialise our stringformat object  to zero. We are using it as a measurement device only.
        'It will also help align the text on the label see below.
        tf.Alignment = StringAlignment.Near
        'start at the top of the line way and centre down below that
        tf.LineAlignment = StringAlignment.Near
        'For the format flags. even though we should not be able to pass characters under the parents label, GDI will let it.
        'Forcing it to measure trailing spaces helps to fix the GDI bug.
        tf.FormatFlags = StringFormatFlags.FitBlackBox Or StringFormatFlags.MeasureTrailingSpaces

    End Sub


    Private Sub lblPrompt_Paint(ByVal sender As System.Object, _
                                ByVal e As System.Windows.Forms.PaintEventArgs) Handles lblPrompt.Paint
        'single line label specific stuff
        Dim g As System.Drawing.Graphics = e.Graphics
        Dim bstr As New SolidBrush(MyOption.DisplayFormat.ForeColor)
        'clear the label, ready for the next pass
        g.Clear(lblPrompt.BackColor)
        ' Uses the same tf as SetHeight, so the drawn text fits the height that was reserved.
        Dim SzC As SizeF = g.MeasureString(MyOption.UserPrompt, lblPrompt.Font, lblPrompt.Width, tf)
        'Adjust the Rectangle on which GDI will operate to fiddle and form the label.
        Dim LblRect As RectangleF
        'Reduce the height of the measured print area to exclude all the white space that may be present at the bottom of area before the prints even starts.
        'We have to disable the alignment features to make this work correctly though.
        LblRect = New RectangleF(New PointF(0, 0), New SizeF(lblPrompt.Width, SzC.Height))
        ' Draws UserPrompt in the DisplayFormat colour rather than the label's own Text and
        ' ForeColor.
        g.DrawString(MyOption.UserPrompt, lblPrompt.Font, bstr, LblRect, tf)
        bstr.Dispose()


    End Sub
#End Region


End Class
