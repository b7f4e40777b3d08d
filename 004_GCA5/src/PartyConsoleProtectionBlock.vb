' Wraps one inner protection box in a padded panel whose background shows through the padding as a
' coloured border, and sizes this control to fit that box. Character and Title pass straight
' through to the inner box. Setting the character also loads the engine's colour settings for
' protection traits, which AdjustLayout uses for the border colour. Any size or font change, on
' this control or on the inner box, runs AdjustLayout again. The inner box's LoadoutChanged is
' passed on with this block as the sender.
Option Strict On
Option Explicit On
Option Infer Off

Public Class PartyConsoleProtectionBlock

#Region "Control Definition"
    Public Event LoadoutChanged(ByVal sender As Object)

    Public Property Character() As GCA5Engine.GCACharacter
        Get
            Return boxProtect.Character
        End Get
        Set(ByVal value As GCA5Engine.GCACharacter)
            boxProtect.Character = value
            ' The border colour comes from the engine configuration's box colours for the
            ' Protection trait type, looked up each time a character is set.
            MyColorProfile = GCA5Engine.modConstants.EngineConfig.SystemBoxColors.CharacterTraitColors(GCA5Engine.TraitTypes.Protection)
            AdjustLayout()
        End Set
    End Property
    ''' <summary>
    ''' Stays Nothing until a character is set or AdjustLayout fills in a default.
    ''' </summary>
    Private MyColorProfile As GCA5Engine.BoxSettingsTraits

    Public Property Title() As String
        Get
            Return boxProtect.Title
        End Get
        Set(ByVal value As String)
            boxProtect.Title = value
            AdjustLayout()
        End Set
    End Property

    Public Property ShadeAltLines As Boolean = True

    Public Property BorderWidth() As Integer
        Get
            Return MyBorderWidth
        End Get
        Set(ByVal value As Integer)
            MyBorderWidth = value
        End Set
    End Property

    Public Property ExtraBottomSpacing() As Integer
        Get
            Return MyExtraBottomPadding
        End Get
        Set(ByVal value As Integer)
            MyExtraBottomPadding = value
        End Set
    End Property

    ''' <summary>
    ''' Replaced by the panel's current size on every AdjustLayout. Unlike the movement block, no
    ''' minimum width is applied.
    ''' </summary>
    Public Property DesiredSize As New Size(160, 100)

    Private Sub PartyConsoleProtectionBlock_SizeChanged(sender As Object, e As System.EventArgs) Handles MyBase.SizeChanged
        AdjustLayout()
    End Sub

    Private Sub PartyConsoleProtectionBlock_FontChanged(sender As Object, e As System.EventArgs) Handles MyBase.FontChanged
        AdjustLayout()
    End Sub

    Private Sub boxProtect_FontChanged(sender As Object, e As System.EventArgs) Handles boxProtect.FontChanged
        AdjustLayout()
    End Sub

    Private Sub boxProtect_LoadoutChanged(ByVal sender As Object) Handles boxProtect.LoadoutChanged
        ' Sender becomes Me so listeners see the outer block.
        RaiseEvent LoadoutChanged(Me)
    End Sub

    Private Sub boxProtect_SizeChanged(sender As Object, e As System.EventArgs) Handles boxProtect.SizeChanged
        AdjustLayout()
    End Sub

#End Region

#Region "Layout"
    ''' <summary>
    ''' Size and font events can fire before any character is set, so a default colour profile is
    ''' created. That keeps the BorderColor read from failing on Nothing.
    ''' </summary>
    Private Sub AdjustLayout()
        '-- In case we are called before anyone can tell us what our locale is ...
        If MyColorProfile Is Nothing Then MyColorProfile = New GCA5Engine.BoxSettingsTraits

        '-- Adjust the panel size
        pnlSurface.Padding = New Padding(MyBorderWidth, MyBorderWidth, MyBorderWidth, MyBorderWidth)
        ' The padding band around the inner box shows this back colour, and that band forms the
        ' visible border.
        pnlSurface.BackColor = MyColorProfile.BorderColor
        ' For example, a box 150 high with a border of 3 gives a panel client height of 156.
        pnlSurface.ClientSize = New Size(pnlSurface.ClientSize.Width, boxProtect.Height + pnlSurface.Padding.Vertical)

        '-- Work out the desired size
        DesiredSize = New Size(pnlSurface.Size.Width, pnlSurface.Size.Height)

        ' This control's height is the panel's outer height plus the extra bottom spacing, which
        ' defaults to 1. Setting it can run this method again through SizeChanged, and the second
        ' pass produces the same sizes.
        Me.ClientSize = New Size(ClientSize.Width, pnlSurface.Size.Height + MyExtraBottomPadding)
    End Sub

#End Region

#Region "Who talks to the outside world"
    Public Sub UpdateYourDirtyItems()
        AdjustLayout()
    End Sub

    Public Sub Rebuild()
        AdjustLayout()
    End Sub

#End Region

    ''' <summary>
    ''' BorderWidth's setter only stores the value, so a new width takes effect on the next layout
    ''' pass.
    ''' </summary>
    Private MyBorderWidth As Integer = 3
    Private MyExtraBottomPadding As Integer = 1
End Class
