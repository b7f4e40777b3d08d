''' <summary>
''' Hosts the message catcher control as a plugin view box, with the catcher inset inside pnlSurface
''' so that the panel's color shows as a border. Size flows both ways: resizing the box stretches
''' the surface and the inset catcher, and the catcher resizing itself makes the box take its height
''' plus two border widths. The host's rebuild, refresh, dirty-item and changed-list calls all end
''' in usrMessageCatcher.Rebuild. Setting Character or calling RefreshColors reloads the color
''' profile from engine config and repaints the border. Selection, options, trait type and
''' startup-mode members of the interface hold no behavior and return fixed values.
''' </summary>
Public Class BoxMessageCatcherShell_Plugin
    Implements Interfaces.IUnifiedViewBox

    Public Event DismissMessage(ByVal MessageItem As GCA5Engine.Message)

    ''' <summary>
    ''' Invalidate after relayout so that the border strip is redrawn at its new size.
    ''' </summary>
    Private Sub usrTraitBoxNew_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Me.SuspendLayout()
        ResetCanvasSize()
        Me.ResumeLayout()
        Me.Invalidate()
    End Sub

    Private Sub usrTraitBoxNew_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.FontChanged
        AdjustLayout()
    End Sub

    Private Sub usrTraitBoxNew_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        AdjustLayout()
    End Sub

    ''' <summary>
    ''' Example: with MyBorderWidth 5 and a catcher 200 high, the surface's client height becomes
    ''' 210 and its width is kept. Setting Me.ClientSize then fires the box's Resize, whose
    ''' ResetCanvasSize gives the catcher 210 - 10 = 200 again, so the exchange settles.
    ''' </summary>
    Private Sub usrTraitBox_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles usrMessageCatcher.Resize
        Dim iHeight As Integer
        Dim iWidth As Integer

        iHeight = usrMessageCatcher.Size.Height
        iWidth = pnlSurface.ClientSize.Width

        pnlSurface.ClientSize = New System.Drawing.Size(iWidth, iHeight + (MyBorderWidth * 2))

        Me.ClientSize = pnlSurface.Size
    End Sub

    Dim MyChar As GCA5Engine.GCACharacter = Nothing
    ''' <summary>
    ''' Replaced in New and again on each Character assignment or RefreshColors call; only
    ''' BorderColor is read from it.
    ''' </summary>
    Dim MyColorProfile As New GCA5Engine.BoxSettingsForm
    ''' <summary>
    ''' Inset applied on all four sides of the catcher, in pixels.
    ''' </summary>
    Dim MyBorderWidth As Integer = 5

    Public Sub New()
        InitializeComponent()

        MyColorProfile = New GCA5Engine.BoxSettingsForm

    End Sub

    Private Sub AdjustLayout()

    End Sub

    ''' <summary>
    ''' Example: with a client area of 300x210 and a border of 5, the catcher sits at (5,5) with a
    ''' size of 290x200.
    ''' </summary>
    Private Sub ResetCanvasSize()
        pnlSurface.Location = New System.Drawing.Point(0, 0)
        pnlSurface.Size = Me.ClientSize

        Dim iWidth As Integer = pnlSurface.ClientSize.Width - (MyBorderWidth * 2)
        Dim iHeight As Integer = pnlSurface.ClientSize.Height - (MyBorderWidth * 2)

        usrMessageCatcher.Location = New System.Drawing.Point(MyBorderWidth, MyBorderWidth)
        usrMessageCatcher.Size = New System.Drawing.Size(iWidth, iHeight)

        AdjustLayout()
    End Sub

    Public Sub Rebuild()
        usrMessageCatcher.Rebuild()
        AdjustLayout()
    End Sub

    ''' <summary>
    ''' Every dirty-item, changed-list and refresh request does a full rebuild of the catcher.
    ''' </summary>
    Public Sub UpdateYourDirtyItems()
        Rebuild()
    End Sub

    Public Sub SetBorder()
        ' The border appears as the strip of pnlSurface left visible around the inset catcher.
        pnlSurface.BackColor = MyColorProfile.BorderColor
    End Sub

    Public Event CharacterChanged(ByVal sender As GCA5.Interfaces.IUnifiedViewBox) Implements GCA5.Interfaces.IUnifiedViewBox.CharacterChanged
    Public Event ListChanged(ByVal TraitType As TraitTypes, ByVal sender As Interfaces.IUnifiedViewBox) Implements Interfaces.IUnifiedViewBox.ListChanged
    Public Event TraitsSelected(ByVal sender As Interfaces.IUnifiedViewBox) Implements Interfaces.IUnifiedViewBox.TraitsSelected
    Public Event SpanChange(ByVal columns As Integer, ByVal sender As Interfaces.IUnifiedViewBox) Implements Interfaces.IUnifiedViewBox.SpanChange
    Public Event ShowOptions(ByVal sender As Interfaces.IUnifiedViewBox) Implements Interfaces.IUnifiedViewBox.ShowOptions

    Public Function PluginName() As String Implements Interfaces.IPluginBase.PluginName
        PluginName = "Message Catcher Box"
    End Function

    Public Function PluginDescription() As String Implements Interfaces.IPluginBase.PluginDescription
        PluginDescription = "Some traits pop up messages for the user. This box keeps those for you until you don't need them any more."
    End Function

    Public Function PluginVersion() As String Implements Interfaces.IPluginBase.PluginVersion
        PluginVersion = "1.0"
    End Function

    Sub UpgradeOptions(ByVal Options As GCA5Engine.SheetOptionsManager) Implements Interfaces.IUnifiedViewBox.upgradeOptions

    End Sub

    Sub CreateOptions(ByVal Options As GCA5Engine.SheetOptionsManager) Implements Interfaces.IUnifiedViewBox.createOptions

    End Sub

    Public Sub SetOptions(ByVal Options As GCA5Engine.SheetOptionsManager) Implements Interfaces.IUnifiedViewBox.setOptions

    End Sub

    Public Property InstanceKey As String Implements Interfaces.IUnifiedViewBox.InstanceKey

    Public Sub RebuildDisplay() Implements Interfaces.IUnifiedViewBox.RebuildDisplay
        Rebuild()
    End Sub

    Public Sub RefreshDisplay() Implements Interfaces.IUnifiedViewBox.RefreshDisplay
        UpdateYourDirtyItems()
    End Sub

    Public Sub UpdateDirtyItems() Implements Interfaces.IUnifiedViewBox.UpdateDirtyItems
        UpdateYourDirtyItems()
    End Sub

    Public Sub UpdateChangedLists() Implements Interfaces.IUnifiedViewBox.UpdateChangedLists
        UpdateYourDirtyItems()
    End Sub

    Public Sub RefreshColors() Implements GCA5.Interfaces.IUnifiedViewBox.RefreshColors
        ' The profile is fetched again on each call so that a changed engine color setting takes
        ' effect. The border is set first, then the catcher, then a repaint.
        MyColorProfile = GCA5Engine.EngineConfig.SystemBoxColors.CharacterFormColors
        SetBorder()
        usrMessageCatcher.RefreshColors()
        Me.Invalidate()
    End Sub

    Property Character() As GCA5Engine.GCACharacter Implements GCA5.Interfaces.IUnifiedViewBox.Character
        Set(ByVal value As GCA5Engine.GCACharacter)
            ' The character goes straight to the catcher, and the border colors are reloaded from
            ' engine config on every assignment.
            MyChar = value
            usrMessageCatcher.Character = MyChar
            MyColorProfile = GCA5Engine.EngineConfig.SystemBoxColors.CharacterFormColors
            SetBorder()
        End Set
        Get
            Return MyChar
        End Get
    End Property

    ''' <summary>
    ''' Always reports Generic, and assigned values are ignored.
    ''' </summary>
    Property TraitType() As GCA5Engine.TraitTypes Implements GCA5.Interfaces.IUnifiedViewBox.TraitType
        Set(ByVal value As GCA5Engine.TraitTypes)

        End Set
        Get
            Return GCA5Engine.TraitTypes.Generic
        End Get
    End Property

    Public Sub ClearSelection() Implements Interfaces.IUnifiedViewBox.ClearSelection

    End Sub


    ''' <summary>
    ''' Always returns Nothing, so this box never reports selected traits to the host.
    ''' </summary>
    Public Function GetSelectedTraits() As GCA5Engine.SortedTraitCollection Implements Interfaces.IUnifiedViewBox.GetSelectedTraits
        Dim tCol As GCA5Engine.SortedTraitCollection = Nothing
        Return tCol
    End Function

    ''' <summary>
    ''' No startup modes are offered; StartupMode ignores its input and StartupModeValue returns an
    ''' empty string.
    ''' </summary>
    Function StartupModes() As String() Implements Interfaces.IUnifiedViewBox.StartupModes
        Return Nothing
    End Function

    Sub StartupMode(ByVal value As String) Implements Interfaces.IUnifiedViewBox.StartupMode

    End Sub

    Function StartupModeValue(ByVal value As String) As String Implements Interfaces.IUnifiedViewBox.StartupModeValue
        Return ""
    End Function

    Public Property BorderWidth() As Integer Implements Interfaces.IUnifiedViewBox.BorderWidth
        Get
            Return MyBorderWidth
        End Get
        Set(ByVal value As Integer)
            ' Relayouts at once so that the new inset takes effect without waiting for a resize.
            MyBorderWidth = value
            ResetCanvasSize()
        End Set
    End Property

    ''' <summary>
    ''' Defaults to one column; nothing in this class changes it or raises SpanChange.
    ''' </summary>
    Public Property ColumnSpan As Integer = 1 Implements GCA5.Interfaces.IUnifiedViewBox.ColumnSpan
    ''' <summary>
    ''' Stored on the catcher control rather than in this box.
    ''' </summary>
    Property Title() As String
        Get
            Return usrMessageCatcher.Title
        End Get
        Set(ByVal value As String)
            usrMessageCatcher.Title = value
        End Set
    End Property

End Class
