' Lays out a user control made of a picture box and a word-wrapping label: the image sits at the
' left or right edge inside the padding, and the label takes the rest of the client width. Every
' property setter, and the font, padding, image-load and width-change events, calls
' ResizeContents. That method sizes the image, optionally scaling it with the font, and fixes the
' label width so its text wraps. It then centres the shorter of the two vertically and sets the
' control height to fit. LaidOutWidth holds the width of the last layout, so the Resize handler
' can tell a new width from a height-only change.
Imports System
Imports System.ComponentModel
Imports System.Windows.Forms

Partial Public Class MiserWarningLabel

    Private MyScaleImage As Boolean = False
    Private MyImageAlign As HorizontalAlignment = HorizontalAlignment.Left
    ''' <summary>
    ''' Starts at -1, which no control width equals, so the first Resize always runs a layout.
    ''' </summary>
    Private LaidOutWidth As Integer = -1


    <Browsable(True), _
    EditorBrowsable(EditorBrowsableState.Always), _
    Bindable(True), _
    SettingsBindable(True), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), _
    Category("Appearance"), _
    Description("The text associated with the control.")> _
    Public Overrides Property Text() As String
        Get
            Return lblLabel.Text
        End Get
        Set(ByVal value As String)
            ' New text can wrap to a different number of lines, so the control height is
            ' recomputed right after.
            lblLabel.Text = value
            ResizeContents()
        End Set
    End Property

    <Browsable(True), _
    EditorBrowsable(EditorBrowsableState.Always), _
    Bindable(True), _
    SettingsBindable(True), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), _
    Category("Appearance"), _
    Description("The image associated with the control.")> _
    Public Property Image() As Image
        Get
            Return picImage.Image
        End Get
        Set(ByVal value As Image)
            picImage.Image = value
            ResizeContents()
        End Set
    End Property

    <Browsable(True), _
    EditorBrowsable(EditorBrowsableState.Always), _
    Bindable(True), _
    SettingsBindable(True), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), _
    Category("Appearance"), Description("The alignment for the associated image.")> _
    Public Property ImageAlign() As HorizontalAlignment
        Get
            Return MyImageAlign
        End Get
        Set(ByVal value As HorizontalAlignment)
            ' Switching alignment moves the image to the other edge and the label to the opposite
            ' side of it.
            MyImageAlign = value
            ResizeContents()
        End Set
    End Property


    <Browsable(True), _
     EditorBrowsable(EditorBrowsableState.Always), _
     Bindable(True), _
     SettingsBindable(True), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), _
     Category("Appearance"), _
     Description("Force the image to scale in size along with the font size.")> _
    Public Property ScaleImage() As Boolean
        Get
            Return MyScaleImage
        End Get
        Set(ByVal value As Boolean)
            MyScaleImage = value
            ResizeContents()
        End Set
    End Property

    ''' <summary>
    ''' A font change alters the wrapped text height and, when ScaleImage is on, the image size as
    ''' well.
    ''' </summary>
    Private Sub usrWarningLabel_FontChanged(ByVal sender As Object, _
                                            ByVal e As System.EventArgs) _
    Handles Me.FontChanged
        ResizeContents()
    End Sub

    Private Sub usrWarningLabel_PaddingChanged(ByVal sender As Object, _
                                               ByVal e As System.EventArgs) _
    Handles Me.PaddingChanged

        ResizeContents()
    End Sub

    Private Sub usrWarningLabel_Resize(ByVal sender As Object, _
                                       ByVal e As System.EventArgs) _
    Handles Me.Resize
        ' Only a new width rewraps the text. A height set below, or one a docking parent imposes,
        ' is kept: setting it back would make the two resize each other without end.
        If Me.Width <> LaidOutWidth Then ResizeContents()
    End Sub

    ''' <summary>
    ''' An image loaded asynchronously only has its real size once loading completes, so layout is
    ''' redone here.
    ''' </summary>
    Private Sub picImage_LoadCompleted(ByVal sender As Object, _
                                       ByVal e As System.ComponentModel.AsyncCompletedEventArgs) _
    Handles picImage.LoadCompleted
        ResizeContents()
    End Sub

    Private Sub ResizeContents()
        Dim intLabelWidth = 0
        Dim intHeight = 0
        Dim sngFontRatio As Double
        ' Recorded before ClientSize is set below, so the Resize raised by that assignment sees an
        ' unchanged width and returns.
        LaidOutWidth = Me.Width

        If MyImageAlign = HorizontalAlignment.Left Then
            picImage.Location = New Point(Me.Padding.Left, Me.Padding.Top)
        Else
            picImage.Location = New Point(Me.Width - Me.Padding.Right - picImage.Width, Me.Padding.Top)
        End If

        If MyScaleImage Then
            ' 8.25 is the standard Windows Forms default font size, so the default font keeps the
            ' image at its natural size. With a 12-point font the ratio is about 1.4545, and a
            ' 16x16 image becomes CInt(23.27) = 23 pixels square.
            sngFontRatio = Me.Font.Size / 8.25
            If picImage.Image Is Nothing Then
                ' With no image, a 1x1 box keeps the width arithmetic below valid and leaves
                ' almost the whole width to the label.
                picImage.Size = New Size(1, 1)
            Else
                picImage.Size = New Size(CInt(picImage.Image.Width * sngFontRatio), _
                                         CInt(picImage.Image.Height * sngFontRatio))
            End If
        Else
            If picImage.Image Is Nothing Then
                picImage.Size = New Size(1, 1)
            Else
                picImage.Size = picImage.Image.Size
            End If
        End If

        ' With a 256-pixel-wide client, a 24-pixel image and no padding, the label gets 256 - 24 -
        ' 0 - 0 - 1 = 231 pixels.
        intLabelWidth = Me.ClientSize.Width - picImage.Width - _
                        Me.Padding.Left - Me.Padding.Right - 1

        If MyImageAlign = HorizontalAlignment.Left Then
            ' The extra pixel leaves a gap between image and text, matching the 1 subtracted from
            ' the label width above.
            lblLabel.Location = New Point(picImage.Right + 1, Me.Padding.Top)
        Else
            lblLabel.Location = New Point(Me.Padding.Left, Me.Padding.Top)
        End If

        ' Setting the minimum and maximum width to the same value, with unlimited height, fixes
        ' the label's width. Its height is left free for the wrapped text, which the comparison
        ' below reads.
        lblLabel.MaximumSize = New Size(intLabelWidth, 0)
        lblLabel.MinimumSize = New Size(intLabelWidth, 0)

        'Figure out whether the height should be the text height or the image height.
        ' Take the larger of the two.
        If lblLabel.Height < picImage.Height Then
            intHeight = picImage.Height
            ' Integer division centres the label. With a 32-pixel image and a 13-pixel label, the
            ' label top is Padding.Top + 19 \ 2 = Padding.Top + 9.
            lblLabel.Top = Me.Padding.Top + ((intHeight - lblLabel.Height) \ 2)
        Else
            intHeight = lblLabel.Size.Height
            ' Here the text is at least as tall as the image, so the image is centred against the
            ' label instead.
            picImage.Top = Me.Padding.Top + ((intHeight - picImage.Height) \ 2)
        End If

        'If the Height is less than 10 pixels, set it to 10 pixels.  Anything less than 10 will look silly.
        If intHeight < 10 Then
            intHeight = 10
        End If
        ' Setting ClientSize raises Resize; only the height changes here, so it lays out nothing again.
        Me.ClientSize = New Size(Me.ClientSize.Width, intHeight + Me.Padding.Bottom + Me.Padding.Top)

        Me.Refresh()    'Redraw the screen in case of resize
    End Sub

End Class
