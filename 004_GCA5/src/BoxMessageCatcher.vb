' Shows a character's pending messages as a titled list, giving each message a
' BoxMessageCatcherMessage child control that the user can dismiss. AdjustLayout does the
' structural work: it measures the title line, disposes the old child controls, creates one
' stacked child per message in pnlInfo, and sets this control's height to fit. The Paint handler
' draws the title bar, then either a "No messages." line or, when messages exist, re-applies the
' current colors to the existing children. When a child is dismissed, the message is removed from
' the character and the whole list is rebuilt, so the children always mirror MyChar.Messages as of
' the last rebuild.
Imports GCA5Engine
Imports System.Drawing.Drawing2D

Public Class BoxMessageCatcher
    ''' <summary>
    ''' Width and height measured during the last AdjustLayout; Paint relies on these for the title
    ''' bar size.
    ''' </summary>
    Private maxWidth As Integer = 0
    Private maxHeight As Integer = 0

    ''' <summary>
    ''' These four values are copied from Padding once, when the control is constructed, so later
    ''' changes to Padding do not reach them.
    ''' </summary>
    Private MarginLeft As Integer = Me.Padding.Left
    Private MarginTop As Integer = Me.Padding.Top
    Private MarginRight As Integer = Me.Padding.Right
    Private MarginBottom As Integer = Me.Padding.Bottom

    ''' <summary>
    ''' Height of one text line, at least 17 pixels; the title bar and the empty-list line are each
    ''' this tall.
    ''' </summary>
    Private LineHeight As Integer = 0

    ''' <summary>
    ''' Message count captured during the last AdjustLayout; Paint uses zero here to choose the "No
    ''' messages." branch.
    ''' </summary>
    Private TotalMessages As Integer = 0

    Private MyChar As GCA5Engine.GCACharacter = Nothing
    Private MyColorProfile As New GCA5Engine.BoxSettingsForm()

    Public Property Title() As String = "Messages"

    Public Property Character() As GCA5Engine.GCACharacter
        Get
            Return MyChar
        End Get
        Set(ByVal value As GCA5Engine.GCACharacter)
            MyChar = value
            ' Assigning a character rebuilds the child controls immediately rather than only
            ' repainting.
            MyColorProfile = GCA5Engine.modConstants.EngineConfig.SystemBoxColors.CharacterFormColors

            AdjustLayout()
        End Set
    End Property

    Private Sub usrMessageCatcher_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        AdjustLayout()
    End Sub

    Private Sub usrMessageCatcher_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        AdjustLayout()
    End Sub

    Private Sub usrMessageCatcher_Layout(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles Me.Layout
        PlaceControls()
    End Sub

    Private Sub usrMessageCatcher_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Dim graphicsObj As Graphics
        Dim MyStringFormat As New StringFormat
        Dim YCoordinate As Integer = 0
        'Draw Base part
        MyStringFormat.Alignment = StringAlignment.Near
        MyStringFormat.LineAlignment = StringAlignment.Center
        MyStringFormat.FormatFlags = StringFormatFlags.NoWrap

        ' The shared color profile is assigned from engine configuration and may be Nothing, so
        ' painting falls back to a default profile.
        If MyColorProfile Is Nothing Then
            MyColorProfile = New GCA5Engine.BoxSettingsForm
        End If

        graphicsObj = e.Graphics
        graphicsObj.Clear(MyColorProfile.BackColor)
        ' pnlInfo's back color is what shows through the 2-pixel gaps between stacked messages.
        pnlInfo.BackColor = MyColorProfile.SubTitleBorderColor

        'title bar
        YCoordinate = MarginTop

        Dim brush2 As System.Drawing.Brush = New System.Drawing.SolidBrush(MyColorProfile.TitleBackColor)
        Dim pen2 As System.Drawing.Pen = New System.Drawing.Pen(MyColorProfile.TitleBorderColor)
        Dim Location As New Point(MarginLeft, YCoordinate)
        ' The title fill stops MarginRight short of the edge, while the text rectangle below
        ' extends to maxWidth - MarginLeft.
        Dim Size As New SizeF(maxWidth - MarginLeft - MarginRight, LineHeight)
        Dim myRectangleF As New RectangleF(Location, Size)

        graphicsObj.FillRectangle(brush2, myRectangleF)
        graphicsObj.DrawRectangle(pen2, MarginLeft, YCoordinate, Size.Width, Size.Height)
        brush2.Dispose()
        pen2.Dispose()

        Location = New Point(MarginLeft, YCoordinate)
        Size = New SizeF(maxWidth - MarginLeft, LineHeight)
        myRectangleF = New RectangleF(Location, Size)

        brush2 = New System.Drawing.SolidBrush(MyColorProfile.TitleForeColor)
        Dim myFont As New Font(Me.Font.FontFamily, Me.Font.Size + 1, FontStyle.Bold)

        graphicsObj.DrawString(Me.Title, myFont, brush2, myRectangleF, MyStringFormat)
        brush2.Dispose()
        myFont.Dispose()

        Dim MessageControl As BoxMessageCatcherMessage
        Dim Message As Object

        ' The list starts below the title line plus the top and bottom padding and one more pixel.
        YCoordinate = YCoordinate + LineHeight + Me.Padding.Bottom + Me.Padding.Top + 1

        ' With no character or no messages, only the placeholder text is drawn and no child
        ' controls are touched.
        If MyChar Is Nothing OrElse TotalMessages = 0 Then
            Location = New Point(MarginLeft, YCoordinate)
            Size = New SizeF(Me.Width, LineHeight)
            myRectangleF = New RectangleF(Location, Size)

            MyStringFormat.Alignment = StringAlignment.Near
            graphicsObj.DrawString("No messages.", Me.Font, Brushes.Black, myRectangleF, MyStringFormat)
            MyStringFormat.Dispose()
            Exit Sub
        End If

        If MyChar Is Nothing = False Then
            ' Only the colors are refreshed here; the set of children changes only in
            ' AdjustLayout.
            For Each Message In Me.pnlInfo.Controls
                If TypeOf (Message) Is BoxMessageCatcherMessage Then
                    MessageControl = Message
                    MessageControl.CaptionBackColor = MyColorProfile.SubTitleBackColor
                    MessageControl.CaptionForeColor = MyColorProfile.SubTitleForeColor
                    MessageControl.MessageBackColor = MyColorProfile.PromptBackColor
                    MessageControl.MessageForeColor = MyColorProfile.PromptForeColor
                    MessageControl.CheckBoxBackColor = MyColorProfile.PromptBackColor
                    MessageControl.CheckBoxForeColor = MyColorProfile.PromptForeColor
                    MessageControl.Refresh()
                    Continue For
                End If
            Next
        End If

        MyStringFormat.Dispose()
    End Sub

    Private Sub AdjustLayout()
        Dim MyCanvas As Graphics = Me.CreateGraphics()
        Dim MySize As SizeF
        Dim MyStringFormat As New StringFormat
        Dim MyMessageControl As BoxMessageCatcherMessage
        Dim MyMessage As GCA5Engine.Message

        MyStringFormat.Alignment = StringAlignment.Near
        MyStringFormat.LineAlignment = StringAlignment.Far
        MyStringFormat.FormatFlags = StringFormatFlags.NoWrap


        maxWidth = Me.Width

        ' A sample string is measured to find the font's line height; the minimum of 17 keeps the
        ' title bar usable with small fonts.
        MySize = MyCanvas.MeasureString("Messages", Me.Font, maxWidth, MyStringFormat)

        LineHeight = CInt(MySize.Height)

        If LineHeight < 17 Then LineHeight = 17

        Me.SuspendLayout()
        maxHeight = LineHeight
        ' The children are copied to an array first so they can be disposed after Clear without
        ' changing the collection during the loop; when there are no children the array is simply
        ' empty.
        Dim OldControls(Me.pnlInfo.Controls.Count - 1) As System.Windows.Forms.Control
        Me.pnlInfo.Controls.CopyTo(OldControls, 0)
        Me.pnlInfo.Controls.Clear()
        For Each OldControl As System.Windows.Forms.Control In OldControls
            OldControl.Dispose()
        Next

        Me.pnlInfo.Width = Me.Width
        Me.pnlInfo.Height = 0
        Me.pnlInfo.Top = LineHeight
        If MyColorProfile Is Nothing = False Then
            Me.pnlInfo.BackColor = MyColorProfile.SubTitleBorderColor
        End If
        Dim Til As Integer = 0
        TotalMessages = 0


        If MyChar Is Nothing = False Then
            TotalMessages = MyChar.Messages.Count
            For Each MyMessage In MyChar.Messages
                MyMessageControl = New BoxMessageCatcherMessage
                AddHandler MyMessageControl.DismissMessage, AddressOf MessageDismissed
                Me.pnlInfo.Controls.Add(MyMessageControl)
                MyMessageControl.CaptionBackColor = MyColorProfile.SubTitleBackColor
                MyMessageControl.CaptionForeColor = MyColorProfile.SubTitleForeColor
                MyMessageControl.MessageBackColor = MyColorProfile.PromptBackColor
                MyMessageControl.MessageForeColor = MyColorProfile.PromptForeColor
                MyMessageControl.CheckBoxBackColor = MyColorProfile.PromptBackColor
                MyMessageControl.CheckBoxForeColor = MyColorProfile.PromptForeColor
                ' Each message is stacked below the previous one with a 2-pixel gap. Height is
                ' read after Message is assigned, so any size the child takes from its message is
                ' counted. Example: three children 50 pixels high give Til values of 0, 52, 104
                ' and 156, and the panel height becomes 154.
                MyMessageControl.Location = New Point(0, Til)
                MyMessageControl.Size = New Size(Me.pnlInfo.Width, 50)
                MyMessageControl.Visible = True
                MyMessageControl.Enabled = True
                MyMessageControl.Message = MyMessage
                Til += MyMessageControl.Height + 2
            Next
            Me.pnlInfo.Height = Til - 2
        End If


        'And adjust the top
        maxHeight = pnlInfo.Top + pnlInfo.Height
        If TotalMessages = 0 Then
            maxHeight = (LineHeight * 2) + 1 'Title + NoMessages box + 1 px

        End If

        Me.Height = maxHeight
        MyCanvas.Dispose()
        Me.ResumeLayout()
    End Sub

    Private Sub PlaceControls()
        'And adjust the top
        Me.pnlInfo.Top = LineHeight + 1
    End Sub

    Private Sub UpdateData()

    End Sub

    Public Sub Rebuild()
        AdjustLayout()
    End Sub

    Private Sub MessageDismissed(ByVal MessageItem As GCA5Engine.Message)
        ' The dismissed message is removed from the character, and Rebuild then recreates every
        ' child from the updated list.
        MyChar.RemoveMessage(MessageItem)
        Rebuild()
    End Sub

    Public Sub RefreshColors()
        ' Only repaints; Paint pushes the new colors to the existing children, so no rebuild is
        ' needed.
        MyColorProfile = GCA5Engine.modConstants.EngineConfig.SystemBoxColors.CharacterFormColors
        Me.Invalidate()
    End Sub

End Class
