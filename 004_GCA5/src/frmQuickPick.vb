''' <summary>
''' A dialog that lists items with a check-box image beside each, lets the user tick any of them and
''' then confirm or cancel. Callers fill it with QuickPickItem objects through ListItems or with
''' plain strings through SetListItems. Both paths measure the font in ListSetup and then copy the
''' items into the owner-drawn list box in RefreshList. Each item's IsSelected flag is its tick,
''' separate from the list box's own row highlight. Ticks change through icon-column clicks,
''' double-clicks or the Check All and Clear All buttons, each followed by an invalidate so DrawItem
''' repaints. After closing, Canceled and GetSelectedItems report the outcome.
''' </summary>
Public Class frmQuickPick

    ''' <summary>
    ''' Wraps one row; IsSelected is the tick state, and UserData is never read or written by this
    ''' form, so callers can keep their own data on it.
    ''' </summary>
    Class QuickPickItem
        Public Property DisplayText As String = ""
        Public Property IsSelected As Boolean = False
        Public Property UserData As Object
    End Class

    ''' <summary>
    ''' Starts True, so closing the form any way other than the OK button, including the window's
    ''' close box, still reads as canceled.
    ''' </summary>
    Public Property Canceled As Boolean = True

    Private IconColLeft As Integer = 0
    ''' <summary>
    ''' Item text starts this many pixels to the right of the row's left edge, and mouse clicks left
    ''' of this x position toggle the tick.
    ''' </summary>
    Private IconColWidth As Integer = 16

    ''' <summary>
    ''' Recomputed in ListSetup from the form font, and never allowed below 16 so the 16-pixel
    ''' check-box image fits.
    ''' </summary>
    Private CaptionHeight As Integer = 16
    Private CaptionFont As Font
    Private ellipsisWidth As Integer '   Width of the three-dot ellipsis

    Private pListItems As Collection
    Public Property ListItems() As Collection
        Get
            Return pListItems
        End Get
        Set(ByVal value As Collection)
            ' Every loop in this form treats the collection's elements as QuickPickItem objects,
            ' so the assigned collection must hold only those.
            pListItems = value
            ListSetup()
            RefreshList()
        End Set
    End Property

    Dim pCaption As String = "Please select the desired items in the list below."
    Public Property Caption() As String
        Get
            Return pCaption
        End Get
        Set(ByVal value As String)
            pCaption = value
            lblCaption.Text = pCaption
        End Set
    End Property

    Public Property ShowSelectionButtons() As Boolean
        Get
            Return pnlButtons.Visible
        End Get
        Set(ByVal value As Boolean)
            pnlButtons.Visible = value
        End Set
    End Property

    Private Sub frmQuickPick_SizeChanged( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs) _
 Handles Me.SizeChanged

        ' Each row's highlight band and text rectangle are sized from the current width, so rows
        ' are repainted after a resize.
        lstBox.Refresh()

    End Sub

    Private Sub btnCheckAll_Click( _
        ByVal sender As System.Object, _
        ByVal e As System.EventArgs) _
        Handles btnCheckAll.Click

        Dim item As QuickPickItem
        For Each item In pListItems
            item.IsSelected = True
        Next

        lstBox.Invalidate()

    End Sub

    Private Sub btnClearAll_Click( _
        ByVal sender As System.Object, _
        ByVal e As System.EventArgs) _
        Handles btnClearAll.Click

        Dim item As QuickPickItem
        For Each item In pListItems
            item.IsSelected = False
        Next

        lstBox.Invalidate()

    End Sub

    Private Sub btnOK_Click( _
    ByVal sender As System.Object, _
    ByVal e As System.EventArgs) _
    Handles btnOK.Click

        Canceled = False
        Me.Close()

    End Sub

    Private Sub btnCancel_Click( _
    ByVal sender As System.Object, _
    ByVal e As System.EventArgs) _
    Handles btnCancel.Click

        Me.Close()
    End Sub

    Private Sub lstBox_DoubleClick( _
    ByVal sender As Object, _
    ByVal e As System.EventArgs) _
    Handles lstBox.DoubleClick

        ChangeSelectionStatus()

    End Sub

    Private Sub lstBox_MouseClick( _
        ByVal sender As Object, _
        ByVal e As System.Windows.Forms.MouseEventArgs) _
    Handles lstBox.MouseClick

        ' The x position is relative to the list box, so with IconColWidth at 16, clicks at x 0 to
        ' 15 toggle the tick.
        If e.X < IconColWidth Then
            ' N.B. we only want to use the Click() event to process clicks in the 'check box' column
            ChangeSelectionStatus()
        End If

    End Sub

    Private Sub lstBox_DrawItem( _
    ByVal sender As Object, _
    ByVal e As System.Windows.Forms.DrawItemEventArgs ) _
    Handles lstBox.DrawItem

        Dim xLeft As Integer = e.Bounds.Left
        Dim yTop As Integer = e.Bounds.Top
        Dim xWidth As Integer = e.Bounds.Width
        Dim yHeight As Integer = e.Bounds.Height

        Dim xVPad As Integer
        Dim xCaptionLeft As Integer = 0
        Dim xCaptionWidth As Integer = 0
        Dim xCaption As String = ""

        Dim wk As Integer = 0

        Dim rf As New StringFormat
        Dim format As New StringFormat

        ' DrawItem can be raised with index -1, for example when the list is empty; both
        ' StringFormat objects already exist, so each early exit disposes them.
        If e.Index = -1 Then
            rf.Dispose()
            format.Dispose()
            Return
        End If

        If e.Index > lstBox.Items.Count - 1 Then
            rf.Dispose()
            format.Dispose()
            Return
        End If

        ' RefreshList adds the same QuickPickItem instances held in pListItems, so a tick changed
        ' here is also seen by GetSelectedItems.
        Dim currItem As QuickPickItem = lstBox.Items(e.Index)

        Dim bmp As Bitmap = Nothing
 
        rf.Alignment = StringAlignment.Near
        rf.LineAlignment = StringAlignment.Center
        rf.FormatFlags = StringFormatFlags.NoWrap

        format.Alignment = StringAlignment.Near
        format.LineAlignment = StringAlignment.Center
        format.FormatFlags = StringFormatFlags.NoWrap

        Dim g As Graphics = e.Graphics
        Dim tfb As Brush
        Dim tfFill As Brush
        Dim tfPen As Pen
        Dim tDrawPoint As Point
        Dim tSize As SizeF

        e.DrawBackground()

        tDrawPoint = New Point(0, yTop)
        tSize = New SizeF(xWidth, yHeight)

        ' Highlighted rows get the system highlight fill, and unhighlighted odd rows get a
        ' ControlLight band, giving alternating stripes.
        If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
            tfb = SystemBrushes.HighlightText
            tfFill = SystemBrushes.Highlight
            tfPen = SystemPens.Highlight
            g.FillRectangle(tfFill, New RectangleF(tDrawPoint, tSize))
            ' The outline's width and height are reduced by the pen width so the line stays inside
            ' the row.
            g.DrawRectangle(tfPen, tDrawPoint.X, tDrawPoint.Y, tSize.Width - tfPen.Width, tSize.Height - tfPen.Width)
        Else
            tfb = SystemBrushes.ControlText
            ' The / operator gives a fractional result and \ an integer one, so they differ only
            ' for odd indexes: 3 / 2 is 1.5 but 3 \ 2 is 1, so rows 1, 3 and 5 are shaded.
            If e.Index / 2 <> e.Index \ 2 Then ' Odd items
                tfFill = SystemBrushes.ControlLight
                tfPen = SystemPens.ControlLight
                g.FillRectangle(tfFill, New RectangleF(tDrawPoint, tSize))
                g.DrawRectangle(tfPen, tDrawPoint.X, tDrawPoint.Y, tSize.Width - tfPen.Width, tSize.Height - tfPen.Width)
            End If
        End If

        rf.Alignment = StringAlignment.Near
        xCaption = currItem.DisplayText
        ' The text rectangle shifts right of the icon column and shrinks by the same amount; a
        ' 200-pixel row starting at 0 gives text from x 16 with width 184.
        xCaptionLeft = xLeft + IconColWidth
        xCaptionWidth = xWidth - IconColWidth

        tDrawPoint = New Point(xCaptionLeft, yTop)
        tSize = New SizeF(xCaptionWidth, CaptionHeight)
        Dim rectCaption As New RectangleF(tDrawPoint, tSize)

        g.DrawString(xCaption, CaptionFont, tfb, rectCaption, rf)

        xVPad = 0
        ' The pad centres a CaptionHeight-tall band in taller rows; a 20-pixel row with
        ' CaptionHeight 16 puts the icon 2 pixels down.
        If yHeight > CaptionHeight Then
            xVPad = (yHeight - CaptionHeight) \ 2
        End If

        tDrawPoint = New Point(0, yTop + xVPad)

        Dim imgAttr As New System.Drawing.Imaging.ImageAttributes()
        ' Magenta pixels in the check-box images are treated as transparent, so the row background
        ' shows through them.
        imgAttr.SetColorKey(System.Drawing.Color.Magenta, System.Drawing.Color.Magenta)

        If currItem.IsSelected Then
            bmp = My.Resources.alpha_16_checkbox_ticked
            g.DrawImage(bmp, New Rectangle(tDrawPoint.X, tDrawPoint.Y, bmp.Width, bmp.Height), 0, 0, bmp.Width, bmp.Height, GraphicsUnit.Pixel, imgAttr)
        Else
            bmp = My.Resources.alpha_16_checkbox_clear
            g.DrawImage(bmp, New Rectangle(tDrawPoint.X, tDrawPoint.Y, bmp.Width, bmp.Height), 0, 0, bmp.Width, bmp.Height, GraphicsUnit.Pixel, imgAttr)
        End If

        bmp.Dispose()
        imgAttr.Dispose()
        rf.Dispose()
        format.Dispose()

        e.DrawFocusRectangle()

    End Sub

    Private Sub ListSetup()

        ' Row metrics are taken from the list box's own graphics, using the width of its client
        ' area as the layout width.
        Dim g As Graphics = lstBox.CreateGraphics
        Dim captionWidth As Integer = lstBox.ClientSize.Width

        Dim tstring As String = "This is some text"

        CaptionFont = Me.Font
        Dim sz As SizeF

        sz = g.MeasureString(tstring, CaptionFont, captionWidth, StringFormat.GenericDefault)
        ' Int drops the fraction and 1 is added, rounding the height up; a measured 13.8 gives 14,
        ' which the next line then raises to 16.
        CaptionHeight = CType(Int(sz.Height) + 1, Integer)
        If CaptionHeight < 16 Then CaptionHeight = 16

        sz = g.MeasureString("...", CaptionFont)
        ellipsisWidth = CType(Int(sz.Width) + 1, Integer)

        g.Dispose()
    End Sub

    Private Sub RefreshList()

        ' Redrawing is suspended until EndUpdate, so the reload does not repaint once per added
        ' item.
        lstBox.BeginUpdate()

        ' Clearing first means that setting the items again replaces the rows instead of adding
        ' duplicates.
        lstBox.Items.Clear()
        Dim currItem As QuickPickItem
        For Each currItem In pListItems
            lstBox.Items.Add(currItem)
        Next

        lstBox.EndUpdate()

    End Sub

    Private Sub ChangeSelectionStatus()

        Dim currItem As QuickPickItem

        If lstBox.SelectedIndex = -1 Then
            Exit Sub
        End If

        If lstBox.SelectedIndex > lstBox.Items.Count - 1 Then
            Exit Sub
        End If

        ' Every highlighted row is toggled independently, so with several rows highlighted, ticked
        ' ones become unticked and unticked ones become ticked.
        For Each currItem In lstBox.SelectedItems
            If currItem.IsSelected Then
                currItem.IsSelected = False
            Else
                currItem.IsSelected = True
            End If
        Next

        lstBox.Invalidate()

    End Sub

    Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Starting with an empty collection lets Check All, Clear All and GetSelectedItems run
        ' before any items are supplied.
        pListItems = New Collection

    End Sub

    Public Sub SetListItems( _
    ByVal DisplayTextItems As Collection)

        pListItems = New Collection

        Dim currText As String
        Dim currItem As QuickPickItem
        ' Each element is read as a String; the new items start unticked and with no UserData.
        For Each currText In DisplayTextItems
            currItem = New QuickPickItem
            currItem.DisplayText = currText
            pListItems.Add(currItem)
        Next

        ListSetup()
        RefreshList()

    End Sub

    ''' <summary>
    ''' Returns the 1-based positions in pListItems of the ticked items rather than the items
    ''' themselves; ticking the first and third gives 1 and 3, and an empty list if none are ticked.
    ''' </summary>
    Public Function GetSelectedItems() As ArrayList

        Dim selectedItems As New ArrayList

        Dim i As Integer
        Dim currItem As QuickPickItem
        For i = 1 To pListItems.Count
            currItem = pListItems.Item(i)
            If currItem.IsSelected Then
                selectedItems.Add(i)
            End If
        Next

        Return selectedItems

    End Function

End Class
