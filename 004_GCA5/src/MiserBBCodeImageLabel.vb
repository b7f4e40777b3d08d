' Lays out an optional left image, a text label and an optional right image in one row, and sizes
' the control to fit them. Every property setter and the font, padding, resize and image-load
' handlers call ResizeContents. That method sizes the images, optionally scaled by font size, and
' hides any that are absent. It then places the label after the left image, centres the shorter of
' text and images vertically and sets the client size. A mouse-up on any of the three children is
' raised again as this control's MouseUp, with flags that say which part was clicked.
Imports System.ComponentModel

Public Class MiserBBCodeImageLabel


#Region "MouseUp Handler"
    ''' <summary>
    ''' Raised for a mouse-up on the label or on either image. The args carry ClickOnImage and
    ''' ClickLeftImage so a handler can tell the three parts apart. X and Y are relative to the
    ''' child that was clicked.
    ''' </summary>
    Public Event MouseUp(ByVal sender As Object, ByVal e As MiserBBCodeImageLabelMouseEventArgs)
#End Region

    ''' <summary>
    ''' When True, ResizeContents scales both images by the current font size divided by 8.25
    ''' points. When False, they keep their natural pixel size.
    ''' </summary>
    Private MyScaleImage As Boolean = False
    ''' <summary>
    ''' Raw text for the inner label; it is copied into lblLabel on each ResizeContents pass, not
    ''' directly by the setter.
    ''' </summary>
    Private MyText As String = Me.Name

#Region "Visible Properties"
    <Bindable(True), _
     Browsable(True), _
     Category("Appearance"), _
     Description("The text associated with the control."), _
     EditorBrowsable(ComponentModel.EditorBrowsableState.Always), _
     DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible), _
     SettingsBindable(True)> _
    Public Overrides Property Text() As String
        Get
            Return MyText
        End Get
        Set(value As String)
            MyText = value
            ' Layout must run again because the label's measured width sets the control's width.
            ResizeContents()
        End Set
    End Property
    <Bindable(True), _
    Browsable(True), _
      Category("Appearance"), _
      Description("The image associated with the control."), _
      EditorBrowsable(ComponentModel.EditorBrowsableState.Always), _
      DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible), _
      SettingsBindable(True)> _
    Public Property Image() As Image
        Get
            Return Me.picImage.Image
        End Get
        Set(value As Image)
            Me.picImage.Image = value
            ' Setting Nothing makes the next layout hide the picture box and shrink it to 1x1.
            ResizeContents()
        End Set
    End Property
    <Bindable(True), _
    Browsable(True), _
    Category("Appearance"), _
    Description("The image associated with the right side of the control."), _
    EditorBrowsable(ComponentModel.EditorBrowsableState.Always), _
    DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible), _
    SettingsBindable(True)> _
    Public Property ImageRight() As Image
        Get
            Return Me.picImageRight.Image
        End Get
        Set(value As Image)
            Me.picImageRight.Image = value
            ResizeContents()
        End Set
    End Property
    <Bindable(True), _
    Browsable(True), _
    Category("Appearance"), _
    Description("Force the image to scale in size along with the font size."), _
    EditorBrowsable(ComponentModel.EditorBrowsableState.Always), _
     DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible), _
     SettingsBindable(True)> _
    Public Property ScaleImage() As Boolean
        Get
            Return MyScaleImage
        End Get
        Set(value As Boolean)
            MyScaleImage = value
            ResizeContents()
        End Set
    End Property
#End Region

#Region "Events"
    Private Sub usrWarningLabel_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.FontChanged
        ResizeContents()
    End Sub
    Private Sub usrWarningLabel_PaddingChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PaddingChanged
        ResizeContents()
    End Sub
    ''' <summary>
    ''' This also fires when ResizeContents sets ClientSize to a new size, so layout runs again.
    ''' Assigning a size equal to the current one raises no Resize, which ends the repeat once the
    ''' layout settles.
    ''' </summary>
    Private Sub usrWarningLabel_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ResizeContents()
    End Sub
    ''' <summary>
    ''' An image loaded asynchronously has no size until loading completes, so layout runs again
    ''' when either picture box finishes.
    ''' </summary>
    Private Sub picImage_LoadCompleted(sender As Object, e As System.ComponentModel.AsyncCompletedEventArgs) Handles picImage.LoadCompleted, picImageRight.LoadCompleted
        ResizeContents()
    End Sub
#End Region

