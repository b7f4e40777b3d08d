' A user control that shows a titled box with a colored frame, using a green and white color
' profile built in code and a height derived from its child controls. Load, resize, size, font and
' layout events, and setting Title or Character, all lead to AdjustLayout. AdjustLayout measures a
' text line to size the title strip, applies profile colors to the panels, redraws the title and
' sets the client height. That height comes from maxHeight, which only PlaceControls computes, so
' PlaceControls must run before a new height can take effect.
Imports GCA5Engine

Public Class BoxNewbieInfo

#Region "Class Property Declarations"

    Private MyColorProfile As BoxSettingsForm
    Private maxWidth As Integer = 0
    ''' <summary>
    ''' Target client height, written by PlaceControls and applied by AdjustLayout; it stays zero
    ''' until PlaceControls first runs.
    ''' </summary>
    Private maxHeight As Integer = 0
    Private MarginLeft As Integer = Me.Padding.Left
    Private MarginTop As Integer = Me.Padding.Top
    Private MarginRight As Integer = Me.Padding.Right
    Private MarginBottom As Integer = Me.Padding.Bottom
    ''' <summary>
    ''' Height of the title strip, recomputed on every AdjustLayout and never below 17.
    ''' </summary>
    Private LineHeight As Integer = 0
    Private MyRTF As String = ""
    Private MyTitle As String = "Starter Info"
    Private MyChar As GCACharacter = Nothing
    Private MyBorderWidth As Integer = 2


    Public Property Title() As String
        Get
            Return MyTitle
        End Get
        Set(ByVal value As String)
            MyTitle = value
            AdjustLayout()
        End Set
    End Property
    Public Property Character() As GCACharacter
        Get
            Return MyChar
        End Get
        Set(ByVal value As GCACharacter)
            MyChar = value

            AdjustLayout()
        End Set
    End Property
    Public Property BorderWidth() As Integer
        Get
            Return MyBorderWidth
        End Get
        Set(ByVal value As Integer)
            MyBorderWidth = value
            ' The panel's back color is the profile's BorderColor, so uniform padding shows as a
            ' frame of this thickness; PlaceControls also counts this padding into maxHeight.
            pnlSurface.Padding = New Padding(MyBorderWidth)

        End Set
    End Property

#End Region

    Public Sub New()
        InitializeComponent()
        ' AdjustLayout also creates the profile on demand, in case layout events fire during
        ' InitializeComponent before this call.
        SetMyColors()
    End Sub

#Region "Added methods"
    Private Sub lblTitle_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles lblTitle.Paint
        ' Each repaint of the label draws the current MyTitle with the current profile.
        DrawHeaderLabel(MyTitle, MyColorProfile, lblTitle, e)
    End Sub
#End Region

#Region "Autosizing related"

    ''' <summary>
    ''' Recalibrate box size based on changes to the size of the parent
    ''' </summary>
    Private Sub usrNewbieInfoBox_Layout(ByVal sender As System.Object, _
                                   ByVal e As System.Windows.Forms.LayoutEventArgs) _
                                   Handles Me.Layout
        ' PlaceControls runs first so AdjustLayout applies a freshly computed maxHeight.
        PlaceControls()
        AdjustLayout()
    End Sub

    ''' <summary>
    ''' Recalibrates size after load is complete, which wasn't happening before
    ''' </summary>
    Private Sub usrNewbieInfoBox_Load(ByVal sender As System.Object, _
                                 ByVal e As System.EventArgs) _
                                 Handles Me.Load
        AdjustLayout()
    End Sub


    Private Sub usrNewbieInfoBox_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.FontChanged
        AdjustLayout()
    End Sub

    Private Sub usrNewbieInfoBox_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        AdjustLayout()
    End Sub

    Private Sub usrNewbieInfoBox_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        AdjustLayout()
    End Sub


    Private Sub lblInfo_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Same order as the layout handler: recompute the target height, then lay out.
        PlaceControls()
        AdjustLayout()
        Exit Sub
    End Sub

    Private Sub AdjustLayout()
        Dim g As Graphics
        ' Guards against using the profile before the constructor has created it.
        If MyColorProfile Is Nothing Then Call SetMyColors()
        ' Layout is suspended so the color and size changes below are applied as one batch and
        ' resumed at the end.
        Me.SuspendLayout()

        Dim myFormat As New StringFormat

        g = Me.CreateGraphics

        myFormat = New StringFormat
        With myFormat
            .Alignment = StringAlignment.Near
            .LineAlignment = StringAlignment.Far
            .FormatFlags = StringFormatFlags.NoWrap
        End With

        Dim sz1 As SizeF
        ' Only the height of this sample line is used, measured in the control's font on a single
        ' line.
        sz1 = g.MeasureString("General Information", Me.Font, Me.Width, myFormat)
        LineHeight = CInt(sz1.Height)
        ' For example, a measured height of 13 gives 17, while a height of 20 is kept as 20.
        If LineHeight < 17 Then LineHeight = 17


        pnlTop.Height = LineHeight


        pnlSurface.BackColor = MyColorProfile.BorderColor

        pnlTop.BackColor = MyColorProfile.TitleBackColor
        pnlTop.ForeColor = MyColorProfile.TitleForeColor
        pnlInfo.BackColor = MyColorProfile.FieldBackColor
        pnlInfo.ForeColor = MyColorProfile.FieldForeColor
        optBlock.BoxColor = MyColorProfile.BackColor
        UpdateHeader()

        ' The width is kept and only the height changes; before PlaceControls has run this sets
        ' the height to 0.
        Me.ClientSize = New Size(Me.ClientSize.Width, maxHeight)
        g.Dispose()
        Me.ResumeLayout()
    End Sub

    Private Sub PlaceControls()
        Dim CurrentTop As Integer
        ' Bottom edge of optBlock; with padding 2, title strip 17, top 5 and height 40, maxHeight
        ' is 2 + 2 + 17 + 45 = 66.
        CurrentTop = optBlock.Top + optBlock.Height
        maxHeight = pnlSurface.Padding.Top + _
                        pnlSurface.Padding.Bottom + _
                        pnlTop.Height + _
                        CurrentTop
    End Sub

#End Region
#Region "Fill out content"

#End Region

#Region "UserControl Interfce"
    Private Sub UpdateHeader()
        ' With no character assigned, nothing is drawn here, but the label's own paint handler
        ' still draws the title.
        If MyChar Is Nothing Then Exit Sub
        If MyColorProfile Is Nothing Then Exit Sub
        Dim g As Graphics = lblTitle.CreateGraphics
        ' Wraps the label's graphics in a PaintEventArgs so DrawHeaderLabel can be reused outside
        ' a paint event; the clip rectangle uses the label's location in its parent.
        Dim e As System.Windows.Forms.PaintEventArgs = _
             New System.Windows.Forms.PaintEventArgs _
             (g, New Rectangle(lblTitle.Location, _
                lblTitle.Size))
        DrawHeaderLabel(MyTitle, MyColorProfile, lblTitle, e)
        g.Dispose()
    End Sub
    ''' <summary>
    ''' Lays out again and then invalidates the control so it repaints.
    ''' </summary>
    Public Sub Rebuild()
        AdjustLayout()
        Me.Invalidate()
    End Sub
    ''' <summary>
    ''' Lays out again without forcing a repaint.
    ''' </summary>
    Public Sub UpdateYourDirtyItems()
        AdjustLayout()
    End Sub
#End Region

#Region "Layout and UI code"

    Private Sub SetMyColors()
        ' Each call replaces any existing profile with this fixed scheme.
        MyColorProfile = New BoxSettingsForm
        With MyColorProfile
            .BackColor = Color.White
            .BorderColor = Color.Green
            .ForeColor = Color.Black

            .HeaderBackColor = Color.Green
            .HeaderBorderColor = Color.White
            .HeaderForeColor = Color.White

            .TitleBackColor = Color.Green
            .TitleBorderColor = Color.White
            .TitleForeColor = Color.White

            .SubTitleBackColor = Color.Green
            .SubTitleBorderColor = Color.White
            .SubTitleForeColor = Color.White

            .FieldBackColor = Color.White
            .FieldBorderColor = Color.Black
            .FieldForeColor = Color.Black

            .AltFieldBackColor = Color.White
            .AltFieldBorderColor = Color.Black
            .AltFieldForeColor = Color.Black

            .PromptBackColor = Color.White
            .PromptBorderColor = Color.Black
            .PromptForeColor = Color.Black

            .AltPromptBackColor = Color.White
            .AltPromptBorderColor = Color.Black
            .AltPromptForeColor = Color.Black

            .SubHeaderBackColor = Color.LightGray
            .SubHeaderBorderColor = Color.LightGray
            .SubHeaderForeColor = Color.Black

        End With
    End Sub

#End Region

End Class
