' Draws a framed panel with a title bar, an optional image, an optional prompt line and a content
' area where child controls are stacked from top to bottom. Text and color properties store their
' value and repaint. Image properties resize an internal picture box and then lay out again.
' Resizes, style and font changes, and children being added, removed, shown, hidden or resized all
' lead to AdjustLayout. The Layout handler stacks visible children starting at ContentInnerTop,
' and Paint fills each region from the stored location and size fields in a fixed order, so later
' fills cover earlier ones.
Imports System.Drawing.Imaging

<System.ComponentModel.Designer("System.Windows.Forms.Design.ParentControlDesigner,System.Design", GetType(System.ComponentModel.Design.IDesigner))> _
Partial Public Class MiserOptionsBlock
    Inherits UserControl

    ''' <summary>
    ''' Inner content origin and extent. Layout reads Left and Top to place children and writes
    ''' Height as the running bottom edge. A Top of 0 is taken to mean no layout has been done yet.
    ''' </summary>
    Private ContentInnerLeft As Integer = 0
    Private ContentInnerTop As Integer = 0
    Private ContentInnerWidth As Integer = 0
    Private ContentInnerHeight As Integer = 0

    ''' <summary>
    ''' Region rectangles read by Paint. Each region is drawn only where these fields put it.
    ''' </summary>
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
    ''' Gap in pixels kept between a right-aligned image and the right edge of the title bar.
    ''' </summary>
    Private InternalPadding As Integer = 3
    Private InternalControlWidth As Integer = 0

    ''' <summary>
    ''' When True, the title is drawn in the control's own font; when False, in a bold font one
    ''' point larger.
    ''' </summary>
    Public Property SubduedTitle As Boolean = True


    ''' <summary>
    ''' Setting the title only repaints and does not lay out again, so a longer title is drawn
    ''' inside the existing title text rectangle.
    ''' </summary>
    <System.ComponentModel.Category("Appearance")> _
<System.ComponentModel.Browsable(True)> _
<System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Always)> _
<System.ComponentModel.Bindable(True)> _
<System.ComponentModel.SettingsBindable(True)> _
<System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
<System.ComponentModel.Description("The title text for the control's title bar.")> _
    Public Property Title As String
        Get
            Return MyTitle
        End Get
        Set(ByVal value As String)
            MyTitle = value
            Invalidate()
        End Set
    End Property
    ''' <summary>
    ''' Default shown until a title is assigned, in the designer or in code.
    ''' </summary>
    Private MyTitle As String = "Title"

    ''' <summary>
    ''' The prompt area is painted only when this text is non-empty; like Title, changing it
    ''' repaints without a new layout.
    ''' </summary>
    <System.ComponentModel.Category("Appearance")> _
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Always)> _
            <System.ComponentModel.Bindable(True)> _
            <System.ComponentModel.SettingsBindable(True)> _
        <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
        <System.ComponentModel.Description("The prompt text for the control's prompt area.")> _
    Public Property Prompt As String
        Get
            Return MyPrompt
        End Get
        Set(ByVal value As String)
            MyPrompt = value
            Invalidate()
        End Set
    End Property
    Private MyPrompt As String = "Prompt Text Here"

    ''' <summary>
    ''' Besides the title bar, this color fills the whole surface before anything else is drawn, so
    ''' it shows wherever the other regions leave gaps.
    ''' </summary>
    <System.ComponentModel.Category("Appearance")> _
    <System.ComponentModel.Browsable(True)> _
            <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Always)> _
                <System.ComponentModel.Bindable(True)> _
            <System.ComponentModel.SettingsBindable(True)> _
        <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
        <System.ComponentModel.Description("The color of the box frame.")> _
    Public Property BoxColor As Color
        Get
            Return MyBoxColor
        End Get
        Set(ByVal value As Color)
            MyBoxColor = value
            Invalidate()
        End Set
    End Property
    Private MyBoxColor As Color = Color.Gainsboro

    <System.ComponentModel.Category("Appearance")> _
    <System.ComponentModel.Browsable(True)> _
            <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Always)> _
                <System.ComponentModel.Bindable(True)> _
            <System.ComponentModel.SettingsBindable(True)> _
        <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
        <System.ComponentModel.Description("The color of the interior background.")> _
    Public Property ContentBackColor As Color
        Get
            Return MyContentBackColor
        End Get
        Set(ByVal value As Color)
            MyContentBackColor = value
            Invalidate()
        End Set
    End Property
    Private MyContentBackColor As Color = Color.White

    <System.ComponentModel.Category("Appearance")> _
    <System.ComponentModel.Browsable(True)> _
            <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Always)> _
                <System.ComponentModel.Bindable(True)> _
            <System.ComponentModel.SettingsBindable(True)> _
        <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
        <System.ComponentModel.Description("The background color for the title bar.")> _
    Public Property TitleBackColor As Color
        Get
            Return MyTitleBackColor
        End Get
        Set(ByVal value As Color)
            MyTitleBackColor = value
            Invalidate()
        End Set
    End Property
    Private MyTitleBackColor As Color = Color.Gainsboro

    <System.ComponentModel.Category("Appearance")> _
    <System.ComponentModel.Browsable(True)> _
            <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Always)> _
                <System.ComponentModel.Bindable(True)> _
            <System.ComponentModel.SettingsBindable(True)> _
        <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
        <System.ComponentModel.Description("The foreground color for the title bar.")> _
    Public Property TitleForeColor As Color
        Get
            Return MyTitleForeColor
        End Get
        Set(ByVal value As Color)
            MyTitleForeColor = value
            Invalidate()
        End Set
    End Property
    Private MyTitleForeColor As Color = Color.Black

    <System.ComponentModel.Category("Appearance")> _
        <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Always)> _
            <System.ComponentModel.Bindable(True)> _
    <System.ComponentModel.SettingsBindable(True)> _
        <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    <System.ComponentModel.Description("The background color for the prompt area.")> _
    Public Property PromptBackColor As Color
        Get
            Return MyPromptBackColor
        End Get
        Set(ByVal value As Color)
            MyPromptBackColor = value
            Invalidate()
        End Set
    End Property
    Private MyPromptBackColor As Color = Color.WhiteSmoke

    <System.ComponentModel.Category("Appearance")> _
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Always)> _
    <System.ComponentModel.Bindable(True)> _
    <System.ComponentModel.SettingsBindable(True)> _
        <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    <System.ComponentModel.Description("The foreground color for the prompt area.")> _
    Public Property PromptForeColor As Color
        Get
            Return MyPromptForeColor
        End Get
        Set(ByVal value As Color)
            MyPromptForeColor = value
            Invalidate()
        End Set
    End Property
    Private MyPromptForeColor As Color = Color.Black

    ''' <summary>
    ''' Holds the image and its display size. Paint reads Width and Height from it to size the drawn
    ''' picture.
    ''' </summary>
    Private MyPictureBox As New PictureBox
    ''' <summary>
    ''' Setting the image recomputes the picture box size, which then triggers a layout pass.
    ''' </summary>
    <System.ComponentModel.Category("Appearance")> _
        <System.ComponentModel.Browsable(True)> _
        <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Always)> _
    <System.ComponentModel.Bindable(True)> _
    <System.ComponentModel.SettingsBindable(True)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    <System.ComponentModel.Description("The image associated with the control.")> _
    Public Property Image As Image
        Get
            Return MyPictureBox.Image
        End Get
        Set(value As Image)
            MyPictureBox.Image = value
            ResizeContents()
        End Set
    End Property

    Private MyScaleImage As Boolean = False
    ''' <summary>
    ''' Changing scaling recomputes the picture size at once. FontChanged also rescales, but only
    ''' while this is True.
    ''' </summary>
    <System.ComponentModel.Category("Appearance")> _
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Always)> _
    <System.ComponentModel.Bindable(True)> _
    <System.ComponentModel.SettingsBindable(True)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    <System.ComponentModel.Description("Force the image to scale in size along with the font size.")> _
    Public Property ScaleImage As Boolean
        Get
            Return MyScaleImage
        End Get
        Set(value As Boolean)
            MyScaleImage = value
            ResizeContents()
        End Set
    End Property

    Private MyShowImage As Boolean = False
    ''' <summary>
    ''' Toggling visibility only lays out again; the picture size stays as ResizeContents last set
    ''' it.
    ''' </summary>
    <System.ComponentModel.Category("Appearance")> _
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Always)> _
    <System.ComponentModel.Bindable(True)> _
    <System.ComponentModel.SettingsBindable(True)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    <System.ComponentModel.Description("Show the image.")> _
    Public Property ShowImage As Boolean
        Get
            Return MyShowImage
        End Get
        Set(value As Boolean)
            MyShowImage = value
            AdjustLayout()
        End Set
    End Property

    Private MyImageAlignment As HorizontalAlignment
    ''' <summary>
    ''' Only Left is handled on its own in Paint; Center and Right both place the image against the
    ''' right end of the title bar.
    ''' </summary>
    <System.ComponentModel.Category("Appearance")> _
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Always)> _
    <System.ComponentModel.Bindable(True)> _
    <System.ComponentModel.SettingsBindable(True)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    <System.ComponentModel.Description("Show the image.")> _
    Public Property ImageAlign As HorizontalAlignment
        Get
            Return MyImageAlignment
        End Get
        Set(value As HorizontalAlignment)
            MyImageAlignment = value
            AdjustLayout()
        End Set
    End Property


    ''' <summary>
    ''' Exposes InternalControlWidth, boxed as Object, for code that wants to size children to fit
    ''' the content area.
    ''' </summary>
    Public ReadOnly Property SuggestedChildObjectWidth As Object
        Get
            Return InternalControlWidth
        End Get
    End Property


    ''' <summary>
    ''' Runs a first AdjustLayout while ContentInnerTop is still 0, then stacks visible children in
    ''' Controls collection order.
    ''' </summary>
    Private Sub usrOptionsBlock_Layout(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles Me.Layout

        'perform the first layout if it was not already done
        If ContentInnerTop = 0 Then
            AdjustLayout()
        End If

        'reposition all of the contained controls so that they fill the parent
        Dim ctlCurrentControl As Control
        ' Running top edge, measured in this control's client coordinates rather than relative to
        ' the content area.
        Dim y1 As Integer = ContentInnerTop
        ' Hidden children are skipped and take no vertical space; only their left edge and top are
        ' changed, never their size.
        For Each ctlCurrentControl In Controls
            If ctlCurrentControl.Visible Then
                ctlCurrentControl.Top = y1 + ctlCurrentControl.Margin.Top
                ctlCurrentControl.Left = ContentInnerLeft
                ' Margins add up, so with ContentInnerTop 20 a child with margins 3/3 and height
                ' 25 gets Top 23 and the next starts at 51 plus its own top margin.
                y1 = ctlCurrentControl.Bottom + ctlCurrentControl.Margin.Bottom
            End If
        Next
        ' Ends as the bottom of the last visible child plus its bottom margin, or ContentInnerTop
        ' when no child is visible.
        ContentInnerHeight = y1
    End Sub

    ''' <summary>
    ''' Listens to each new child so that showing, hiding or resizing it lays out the panel again.
    ''' </summary>
    Private Sub usrOptionsBlock_ControlAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles Me.ControlAdded
        AddHandler e.Control.VisibleChanged, New EventHandler(AddressOf HandleVisibleChanged)
        AddHandler e.Control.SizeChanged, New EventHandler(AddressOf HandleSizeChanged)

        AdjustLayout()
    End Sub

    Private Sub usrOptionsBlock_ControlRemoved(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles Me.ControlRemoved
        ' Detaches the same handlers; VB delegate equality compares target and method, so the new
        ' delegates match the ones added.
        RemoveHandler e.Control.VisibleChanged, New EventHandler(AddressOf HandleVisibleChanged)
        RemoveHandler e.Control.SizeChanged, New EventHandler(AddressOf HandleSizeChanged)
        AdjustLayout()
    End Sub

    ''' <summary>
    ''' Rescales the image before laying out, so layout sees the new picture size; with scaling on,
    ''' ResizeContents also runs AdjustLayout itself.
    ''' </summary>
    Private Sub usrOptionsBlock_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.FontChanged
        If MyScaleImage Then ResizeContents()
        AdjustLayout()
        Invalidate()
    End Sub

    ''' <summary>
    ''' Paint order matters: frame color everywhere, content box, title bar, title text box and
    ''' text, image, then prompt bar and prompt text.
    ''' </summary>
    Private Sub usrOptionsBlock_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        'do all of the painting in the control

        Dim boxWidth As Integer = ClientRectangle.Width
        Dim boxHeight As Integer = ClientRectangle.Height
        Dim hoffset As Integer = 0
        Dim voffset As Integer = 0
        Dim hheight As Integer = 0
        Dim h As Integer = 3
        Dim sb As StringFormat = New StringFormat()
        Dim sf As StringFormat = New StringFormat()
        Dim bmp As Bitmap = Nothing

        sb.Alignment = StringAlignment.Near
        sb.LineAlignment = StringAlignment.Center
        sb.FormatFlags = StringFormatFlags.MeasureTrailingSpaces

        Dim graph As Graphics = e.Graphics

        'draw the title bar
        Dim bgbrush As Brush
        Dim fgbrush As Brush
        Dim rect As RectangleF
        Dim drawFont As Font
        ' Clearing with the frame color leaves it showing as a border around the content box.
        graph.Clear(MyBoxColor)


        ' The content background is drawn first so the title and prompt regions can cover any
        ' overlap.
        bgbrush = New SolidBrush(MyContentBackColor)
        rect.Location = MyContentBoxLocation
        rect.Size = MyContentBoxSize
        graph.FillRectangle(bgbrush, rect)
        bgbrush.Dispose()

        If SubduedTitle Then
            drawFont = Me.Font
        Else
            ' Only this font is created here and must be disposed; Me.Font belongs to the control
            ' and is left alone.
            drawFont = New Font(Me.Font.FontFamily, Me.Font.Size + 1, FontStyle.Bold)
        End If
        ' Measured but nothing below reads it before it is overwritten in the prompt section.
        hheight = CInt(graph.MeasureString(MyTitle, drawFont).Height)

        'draw the title bar background
        bgbrush = New SolidBrush(MyBoxColor)
        ' The title bar strip is filled with the frame color, so only the title text rectangle
        ' shows TitleBackColor.
        rect.Location = MyTitleBarLocation
        rect.Size = MyTitleBarSize
        graph.FillRectangle(bgbrush, rect)
        bgbrush.Dispose()

        'draw the title text background
        bgbrush = New SolidBrush(MyTitleBackColor)
        ' The text rectangle gets its own background, then the text is drawn left-aligned and
        ' vertically centered inside it.
        rect.Location = MyTitleTextLocation
        rect.Size = MyTitleTextSize
        graph.FillRectangle(bgbrush, rect)
        bgbrush.Dispose()

        'draw the title text foreground
        fgbrush = New SolidBrush(MyTitleForeColor)
        rect.Location = MyTitleTextLocation
        rect.Size = MyTitleTextSize
        graph.DrawString(MyTitle, drawFont, fgbrush, rect, sb)
        fgbrush.Dispose()
        ' Disposes only the bold font built above.
        If Not SubduedTitle Then drawFont.Dispose()

        'draw the image (if specified)
        If MyShowImage Then
            Dim attributes As ImageAttributes = New ImageAttributes()
            ' Pure white pixels become transparent, so a white image background shows the title
            ' colors beneath it.
            attributes.SetColorKey(Color.White, Color.White)

            Dim PicLoc As Point
            ' Left puts the image at the title text origin. Any other value right-aligns it: bar
            ' at X 0, width 200, image 16 wide and padding 3 gives X 181.
            Select Case MyImageAlignment
                Case HorizontalAlignment.Left
                    PicLoc = MyTitleTextLocation
                Case Else
                    PicLoc = New Point(MyTitleBarLocation.X + MyTitleBarSize.Width - MyPictureBox.Width - InternalPadding, MyTitleTextLocation.Y)
            End Select

            ' ShowImage needs Image set, because constructing a Bitmap from Nothing throws during
            ' paint. The image is drawn at the picture box's display size.
            bmp = New Bitmap(MyPictureBox.Image)
            ' The whole source bitmap, in pixels, is stretched into the picture box size, which
            ' ScaleImage may make larger or smaller than the image.
            graph.DrawImage(bmp, New Rectangle(PicLoc.X, PicLoc.Y, MyPictureBox.Width, MyPictureBox.Height), 0, 0, bmp.Width, bmp.Height, GraphicsUnit.Pixel, attributes)
            bmp.Dispose()
            attributes.Dispose()
        End If


        'draw the prompt bar background
        If MyPrompt <> "" Then
            ' VB string comparison treats Nothing like an empty string, so the prompt section is
            ' skipped for either.
            drawFont = Me.Font
            hheight = CInt(graph.MeasureString(MyPrompt, drawFont).Height)
            bgbrush = New SolidBrush(MyContentBackColor)
            rect.Location = MyPromptBarLocation
            rect.Size = MyPromptBarSize
            graph.FillRectangle(bgbrush, rect)
            bgbrush.Dispose()
            ' Like the title, the prompt bar is first filled with the content color, then only the
            ' text rectangle gets PromptBackColor.
            bgbrush = New SolidBrush(MyPromptBackColor)
            rect.Location = MyPromptTextLocation
            rect.Size = MyPromptTextSize
            graph.FillRectangle(bgbrush, rect)
            bgbrush.Dispose()
            fgbrush = New SolidBrush(MyPromptForeColor)
            rect.Location = MyPromptTextLocation
            rect.Size = MyPromptTextSize
            graph.DrawString(MyPrompt, drawFont, fgbrush, rect, sb)
            fgbrush.Dispose()
        End If
        ' Both formats are released here; sf is created but never used for drawing.
        sb.Dispose()
        sf.Dispose()

    End Sub

    ''' <summary>
    ''' Resizing this control also raises SizeChanged, which HandleSizeChanged answers with another
    ''' AdjustLayout.
    ''' </summary>
    Private Sub usrOptionsBlock_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        AdjustLayout()
    End Sub

    ''' <summary>
    ''' Padding, margins and other style changes all lead to a new layout.
    ''' </summary>
    Private Sub MiserOptionsBlock_StyleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.StyleChanged
        AdjustLayout()
    End Sub

    ''' <summary>
    ''' Sets the picture box size from the image, then lays out again.
    ''' </summary>
    Private Sub ResizeContents()
        ' With no image there is nothing to size, and the layout pass is skipped as well.
        If (MyPictureBox.Image Is Nothing) Then Return
        If MyScaleImage Then
            Dim ratio As Double
            ' 8.25 points is the default Windows Forms font size. At a 12-point font the ratio is
            ' about 1.4545, so a 16x16 image becomes 23x23 after CInt rounding.
            ratio = Me.Font.Size / 8.25
            MyPictureBox.Size = New System.Drawing.Size(CInt(MyPictureBox.Image.Width * ratio), CInt(MyPictureBox.Image.Height * ratio))
        Else
            ' Without scaling the image is shown at its native pixel size whatever the font.
            MyPictureBox.Size = MyPictureBox.Image.Size
        End If

        AdjustLayout()
    End Sub

    ''' <summary>
    ''' Handles this control's own VisibleChanged and, through ControlAdded, each child's as well.
    ''' </summary>
    Private Sub HandleVisibleChanged(sender As Object, e As System.EventArgs) Handles Me.VisibleChanged
        AdjustLayout()
    End Sub

    ''' <summary>
    ''' Handles this control's own SizeChanged and each child's; a child resized by layout can raise
    ''' this again.
    ''' </summary>
    Private Sub HandleSizeChanged(sender As Object, e As System.EventArgs) Handles Me.SizeChanged
        AdjustLayout()
    End Sub
End Class
