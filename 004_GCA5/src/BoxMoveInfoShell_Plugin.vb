' A user control that wraps an inner move-info box, usrMoveInfoBox, in a colored frame and exposes
' it to the host through IUnifiedViewBox and IPlugin. Setting the character and requests to
' rebuild or refresh are passed straight to the inner box. The shell itself handles only the frame
' color and the sizing. The panel pnlSurface fills the client area and the inner box sits inset by
' BorderWidth on every side, so a resize of either control resizes the other. The selection,
' trait-type and startup-mode members return Nothing or an empty string and keep no state.
Imports System.ComponentModel
Imports GCA5.Interfaces
Imports GCA5Engine

Public Class BoxMoveInfoShell_Plugin : Implements IUnifiedViewBox
    Public Event CharacterChanged(ByVal sender As GCA5.Interfaces.IUnifiedViewBox) Implements GCA5.Interfaces.IUnifiedViewBox.CharacterChanged
    Public Event ListChanged(ByVal TraitType As TraitTypes, ByVal sender As GCA5.Interfaces.IUnifiedViewBox) Implements GCA5.Interfaces.IUnifiedViewBox.ListChanged
    Public Event TraitsSelected(ByVal sender As GCA5.Interfaces.IUnifiedViewBox) Implements GCA5.Interfaces.IUnifiedViewBox.TraitsSelected
    Public Event SpanChange(ByVal columns As Integer, ByVal sender As GCA5.Interfaces.IUnifiedViewBox) Implements GCA5.Interfaces.IUnifiedViewBox.SpanChange
    Public Event ShowOptions(ByVal sender As GCA5.Interfaces.IUnifiedViewBox) Implements GCA5.Interfaces.IUnifiedViewBox.ShowOptions

    Private MyChar As GCACharacter = Nothing
    ''' <summary>
    ''' Supplies BorderColor to SetBorder. It is replaced with the current scheme's colors whenever
    ''' Character is set or RefreshColors runs.
    ''' </summary>
    Private MyColorProfile As New BoxSettingsTraits

    ''' <summary>
    ''' The inset is applied on both sides, so with the default of 5 the inner box is 10 pixels
    ''' narrower and shorter than the panel.
    ''' </summary>
    Private MyBorderWidth As Integer = 5


