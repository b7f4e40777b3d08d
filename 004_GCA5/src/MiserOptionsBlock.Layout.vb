' The rest of MiserOptionsBlock: the layout that the property setters and the Layout, Resize and
' ControlAdded handlers call. 002's MiserOptionsBlock builds this file too (linked in its .vbproj).
Partial Public Class MiserOptionsBlock

    ''' <summary>
    ''' Works out the title bar, the prompt and the content box from the font and the width, restacks
    ''' the children and sets the height to end below the last one (unless docked to fill). With no
    ''' prompt and an 8.25 pt font, the first child starts at 9,22 and is SuggestedChildObjectWidth wide.
    ''' </summary>
    Private Sub AdjustLayout()
        Dim TitleFont As Font = Me.Font
        If Not SubduedTitle Then TitleFont = New Font(Me.Font.FontFamily, Me.Font.Size + 1, FontStyle.Bold)
        Dim FullWidth As Integer = Me.ClientSize.Width
        Dim TitleHeight As Integer = TitleFont.Height
        If MyShowImage AndAlso MyPictureBox.Image IsNot Nothing Then TitleHeight = Math.Max(TitleHeight, MyPictureBox.Height)
        MyTitleBarLocation = New Point(0, 0)
        MyTitleBarSize = New Size(FullWidth, TitleHeight + 2 * InternalPadding)
        MyTitleTextLocation = New Point(InternalPadding, InternalPadding)
        MyTitleTextSize = New Size(FullWidth - 2 * InternalPadding, TitleHeight)
        Dim y As Integer = MyTitleBarSize.Height
        If MyPrompt <> "" Then
            Dim TextWidth As Integer = Math.Max(FullWidth - 4 * InternalPadding, 1)
            Dim PromptHeight As Integer = TextRenderer.MeasureText(MyPrompt, Me.Font, New Size(TextWidth, 0), TextFormatFlags.WordBreak).Height
            MyPromptBarLocation = New Point(InternalPadding, y)
            MyPromptBarSize = New Size(FullWidth - 2 * InternalPadding, PromptHeight + 2 * InternalPadding)
            MyPromptTextLocation = New Point(2 * InternalPadding, y + InternalPadding)
            MyPromptTextSize = New Size(TextWidth, PromptHeight)
            y += MyPromptBarSize.Height
        End If
        ContentInnerLeft = 3 * InternalPadding
        ContentInnerTop = y
        ContentInnerWidth = FullWidth - 6 * InternalPadding
        InternalControlWidth = ContentInnerWidth
        usrOptionsBlock_Layout(Me, Nothing)
        If Me.Dock <> DockStyle.Fill Then Me.Height = ContentInnerHeight + 2 * InternalPadding
        MyContentBoxLocation = New Point(InternalPadding, y)
        MyContentBoxSize = New Size(FullWidth - 2 * InternalPadding, Me.ClientSize.Height - y - InternalPadding)
        Invalidate()
    End Sub

End Class
