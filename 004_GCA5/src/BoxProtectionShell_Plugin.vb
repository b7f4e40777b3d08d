' Hosts an inner protection control, usrProtectionBox, inside a surface panel whose background
' shows as a colored border, and passes the host's option, rebuild, refresh and color calls
' through to it. Option values go into the inner control in SetOptions and are copied back into
' the stored manager when the inner control reports a setting change. Armor picked or edited in
' the inner control becomes the single selection held here, and TraitsSelected announces it to the
' form. Layout runs both ways: resizing this control fits the panel and inner control to it, while
' a size change of the inner control grows the panel and this control to match.
Imports GCA5Engine
Imports GCA5.Interfaces
Imports System.Drawing.Drawing2D
Imports System.ComponentModel

Public Class BoxProtectionShell_Plugin
    Implements IUnifiedViewBox
#Region " Public Events "
    ''' <summary>Used by the form to determine that a trait has been selected and it's time to refresh.</summary>
    Public Event CharacterChanged(ByVal sender As IUnifiedViewBox) Implements IUnifiedViewBox.CharacterChanged
    ''' <summary>Used by the form to determine that the contents of the selected list may have changed and we're listening in.</summary>
    Public Event ListChanged(ByVal TraitType As TraitTypes, ByVal sender As IUnifiedViewBox) Implements IUnifiedViewBox.ListChanged
    ''' <summary>Used by the form to determine that one or more we refreshed to affect a trait(s) and some external action should be taken</summary>
    Public Event TraitsSelected(ByVal sender As IUnifiedViewBox) Implements IUnifiedViewBox.TraitsSelected
    ''' <summary>Used by the form to keep track of columnspans in TableLayoutPanel</summary>
    Public Event SpanChange(ByVal columns As Integer, ByVal sender As IUnifiedViewBox) Implements IUnifiedViewBox.SpanChange
    ''' <summary>Used by the form to signal that it is time to show appropriate options for this view.</summary>
    Public Event ShowOptions(ByVal sender As IUnifiedViewBox) Implements IUnifiedViewBox.ShowOptions
    ''' <summary>Allows the sheet to determine that a locations defenses have been updated.</summary>
    Public Event LoadoutChanged(ByVal sender As Object)
