''' <summary>
''' Shows a block of wrapped text beside an image and lays both out itself. Each property setter,
''' and each font, padding, width or image-load change, goes through ResizeContents. It pins
''' picImage to the left or right padding edge and sizes it, optionally scaled with the font. It
''' then gives lblLabel the remaining width and centres the shorter of the two vertically. Finally
''' it sets the control's client height to fit. LaidOutWidth stores the width of the last layout, so
''' the control's own height change never triggers another layout.
''' </summary>
Public Class MiserWarningLabel

    Private MyScaleImage As Boolean = False
    Private MyImageAlign As HorizontalAlignment = HorizontalAlignment.Left
    ''' <summary>
    ''' Starts at -1, which no control width equals, so the first Resize always lays out.
    ''' </summary>
    Private LaidOutWidth As Integer = -1

#Region "Overrides"
    <ComponentModel.Category("Appearance"), _
        ComponentModel.EditorBrowsable(ComponentModel.EditorBrowsableState.Always), _
        ComponentModel.Bindable(True), _
        ComponentModel.Browsable(True), _
        ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Visible), _
        ComponentModel.Description("The text associated with the control."), _
        ComponentModel.SettingsBindable(True)> _
        Overrides Property Text() As String
        Get
            Return lblLabel.Text
        End Get
        Set(ByVal value As String)
            ' New text can wrap to a different number of lines, so the height must be recomputed.
            lblLabel.Text = value
            Call ResizeContents()
        End Set
    End Property
#End Region

#Region "New Properties"
    <ComponentModel.Category("Appearance"), _
        ComponentModel.EditorBrowsable(ComponentModel.EditorBrowsableState.Always), _
        ComponentModel.Bindable(True), _
        ComponentModel.Browsable(True), _
        ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Visible), _
        ComponentModel.Description("The image associated with the control."), _
        ComponentModel.SettingsBindable(True)> _
        Public Property Image() As Image
        Get
            Return picImage.Image
        End Get
        Set(ByVal value As Image)
            ' The image's pixel size drives picImage's size and therefore the width left for text.
            picImage.Image = value
            Call ResizeContents()
        End Set
    End Property

    <ComponentModel.Category("Appearance"), _
        ComponentModel.EditorBrowsable(ComponentModel.EditorBrowsableState.Always), _
        ComponentModel.Bindable(True), _
        ComponentModel.Browsable(True), _
        ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Visible), _
        ComponentModel.Description("The alignment for the associated image."), _
        ComponentModel.SettingsBindable(True)> _
        Public Property ImageAlign() As HorizontalAlignment
        Get
            Return MyImageAlign
        End Get
        Set(ByVal value As HorizontalAlignment)
            MyImageAlign = value
            Call ResizeContents()
        End Set
    End Property

    <ComponentModel.Category("Appearance"), _
            ComponentModel.EditorBrowsable(ComponentModel.EditorBrowsableState.Always), _
            ComponentModel.Bindable(True), _
            ComponentModel.Browsable(True), _
            ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Visible), _
            ComponentModel.Description("Force the image to scale in size along with the font size."), _
            ComponentModel.SettingsBindable(True)> _
            Public Property ScaleImage() As Boolean
        Get
            Return MyScaleImage
        End Get
        Set(ByVal value As Boolean)
            MyScaleImage = value
            Call ResizeContents()
        End Set
    End Property
#End Region

#Region "Font and Layout Management"
    Private Sub usrWarningLabel_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.FontChanged
        Call ResizeContents()
    End Sub

    Private Sub usrWarningLabel_PaddingChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PaddingChanged
        Call ResizeContents()
    End Sub

    Private Sub usrWarningLabel_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Only a new width rewraps the text. A height set below, or one a docking parent imposes,
        ' is kept: setting it back would make the two resize each other without end.
        If Me.Width <> LaidOutWidth Then Call ResizeContents()
    End Sub

    ''' <summary>
    ''' An image that loads asynchronously arrives after the setter has run, so layout is repeated
    ''' here.
    ''' </summary>
    Private Sub picImage_LoadCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs) Handles picImage.LoadCompleted
        Call ResizeContents()
    End Sub

    Private Sub ResizeContents()
        Dim TextWidth As Integer = 0
        Dim LabelHeight As Integer = 0
        Dim ImageSizeFactor As Double
        ' Recorded before ClientSize is set at the end. The Resize that setting raises then sees
        ' an unchanged width and returns instead of re-entering.
        LaidOutWidth = Me.Width
        ' Position picImage
        If MyImageAlign = HorizontalAlignment.Left Then
            picImage.Location = New Point(Me.Padding.Left, Me.Padding.Top)
        Else
            picImage.Location = New Point(Me.Width - Me.Padding.Right - picImage.Width, Me.Padding.Top)
        End If
        ' Resize picImage
        If MyScaleImage Then
            ' 8.25 is the standard Windows Forms default font size, so the default font leaves the
            ' image at its own size. A 12-point font gives a factor of about 1.45, turning a 16x16
            ' image into 23x23 after CInt.
            ImageSizeFactor = Me.Font.Size / 8.25
            If picImage.Image Is Nothing Then
                ' With no image, picImage shrinks to one pixel, so the text takes nearly the whole
                ' width.
                picImage.Size = New Size(1, 1)
            Else
                picImage.Size = New Size(CInt(picImage.Image.Width * ImageSizeFactor), CInt(picImage.Image.Height * ImageSizeFactor))
            End If
        Else
            If picImage.Image Is Nothing Then
                picImage.Size = New Size(1, 1)
            Else
                picImage.Size = picImage.Image.Size
            End If
        End If
        ' Width left for the text after the image, the side paddings and the one-pixel gap beside
        ' the image.
        TextWidth = Me.ClientSize.Width - picImage.Width - Me.Padding.Left - Me.Padding.Right - 1
        ' Position the lblLabel
        If MyImageAlign = HorizontalAlignment.Left Then
            lblLabel.Location = New Point(picImage.Right + 1, Me.Padding.Top)
        Else
            lblLabel.Location = New Point(Me.Padding.Left, Me.Padding.Top)
        End If
        ' Equal minimum and maximum widths fix the label's width so the text wraps there, while a
        ' height of 0 means no height limit. For example, a 300-pixel client width, a 32-pixel
        ' image and padding of 4 on each side give 300-32-4-4-1 = 259.
        lblLabel.MaximumSize = New Size(TextWidth, 0)
        lblLabel.MinimumSize = New Size(TextWidth, 0)
        ' get the control height
        If lblLabel.Height < picImage.Height Then
            LabelHeight = picImage.Height
            lblLabel.Top = Me.Padding.Top + ((LabelHeight - lblLabel.Height) \ 2)
        Else
            LabelHeight = lblLabel.Size.Height
            picImage.Top = Me.Padding.Top + ((LabelHeight - picImage.Height) \ 2)
        End If
        ' Keeps at least 10 pixels of content height when both the text and the image are tiny or
        ' empty.
        If LabelHeight < 10 Then LabelHeight = 10
        ' Expand the label to fit the image if larger
        Me.ClientSize = New Size(Me.ClientSize.Width, LabelHeight + Me.Padding.Bottom + Me.Padding.Top)
        ' Repaints immediately rather than waiting for the next paint message.
        Me.Refresh()
    End Sub
#End Region
End Class
