''' <summary>
''' Hides itself whenever it holds no messages. Each message's text is its key, so the same text is
''' listed once.
''' </summary>
Public Class usrErrorLister
    ' wrapper for an error message
    Public Class CErrorMessage
        ' instance on one message
        Public Message As String            ' the message
        ''' <summary>
        ''' Double-clicking casts this to Control and recolours it, so only a Control can be stored
        ''' here.
        ''' </summary>
        Public Control As Object            ' the associated control
    End Class
    ' event raised when the user wants to see an error (or, rather, where the error was detected.
    Public Delegate Sub ErrorDoubleClickedEventHandler(ByVal ErrorMessage As CErrorMessage, ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event ErrorDoubleClicked As ErrorDoubleClickedEventHandler

    ''' <summary>
    ''' VB Collection keys compare without regard to case, so messages differing only in case count
    ''' as duplicates.
    ''' </summary>
    Private MyMessages As New Collection                ' list of Error messages

    Private Sub usrErrorLister_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' make sure that we are drawn reasonably
        ' if there are no errors to show, we don't, by default, show ourselves - although that can be overridden
        AdjustLayout()
    End Sub

    ''' <summary>
    ''' Owner-draw-variable items are measured only when added, so the list is rebuilt to measure
    ''' heights again at the new width.
    ''' </summary>
    Private Sub lstErrors_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstErrors.Resize
        ' a resized listbox will resize the working messages, which means that we will change the item height of those messages.
        ' so we want to redo the layout (which, being data-driven, also resizes us) to fit the new widths.
        AdjustLayout()
    End Sub

    Private Sub lstErrors_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstErrors.MouseDoubleClick
        ' if a double click happens, it must be about a selected message
        If lstErrors.SelectedIndex = -1 Then Exit Sub
        ' Skip a double-click that lands with no item selected.
        If lstErrors.SelectedIndex > lstErrors.Items.Count - 1 Then Exit Sub

        Dim MyErrorMessage As CErrorMessage = CType(lstErrors.Items.Item(lstErrors.SelectedIndex), CErrorMessage)    ' get pointer to error class
        ' we need to show this control, so we do whatever showthis will do for the control
        With MyErrorMessage
            Dim MyControl As Control = CType(.Control, Control)
            ' Yellow marks the control that caused the error. Nothing here restores its colour.
            MyControl.BackColor = Color.Yellow      ' set to error colour
            MyControl.Select()
        End With
        ' now raise the event so that the owner knows what's happening
        RaiseEvent ErrorDoubleClicked(MyErrorMessage, Me, New System.EventArgs)

    End Sub
    Private Sub lstErrors_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles lstErrors.DrawItem
        ' our drawing routine
        If e.Index = -1 Then Exit Sub

        Dim x, y, width, height As Integer

        ' This is the actual size of the painting area for this item.
        With e.Bounds
            x = .Left
            y = .Top
            width = .Width
            height = .Height
        End With

        ' we can use these various formats and so on.
        Dim hdrColumnHead As New StringFormat
        Dim vwSheetNumber As New StringFormat
        Dim MyErrorMessage As CErrorMessage = CType(lstErrors.Items.Item(e.Index), CErrorMessage)    ' get pointer to error class
        hdrColumnHead.Alignment = StringAlignment.Near
        hdrColumnHead.LineAlignment = StringAlignment.Center
        hdrColumnHead.FormatFlags = StringFormatFlags.MeasureTrailingSpaces

        ' This graphics object will be used to draw the item.
        Dim g As Graphics = e.Graphics

        ' Paint the background.
        e.DrawBackground()

        ' draw the border of the item
        Dim BoxPoint As New Point(x, y)
        Dim BoxSize As New SizeF(CSng(width), CSng(height))
        Dim myBrush As Brush
        Dim myPen As Pen
        ' Selected items get a filled highlight. Others get only a light outline.
        If CBool(e.State And DrawItemState.Selected) Then
            myBrush = SystemBrushes.HighlightText
            myPen = SystemPens.Highlight
            g.FillRectangle(SystemBrushes.Highlight, New RectangleF(BoxPoint, BoxSize))
            ' Subtracting the pen width keeps the right and bottom edges inside the item. At width
            ' 249 with a 1-pixel pen, the 248-wide rectangle covers 249 pixels.
            g.DrawRectangle(myPen, BoxPoint.X, BoxPoint.Y, BoxSize.Width - myPen.Width, BoxSize.Height - myPen.Width)
        Else
            myBrush = SystemBrushes.ControlText
            myPen = SystemPens.ControlLight
            g.DrawRectangle(myPen, BoxPoint.X, BoxPoint.Y, BoxSize.Width - myPen.Width, BoxSize.Height - myPen.Width)
        End If

        ' Text starts at x=16, which leaves the left column for the 16x16 warning icon.
        BoxPoint = New Point(16, y)
        BoxSize = New SizeF(CSng(width - 16), CSng(height))
        ' draw the text
        Dim rectF1 As New RectangleF(BoxPoint, BoxSize)
        g.DrawString(MyErrorMessage.Message, lstErrors.Font, myBrush, rectF1, hdrColumnHead)

        Dim offset As Integer = 0
        If height > 16 Then
            ' Centres the icon vertically. For a 30-pixel row the offset is (30-16)\2 = 7.
            offset = (height - 16) \ 2
        End If
        ' draw the image - 16 x 16 (could be anywhere)
        BoxPoint = New Point(0, y + offset)
        Dim imgAttrib As New System.Drawing.Imaging.ImageAttributes
        ' Magenta pixels in the icon are drawn transparent.
        imgAttrib.SetColorKey(Color.Magenta, Color.Magenta)
        Dim bmp As New Bitmap(My.Resources.toolbit_16_warning)
        g.DrawImage(bmp, New Rectangle(BoxPoint.X, BoxPoint.Y, bmp.Width, bmp.Height), 0, 0, bmp.Width, bmp.Height, GraphicsUnit.Pixel, imgAttrib)

        ' If the ListBox has focus, draw the focus rectangle around the selected item.
        e.DrawFocusRectangle()

    End Sub
    Private Sub lstErrors_MeasureItem(ByVal sender As Object, ByVal e As System.Windows.Forms.MeasureItemEventArgs) Handles lstErrors.MeasureItem

        ' determine the height and width of each item. Use e.itemWidth and e.itemHeight
        ' our layout depends on the width of the containing listbox/control (which should, in turn, depend on the width of the 
        ' container). It is fixed everywhere else.
        Dim MyHeight As Integer         ' storing the height of our list item
        Dim MyWidth As Integer = 0      ' we don't use the width
        Dim MyBorder As Integer = 0     ' currently have no border (but set it if we do)
        ' Same 16-pixel icon column as in drawing, so measured wrapping matches the drawn text.
        Dim MyDocWidth As Integer = Me.lstErrors.ClientSize.Width - 16
        MyHeight = 0

        If e.Index = -1 Then Exit Sub
        If e.Index > lstErrors.Items.Count - 1 Then Exit Sub

        Dim MyErrorMessage As CErrorMessage = CType(lstErrors.Items.Item(e.Index), CErrorMessage)    ' get pointer to error class

        Dim hdrColumnHead As New StringFormat
        hdrColumnHead.Alignment = StringAlignment.Near
        hdrColumnHead.LineAlignment = StringAlignment.Center
        hdrColumnHead.FormatFlags = StringFormatFlags.MeasureTrailingSpaces

        Dim g As Graphics = e.Graphics
        ' measure the string height (assume that the width is static)
        Dim hdrSizeF As SizeF = g.MeasureString(MyErrorMessage.Message, lstErrors.Font, MyDocWidth, hdrColumnHead)
        ' Truncating and adding 1 rounds up: a height of 14.3 becomes 15.
        MyHeight = CInt(Int(hdrSizeF.Height) + 1)

        ' if the title string height is < 16, set the label height to 16
        If MyHeight < 16 Then
            ' No row is shorter than the icon.
            MyHeight = 16
        End If
        e.ItemWidth = MyDocWidth                ' width must be defined, fractions not allowed.
        e.ItemHeight = MyHeight

    End Sub

    ''' <summary>
    ''' An unknown message is ignored. The list is still rebuilt, and it hides when empty.
    ''' </summary>
    Public Sub ClearError(ByVal ErrorMessage As String)
        ' we clear an error
        If MyMessages.Contains(ErrorMessage) Then   ' remove it if defined
            MyMessages.Remove(ErrorMessage)
        End If
        AdjustLayout()

    End Sub
    Public Sub AddError(ByVal ErrorMessage As String, ByVal Control As Object)
        ' we add the error message and control, if the message is not defined
        Dim MyMessage As New usrErrorLister.CErrorMessage
        With MyMessage
            .Message = ErrorMessage
            .Control = Control
        End With

        ' The object is built before this check. A duplicate keeps the first message's control.
        If MyMessages.Contains(ErrorMessage) Then Exit Sub      ' if already defined, exit
        MyMessages.Add(MyMessage, ErrorMessage)                 ' add the error class wuth the error string as the key
        lstErrors.Items.Add(MyMessage)                      ' and show it
        ' The first message needs AdjustLayout to make the control visible. Later ones are only
        ' repainted.
        If MyMessages.Count = 1 Then
            AdjustLayout()      ' raises the panel
        Else
            Me.Invalidate()     ' otherwise we want to repaint
        End If

    End Sub
    Public Function ErrorsCount() As Integer
        Return MyMessages.Count
    End Function
    Public Sub Clear()
        ' we just remove all messages and clear our report
        MyMessages.Clear()
        AdjustLayout()
    End Sub

    Private Sub AdjustLayout()
        ' adjust the layouut, according to how many messages we have, and whether they have been added/removed
        Dim MyMessage As CErrorMessage

        Me.SuspendLayout()
        lstErrors.BeginUpdate()                     ' start adding to the listbox

        ' Rebuilt from the collection, so the list shows exactly the stored messages in insertion
        ' order.
        lstErrors.Items.Clear()
        If MyMessages IsNot Nothing Then
            For Each MyMessage In MyMessages
                lstErrors.Items.Add(MyMessage)
            Next
        End If

        lstErrors.EndUpdate()                       ' end updating the list box

        Me.ResumeLayout()

        ' At design time it stays visible so the control can be edited.
        If Not Me.DesignMode Then
            If MyMessages.Count = 0 Then
                Me.Visible = False
            Else
                Me.Visible = True
            End If
        End If

    End Sub
End Class
