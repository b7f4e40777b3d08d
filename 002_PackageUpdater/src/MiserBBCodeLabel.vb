' Implements a user control that renders marked-up text through a BBCodeSurfaceEngine onto the
' child lblLabel and fits its own height to that text. Changes to text, font, padding or size all
' go to ResizeText. ResizeText calls SizeMe, which measures the text with a temporary Graphics,
' and then sets ClientSize from the stored height. lblLabel's Paint handler draws the same text
' with the current font, colors and debug flags. SizeMe also stores a baseline offset, which the
' nested designer turns into a Baseline snap line in the forms designer.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Windows.Forms.Design
Imports System.Windows.Forms.Design.Behavior
<Designer(GetType(MiserBBCodeLabel.MyCustomDesigner))> Public Class MiserBBCodeLabel

    Inherits UserControl

    Dim MyText As String = Me.Name
    Dim MyDrawLineRules As Boolean = False
    Dim MyDrawTextBounds As Boolean = False
    ''' <summary>
    ''' Height from the last SizeMe measurement. ResizeText reads it right after SizeMe sets it.
    ''' </summary>
    Private MyCalcedHeight As Integer = 0
    ''' <summary>
    ''' Baseline offset from the last SizeMe, one pixel past what the engine reports for the font.
    ''' It is read through BaseLine by the designer.
    ''' </summary>
    Dim MyBaseline As Integer = 0


    Dim bb As BBCodeSurfaceEngine


    ''' <summary>
    ''' Friend so that MyCustomDesigner can read the stored baseline without exposing it publicly.
    ''' </summary>
    Friend ReadOnly Property BaseLine() As Integer
        Get
            Return MyBaseline

        End Get

    End Property

    <EditorBrowsable(EditorBrowsableState.Always), _
     Editor("System.ComponentModel.Design.MultilineStringEditor, System.Design", GetType(System.Drawing.Design.UITypeEditor)), _
     Category("Appearance"), _
     Description("The text associated with the control."), _
     Bindable(True), _
     Browsable(True), _
     SettingsBindable(True), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Overrides Property Text() As String
        Get
            Return MyText
        End Get
        Set(ByVal MyVal As String)
            MyText = MyVal
            ' Measures before Refresh, so the control's height already fits the new text when it
            ' is repainted.
            ResizeText()
            ' Accessibility tools get the engine's PlainText for the content rather than the raw
            ' MyText string.
            Me.AccessibleName = PlainText()
            Me.Refresh()
        End Set
    End Property

    <EditorBrowsable(EditorBrowsableState.Always), _
     Bindable(True), _
     SettingsBindable(True), _
     Browsable(True), _
     Category("Appearance"), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), _
     Description("Draws a line across the top and bottom of each line space.")> _
    Public Property DrawLineRules() As Boolean
        Get
            Return MyDrawLineRules
        End Get
        Set(ByVal AlignMe As Boolean)
            ' The setter does not refresh; the new value takes effect at the next paint, where
            ' lblLabel_Paint copies it into the engine.
            MyDrawLineRules = AlignMe
        End Set
    End Property

    <EditorBrowsable(EditorBrowsableState.Always), _
     Bindable(True), _
     SettingsBindable(True), _
     Browsable(True), _
     Category("Appearance"), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), _
     Description("Draws a bounding box around each text segment.")> _
    Public Property DrawTextBounds() As Boolean
        Get
            Return MyDrawTextBounds
        End Get
        Set(ByVal AlignMe As Boolean)
            MyDrawTextBounds = AlignMe
        End Set
    End Property


    ''' <summary>
    ''' Returns whatever the engine last recorded; SizeMe sets it on every text, font, padding or
    ''' size change.
    ''' </summary>
    Public Function MeasuredHeight() As Single
        Return bb.MeasuredHeight
    End Function

    Public Function MeasuredWidth() As Single
        Return bb.MeasuredWidth
    End Function

    Public Function PlainText() As String
        Return bb.PlainText()
    End Function

    Private Sub usrAutoHeightLabel_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.FontChanged
        ResizeText()
    End Sub


    ''' <summary>
    ''' Pushes the color into the engine at once; the Paint handler copies ForeColor and BackColor
    ''' again before each draw anyway.
    ''' </summary>
    Private Sub MiserBBCodeLabel_ForeColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ForeColorChanged
        bb.TextColor = Me.ForeColor
        Me.Refresh()
    End Sub

    Private Sub MiserBBCodeLabel_BackColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.BackColorChanged
        bb.BackColor = Me.BackColor
        Me.Refresh()
    End Sub

    Private Sub usrAutoHeightLabel_PaddingChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PaddingChanged
        ResizeText()
    End Sub

    Private Sub usrAutoHeightLabel_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ResizeText()
    End Sub

    Private Sub MiserAutoHeightLabel_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        ResizeText()
    End Sub

    Private Sub ResizeText()
        SizeMe()

        Dim MyWidth As Integer = 0
        Dim MyHeight As Integer = 0
        MyWidth = Me.ClientSize.Width - lblLabel.Left - Me.Padding.Right
        MyHeight = MyCalcedHeight
        ' Floor of 10 pixels, so a very small measurement still leaves a visible strip. For
        ' example, a calculated height of 4 gives a client height of 10 plus top and bottom
        ' padding.
        If MyHeight < 10 Then MyHeight = 10
        ' Only the height changes and the width is kept. Setting ClientSize raises Resize and
        ' SizeChanged, which call ResizeText again.
        Me.ClientSize = New Size(Me.ClientSize.Width, MyHeight + Me.Padding.Bottom + Me.Padding.Top)

    End Sub
    Public Class MyCustomDesigner
        Inherits ControlDesigner

        Public Overrides ReadOnly Property SnapLines() As System.Collections.IList
            Get
                ' Access a list of SnapLine objects and  
                ' add a "Baseline" SnapLine to it.    
                Dim MySnapLines As ArrayList = TryCast(MyBase.SnapLines, ArrayList)
                ' If the designed control is not a MiserBBCodeLabel, MyBLOffset stays 0 and the
                ' snap line sits at the top edge.
                Dim MyCTL As MiserBBCodeLabel = TryCast(MyBase.Control, MiserBBCodeLabel)
                Dim MyBLOffset As Integer
                If (Not (MyCTL Is Nothing)) Then
                    MyBLOffset = MyCTL.BaseLine
                End If
                MySnapLines.Add(New SnapLine(SnapLineType.Baseline, MyBLOffset, SnapLinePriority.Medium))

                Return MySnapLines
            End Get
        End Property

    End Class
    ''' <summary>
    ''' These handlers forward lblLabel's mouse and click events so that handlers attached to the
    ''' user control fire when the child is clicked.
    ''' </summary>
    Private Sub lblLabel_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblLabel.MouseUp
        MyBase.OnMouseUp(e)
    End Sub

    Private Sub lblLabel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblLabel.Click
        MyBase.OnClick(e)
    End Sub

    Private Sub lblLabel_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblLabel.MouseClick
        MyBase.OnMouseClick(e)

    End Sub

    Private Sub lblLabel_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles lblLabel.Paint
        Dim MyTextRect As RectangleF
        bb.Font = Me.Font
        bb.TextColor = Me.ForeColor
        bb.BackColor = Me.BackColor
        bb.DrawTextBounds = MyDrawTextBounds
        bb.DrawLineRules = MyDrawLineRules
        ' Clears to BackColor before drawing, so text from an earlier paint does not show through.
        e.Graphics.Clear(Me.BackColor)
        bb.SurfaceGraphics = e.Graphics
        ' The rectangle is in lblLabel's own coordinates and covers the whole child.
        MyTextRect = New RectangleF(0, 0, lblLabel.Width, lblLabel.Height)
        bb.XNEW_BBPrint(MyText, MyTextRect, 0)
    End Sub

    Private Sub SizeMe()
        bb.Font = Me.Font
        ' Text color is Transparent while measuring; lblLabel_Paint sets it back to ForeColor
        ' before every draw.
        bb.TextColor = Color.Transparent
        bb.BackColor = Me.BackColor
        ' Now get the graphic handle
        Dim MyMeasureRect As RectangleF
        ' A Graphics for the control itself, used only for measuring and disposed at the end of
        ' the method.
        Dim g As Graphics = Me.CreateGraphics()
        bb.SurfaceGraphics = g
        ' Same width as the paint rectangle, with a 999-pixel height, so the measurement does not
        ' depend on how tall the control currently is.
        MyMeasureRect = New RectangleF(0, 0, lblLabel.Width, 999)
        bb.XNEW_MeasureBBPrint(MyText, MyMeasureRect, 0)
        ' The engine's Single height is rounded by CInt, then one pixel is added. For example,
        ' 13.6 becomes 14 + 1 = 15, and with padding 3 top and 3 bottom ResizeText sets a client
        ' height of 21.
        MyCalcedHeight = CInt(bb.MeasuredHeight) + 1
        MyBaseline = bb.Baseline(Me.Font) + 1
        g.Dispose()
    End Sub
    Public Sub New()
        InitializeComponent()
        ' Create all other resources
        bb = New BBCodeSurfaceEngine()
        ' Tab stops every 15 pixels, as in 004's copy: the engine divides by this at each [tab].
        bb.TabsAt = 15

    End Sub

End Class
