' A user control that stacks a melee attacks box and a ranged attacks box inside a padded panel
' and sizes itself to fit them. Setting the character hands it to both boxes. Size and font
' changes on the control or either box, and the border width setter, all rerun AdjustLayout.
' AdjustLayout is the one place where the panel's border, its height, DesiredSize and the
' control's own height are recalculated.
Imports System.Drawing
Imports System.ComponentModel
Imports GCA5Engine
Public Class PartyConsoleAttacksBlock

#Region "  Public Events  "
  Public Event LoadoutChanged(ByVal sender As Object)
#End Region 'Public Events

#Region "  Constructors  "
  Public Sub New()

    ' This call is required by the Windows Form Designer.
    InitializeComponent()

    ' Add any initialization after the InitializeComponent() call.

  End Sub

#End Region 'Constructors

#Region "  Public Properties  "

  ''' <summary>
  ''' Both attack boxes get the same character, then layout reruns so the height follows their
  ''' content.
  ''' </summary>
  Public Property Character() As GCACharacter
    Get
      Return MyChar
    End Get
    Set(ByVal value As GCACharacter)
      MyChar = value
      MyColorProfile = EngineConfig.SystemBoxColors.CharacterTraitColors(TraitTypes.Plugin)
      boxMeleeAttacks.Character = MyChar
      boxRangedAttacks.Character = MyChar
      AdjustLayout()
    End Set
  End Property
  Private MyChar As GCACharacter
  Private MyColorProfile As BoxSettingsTraits
  Public Property ShadeAltLines() As Boolean
    Get
      Return _ShadeAltLines
    End Get
    Set(ByVal value As Boolean)
      _ShadeAltLines = value
    End Set
  End Property
  Dim _ShadeAltLines As Boolean = True
  Public Property BorderWidth() As Integer
    Get
      Return MyBorderWidth
    End Get
    Set(ByVal value As Integer)
      MyBorderWidth = value
      AdjustLayout()
    End Set
  End Property
  ''' <summary>
  ''' Pixels of panel padding on every side; the padding is what appears as the border.
  ''' </summary>
  Private MyBorderWidth As Integer = 3
  ''' <summary>
  ''' Read only inside AdjustLayout, so a new value takes effect on the next layout pass rather than
  ''' at once.
  ''' </summary>
  Public Property ExtraBottomSpacing() As Integer
    Get
      Return MyExtraBottomPadding
    End Get
    Set(ByVal value As Integer)
      MyExtraBottomPadding = value
    End Set
  End Property
  Private MyExtraBottomPadding As Integer = 0
  Public Property DesiredSize() As Drawing.Size
    Get
      Return _DesiredSize
    End Get
    Set(ByVal value As System.Drawing.Size)
      _DesiredSize = value
    End Set
  End Property
  ''' <summary>
  ''' AdjustLayout overwrites this with the panel's size, so a value set from outside lasts only
  ''' until the next layout pass.
  ''' </summary>
  Dim _DesiredSize As New Size(160, 100)

#End Region 'Public Properties

#Region "  Control Event Handlers  "
  Private Sub PartyConsoleAttacksBlock_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
    AdjustLayout()
  End Sub
  Private Sub PartyConsoleAttacksBlock_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.FontChanged
    AdjustLayout()
  End Sub
  Private Sub boxRangedAttacks_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles boxRangedAttacks.FontChanged
      AdjustLayout()
  End Sub
  Private Sub boxMeleeAttacks_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles boxMeleeAttacks.FontChanged
      AdjustLayout()
  End Sub
  Private Sub boxMeleeAttacks_SizeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles boxMeleeAttacks.SizeChanged
    AdjustLayout()
  End Sub
  Private Sub boxRangedAttacks_SizeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles boxRangedAttacks.SizeChanged
    AdjustLayout()
  End Sub

#End Region 'Control Event Handlers

#Region "  Private Functions  "
  ''' <summary>
  ''' Keeps the current width and changes only heights, so the control grows or shrinks vertically
  ''' around the two boxes.
  ''' </summary>
  Private Sub AdjustLayout()
    pnlSurface.Padding = New Padding(MyBorderWidth, MyBorderWidth, MyBorderWidth, MyBorderWidth)
    ' The inner boxes draw no border of their own, so the panel padding forms the only frame.
    Me.boxMeleeAttacks.BorderWidth = 0
    Me.boxRangedAttacks.BorderWidth = 0
    Me.boxMeleeAttacks.ShowGearMenu = False
    Me.boxRangedAttacks.ShowGearMenu = False

    If MyColorProfile Is Nothing Then MyColorProfile = New BoxSettingsTraits
    ' The panel background shows through the padding, so the frame takes the melee box's border
    ' color.
    pnlSurface.BackColor = Me.boxMeleeAttacks.ColorProfile.BorderColor
    ' With border 3, ranged height 80 and melee height 120, the panel client height is 80 + 120 +
    ' 6 = 206.
    pnlSurface.ClientSize = New Size(pnlSurface.ClientSize.Width, boxRangedAttacks.Height + boxMeleeAttacks.Height + pnlSurface.Padding.Vertical)
    DesiredSize = New Size(pnlSurface.Size.Width, pnlSurface.Size.Height)
    ' The control's height is the panel's height plus the extra bottom spacing.
    Me.ClientSize = New Size(Me.ClientSize.Width, pnlSurface.Size.Height + MyExtraBottomPadding)
  End Sub
  ''' <summary>
  ''' Only reruns layout.
  ''' </summary>
  Public Sub UpdateYourDirtyItems()
    AdjustLayout()
  End Sub
#End Region 'Private Functions

#Region "  Public Functions  "
  ''' <summary>
  ''' Only reruns layout, the same as UpdateYourDirtyItems.
  ''' </summary>
  Public Sub Rebuild()
        AdjustLayout()
    End Sub
#End Region 'Public Functions
End Class
