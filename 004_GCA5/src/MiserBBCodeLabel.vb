' Renders BBCode-marked text through one BBCodeSurfaceEngine and keeps the control's height fitted
' to that text, while the width stays as the caller sets it. Changes to text, font, padding or
' size run ResizeText. ResizeText calls SizeMe, which measures the text on a screen Graphics
' within the inner label's width, and then sets the client height. Painting the inner label runs
' the engine again against the paint Graphics. Because one engine serves both passes, each pass
' first copies every layout property onto it. A nested designer adds a baseline snap line taken
' from the baseline that SizeMe records.
Imports System.ComponentModel, System.ComponentModel.Design, System.Design
Imports System.Drawing.Design
Imports System.Windows.Forms.Design.Behavior

''' <summary>
''' Attaches the nested MyCustomDesigner so the Windows Forms designer can offer a text-baseline
''' snap line.
''' </summary>
<System.ComponentModel.Designer(GetType(MiserBBCodeLabel.MyCustomDesigner))> _
Public Class MiserBBCodeLabel

    ''' <summary>
    ''' Raw BBCode markup; the plain form is exposed separately through PlainText and
    ''' AccessibleName.
    ''' </summary>
    Private MyText As String = Me.Name
    Private MyDrawLineRules As Boolean = False
    Private MyDrawTextBounds As Boolean = False
    ''' <summary>
    ''' Content height from the latest SizeMe: the measured height plus one pixel.
    ''' </summary>
    Private MyCalcedHeight As Integer = 0
    ''' <summary>
    ''' Set by SizeMe to the engine's baseline for the control font plus one, and read by the
    ''' designer's snap line; it is zero until the first measurement.
    ''' </summary>
    Private MyBaseline As Integer = 0
    Private MyParagraphSpacingFactor As Single = 1.5
    Private MyParagraphExtraSpace As Integer = 0
    Private MyTabSpacing As Integer = 15 ' Distance between preset tab stops (in pixels)

    ''' <summary>
    ''' Shared by measuring and painting. Each pass overwrites its font, colours and spacing
    ''' settings before use, while StringFormat is changed only through the property below.
    ''' </summary>
    Private bb As BBCodeSurfaceEngine


    Friend ReadOnly Property BaseLine() As Integer
        Get
            Return MyBaseline
        End Get
    End Property

#Region "Visible Properties"
    <System.ComponentModel.Bindable(True), _
     System.ComponentModel.Browsable(True), _
     System.ComponentModel.Category("Appearance"), _
     System.ComponentModel.Description("The text associated with the control."), _
     System.ComponentModel.Editor("System.ComponentModel.Design.MultilineStringEditor, System.Design", GetType(System.Drawing.Design.UITypeEditor)), _
     System.ComponentModel.EditorBrowsable(ComponentModel.EditorBrowsableState.Always), _
     System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible), _
     System.ComponentModel.SettingsBindable(True)> _
    Public Overrides Property Text() As String
        Get
            Return MyText
        End Get
        Set(ByVal value As String)
            MyText = value
            ' ResizeText measures the new text before PlainText is read and before the repaint.
            ResizeText()
            ' Provide the uncoded text to the AccessibleName member.
            Me.AccessibleName = PlainText()
            Me.Refresh()
        End Set
    End Property

    <System.ComponentModel.Bindable(True), _
     System.ComponentModel.Category("Appearance"), _
     System.ComponentModel.Description("Draws a line across the top and bottom of each line space."), _
     System.ComponentModel.Browsable(True), _
     System.ComponentModel.EditorBrowsable(ComponentModel.EditorBrowsableState.Always), _
     System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible), _
     System.ComponentModel.SettingsBindable(True)> _
    Public Property DrawLineRules() As Boolean
        Get
            Return MyDrawLineRules
        End Get
        Set(ByVal value As Boolean)
            ' This setter neither resizes nor repaints; the new value takes effect on the next
            ' measure or paint pass, and the same holds for DrawTextBounds.
            MyDrawLineRules = value
        End Set
    End Property
    <System.ComponentModel.Bindable(True), _
     System.ComponentModel.Category("Appearance"), _
     System.ComponentModel.Description("Draws a bounding box around each text segment."), _
      System.ComponentModel.Browsable(True), _
      System.ComponentModel.EditorBrowsable(ComponentModel.EditorBrowsableState.Always), _
      System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible), _
      System.ComponentModel.SettingsBindable(True)> _
    Public Property DrawTextBounds() As Boolean
        Get
            Return MyDrawTextBounds
        End Get
        Set(ByVal value As Boolean)
            MyDrawTextBounds = value
        End Set
    End Property
    <System.ComponentModel.Bindable(True), _
     System.ComponentModel.Category("Appearance"), _
     System.ComponentModel.Description("The multiple of the standard text height to use when moving to the next paragraph."), _
     System.ComponentModel.Browsable(True), _
     System.ComponentModel.EditorBrowsable(ComponentModel.EditorBrowsableState.Always), _
     System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible), _
     System.ComponentModel.SettingsBindable(True)> _
    Public Property ParagraphSpacingFactor() As Single
        Get
            Return MyParagraphSpacingFactor
        End Get
        Set(ByVal value As Single)
            ' Example: 0.5 is stored as 1, so the factor never drops below one.
            If value < 1 Then value = 1 ' Don't go crazy on the scale.
            MyParagraphSpacingFactor = value
        End Set
    End Property
    <System.ComponentModel.Bindable(True), _
     System.ComponentModel.Category("Appearance"), _
     System.ComponentModel.Description("Added space, after spacing multiple, between paragraphs."), _
      System.ComponentModel.Browsable(True), _
      System.ComponentModel.EditorBrowsable(ComponentModel.EditorBrowsableState.Always), _
      System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible), _
      System.ComponentModel.SettingsBindable(True)> _
    Public Property ParagraphExtraSpace() As Integer
        Get
            Return MyParagraphExtraSpace
        End Get
        Set(ByVal value As Integer)
            ' Negative values are stored as 0.
            If value < 0 Then value = 0
            MyParagraphExtraSpace = value
        End Set
    End Property
    <System.ComponentModel.Bindable(True), _
       System.ComponentModel.Category("Appearance"), _
     System.ComponentModel.Description("Tab destinations every X pixels."), _
     System.ComponentModel.Browsable(True), _
     System.ComponentModel.EditorBrowsable(ComponentModel.EditorBrowsableState.Always), _
     System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible), _
     System.ComponentModel.SettingsBindable(True)> _
    Public Property TabSpacing() As Integer
        Get
            Return MyTabSpacing
        End Get
        Set(ByVal value As Integer)
            ' Stored as given; it reaches the engine as TabsAt on the next measure or paint.
            MyTabSpacing = value
        End Set
    End Property
#End Region

#Region "Functions"
    ''' <summary>
    ''' Forwarded to the shared engine that both SizeMe and the paint handler configure.
    ''' </summary>
    Public Function MeasuredHeight() As Single
        Return bb.MeasuredHeight
    End Function
    Public Function MeasuredWidth() As Single
        Return bb.MeasuredWidth
    End Function
    Public Function PlainText() As String
        Return bb.PlainText
    End Function
    Public Property StringFormat() As System.Drawing.StringFormat
        Get
            Return bb.StringFormat
        End Get
        Set(Value As System.Drawing.StringFormat)
            ' The engine keeps this value across passes because neither SizeMe nor the paint
            ' handler assigns it. Setting it does not remeasure.
            bb.StringFormat = Value
        End Set
    End Property
