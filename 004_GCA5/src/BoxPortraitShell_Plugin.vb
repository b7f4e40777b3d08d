Option Explicit On

Imports GCA5Engine
Imports GCA5.Interfaces

''' <summary>
''' There is a shell version of this control, and a plugin control.  If you intend to create more
'''  new type forms, use this as your model.
''' </summary>
''' <remarks></remarks>
Partial Public Class BoxPortraitShell_Plugin

    Implements IUnifiedViewBox  '<-REQUIRED!

    'Required variables
    Private MyChar As GCACharacter = Nothing  'REQUIRED!! this is the character on which the tool has to get its information
    Private MyColorProfile As New BoxSettingsForm  'REQUIRED for color schemes
    ''' <summary>
    ''' Gap in pixels on each side between this control's edge and the inner portrait box.
    ''' </summary>
    Private MyBorderWidth As Integer = 5

    'Required events
    Public Event CharacterChanged(ByVal sender As IUnifiedViewBox) Implements IUnifiedViewBox.CharacterChanged    'REQUIRED!! Otherwise the window position won't be saved
    Public Event ListChanged(ByVal TraitType As TraitTypes, ByVal sender As IUnifiedViewBox) Implements IUnifiedViewBox.ListChanged           'REQUIRED!! Otherwise no other boxes will be updated when a value changes
    Public Event TraitsSelected(ByVal sender As Interfaces.IUnifiedViewBox) Implements Interfaces.IUnifiedViewBox.TraitsSelected
    Public Event SpanChange(ByVal columns As Integer, ByVal sender As Interfaces.IUnifiedViewBox) Implements Interfaces.IUnifiedViewBox.SpanChange
    Public Event ShowOptions(ByVal sender As Interfaces.IUnifiedViewBox) Implements Interfaces.IUnifiedViewBox.ShowOptions

    'Name and DESCRIPTION are REQUIRED for the collection of PLUGINS.  If you
    ' are not programming NEW type forms, this is not needed.
    Public Function PluginName() As String Implements IUnifiedViewBox.PluginName  'Name of the Embedded Control
        Return "Portrait Box"
    End Function

    Public Function PluginDescription() As String Implements Interfaces.IUnifiedViewBox.PluginDescription 'Description of the embedded control
        Return "Displays the character portrait."
    End Function

    Public Function PluginVersion() As String Implements Interfaces.IUnifiedViewBox.PluginVersion
        Return "1.0"
    End Function

    'No options to preserve, so ignore functions
    Sub UpgradeOptions(Options As SheetOptionsManager) Implements IUnifiedViewBox.UpgradeOptions
    End Sub

    Sub CreateOptions(Options As SheetOptionsManager) Implements IUnifiedViewBox.CreateOptions
    End Sub

    Sub SetOptions(Options As SheetOptionsManager) Implements IUnifiedViewBox.SetOptions
    End Sub

    'no manual changes for this to worry about, so ignore functions
    Public Property InstanceKey As String Implements IUnifiedViewBox.InstanceKey

    'Write BOTH the shell and non-shell versions of these functions!
    Public Sub RebuildDisplay() Implements IUnifiedViewBox.RebuildDisplay
        ' Rebuild, refresh and both update calls all end in the same inner reload, since this box
        ' has no lists or options.
        Rebuild()
    End Sub

    Public Sub RefreshDisplay() Implements IUnifiedViewBox.RefreshDisplay
        UpdateYourDirtyItems()
    End Sub

    Public Sub UpdateDirtyItems() Implements Interfaces.IUnifiedViewBox.UpdateDirtyItems
        UpdateYourDirtyItems()
    End Sub

    Public Sub UpdateChangedLists() Implements Interfaces.IUnifiedViewBox.UpdateChangedLists
        UpdateYourDirtyItems()  'there are no lists, so same result
    End Sub

    Public Sub RefreshColors() Implements Interfaces.IUnifiedViewBox.RefreshColors
        MyColorProfile = EngineConfig.SystemBoxColors.CharacterFormColors
        SetBorder()
        ' Outer border colour first, then the inner box loads the same profile and repaints.
        usrPortraitBox.RefreshColors()
        Me.Invalidate()
    End Sub


    'Write only the shell version of the functions below
    Public Property Character As GCACharacter Implements IUnifiedViewBox.Character
        Get
            Return MyChar
        End Get
        Set(ByVal value As GCACharacter)
            MyChar = value
            ' Setting the inner character lays it out and resizes it, which through
            ' usrTraitBox_Resize grows this control to the new height.
            usrPortraitBox.Character = MyChar
            MyColorProfile = EngineConfig.SystemBoxColors.CharacterFormColors
            SetBorder()
        End Set
    End Property

    'These set the trait type of a specific trait box.  For charac forms, NONE!
    Public Property TraitType As TraitTypes Implements Interfaces.IUnifiedViewBox.TraitType
        Get
            ' Nothing on an enum property returns the enum's zero value, not a null.
            Return Nothing
        End Get
        Set(ByVal value As TraitTypes)
        End Set
    End Property

    'Performs specialized actions to the traits of a list box
    Public Sub ClearSelection() Implements Interfaces.IUnifiedViewBox.ClearSelection
    End Sub

    Public Function GetSelectedTraits() As SortedTraitCollection Implements Interfaces.IUnifiedViewBox.GetSelectedTraits
        ' Callers get Nothing, never an empty collection.

        Return Nothing 'should always be nothing
    End Function

    'Startup modes are only for trait list boxes.  No startup modes available here
    Public Function StartupModes() As String() Implements Interfaces.IUnifiedViewBox.StartupModes
        ' Nothing rather than an empty array, so callers must check before looping.
        Return Nothing
    End Function

    Public Sub StartupMode(ByVal value As String) Implements Interfaces.IUnifiedViewBox.StartupMode
        'Below should be a listing of ALL of the startup modes possible and the action
    End Sub

    ''' <summary>
    ''' Every mode name gives an empty string.
    ''' </summary>
    Public Function StartupModeValue(ByVal value As String) As String Implements Interfaces.IUnifiedViewBox.StartupModeValue
        'Below should be a listing of ALL of the startup modes possible which need a return value
        Return ""
    End Function

    Public Property BorderWidth As Integer Implements Interfaces.IUnifiedViewBox.BorderWidth
        Get
            Return MyBorderWidth
        End Get
        Set(ByVal value As Integer)
            MyBorderWidth = value
            ' The new width applies at once by resizing the panel and the inner box.
            ResetCanvasSize()
        End Set
    End Property

    ''' <summary>
    ''' if Column span is 0 or less, the control takes up the ENTIRE line
    ''' </summary>
    ''' <remarks></remarks>
    Public Property ColumnSpan() As Integer = 1 Implements Interfaces.IUnifiedViewBox.ColumnSpan

    ''' <summary>
    ''' Passes through to the inner box without repainting it, so a new title shows on its next
    ''' paint.
    ''' </summary>
    Public Property Title As String
        Get
            Return usrPortraitBox.Title
        End Get
        Set(ByVal value As String)
            usrPortraitBox.Title = value
        End Set
    End Property

    'If there are no events to raise, you can remove these
    Private Sub usrTraitBoxNew_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
        SuspendLayout()
        ' The panel fills this control and the inner box takes what is left inside the border.
        ResetCanvasSize()
        ResumeLayout()
        Invalidate()
    End Sub

    Private Sub usrTraitBoxNew_FontChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.FontChanged
        AdjustLayout()
    End Sub

    Private Sub usrTraitBoxNew_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        AdjustLayout()
    End Sub

    Private Sub usrTraitBox_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles usrPortraitBox.Resize
        'resize the child window
        Dim newHeight As Integer
        newHeight = usrPortraitBox.Size.Height

        Dim newWidth As Integer
        newWidth = pnlSurface.ClientSize.Width

        ' Outer height follows the inner box plus both borders: a 300-pixel box with a 5-pixel
        ' border gives a 310-pixel surface. Width is kept.
        pnlSurface.ClientSize = New Size(newWidth, newHeight + MyBorderWidth * 2)
        ' This raises this control's Resize, which sets the inner box to the same height again, so
        ' the loop ends once the heights agree.
        Me.ClientSize = pnlSurface.Size
    End Sub

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        MyColorProfile = New BoxSettingsForm

    End Sub

    Private Sub AdjustLayout() 'No adjust layout
    End Sub

    Private Sub ResetCanvasSize()
        pnlSurface.Location = New Point(0, 0)
        pnlSurface.Size = Me.ClientSize
        Dim Width As Integer
        Dim Height As Integer
        ' A 376 x 334 client with a 5-pixel border leaves 366 x 324 for the inner box.
        Width = pnlSurface.ClientSize.Width - MyBorderWidth * 2
        Height = pnlSurface.ClientSize.Height - MyBorderWidth * 2

        usrPortraitBox.Location = New Point(MyBorderWidth, MyBorderWidth)

        ' The inner box then resets its own height to fit the portrait, and usrTraitBox_Resize
        ' follows.
        usrPortraitBox.Size = New Size(Width, Height)
        AdjustLayout()

    End Sub

    Public Sub UpdateYourDirtyItems()
        'Below, the embedded control's dirty items should be yourbox.UpdateYourDirtyItems
        usrPortraitBox.UpdateYourDirtyItems()
    End Sub

    Public Sub Rebuild() 'used for initializing boxes and declaring events handlers
        'See shell control for more details.  This should be the same code.
        usrPortraitBox.UpdateYourDirtyItems()
    End Sub

    Public Sub SetBorder()
        ' The border is the panel background showing in the gap around the inner box.
        pnlSurface.BackColor = MyColorProfile.BorderColor
    End Sub

End Class