#End Region
#Region " Private Variables "
    ''' <summary>
    ''' Character being shown; Nothing until the Character setter runs.
    ''' </summary>
    Private MyChar As GCACharacter = Nothing
    ''' <summary>
    ''' Supplies the BorderColor painted on the surface panel; reloaded from the engine's armor
    ''' trait colors whenever the character or colors change.
    ''' </summary>
    Private MyColorProfile As New BoxSettingsTraits
    ''' <summary>
    ''' Pixel gap kept on every side between the panel edge and the inner control; it is doubled in
    ''' size math, so 5 takes 10 off both width and height.
    ''' </summary>
    Private MyBorderWidth As Integer = 5
    ''' <summary>
    ''' Holds at most one armor trait; Nothing means no selection, which makes TraitType report
    ''' Unspecified and GetSelectedTraits return Nothing.
    ''' </summary>
    Private SelectedArmor As GCATrait
    ''' <summary>
    ''' Assigned only in SetOptions; usrProtectionBox_OptionSettingChanged reads it, so SetOptions
    ''' must run before any setting change from the inner control.
    ''' </summary>
    Private MyOptions As SheetOptionsManager
#End Region
#Region " IGCAViewBox Interface Members "
#Region "Plugin Items"
    Public Function PluginName() As String Implements IUnifiedViewBase.PluginName
        Return "Protection Box"
    End Function
    Public Function PluginDescription() As String Implements IUnifiedViewBase.PluginDescription
        Return "Provides information about protection coverage."
    End Function
    Public Function PluginVersion() As String Implements IUnifiedViewBase.PluginVersion
        Return "1.1"
    End Function

    Public Sub UpgradeOptions(ByVal Options As SheetOptionsManager) Implements IUnifiedViewBase.UpgradeOptions

    End Sub
    ''' <summary>
    ''' Adds two display-only header rows, then two Boolean options whose names must match the keys
    ''' read in SetOptions and written back in usrProtectionBox_OptionSettingChanged.
    ''' </summary>
    Public Sub CreateOptions(ByVal Options As SheetOptionsManager) Implements IUnifiedViewBase.CreateOptions
        Dim MyHeader As New SheetOptionDisplayFormat
        MyHeader.BackColor = Color.Gold
        MyHeader.ForeColor = Color.Black
        MyHeader.BoxDescriptionForeColor = Color.Black
        MyHeader.BoxDescriptionBackColor = Color.LightGoldenrodYellow

        Dim MySectionHeader As New SheetOptionDisplayFormat
        MySectionHeader.ForeColor = Color.White
        MySectionHeader.BackColor = Color.Gray
        MySectionHeader.BoxDescriptionForeColor = Color.Black
        MySectionHeader.BoxDescriptionBackColor = Color.LightGray

        Dim opt As New SheetOption
        opt.Name = "Box_Description"
        opt.Type = OptionType.Display
        ' The header text joins name and version, giving "Protection Box 1.1".
        opt.Value = Me.PluginName & " " & Me.PluginVersion
        opt.UserPrompt = Me.PluginDescription
        opt.DisplayFormat = MyHeader
        Dim OptionResult As Boolean = Options.AddOption(opt)

        opt = New SheetOption
        opt.Name = "Box_Misc"
        opt.Type = OptionType.Display
        opt.Value = "Miscellaneous Options"
        opt.DisplayFormat = MySectionHeader
        OptionResult = Options.AddOption(opt)


        opt = New SheetOption
        opt.Name = "DoNotShowDRZero"
        opt.Type = OptionType.Bool
        opt.UserPrompt = "Don't display a location if it has DR 0."
        opt.DefaultValue = False
        OptionResult = Options.AddOption(opt)

        opt = New SheetOption
        opt.Name = "ExpandLocationsToFit"
        opt.Type = OptionType.Bool
        opt.UserPrompt = "Allow location boxes to grow downward in order to fit their contents. (This may result in boxes overlapping or expanding beyond the display area.)"
        opt.DefaultValue = True
        OptionResult = Options.AddOption(opt)

    End Sub
    ''' <summary>
    ''' Keeps the manager for later write-back, pushes both Boolean settings into the inner control,
    ''' then rebuilds it so the new settings take effect.
    ''' </summary>
    Public Sub SetOptions(ByVal Options As SheetOptionsManager) Implements IUnifiedViewBase.SetOptions
        MyOptions = Options
        usrProtectionBox.ExpandLocationsToFit = CBool(MyOptions.SheetOption("ExpandLocationsToFit").Value)
        usrProtectionBox.DoNotShowDRZero = CBool(MyOptions.SheetOption("DoNotShowDRZero").Value)
        Rebuild()

    End Sub
    Public Property InstanceKey As String Implements IUnifiedViewBase.InstanceKey
    Public Sub RebuildDisplay() Implements IUnifiedViewBase.RebuildDisplay
        Rebuild()
    End Sub
    ''' <summary>
    ''' RefreshDisplay, UpdateDirtyItems and UpdateChangedLists all take the same partial-update
    ''' route, while RebuildDisplay asks for a full rebuild.
    ''' </summary>
    Public Sub RefreshDisplay() Implements IUnifiedViewBase.RefreshDisplay
        UpdateYourDirtyItems()
    End Sub
    Public Sub UpdateDirtyItems() Implements IUnifiedViewBase.UpdateDirtyItems
        UpdateYourDirtyItems()
    End Sub
    Public Sub UpdateChangedLists() Implements IUnifiedViewBase.UpdateChangedLists
        UpdateYourDirtyItems()
    End Sub
    ''' <summary>
    ''' Reloads armor colors, repaints the border, lets the inner control refresh its own colors,
    ''' then invalidates this control so it repaints.
    ''' </summary>
    Public Sub RefreshColors() Implements IUnifiedViewBase.RefreshColors
        MyColorProfile = EngineConfig.SystemBoxColors.CharacterTraitColors(TraitTypes.Armor)
        SetBorder()
        usrProtectionBox.RefreshColors()
        Me.Invalidate()
    End Sub
#End Region
#Region "Common Properties and Methods"
    Public Property Character() As GCACharacter Implements IUnifiedViewBase.Character
        Get
            Return MyChar
        End Get
        Set(ByVal value As GCACharacter)
            ' Passes the character to the inner control and reloads the border color, so a new
            ' character also picks up the current armor colors.
            MyChar = value
            usrProtectionBox.Character = MyChar
            MyColorProfile = EngineConfig.SystemBoxColors.CharacterTraitColors(TraitTypes.Armor)
            SetBorder()
        End Set
    End Property

    ''' <summary>
    ''' Reports the selected armor's item type; the setter ignores whatever is assigned.
    ''' </summary>
    Public Property TraitType() As TraitTypes Implements IUnifiedTraitView.TraitType
        Get
            If SelectedArmor Is Nothing Then Return TraitTypes.Unspecified
            Return SelectedArmor.ItemType
        End Get
        Set(ByVal value As TraitTypes)
        End Set
    End Property

    Public Sub ClearSelection() Implements IUnifiedTraitView.ClearSelection
        SelectedArmor = Nothing
        usrProtectionBox.ClearSelectedArmor()
    End Sub

    ''' <summary>
    ''' Returns Nothing instead of an empty collection when nothing is selected, otherwise a
    ''' collection holding just the selected armor.
    ''' </summary>
    Public Function GetSelectedTraits() As SortedTraitCollection Implements IUnifiedTraitView.GetSelectedTraits
        Dim MySelectedTraits As SortedTraitCollection = Nothing
        If SelectedArmor IsNot Nothing Then
            MySelectedTraits = New SortedTraitCollection
            MySelectedTraits.Add(SelectedArmor)
        End If

        Return MySelectedTraits
    End Function
    ''' <summary>
    ''' Offers no startup modes, and StartupMode ignores its argument.
    ''' </summary>
    Public Function StartupModes() As String() Implements IUnifiedViewBase.StartupModes
        Return Nothing
    End Function
    Public Sub StartupMode(ByVal value As String) Implements IUnifiedViewBase.StartupMode

    End Sub
    Public Function StartupModeValue(ByVal value As String) As String Implements IUnifiedViewBase.StartupModeValue
        Return ""
    End Function
#End Region
#Region "Unused Box Properties and Methods"
    ''' <summary>
    ''' A new width lays out the panel and inner control again at once through ResetCanvasSize.
    ''' </summary>
    Public Property BorderWidth() As Integer Implements IUnifiedViewBox.BorderWidth
        Get
            Return MyBorderWidth
        End Get
        Set(ByVal value As Integer)
            MyBorderWidth = value
            ResetCanvasSize()
        End Set
    End Property
    Public Property ColumnSpan As Integer = 1 Implements IUnifiedViewBox.ColumnSpan
