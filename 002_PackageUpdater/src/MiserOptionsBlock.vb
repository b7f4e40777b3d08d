' Implements a container user control that frames its child controls in a colored box with a title
' bar, an optional image in that bar, and an optional prompt strip. Private location and size
' fields hold the rectangle of each region, and the Paint handler draws from them as they stand.
' The Layout handler stacks every visible child vertically, starting at ContentInnerTop and
' ContentInnerLeft, and records where the stack ends. Font, image and scale changes go through
' ResizeContents to resize the private PictureBox that holds the image. Resize, style and
' child-collection changes call AdjustLayout directly.
Imports System.ComponentModel
Imports System.ComponentModel.Design
<Designer("System.Windows.Forms.Design.ParentControlDesigner,System.Design", GetType(System.ComponentModel.Design.IDesigner))> Public Class MiserOptionsBlock

    Inherits UserControl
    ''' <summary>
    ''' Starting point for stacking children in the Layout handler. A ContentInnerTop of 0 makes
    ''' Layout call AdjustLayout before placing anything.
    ''' </summary>
    Dim ContentInnerLeft As Integer = 0
    Dim ContentInnerTop As Integer = 0
    Dim ContentInnerWidth As Integer = 0
    Dim ContentInnerHeight As Integer = 0
    Private MyTitleBarLocation As Point
    Private MyTitleBarSize As Size
    Private MyPromptBarLocation As Point
    Private MyPromptBarSize As Size
    Private MyTitleTextLocation As Point
    Private MyTitleTextSize As Size
    Private MyPromptTextLocation As Point
    Private MyPromptTextSize As Size
    Private MyContentBoxLocation As Point
    Private MyContentBoxSize As Size
    ''' <summary>
    ''' Gap kept between a right-aligned image and the right edge of the title bar.
    ''' </summary>
    Dim InternalPadding As Integer = 3
    Dim InternalControlWidth As Integer = 0
    ''' <summary>
    ''' When True the title uses the control's own font. When False, each paint creates a bold font
    ''' one point larger and disposes it afterward.
    ''' </summary>
    Property SubduedTitle() As Boolean = True
    Dim MyTitle As String = "Title"
    Dim MyPrompt As String = "Prompt Text Here"
    Dim MyBoxColor As Color = Color.Gainsboro
    Dim MyContentBackColor As Color = Color.White
    Dim MyTitleBackColor As Color = Color.Gainsboro
    Dim MyTitleForeColor As Color = Color.Black
    Dim MyPromptBackColor As Color = Color.WhiteSmoke
    Dim MyPromptForeColor As Color = Color.Black
    ''' <summary>
    ''' Holds the image and its display size. Paint reads both its Image and its Width and Height.
    ''' </summary>
    Dim MyPictureBox As New PictureBox
    Dim MyScaleImage As Boolean = False
    Dim MyShowImage As Boolean = False
    ''' <summary>
    ''' Left is the zero value of HorizontalAlignment, so a new control aligns the image left until
    ''' ImageAlign is set.
    ''' </summary>
    Dim MyImageAlignment As HorizontalAlignment
    <Browsable(True), _
 EditorBrowsable(EditorBrowsableState.Always), _
 Category("Appearance"), _
 SettingsBindable(True), _
 Bindable(True), _
 DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), _
 Description("The title text for the control's title bar.")> _
    Public Property Title() As String
        Get
            Return MyTitle
        End Get
        Set(ByVal MyVal As String)
            MyTitle = MyVal
            ' Only repaints. The title is drawn into the existing title rectangle, so a longer
            ' title does not change the geometry.
            Invalidate()
        End Set
    End Property

    <Browsable(True), _
EditorBrowsable(EditorBrowsableState.Always), _
Category("Appearance"), _
SettingsBindable(True), _
Bindable(True), _
DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), _
Description("The prompt text for the control's prompt area.")> _
    Public Property Prompt() As String
        Get
            Return MyPrompt
        End Get
        Set(ByVal MyVal As String)
            MyPrompt = MyVal
            Invalidate()
        End Set
    End Property

    <Browsable(True), _