#End Region

#Region "Events"
    Private Sub usrAutoHeightLabel_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.FontChanged
        ResizeText()
    End Sub

    Private Sub MiserBBCodeLabel_ForeColorChanged(sender As Object, e As System.EventArgs) Handles MyBase.ForeColorChanged
        ' SizeMe sets TextColor to Transparent while measuring, and the paint handler restores
        ' ForeColor before drawing.
        bb.TextColor = Me.ForeColor
        Me.Refresh()
    End Sub
    Private Sub MiserBBCodeLabel_BackColorChanged(sender As Object, e As System.EventArgs) Handles MyBase.BackColorChanged
        bb.BackColor = Me.BackColor
        Me.Refresh()
    End Sub

    Private Sub usrAutoHeightLabel_PaddingChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PaddingChanged
        ResizeText()
    End Sub

    ''' <summary>
    ''' Resize and SizeChanged both call ResizeText, so one size change measures twice. A ClientSize
    ''' change made by ResizeText raises them again, and the repeat ends once the height stops
    ''' changing.
    ''' </summary>
    Private Sub usrAutoHeightLabel_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ResizeText()
    End Sub

    Private Sub MiserAutoHeightLabel_SizeChanged(sender As Object, e As System.EventArgs) Handles MyBase.SizeChanged
        ResizeText()
    End Sub
#End Region

#Region "Private Functions"
    Private Sub ResizeText()
        ' Resizes the height contained within the original line and the text control.

        ' Determine the height of the text within the text control.
        SizeMe()
        Dim NewWidth As Integer = 0
        Dim NewHeight As Integer = 0

        ' Width is flexible, use the passed width for the new width. Account for label offset.
        NewWidth = Me.ClientSize.Width - lblLabel.Left - Me.Padding.Right

        ' Example: text measured at 27.6 gives MyCalcedHeight 29; with 2 px padding at top and
        ' bottom, the client height becomes 33.
        NewHeight = MyCalcedHeight
        If NewHeight < 10 Then NewHeight = 10 ' Make sure there is room for the dotted line and indicates the location of the control.

        ' Only the height changes; the width set by the caller or by layout is kept.
        Me.ClientSize = New Size(Me.ClientSize.Width, NewHeight + Me.Padding.Bottom + Me.Padding.Top)

    End Sub
    Private Sub lblLabel_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles lblLabel.MouseUp
        ' Passes clicks on the inner label through this control's own MouseUp; X and Y stay
        ' relative to lblLabel.
        MyBase.OnMouseUp(e)
    End Sub
    Private Sub lblLabel_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles lblLabel.Paint
        Dim PrintArea As RectangleF
        ' SizeMe last left the engine with a transparent text colour, so every setting is restored
        ' here before drawing.
        bb.Font = Me.Font
        bb.TextColor = Me.ForeColor
        bb.BackColor = Me.BackColor
        bb.DrawTextBounds = MyDrawTextBounds
        bb.DrawLineRules = MyDrawLineRules
        bb.ParagraphSpacingFactor = MyParagraphSpacingFactor
        bb.ParagraphExtraSpacing = MyParagraphExtraSpace
        bb.TabsAt = MyTabSpacing
        ' Fills the surface with BackColor before the engine draws.
        e.Graphics.Clear(Me.BackColor)

        bb.SurfaceGraphics = e.Graphics


        ' Printing area is the entire client area.
        PrintArea = New RectangleF(0, 0, lblLabel.Width, lblLabel.Height)

        ' Lays out the text within the same lblLabel width that SizeMe measured against.
        Call bb.XNEW_BBPrint(MyText, PrintArea, 0)

    End Sub

    ''' <summary>
    ''' Determine the dimensions of the code.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SizeMe()
        ' Determine the height of the text.
        Dim PrintArea As RectangleF

        Dim ScreenGraphics As Graphics

        ' Set up the same properties as the paint event and then calculate the height that will be used.
        bb.Font = Me.Font
        ' Measuring uses a transparent colour; the paint handler sets the real ForeColor before
        ' drawing.
        bb.TextColor = Color.Transparent
        bb.BackColor = Me.BackColor
        bb.DrawTextBounds = MyDrawTextBounds
        bb.DrawLineRules = MyDrawLineRules
        bb.ParagraphSpacingFactor = MyParagraphSpacingFactor
        bb.ParagraphExtraSpacing = MyParagraphExtraSpace
        bb.TabsAt = MyTabSpacing
        ' Outside a paint event there is no Graphics, so one is created for the control and
        ' disposed at the end of this method.
        ScreenGraphics = Me.CreateGraphics

        bb.SurfaceGraphics = ScreenGraphics

        ' Printing area is the entire initial client area.
        PrintArea = New RectangleF(0, 0, lblLabel.Width, 999)

        Call bb.XNEW_MeasureBBPrint(MyText, PrintArea, 0)

        ' Save the height returned by the MeasuredHeight. We assume the width with the label is not changing.
        ' Add one extra pixel because otherwise the height sometimes is off by one.
        MyCalcedHeight = CInt(bb.MeasuredHeight) + 1
        ' Example: a measured 27.6 rounds to 28, and the extra pixel makes 29.
        ' Save the baseline from the last font used.
        MyBaseline = bb.Baseline(Me.Font) + 1
        ScreenGraphics.Dispose()
    End Sub
#End Region

    Public Class MyCustomDesigner
        Inherits System.Windows.Forms.Design.ControlDesigner

        ''' <summary>
        ''' Adds a Baseline snap line to the base designer's lines so other controls can line up
        ''' with this control's text baseline.
        ''' </summary>
        Public ReadOnly Overrides Property SnapLines() As IList

            Get
                Dim lines As ArrayList = TryCast(MyBase.SnapLines, ArrayList)

                ' Add a text baseline snap line.
                Dim c As MiserBBCodeLabel = TryCast(Me.Control, MiserBBCodeLabel)
                Dim baseline As Integer

                ' If the designed control is not a MiserBBCodeLabel, baseline stays 0 and the line
                ' sits at the top edge.
                If (Not (c) Is Nothing) Then

                    ' Get the offset of the text baseline from the top of the control.
                    baseline = c.BaseLine
                End If

                ' The offset is whatever the last SizeMe recorded, measured from the control's
                ' top.
                lines.Add(New SnapLine(SnapLineType.Baseline, baseline, SnapLinePriority.Medium))
                Return lines
            End Get
        End Property
    End Class
    ''' <summary>
    ''' The engine is created once here and reused for every measure and paint pass for the life of
    ''' the control.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        bb = New BBCodeSurfaceEngine
    End Sub
End Class