#End Region
#End Region
    ''' <summary>
    ''' Title and the three properties after it keep no local state and read and write the inner
    ''' control directly.
    ''' </summary>
    Public Property Title() As String
        Get
            Return usrProtectionBox.Title
        End Get
        Set(ByVal value As String)
            usrProtectionBox.Title = value
        End Set
    End Property
    Public Property SubduedTitle() As Boolean
        Get
            Return usrProtectionBox.SubduedTitle
        End Get
        Set(ByVal value As Boolean)
            usrProtectionBox.SubduedTitle = value
        End Set
    End Property
    Public Property ShowOptionsButton() As Boolean
        Get
            Return usrProtectionBox.ShowOptionsButton
        End Get
        Set(ByVal value As Boolean)
            usrProtectionBox.ShowOptionsButton = value
        End Set
    End Property
    Public Property ShowProtectionButton() As Boolean
        Get
            Return usrProtectionBox.ShowProtectionButton
        End Get
        Set(ByVal value As Boolean)
            usrProtectionBox.ShowProtectionButton = value
        End Set
    End Property

    ''' <summary>
    ''' Raised again with this shell as sender, so listeners see the plugin and not the inner
    ''' control.
    ''' </summary>
    Private Sub usrProtectionBox_LoadoutChanged(sender As Object) Handles usrProtectionBox.LoadoutChanged
        RaiseEvent LoadoutChanged(Me)
    End Sub

    Private Sub usrProtectionBox_SpanChange(columns As Integer, sender As Object) Handles usrProtectionBox.SpanChange
        RaiseEvent SpanChange(columns, Me)
    End Sub

    ''' <summary>
    ''' TraitsSelected fires only when the edited item's IDKey differs from the current selection,
    ''' so editing the same armor again announces nothing new; the edit call still happens either
    ''' way.
    ''' </summary>
    Private Sub usrProtectionBox_EditArmor(ArmorItem As GCATrait, sender As Object) Handles usrProtectionBox.EditArmor
        If SelectedArmor Is Nothing OrElse SelectedArmor.IDKey <> ArmorItem.IDKey Then
            SelectedArmor = ArmorItem
            RaiseEvent TraitsSelected(Me)
        End If
        Plugin_EditTraits()
    End Sub
    ''' <summary>
    ''' Unlike the edit path, this raises TraitsSelected even when the same armor is picked again.
    ''' </summary>
    Private Sub usrProtectionBox_ArmorSelected(ArmorItem As GCATrait, sender As System.Object) Handles usrProtectionBox.ArmorSelected
        SelectedArmor = ArmorItem
        RaiseEvent TraitsSelected(Me)
    End Sub

    ''' <summary>
    ''' Copies the inner control's current Boolean settings back into the stored options so they
    ''' keep the user's choice.
    ''' </summary>
    Private Sub usrProtectionBox_OptionSettingChanged(sender As Object) Handles usrProtectionBox.OptionSettingChanged
        MyOptions.SheetOption("ExpandLocationsToFit").Value = usrProtectionBox.ExpandLocationsToFit
        MyOptions.SheetOption("DoNotShowDRZero").Value = usrProtectionBox.DoNotShowDRZero
    End Sub

    ''' <summary>
    ''' Suspending layout groups the panel and inner control resizes into one layout pass, and the
    ''' repaint follows.
    ''' </summary>
    Private Sub usrProtectionBoxNew_Resize(sender As Object, e As System.EventArgs) Handles Me.Resize
        Me.SuspendLayout()
        ResetCanvasSize()
        Me.ResumeLayout()
        Me.Invalidate()
    End Sub

    Private Sub usrProtectionBoxNew_FontChanged(sender As Object, e As System.EventArgs) Handles Me.FontChanged
        AdjustLayout()
    End Sub

    Private Sub usrProtectionBoxNew_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        AdjustLayout()
    End Sub


    ''' <summary>
    ''' Follows size changes of the inner control: the panel keeps its width and takes the inner
    ''' height plus both borders, so an inner height of 300 with border 5 gives a panel client
    ''' height of 310. This control's client size then matches the panel, which raises this
    ''' control's own Resize and, through ResetCanvasSize, works out the inner size from the panel
    ''' again.
    ''' </summary>
    Private Sub usrProtectionBox_Resize(sender As System.Object, e As System.EventArgs) Handles usrProtectionBox.Resize
        Dim h As Integer
        Dim w As Integer

        h = usrProtectionBox.Size.Height
        w = pnlSurface.ClientSize.Width

        pnlSurface.ClientSize = New Size(w, h + (MyBorderWidth * 2))
        Me.ClientSize = pnlSurface.Size

    End Sub

    Private Sub AdjustLayout()

    End Sub

    ''' <summary>
    ''' Fills this control with the panel and insets the inner control by the border on every side;
    ''' a 200x150 client with border 5 puts the inner control at (5,5) with size 190x140.
    ''' </summary>
    Private Sub ResetCanvasSize()
        pnlSurface.Location = New Point(0, 0)
        pnlSurface.Size = Me.ClientSize
        Dim w As Integer = pnlSurface.ClientSize.Width - (MyBorderWidth * 2)
        Dim h As Integer = pnlSurface.ClientSize.Height - (MyBorderWidth * 2)
        usrProtectionBox.Location = New Point(MyBorderWidth, MyBorderWidth)
        usrProtectionBox.Size = New Size(w, h)
        AdjustLayout()
    End Sub

#Region " Properties and Procedures Unique to Box Shell "
    ''' <summary>
    ''' Forwards the partial update to the inner control without a full rebuild.
    ''' </summary>
    Public Sub UpdateYourDirtyItems()
        usrProtectionBox.UpdateYourDirtyItems()
    End Sub

    Public Sub Rebuild()
        usrProtectionBox.Rebuild()
    End Sub
    ''' <summary>
    ''' The border is just the panel background showing around the inset inner control.
    ''' </summary>
    Public Sub SetBorder()
        pnlSurface.BackColor = MyColorProfile.BorderColor
    End Sub

#End Region

End Class