EditorBrowsable(EditorBrowsableState.Always), _
Category("Appearance"), _
SettingsBindable(True), _
Bindable(True), _
DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), _
Description("The color of the box frame.")> _
    Public Property BoxColor() As Color
        Get
            Return MyBoxColor
        End Get
        Set(ByVal MyVal As Color)
            MyBoxColor = MyVal
            Invalidate()
        End Set
    End Property

    <Browsable(True), _
    EditorBrowsable(EditorBrowsableState.Always), _
    Category("Appearance"), _
    SettingsBindable(True), _
    Bindable(True), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), _
    Description("The color of the interior background.")> _
    Public Property ContentBackColor() As Color
        Get
            Return MyContentBackColor
        End Get
        Set(ByVal MyVal As Color)
            MyContentBackColor = MyVal
            Invalidate()
        End Set
    End Property
    <Browsable(True), _
    EditorBrowsable(EditorBrowsableState.Always), _
    Category("Appearance"), _
    SettingsBindable(True), _
    Bindable(True), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), _
    Description("The background color for the title bar.")> _
    Public Property TitleBackColor() As Color
        Get
            Return MyTitleBackColor
        End Get
        Set(ByVal MyVal As Color)
            MyTitleBackColor = MyVal
            Invalidate()
        End Set
    End Property

    <Browsable(True), _
    EditorBrowsable(EditorBrowsableState.Always), _
    Category("Appearance"), _
    SettingsBindable(True), _
    Bindable(True), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), _
    Description("The foreground color for the title bar.")> _
    Public Property TitleForeColor() As Color
        Get
            Return MyTitleForeColor
        End Get
        Set(ByVal MyVal As Color)
            MyTitleForeColor = MyVal
            Invalidate()
        End Set
    End Property
    <Browsable(True), _
    EditorBrowsable(EditorBrowsableState.Always), _
    Category("Appearance"), _
    SettingsBindable(True), _
    Bindable(True), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), _
    Description("The background color for the prompt area.")> _
    Public Property PromptBackColor() As Color
        Get
            Return MyPromptBackColor
        End Get
        Set(ByVal MyVal As Color)
            MyPromptBackColor = MyVal
            Invalidate()
        End Set
    End Property

    <Browsable(True), _
    EditorBrowsable(EditorBrowsableState.Always), _
    Category("Appearance"), _
    SettingsBindable(True), _
    Bindable(True), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), _
    Description("The foreground color for the prompt area.")> _
    Public Property PromptForeColor() As Color
        Get
            Return MyPromptForeColor
        End Get
        Set(ByVal MyVal As Color)
            MyPromptForeColor = MyVal
            Invalidate()
        End Set
    End Property

    <Browsable(True), _
    EditorBrowsable(EditorBrowsableState.Always), _
    Category("Appearance"), _
    SettingsBindable(True), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), _
    Bindable(True), _
    Description("The image associated with the control.")> _
    Public Property Image() As System.Drawing.Image
        Get
            Return MyPictureBox.Image
        End Get
        Set(ByVal Value As System.Drawing.Image)
            MyPictureBox.Image = Value
            ' ResizeContents returns early when the new image is Nothing, so the PictureBox keeps
            ' the size of the previous image.
            ResizeContents()
        End Set
    End Property

    <Browsable(True), _
     EditorBrowsable(EditorBrowsableState.Always), _
     Category("Appearance"), _
     SettingsBindable(True), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), _
     Bindable(True), _
     Description("Force the image to scale in size along with the font size.")> _
    Public Property ScaleImage() As Boolean
        Get
            Return MyScaleImage
        End Get
        Set(ByVal AlignMe As Boolean)
            MyScaleImage = AlignMe
            ResizeContents()
        End Set
    End Property
    <Browsable(True), _
     EditorBrowsable(EditorBrowsableState.Always), _
     Category("Appearance"), _
     SettingsBindable(True), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), _
      Bindable(True), _
     Description("Show the image.")> _
    Public Property ShowImage() As Boolean
        Get
            Return MyShowImage
        End Get
        Set(ByVal AlignMe As Boolean)
            MyShowImage = AlignMe
            ' Calls AdjustLayout rather than just invalidating, because showing the image can
            ' affect the layout of the regions.
            AdjustLayout()
        End Set
    End Property
    <Browsable(True), _
     EditorBrowsable(EditorBrowsableState.Always), _
     Category("Appearance"), _
     SettingsBindable(True), _
      Bindable(True), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), _
     Description("Show the image.")> _
    Public Property ImageAlign() As HorizontalAlignment
        Get
            Return MyImageAlignment
        End Get
        Set(ByVal Align As HorizontalAlignment)
            MyImageAlignment = Align
            AdjustLayout()
        End Set
    End Property
    ''' <summary>
    ''' Declared without a type, so callers receive InternalControlWidth as Object.
    ''' </summary>
    ReadOnly Property SuggestedChildObjectWidth()
        Get
            Return InternalControlWidth
        End Get
    End Property
    Private Sub usrOptionsBlock_Layout(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles MyBase.Layout
        If ContentInnerTop = 0 Then AdjustLayout()
        Dim ctrl As Control
        Dim y As Integer = ContentInnerTop
        ' Children are placed in the order of the Controls collection, and hidden children take no
        ' space. For example, with ContentInnerTop 40, a 20-pixel child with margins 3/3 gets Top
        ' 43 and Bottom 63, which leaves y at 66, so the next child with Margin.Top 3 starts at
        ' 69.
        For Each ctrl In Me.Controls
            If ctrl.Visible Then
                ctrl.Top = y + ctrl.Margin.Top
                ' Every child gets the same Left; Margin.Left is not applied.
                ctrl.Left = ContentInnerLeft
                y = ctrl.Bottom + ctrl.Margin.Bottom
            End If

        Next
        ' This is the y position just past the last visible child's bottom margin, measured from
        ' the control's top. It is not a height relative to ContentInnerTop.
        ContentInnerHeight = y
    End Sub

    ''' <summary>
    ''' Adding or removing a child changes the stacking, so the layout is recomputed.
    ''' </summary>
    Private Sub usrOptionsBlock_ControlAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles MyBase.ControlAdded
        AdjustLayout()
    End Sub

    Private Sub usrOptionsBlock_ControlRemoved(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles MyBase.ControlRemoved
        AdjustLayout()
    End Sub

    Private Sub usrOptionsBlock_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.FontChanged
        ' Runs first so the PictureBox size already matches the new font before layout. When an
        ' image is set, ResizeContents itself also calls AdjustLayout, so layout runs twice here.
        ResizeContents()
        AdjustLayout()
        Invalidate()
    End Sub
    ''' <summary>
    ''' Draws back to front: the whole surface in BoxColor, then the content box, title bar, title
    ''' background and text, image, and prompt. Later fills cover earlier ones where they overlap.
    ''' </summary>
    Private Sub usrOptionsBlock_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Dim MyTitleFormat As StringFormat
        Dim MyBrush As Brush
        Dim MyFont As Font
        Dim MainBoxRect As RectangleF
        Dim MyGraphics As Graphics
        Dim FullSizeWidth As Integer
        Dim FullSizeHeight As Integer
        FullSizeWidth = Me.ClientRectangle.Width
        FullSizeHeight = Me.ClientRectangle.Height
        Dim BarHeight As Integer = 0
        Dim MyPadding As Integer = 3
        Dim MyTextFormat As New StringFormat
        Dim MyPromptFormat As New StringFormat
        Dim CurrentY As Integer = 0
        Dim MyImage As Bitmap = Nothing
        MyTextFormat.Alignment = StringAlignment.Near
        ' Title and prompt text sit at the left of their rectangles, centered vertically, with
        ' trailing spaces counted in the measurement.
        MyTextFormat.LineAlignment = StringAlignment.Center
        MyTextFormat.FormatFlags = StringFormatFlags.MeasureTrailingSpaces
        ' This section handles the background
        MyGraphics = e.Graphics
        MyGraphics.Clear(MyBoxColor)
        ' Draw Inner Opbject
        MyBrush = New SolidBrush(MyContentBackColor)
        MainBoxRect = New RectangleF(MyContentBoxLocation, MyContentBoxSize)
        MyGraphics.FillRectangle(MyBrush, MainBoxRect)
        MyBrush.Dispose()

        ' This Section Draws the Title
        If (SubduedTitle = True) Then
            MyFont = Me.Font
        Else
            MyFont = New Font(Me.Font.FontFamily, Me.Font.Size + 1, FontStyle.Bold)
        End If
        CurrentY = MyGraphics.MeasureString(MyTitle, MyFont).Height
        ' Draw the Title Bar
        MyBrush = New SolidBrush(MyBoxColor)
        MainBoxRect = New RectangleF(MyTitleBarLocation, MyTitleBarSize)
        MyGraphics.FillRectangle(MyBrush, MainBoxRect)
        MyBrush.Dispose()
        ' Draw the Interior of the Title Bar
        MyBrush = New SolidBrush(MyTitleBackColor)
        MainBoxRect = New RectangleF(MyTitleTextLocation, MyTitleTextSize)
        MyGraphics.FillRectangle(MyBrush, MainBoxRect)
        MyBrush.Dispose()
        ' Draw the Title Text
        MyBrush = New SolidBrush(MyTitleForeColor)
        MainBoxRect = New RectangleF(MyTitleTextLocation, MyTitleTextSize)
        MyGraphics.DrawString(MyTitle, MyFont, MyBrush, MainBoxRect, MyTextFormat)
        MyBrush.Dispose()
        ' Disposes only the bold font this method created; Me.Font belongs to the control.
        If (SubduedTitle = False) Then MyFont.Dispose()
        ' This Section Draws the Image
        If (MyShowImage AndAlso MyPictureBox.Image IsNot Nothing) Then
            Dim attr As New System.Drawing.Imaging.ImageAttributes
            ' A color key of White to White makes pure white pixels of the image draw as
            ' transparent.
            attr.SetColorKey(Color.White, Color.White)
            Dim ImagePoint As Point
            Select Case MyImageAlignment
                Case HorizontalAlignment.Left
                    ImagePoint = MyTitleTextLocation
                Case Else
                    ' Any alignment other than Left, including Center, places the image at the
                    ' right of the title bar. For example, a bar at X 0 and 200 wide with a
                    ' 16-pixel image and padding 3 gives X = 0 + 200 - 16 - 3 = 181.
                    ImagePoint = New Point(MyTitleBarLocation.X + MyTitleBarSize.Width - MyPictureBox.Width - InternalPadding, MyTitleTextLocation.Y)
            End Select
            ' Draws from a Bitmap copy of the image, which is disposed right after drawing.
            MyImage = New Bitmap(MyPictureBox.Image)
            ' Drawn at the PictureBox's display size, which is also used for the right-aligned
            ' position.
            MyGraphics.DrawImage(MyImage, New Rectangle(ImagePoint.X, ImagePoint.Y, MyPictureBox.Width, MyPictureBox.Height), 0, 0, MyImage.Width, MyImage.Height, GraphicsUnit.Pixel, attr)
            MyImage.Dispose()
        End If
        ' This section draws the prompt
        If (MyPrompt <> "") Then
            MyFont = Me.Font
            CurrentY = MyGraphics.MeasureString(MyPrompt, MyFont).Height
            ' Draw the prompt 
            MyBrush = New SolidBrush(MyContentBackColor)
            ' First fills the prompt bar with the content background, then fills the inner text
            ' rectangle with PromptBackColor. The margin around the prompt text therefore matches
            ' the content area.
            MainBoxRect = New RectangleF(MyPromptBarLocation, MyPromptBarSize)
            MyGraphics.FillRectangle(MyBrush, MainBoxRect)
            MyBrush.Dispose()
            MyBrush = New SolidBrush(MyPromptBackColor)
            MainBoxRect = New RectangleF(MyPromptTextLocation, MyPromptTextSize)
            MyGraphics.FillRectangle(MyBrush, MainBoxRect)
            MyBrush.Dispose()
            MyBrush = New SolidBrush(MyPromptForeColor)
            MainBoxRect = New RectangleF(MyPromptTextLocation, MyPromptTextSize)
            MyGraphics.DrawString(MyPrompt, MyFont, MyBrush, MainBoxRect, MyTextFormat)
            MyBrush.Dispose()
        End If

    End Sub

    Private Sub usrOptionsBlock_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        AdjustLayout()
    End Sub

    Private Sub MiserOptionsBlock_StyleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.StyleChanged
        AdjustLayout()
    End Sub
    ''' <summary>
    ''' With no image there is nothing to size, and AdjustLayout is not called either.
    ''' </summary>
    Private Sub ResizeContents()
        If (MyPictureBox.Image Is Nothing) Then Exit Sub
        If MyScaleImage Then
            ' 8.25 is the default WinForms font size, so at the default font the image keeps its
            ' pixel size. For example, at 12 pt the scale is about 1.4545 and a 16×16 image
            ' becomes 23×23 after the Double results are converted to Integer.
            Dim FontScale = Me.Font.Size / 8.25
            MyPictureBox.Size = New Size(MyPictureBox.Image.Width * FontScale, MyPictureBox.Image.Height * FontScale)
        Else
            ' Without scaling, the PictureBox takes the image's own pixel size.
            MyPictureBox.Size = MyPictureBox.Image.Size
        End If

        AdjustLayout()
    End Sub
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

    End Sub
End Class
