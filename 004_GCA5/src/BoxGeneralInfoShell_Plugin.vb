' Wraps a general-information display control in a bordered frame so it can be hosted as a unified
' view box. The host talks to it only through the IUnifiedViewBox members: a character assignment
' is forwarded to the inner control, and the refresh, dirty-item and changed-list requests are all
' passed on to that control's UpdateYourDirtyItems. The frame is pnlSurface, whose back color
' shows as a border of MyBorderWidth pixels around the inner control. Resizing runs both ways:
' when this box resizes, the inner control is inset inside it, and when the inner control resizes,
' the surface and this box grow or shrink to fit it.
Imports GCA5Engine

Public Class BoxGeneralInfoShell_Plugin
    Implements GCA5.Interfaces.IUnifiedViewBox

    Private MyChar As GCA5Engine.GCACharacter = Nothing
    ''' <summary>
    ''' Starts as a default profile so a border color exists before any character is set; it is
    ''' replaced by the engine's shared character-form colors whenever Character is assigned or
    ''' RefreshColors runs.
    ''' </summary>
    Private MyColorProfile As New GCA5Engine.BoxSettingsForm
    ''' <summary>
    ''' Thickness in pixels applied on every side, so the inner control is always 2 × this value
    ''' smaller than the surface in each dimension.
    ''' </summary>
    Private MyBorderWidth As Integer = 5

    Public Event CharacterChanged As Interfaces.IUnifiedViewBox.CharacterChangedEventHandler Implements Interfaces.IUnifiedViewBox.CharacterChanged
    Public Event ListChanged As Interfaces.IUnifiedViewBox.ListChangedEventHandler Implements Interfaces.IUnifiedViewBox.ListChanged
    Public Event TraitsSelected As Interfaces.IUnifiedViewBox.TraitsSelectedEventHandler Implements Interfaces.IUnifiedViewBox.TraitsSelected
    Public Event SpanChange As Interfaces.IUnifiedViewBox.SpanChangeEventHandler Implements Interfaces.IUnifiedViewBox.SpanChange
    Public Event ShowOptions As Interfaces.IUnifiedViewBox.ShowOptionsEventHandler Implements Interfaces.IUnifiedViewBox.ShowOptions

    Public Function PluginName() As String Implements Interfaces.IUnifiedViewBox.PluginName
        Return "General Information Box"
    End Function

    Public Function PluginDescription() As String Implements Interfaces.IUnifiedViewBox.PluginDescription
        Return "Provides general information such as Name and Player"
    End Function

    Public Function PluginVersion() As String Implements Interfaces.IUnifiedViewBox.PluginVersion
        Return "1.0"
    End Function

    Public Sub UpgradeOptions(Options As SheetOptionsManager) Implements Interfaces.IUnifiedViewBox.UpgradeOptions
    End Sub

    Public Sub CreateOptions(Options As SheetOptionsManager) Implements Interfaces.IUnifiedViewBox.CreateOptions
    End Sub

    Public Sub SetOptions(Options As SheetOptionsManager) Implements Interfaces.IUnifiedViewBox.SetOptions
    End Sub

    Public Property InstanceKey As String Implements Interfaces.IUnifiedViewBox.InstanceKey

    Public Sub RebuildDisplay() Implements Interfaces.IUnifiedViewBox.RebuildDisplay
        Rebuild()
    End Sub

    ''' <summary>
    ''' RefreshDisplay, UpdateDirtyItems and UpdateChangedLists all do the same work, letting the
    ''' inner control decide what actually needs redrawing.
    ''' </summary>
    Public Sub RefreshDisplay() Implements Interfaces.IUnifiedViewBox.RefreshDisplay
        Me.UpdateYourDirtyItems()
    End Sub

    Public Sub UpdateDirtyItems() Implements Interfaces.IUnifiedViewBox.UpdateDirtyItems
        Me.UpdateYourDirtyItems()
    End Sub

    Public Sub UpdateChangedLists() Implements Interfaces.IUnifiedViewBox.UpdateChangedLists
        Me.UpdateYourDirtyItems()
    End Sub

    Public Sub RefreshColors() Implements Interfaces.IUnifiedViewBox.RefreshColors
        ' The profile must be reloaded before SetBorder, because SetBorder reads its BorderColor.
        MyColorProfile = GCA5Engine.modConstants.EngineConfig.SystemBoxColors.CharacterFormColors
        SetBorder()
        UsrGeneralInfo.RefreshColors()
        Me.Invalidate()
    End Sub

    Public Property Character As GCACharacter Implements Interfaces.IUnifiedViewBox.Character
        Get
            Return MyChar
        End Get
        Set(value As GCACharacter)
            ' The inner control receives the same character object, so both read and change one
            ' shared instance.
            MyChar = value
            Me.UsrGeneralInfo.Character = MyChar
            MyColorProfile = GCA5Engine.modConstants.EngineConfig.SystemBoxColors.CharacterFormColors
            SetBorder()
        End Set
    End Property

    Public Property TraitType As TraitTypes Implements Interfaces.IUnifiedViewBox.TraitType
        Get
            ' Always reports Undefined and ignores assignments, because this box is not tied to a
            ' trait type.
            Return TraitTypes.Undefined
        End Get
        Set(value As TraitTypes)

        End Set
    End Property

    Public Sub ClearSelection() Implements Interfaces.IUnifiedViewBox.ClearSelection
    End Sub

    Public Function GetSelectedTraits() As SortedTraitCollection Implements Interfaces.IUnifiedViewBox.GetSelectedTraits


        ' This box keeps no selection, so callers get Nothing rather than an empty collection.
        Return Nothing
    End Function

    Public Function StartupModes() As String() Implements Interfaces.IUnifiedViewBox.StartupModes
        Return Nothing
    End Function

    Public Sub StartupMode(value As String) Implements Interfaces.IUnifiedViewBox.StartupMode
    End Sub

    Public Function StartupModeValue(value As String) As String Implements Interfaces.IUnifiedViewBox.StartupModeValue
        Return ""
    End Function

    Public Property BorderWidth As Integer Implements Interfaces.IUnifiedViewBox.BorderWidth
        Get
            Return MyBorderWidth
        End Get
        Set(value As Integer)
            MyBorderWidth = value
            ' Re-running the layout applies the new inset at once instead of waiting for the next
            ' resize.
            ResetCanvasSize()
        End Set
    End Property

    Public Property ColumnSpan As Integer = 1 Implements Interfaces.IUnifiedViewBox.ColumnSpan

    Private MyTitle As String = "General Information"

    Public Property Title() As String
        Get
            Return MyTitle
        End Get
        Set(ByVal value As String)
            MyTitle = value
            ' Kept in step with the inner control, which draws the title itself.
            Me.UsrGeneralInfo.Title = MyTitle
        End Set
    End Property

    Private Sub usrTraitBoxNew_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Layout is suspended so the surface and inner-control size changes are applied in a
        ' single pass.
        Me.SuspendLayout()
        ResetCanvasSize()
        Me.ResumeLayout()
        Me.Invalidate()
    End Sub

    Private Sub UsrGeneralInfo_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.FontChanged
        AdjustLayout()
    End Sub

    Private Sub UsrGeneralInfo_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        AdjustLayout()
    End Sub

    Private Sub UsrGeneralInfo_Layout(sender As Object, e As LayoutEventArgs) Handles UsrGeneralInfo.Layout
        ResetCanvasSize()
    End Sub

    Private Sub UsrGeneralInfo_Resize(sender As Object, e As EventArgs) Handles UsrGeneralInfo.Resize
        ' Sizes the box from its content, using the inner control's height and the surface's
        ' current width. Example: with a border of 5 and an inner height of 90, the surface client
        ' area becomes 100 pixels high and this box's client size is set to match the surface.
        Dim MyHeight, MyWidth As Integer

        MyHeight = UsrGeneralInfo.Size.Height
        MyWidth = pnlSurface.ClientSize.Width

        pnlSurface.ClientSize = New Size(MyWidth, MyHeight + MyBorderWidth * 2)
        Me.ClientSize = pnlSurface.Size
    End Sub

    Private Sub AdjustLayout()
        pnlSurface.BackColor = MyColorProfile.BorderColor
    End Sub

    ''' <summary>
    ''' Sizes the frame from the outside in. Example: with a client size of 200×100 and a border of
    ''' 5, the inner control is placed at (5,5) with a size of 190×90.
    ''' </summary>
    Private Sub ResetCanvasSize()
        Dim MyWidth, MyHeight As Integer

        'Main Container Surface
        pnlSurface.Location = New Point(0, 0)
        pnlSurface.Size = Me.ClientSize
        MyWidth = pnlSurface.ClientSize.Width - (MyBorderWidth * 2)
        MyHeight = pnlSurface.ClientSize.Height - (MyBorderWidth * 2)

        'assign locations
        'trait box
        Me.UsrGeneralInfo.Location = New Point(MyBorderWidth, MyBorderWidth)
        Me.UsrGeneralInfo.Size = New Size(MyWidth, MyHeight)

        ' Re-applies the border color, because the surface is what shows as the frame.
        AdjustLayout()
    End Sub

    Public Sub UpdateYourDirtyItems()
        UsrGeneralInfo.UpdateYourDirtyItems()
    End Sub

    Public Sub Rebuild()
        UsrGeneralInfo.Rebuild()
    End Sub

    ''' <summary>
    ''' Paints only the frame; the inner control refreshes its own colors separately.
    ''' </summary>
    Public Sub SetBorder()
        pnlSurface.BackColor = MyColorProfile.BorderColor
    End Sub
End Class