#Region "Functions"
    ''' <summary>
    ''' Resize the image and label within the control.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ResizeContents()
        Dim NewHeightImage As Integer
        Dim NewHeightLabel As Integer
        Dim LabelOffset As Integer
        Dim PictureSize As Size
        Dim NewWidth As Integer

        ' Font size at which ScaleImage leaves images at 100 percent; 8.25 pt is the Windows Forms
        ' default font size.
        Const FontSizeFor100Percent As Double = 8.25

        NewWidth = 0
        NewHeightLabel = 0

        picImage.Location = New Point(Me.Padding.Left, Me.Padding.Top)

        ' Set the beginning point of the inner right-side image
        picImageRight.Location = New Point(Me.ClientSize.Width - picImageRight.Width - Me.Padding.Right, Me.Padding.Top)

        If MyScaleImage = True Then
            Dim ImageScale As Double
            ' Example: a 12 pt font gives 12 / 8.25 ≈ 1.4545, so a 16x16 image becomes 23x23 after
            ' the implicit Double-to-Integer rounding in New Size.
            ImageScale = (Me.Font.Size / FontSizeFor100Percent)
            If picImage.Image IsNot Nothing Then
                picImage.Size = New Size(picImage.Image.Width * ImageScale, picImage.Image.Height * ImageScale)
            End If
            If picImageRight.Image IsNot Nothing Then
                picImageRight.Size = New Size(picImageRight.Image.Width * ImageScale, picImageRight.Image.Height * ImageScale)
            End If
        Else
            If picImage.Image IsNot Nothing Then
                ' Without scaling, the picture box matches the image exactly.
                picImage.Size = picImage.Image.Size
            End If
            If picImageRight.Image IsNot Nothing Then
                picImageRight.Size = picImageRight.Image.Size
            End If

        End If
        ' Make the pictureboxes disappear when no image has been set.
        If picImage.Image Is Nothing Then
            ' The invisible 1x1 box still counts in the width sum below and puts the label at
            ' Padding.Left + 2.
            picImage.Visible = False
            picImage.Width = 1
            picImage.Height = 1
        Else
            picImage.Visible = True
        End If
        If picImageRight.Image Is Nothing Then
            picImageRight.Visible = False
            picImageRight.Width = 1
            picImageRight.Height = 1
        Else
            picImageRight.Visible = True
        End If

        ' Set the text into the label
        lblLabel.Text = MyText

        ' One pixel of gap separates the left image from the text. The top set here is provisional
        ' and changes below when the images are taller.
        lblLabel.Location = New Point(picImage.Right + 1, Me.Padding.Top)
        ' Two pixels are added beyond the measured text width.
        lblLabel.Width = lblLabel.MeasuredWidth + 2
        ' Example: with Padding.Left 3, a 16 px left image, a label measuring 40 (width 42) and no
        ' right image (width 1), the result is 42 + 16 + 1 + 1 + 3 = 63. NewWidth then adds
        ' Padding.Right.
        LabelOffset = lblLabel.Width + picImage.Width + 1 + picImageRight.Width + Me.Padding.Left
        NewWidth = LabelOffset + Me.Padding.Right

        ' The taller of the two images decides whether the text or the images set the row height.
        NewHeightImage = picImage.Height
        If picImageRight.Height > picImage.Height Then
            NewHeightImage = picImageRight.Height
        End If
        If lblLabel.Height < NewHeightImage Then
            ' The label is shorter than the image.
            NewHeightLabel = NewHeightImage ' Use the image height for the control
            ' Example: images 24 high and a 13 px label give (24 - 13) \ 2 = 5, so the label sits
            ' 5 px below Padding.Top.
            lblLabel.Top = Me.Padding.Top + ((NewHeightLabel - lblLabel.Height) \ 2)
        Else
            NewHeightLabel = lblLabel.Size.Height ' Use the label height for the control
            ' When the text is at least as tall as the images, both images are centred on it
            ' instead; before this their tops were at Padding.Top.
            picImage.Top = Me.Padding.Top + ((NewHeightLabel - picImage.Height) \ 2)
            picImageRight.Top = Me.Padding.Top + ((NewHeightLabel - picImageRight.Height) \ 2)
        End If


        ' Keeps at least 10 px of content height, even with empty text and no images.
        If NewHeightLabel < 10 Then NewHeightLabel = 10
        If NewHeightLabel < PictureSize.Height Then NewHeightLabel = PictureSize.Height

        ' The height adds the vertical padding to the content height; the width already includes
        ' both side paddings.
        Me.ClientSize = New Size(NewWidth, NewHeightLabel + Me.Padding.Bottom + Me.Padding.Top)
        Me.Refresh()
    End Sub
    Private Sub lblLabel_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles lblLabel.MouseUp
        ' A click on the text reports both flags as False.
        Dim mevent As New MiserBBCodeImageLabelMouseEventArgs(e, False, False)
        RaiseEvent MouseUp(Me, mevent)
    End Sub
    Private Sub picImage_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles picImage.MouseUp
        ' Left image: the click is on an image, and it is the left one.
        Dim mevent As New MiserBBCodeImageLabelMouseEventArgs(e, True, True)
        RaiseEvent MouseUp(Me, mevent)
    End Sub
    Private Sub picImageRight_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles picImageRight.MouseUp
        ' Right image: the click is on an image, but not the left one.
        Dim mevent As New MiserBBCodeImageLabelMouseEventArgs(e, True, False)
        RaiseEvent MouseUp(Me, mevent)
    End Sub
#End Region
End Class

''' <summary>
''' Mouse-up data with two added flags that describe which part of MiserBBCodeImageLabel was hit.
''' </summary>
Public Class MiserBBCodeImageLabelMouseEventArgs
    Inherits MouseEventArgs

    Private MyClickOnImage As Boolean = False
    Private MyClickLeftImage As Boolean = False

    Public ReadOnly Property ClickOnImage() As Boolean
        Get
            Return MyClickOnImage
        End Get
    End Property
    ''' <summary>
    ''' True only for the left image; it is False both for the text and for the right image.
    ''' </summary>
    Public ReadOnly Property ClickLeftImage() As Boolean
        Get
            Return MyClickLeftImage
        End Get
    End Property
    ''' <summary>
    ''' Copies the button, click count, position and wheel delta from an existing event, so X and Y
    ''' stay relative to the child control that raised it.
    ''' </summary>
    Public Sub New(e As MouseEventArgs, OnImage As Boolean, LeftImage As Boolean)
        ' Copy the supplied values from the MouseEventArgs.
        MyBase.New(e.Button, e.Clicks, e.X, e.Y, e.Delta)
        MyClickOnImage = OnImage
        MyClickLeftImage = LeftImage
    End Sub
    Public Sub New(Button As MouseButtons, Click As Integer, X As Integer, Y As Integer, Delta As Integer, OnImage As Boolean, LeftImage As Boolean)
        ' Create a MouseEventArgs, adding our new variables to the constructor.
        MyBase.New(Button, Click, X, Y, Delta)
        MyClickOnImage = OnImage
        MyClickLeftImage = LeftImage
    End Sub
End Class