#Region "Properties"

    Public Function PluginName() As String Implements Interfaces.IPlugin.PluginName
        Return "Encumbrance & Move Box"
    End Function

    Public Function PluginDescription() As String Implements Interfaces.IPlugin.PluginDescription
        Return "Provides information about encumbrance levels and movement rates."
    End Function

    Public Function PluginVersion() As String Implements Interfaces.IPlugin.PluginVersion
        Return "1.0"
    End Function

    Public Sub UpgradeOptions(ByVal Options As GCA5Engine.SheetOptionsManager) Implements Interfaces.IPlugin.UpgradeOptions
    End Sub

    Public Sub CreateOptions(ByVal Options As GCA5Engine.SheetOptionsManager) Implements Interfaces.IPlugin.CreateOptions

    End Sub

    Public Sub SetOptions(ByVal Options As GCA5Engine.SheetOptionsManager) Implements Interfaces.IPlugin.SetOptions

    End Sub

    Public Property InstanceKey() As String Implements Interfaces.IPlugin.InstanceKey

    Public Sub RebuildDisplay() Implements Interfaces.IPlugin.RebuildDisplay
        Me.Rebuild()
    End Sub

    ''' <summary>
    ''' RefreshDisplay, UpdateDirtyItems and UpdateChangedLists all route to UpdateYourDirtyItems.
    ''' Only RebuildDisplay asks the inner box for a full rebuild.
    ''' </summary>
    Public Sub RefreshDisplay() Implements GCA5.Interfaces.IPlugin.RefreshDisplay
        Me.UpdateYourDirtyItems()
    End Sub

    Public Sub UpdateDirtyItems() Implements GCA5.Interfaces.IPlugin.UpdateDirtyItems
        Me.UpdateYourDirtyItems()
    End Sub

    Public Sub UpdateChangedLists() Implements GCA5.Interfaces.IPlugin.UpdateChangedLists
        Me.UpdateYourDirtyItems()
    End Sub

    Public Sub RefreshColors() Implements GCA5.Interfaces.IPlugin.RefreshColors
        ' The profile must be fetched before SetBorder, because SetBorder reads the panel color
        ' from MyColorProfile.
        MyColorProfile = EngineConfig.SystemBoxColors.CharacterTraitColors(TraitBoxScheme.CurrentScheme)
        Me.SetBorder()
        ' Invalidate(True) also invalidates the child controls, so the panel repaints with its new
        ' back color.
        Me.Invalidate(True) ' To Repaint MyBase.
        usrMoveInfoBox.RefreshColors()
    End Sub


    Public Property Character() As GCA5Engine.GCACharacter Implements GCA5.Interfaces.IUnifiedViewBox.Character
        Get
            Return MyChar
        End Get
        Set(ByVal value As GCA5Engine.GCACharacter)
            ' The inner box gets the character before the colors are applied. This setter raises
            ' no CharacterChanged event.
            MyChar = value
            usrMoveInfoBox.Character = MyChar
            MyColorProfile = EngineConfig.SystemBoxColors.CharacterTraitColors(TraitBoxScheme.CurrentScheme)
            Me.SetBorder()
        End Set
    End Property

    Public Property TraitType() As GCA5Engine.TraitTypes Implements GCA5.Interfaces.IUnifiedViewBox.TraitType
        Get
            ' Returning Nothing from a property of an enum type yields that enum's default value,
            ' not a null reference.
            Return Nothing
        End Get
        Set(ByVal value As GCA5Engine.TraitTypes)
            Return
        End Set
    End Property
  

    Public Sub ClearSelection() Implements IUnifiedViewBox.ClearSelection

    End Sub

    Function GetSelectedTraits() As SortedTraitCollection Implements IUnifiedViewBox.GetSelectedTraits

        Return Nothing
    End Function

    Public Function StartupModes() As String() Implements GCA5.Interfaces.IUnifiedViewBox.StartupModes
        Return Nothing
    End Function
    Public Sub StartupMode(ByVal value As String) Implements GCA5.Interfaces.IUnifiedViewBox.StartupMode

    End Sub

    Public Function StartupModeValue(ByVal value As String) As String Implements GCA5.Interfaces.IUnifiedViewBox.StartupModeValue
        Return ""
    End Function


    Public Property BorderWidth() As Integer Implements GCA5.Interfaces.IUnifiedViewBox.BorderWidth
        Get
            Return MyBorderWidth
        End Get
        Set(ByVal value As Integer)
            MyBorderWidth = value
            ' A new width takes effect at once, because the panel and inner box are re-laid out
            ' from the current client size.
            ResetCanvasSize()
        End Set
    End Property

    ''' <summary>
    ''' Only stored here. Changing it does not raise SpanChange.
    ''' </summary>
    Public Property ColumnSpan() As Integer = 1 Implements GCA5.Interfaces.IUnifiedViewBox.ColumnSpan

    Public Property Title() As String
        Get
            Return usrMoveInfoBox.Title
        End Get
        Set(ByVal value As String)
            usrMoveInfoBox.Title = value
        End Set
    End Property


    Public Property ShadeAltLines() As Boolean
        Get
            Return usrMoveInfoBox.ShadeAltLines
        End Get
        Set(ByVal value As Boolean)
            usrMoveInfoBox.ShadeAltLines = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Refits the panel and inner box to the new client size. Layout is suspended so both bounds
    ''' change before any layout pass.
    ''' </summary>
    Private Sub usrTraitBoxNew_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.SuspendLayout()
        ResetCanvasSize()
        Me.ResumeLayout()
        Me.Invalidate()
    End Sub
    Private Sub usrTraitBoxNew_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.FontChanged
        AdjustLayout()
    End Sub

    Private Sub usrTraitBoxNew_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        AdjustLayout()
    End Sub


    ''' <summary>
    ''' The shell's height follows the inner box, while the panel's width is kept. For example, an
    ''' inner box 200 pixels high with a border of 5 gives a panel client height of 210, and the
    ''' shell's client size then matches the panel.
    ''' </summary>
    Private Sub usrTraitBox_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles usrMoveInfoBox.Resize
        Dim lhight, lwdth As Integer
        lhight = Me.usrMoveInfoBox.Size.Height
        lwdth = Me.pnlSurface.ClientSize.Width
        Me.pnlSurface.ClientSize = New System.Drawing.Size(lwdth, lhight + (MyBorderWidth * 2))
        Me.ClientSize = Me.pnlSurface.Size
    End Sub
    ''' <summary>
    ''' The field initializer already created a BoxSettingsTraits, so this is a second fresh default
    ''' profile. Scheme colors only arrive when Character is set or RefreshColors runs.
    ''' </summary>
    Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        MyColorProfile = New BoxSettingsTraits
    End Sub


    Private Sub AdjustLayout()


    End Sub


    ''' <summary>
    ''' For example, a client size of 300 by 200 with a border of 5 puts the inner box at (5,5) with
    ''' size 290 by 190. Setting the inner box size here can fire usrTraitBox_Resize, which writes
    ''' the shell's client size back from the panel.
    ''' </summary>
    Private Sub ResetCanvasSize()
        pnlSurface.Location = New Point(0, 0)
        pnlSurface.Size = Me.ClientSize
        Dim lwdth As Integer = pnlSurface.ClientSize.Width - (MyBorderWidth * 2)
        Dim lhight As Integer = pnlSurface.ClientSize.Height - (MyBorderWidth * 2)
        Me.usrMoveInfoBox.Location = New Point(MyBorderWidth, MyBorderWidth)
        Me.usrMoveInfoBox.Size = New Size(lwdth, lhight)

        AdjustLayout()
    End Sub

    Public Sub UpdateYourDirtyItems()
        Me.usrMoveInfoBox.UpdateYourDirtyItems()
    End Sub
   
    Public Sub Rebuild()
        Me.usrMoveInfoBox.Rebuild()
    End Sub

    ''' <summary>
    ''' The visible frame is just the panel's background showing in the gap around the inset inner
    ''' box.
    ''' </summary>
    Public Sub SetBorder()
        pnlSurface.BackColor = MyColorProfile.BorderColor
    End Sub

  
End Class
