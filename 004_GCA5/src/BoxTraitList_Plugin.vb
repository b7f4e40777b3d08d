' A list box that shows one type of a character's traits as owner-drawn rows. It adds a sortable
' column header, optional grouping under header rows it makes itself, inline minus, plus, edit and
' collapse buttons on the selected row, in-cell number editing, type-ahead search, and
' drag-and-drop reordering or parenting. Setting Character or ItemType runs SetLists, which ends
' in RebuildControl and then ReBuildCharItems; that builds Fields, fills the list, assigns each
' row its Top, sizes the box and places buttons from those Tops. Stored row geometry is in list
' coordinates, so drawing and hit tests subtract the Top of the row at TopIndex. Most edits go to
' frmMain, which acts on its current selection.
Imports GCA5Engine

''' <summary>
''' The interface members are what the host uses. CreateOptions registers settings and SetOptions
''' reads them back. Character and TraitType both lead into SetLists. The Refresh, Update and
''' Rebuild members map onto UpdateYourDirtyItems and Rebuild. The box reports list edits, selection
''' changes and column-span changes to the host through its events.
''' </summary>
Public Class BoxTraitList_Plugin
    Implements Interfaces.IUnifiedViewBox

#Region "Plugin Interface"
    ''' <summary>
    ''' Trait type number shown by this box. It stays 0 until a type is assigned; SetLists loads a
    ''' trait list only for types 1 to 12, and AdjustLayout gives a default title only when the type
    ''' is not 0.
    ''' </summary>
    Dim MyItemType As TraitTypes = 0
    Dim MyChar As GCACharacter = Nothing
    ''' <summary>
    ''' The character's collection for MyItemType, replaced on every SetLists. It is an empty
    ''' collection when there is no character or the type is outside 1 to 12. Sorting in
    ''' ReBuildCharItems and drag reordering act on it directly.
    ''' </summary>
    Dim MyTraits As SortedTraitCollection

    ''' <summary>
    ''' Colors for this trait type. RefreshColors and the ItemType setter reload it from the
    ''' engine's system box colors, and the sort-marker menu items change it in place.
    ''' </summary>
    Dim MyColorProfile As New BoxSettingsTraits()
    Dim MyOptions As SheetOptionsManager
    ''' <summary>
    ''' Set by ReBuildCharItems; it is true only for type 1 when a 'Super-Effort Basic Lift' trait
    ''' exists without a 'hide' tag.
    ''' </summary>
    Dim HasSuperST As Boolean = False

    ''' <summary>
    ''' The name and version also make up the heading label that CreateOptions registers.
    ''' </summary>
    Public Function PluginName() As String Implements Interfaces.IUnifiedViewBox.PluginName
        Return "Trait List Box"
    End Function

    Public Function PluginDescription() As String Implements Interfaces.IUnifiedViewBox.PluginDescription
        Return "Provides trait listings for various traits."
    End Function

    Public Function PluginVersion() As String Implements Interfaces.IUnifiedViewBox.PluginVersion
        Return "1.0"
    End Function

    Public Sub UpgradeOptions(Options As SheetOptionsManager) Implements Interfaces.IUnifiedViewBox.UpgradeOptions

    End Sub

    ''' <summary>
    ''' Registers the box's settings with the options manager: a heading label showing name and
    ''' version, a section label, and two Boolean options. The option names ShadeAlts and
    ''' DoubleClickOpensTraits are the keys that SetOptions and the context-menu toggles read and
    ''' write, so all three places must use the same names.
    ''' </summary>
    Public Sub CreateOptions(Options As SheetOptionsManager) _
        Implements Interfaces.IUnifiedViewBox.CreateOptions

        Dim fmtBoxHeading As New SheetOptionDisplayFormat
        With fmtBoxHeading
            .BackColor = Color.Gold
            .ForeColor = Color.Black
            .BoxDescriptionForeColor = Color.Black
            .BoxDescriptionBackColor = Color.LightGoldenrodYellow
        End With

        Dim fmtBoxMiscOptionsHeading As New SheetOptionDisplayFormat
        With fmtBoxMiscOptionsHeading
            .ForeColor = Color.White
            .BackColor = Color.Gray
            .BoxDescriptionForeColor = Color.Black
            .BoxDescriptionBackColor = Color.LightGray
        End With


        Dim NewOption As SheetOption

        NewOption = New SheetOption
        NewOption.Name = "Box_Description"
        NewOption.Type = OptionType.Label
        NewOption.Value = PluginName() & " " & PluginVersion()
        NewOption.UserPrompt = PluginDescription()
        NewOption.DisplayFormat = fmtBoxHeading
        Dim AddResult As Boolean
        AddResult = Options.AddOption(NewOption)

        NewOption = New SheetOption
        NewOption.Name = "Box_Misc"
        NewOption.Type = OptionType.Label
        NewOption.Value = "Miscellaneous Options"
        NewOption.DisplayFormat = fmtBoxMiscOptionsHeading
        AddResult = Options.AddOption(NewOption)

        NewOption = New SheetOption
        NewOption.Name = "ShadeAlts"
        NewOption.Type = OptionType.Boolean
        NewOption.UserPrompt = "Would you like to shade alternate lines?"
        NewOption.DefaultValue = True
        AddResult = Options.AddOption(NewOption)

        NewOption = New SheetOption
        NewOption.Name = "DoubleClickOpensTraits"
        NewOption.Type = OptionType.Boolean
        NewOption.UserPrompt = "Would you like double-clicking the gear button to open the associated Trait dialog?"
        NewOption.DefaultValue = False
        AddResult = Options.AddOption(NewOption)

    End Sub

    ''' <summary>
    ''' Keeps the manager so the menu toggles can write changes back, then copies both Boolean
    ''' values into the properties; the property defaults apply only until this runs.
    ''' </summary>
    Public Sub SetOptions(Options As SheetOptionsManager) _
        Implements Interfaces.IUnifiedViewBox.SetOptions
        MyOptions = Options

        ShadeAltLines = CBool(MyOptions.SheetOption("ShadeAlts").Value)
        DoubleClickOpensTraits = CBool(MyOptions.SheetOption("DoubleClickOpensTraits").Value)
    End Sub

    Public Event CharacterChanged(ByVal sender As Interfaces.IUnifiedViewBox) Implements Interfaces.IUnifiedViewBox.CharacterChanged

    Public Event ListChanged(ByVal TraitType As TraitTypes, ByVal sender As Interfaces.IUnifiedViewBox) Implements Interfaces.IUnifiedViewBox.ListChanged

    Public Event TraitsSelected(ByVal sender As Interfaces.IUnifiedViewBox) Implements Interfaces.IUnifiedViewBox.TraitsSelected

    Public Event SpanChange(ByVal columns As Integer, ByVal sender As Interfaces.IUnifiedViewBox) Implements Interfaces.IUnifiedViewBox.SpanChange

    Public Event ShowOptions(ByVal sender As Interfaces.IUnifiedViewBox) Implements Interfaces.IUnifiedViewBox.ShowOptions

    ''' <summary>
    ''' Identifier kept for the host; the box only stores and returns it.
    ''' </summary>
    Private _InstanceKey As String
    Public Property InstanceKey As String Implements Interfaces.IUnifiedViewBox.InstanceKey
        Set(value As String)
            _InstanceKey = value
        End Set
        Get
            Return _InstanceKey
        End Get
    End Property

    Public Sub RebuildDisplay() Implements Interfaces.IUnifiedViewBox.RebuildDisplay
        Rebuild()
    End Sub

    ''' <summary>
    ''' Both refresh entry points repaint only rows whose traits are dirty or touched, unless the
    ''' box is grouped; RebuildDisplay reloads everything.
    ''' </summary>
    Public Sub RefreshDisplay() Implements Interfaces.IUnifiedViewBox.RefreshDisplay
        UpdateYourDirtyItems()
    End Sub

    Public Sub UpdateDirtyItems() Implements Interfaces.IUnifiedViewBox.UpdateDirtyItems
        UpdateYourDirtyItems()
    End Sub

    ''' <summary>
    ''' Rebuilds only when the character flags this box's trait type as changed, so edits to other
    ''' lists leave this box alone.
    ''' </summary>
    Public Sub UpdateChangedLists() Implements Interfaces.IUnifiedViewBox.UpdateChangedLists
        If MyChar.ListChanged(MyItemType) Then
            Rebuild()
        End If
    End Sub

    ''' <summary>
    ''' Reloads the color profile for the current type, restyles the border and options button, then
    ''' repaints the box and all its children.
    ''' </summary>
    Public Sub RefreshColors() Implements Interfaces.IUnifiedViewBox.RefreshColors
        MyColorProfile = EngineConfig.SystemBoxColors.CharacterTraitColors(MyItemType)
        SetBorder()
        Me.Invalidate(True)
    End Sub

    Private MyTitle As String = ""
    Private MyBorderWidth As Integer = 2
    Private m_ShowSubheads As Boolean = True
    ''' <summary>
    ''' Width of the list's client area, refreshed by ResizeDisplay and RebuildControl; used as the
    ''' row width for field sizes and invalidation rectangles.
    ''' </summary>
    Private maxWidth As Integer = 0
    Private maxHeight As Integer = 0
    Private minColWidth As Integer = 0
    Private IconColLeft As Integer = 0
    ''' <summary>
    ''' Size in pixels of one square inline button; also the text indent in the empty-list
    ''' placeholder.
    ''' </summary>
    Private IconColWidth As Integer = 16
    Private numCols As Integer = 0
    Private SubHeads(0) As String
#End Region

#Region "Character"

    ''' <summary>
    ''' Setting the character replaces the trait list and clears the selection through SetLists.
    ''' Character and type may be assigned in either order, because SetLists copes with either being
    ''' missing.
    ''' </summary>
    Public Property [Character]() As GCA5Engine.GCACharacter Implements Interfaces.IUnifiedViewBox.Character
        Get
            Return MyChar
        End Get
        Set(ByVal value As GCA5Engine.GCACharacter)
            MyChar = value
            WaitingOnChar = False
            SetLists()
        End Set
    End Property


    Private WaitingOnChar As Boolean = True
#End Region

#Region "TraitType"

    ''' <summary>
    ''' Wraps ItemType, so assigning the type also reloads colors and lists.
    ''' </summary>
    Public Property [TraitType]() As GCA5Engine.TraitTypes Implements Interfaces.IUnifiedViewBox.TraitType
        Get
            Return ItemType
        End Get
        Set(ByVal value As GCA5Engine.TraitTypes)
            ItemType = value
        End Set
    End Property

    ''' <summary>
    ''' Does nothing when no traits are selected. Otherwise it clears the list box selection and the
    ''' selected collection, then hides the inline buttons. They were painted straight onto the
    ''' list, so their rows must be invalidated to erase them.
    ''' </summary>
    Public Sub ClearSelection() Implements Interfaces.IUnifiedViewBox.ClearSelection
        If SelectedItems.Count > 0 Then
            lstBox.ClearSelected()
            SelectedItems.Clear()
            ClearPhantomButtons()
            lstBox.Invalidate()
        End If

    End Sub

    ''' <summary>
    ''' Returns Nothing, not an empty collection, when nothing is selected, so callers must check.
    ''' SelectedItems holds RefField rows keyed by trait key, and each row's data, the trait, is
    ''' what gets collected.
    ''' </summary>
    Public Function GetSelectedTraits() As SortedTraitCollection Implements Interfaces.IUnifiedViewBox.GetSelectedTraits
        Dim SelectedTraits As SortedTraitCollection = Nothing
        If SelectedItems.Count > 0 Then
            SelectedTraits = New SortedTraitCollection
            For Each obj As Object In SelectedItems
                SelectedTraits.Add(obj.data)
            Next

        End If
        Return SelectedTraits
    End Function

    ''' <summary>
    ''' Offers the twelve type numbers as strings, '1' to '12', which are the types SetLists can
    ''' load; StartupModeValue turns each into a display name and StartupMode applies one.
    ''' </summary>
    Public Function StartupModes() As String() Implements Interfaces.IUnifiedViewBox.StartupModes
        Dim Modes(11) As String
        For idx As Integer = 1 To 12
            Modes(idx - 1) = idx.ToString
        Next
        Return Modes
    End Function

    ''' <summary>
    ''' The value must be numeric text, since CInt throws on anything else; assigning ItemType then
    ''' reloads the lists.
    ''' </summary>
    Public Sub StartupMode(Value As String) Implements Interfaces.IUnifiedViewBox.StartupMode
        ItemType = CInt(Value)
    End Sub

    Public Function StartupModeValue(value As String) As String Implements Interfaces.IUnifiedViewBox.StartupModeValue
        Dim idx As Integer = CInt(value)
        Return modHelperFunctions.ReturnListNameNew(idx)
    End Function

    ''' <summary>
    ''' The border is the surface panel's back color showing through its padding, so the width is
    ''' applied as uniform padding.
    ''' </summary>
    Public Property BorderWidth() As Integer Implements Interfaces.IUnifiedViewBox.BorderWidth
        Get
            Return MyBorderWidth
        End Get
        Set(ByVal value As Integer)
            MyBorderWidth = value
            pnlSurface.Padding = New Padding(MyBorderWidth)
        End Set
    End Property

    ''' <summary>
    ''' Integer view of MyItemType. Setting it clears the waiting flag, reloads the color profile
    ''' for the new type and calls SetLists, which rebuilds the whole display.
    ''' </summary>
    Public Property ItemType() As Integer
        Get
            Return CInt(MyItemType)
        End Get
        Set(ByVal value As Integer)
            MyItemType = CType(value, GCA5Engine.TraitTypes)
            WaitingOnType = False
            MyColorProfile = EngineConfig.SystemBoxColors.CharacterTraitColors(MyItemType)
            SetLists()
        End Set
    End Property

    Private WaitingOnType As Boolean = True
    Private _ReferenceName As String = ""
    Public Property ReferenceName As String
        Get
            Return _ReferenceName
        End Get
        Set(value As String)
            _ReferenceName = value
        End Set
    End Property

    Private _IsEasyDrag As Boolean = False
    Public Property IsEasyDrag As Boolean
        Get
            Return _IsEasyDrag
        End Get
        Set(value As Boolean)
            _IsEasyDrag = value
        End Set
    End Property

#End Region

#Region "Title"

    ''' <summary>
    ''' An empty title is replaced in AdjustLayout by the list's default name once a type is set.
    ''' Setting it redoes the layout because the header height is measured from the title.
    ''' </summary>
    Public Property Title() As String
        Get
            Return MyTitle
        End Get
        Set(ByVal value As String)
            MyTitle = value
            AdjustLayout()
        End Set
    End Property

#End Region

#Region "ShowSubheads"
    Public Property ShowSubheads() As Boolean
        Get
            Return m_ShowSubheads
        End Get
        Set(ByVal value As Boolean)
            m_ShowSubheads = value
            AdjustLayout()
        End Set
    End Property
#End Region

#Region "ShadeAlternateLines"

    Private _ShadeAltLines As Boolean = True
    Public Property ShadeAltLines() As Boolean
        Get
            Return _ShadeAltLines
        End Get
        Set(value As Boolean)
            _ShadeAltLines = value
        End Set
    End Property

#End Region

#Region "DoubleClickOpensTraits"
    Private _DoubleClickOpensTraits As Boolean = True

    Public Property DoubleClickOpensTraits As Boolean
        Get
            Return _DoubleClickOpensTraits
        End Get
        Set(value As Boolean)
            _DoubleClickOpensTraits = value
        End Set
    End Property

#End Region

#Region "FixHeightToContents"
    ''' <summary>
    ''' When true, AdjustLayout sizes the box to hold every row, and mouse-wheel events scroll the
    ''' host's flow panel instead of the list.
    ''' </summary>
    Private _FixHeightToContents As Boolean = True

    Public Property FixHeightToContents As Boolean
        Get
            Return _FixHeightToContents
        End Get
        Set(value As Boolean)
            _FixHeightToContents = value
        End Set
    End Property

#End Region

#Region "AllowInColumnEdits"
    ''' <summary>
    ''' When true, a click in an editable column opens the in-cell text box (see PhantomEditStart),
    ''' and CreateFieldObjects gives no row any inline buttons.
    ''' </summary>
    Private _AllowInColumnEdits As Boolean = False

    Public Property AllowInColumnEdits As Boolean
        Get
            Return _AllowInColumnEdits
        End Get
        Set(value As Boolean)
            _AllowInColumnEdits = value
        End Set
    End Property

#End Region

#Region "DoubleWidth"
    Private _DoubleWidth As Boolean = False

    Public Property DoubleWidth As Boolean
        Get
            Return _DoubleWidth
        End Get
        Set(value As Boolean)
            _DoubleWidth = value

        End Set
    End Property

    ''' <summary>
    ''' Maps onto DoubleWidth: a value of 2 sets double width and any other value sets single width,
    ''' so the getter returns only 1 or 2.
    ''' </summary>
    Public Property ColumnSpan As Integer Implements Interfaces.IUnifiedViewBox.ColumnSpan
        Get
            If DoubleWidth Then
                Return 2
            Else
                Return 1
            End If
        End Get
        Set(value As Integer)
            If value = 2 Then
                DoubleWidth = True
            Else
                DoubleWidth = False
            End If
        End Set
    End Property
#End Region

#Region "SELECTED CHARACTER LISTBOX"
    ''' <summary>
    ''' Press state for the header label, used to tell a click on a column (which changes the sort)
    ''' from a drag.
    ''' </summary>
    Dim m2_MouseDown As Boolean = False
    Dim m2_X As Integer = 0
    Dim m2_Y As Integer = 0
    Dim charlist_CTRLPressed As Boolean = False
    Dim charlist_SHIFTPressed As Boolean = False

#Region "Trackers"

    ''' <summary>
    ''' Snapshot of the row most recently painted by lstBox_DrawItem: its bounds, list index and
    ''' field.
    ''' </summary>
    Private Class TrackingItem
        Public Bounds As New Rectangle
        Public ListIndex As Integer = -1
        Public ActiveField As New RefField

    End Class

    ''' <summary>
    ''' Points and list indices of the last press and release. Indices come from IndexFromPoint and
    ''' are -1 when no row is hit. PhantomEditStart needs the two indices equal, and
    ''' lstBox_MouseDown compares a new press with the previous release.
    ''' </summary>
    Private Class MouseTrack

        Public DownLocation As New Point
        Public DownListIndex As Integer = 0
        Public UpLocation As New Point
        Public UpListIndex As Integer = 0

    End Class
#End Region

    ''' <summary>
    ''' Mouse state for the list. m_MouseDown is set by a left press over a row and drives drag
    ''' detection. m_Clicking, with m_ClickingOnObject and m_ClickingOnField, marks a press on an
    ''' inline button, which blocks dragging until the release.
    ''' </summary>
    Dim m_MouseDown As Boolean = False
    Dim m_X As Integer = 0
    Dim m_Y As Integer = 0
    Dim m_Clicking As Boolean = False
    Dim m_ClickingOnObject As FieldObject
    Dim m_ClickingOnField As RefField
    Dim m_ActiveField As RefField
    Dim m_DoubleClicking As Boolean = False
    Dim m_HilitingObject As FieldObject
    Dim m_Dragging As Boolean = False
    ''' <summary>
    ''' Set when the pointer leaves the pressed row before the drag threshold is passed, so that
    ''' press can no longer start a drag.
    ''' </summary>
    Dim m_DoNotDrag As Boolean = False
    ''' <summary>
    ''' Data format name for dragged rows, set in SetLists; drops are accepted only in this format
    ''' or as library traits.
    ''' </summary>
    Dim m_DragDropFormat As String = ""

    ''' <summary>
    ''' Set when the box gains focus. The next mouse press only clears it, so the click that focuses
    ''' the box neither presses buttons nor starts a drag.
    ''' </summary>
    Dim m_JustEntered As Boolean = False
    ''' <summary>
    ''' Row under the drag in progress. It is passed to the row painter to mark the drop position,
    ''' and m_DropTargetIndex holds its list index, -1 when there is none.
    ''' </summary>
    Dim m_DropTargetField As RefField
    Dim m_DropTargetIndex As Integer = -1
    ''' <summary>
    ''' Set by a double press on the options button, so the following Click opens the traits dialog
    ''' instead of the menu.
    ''' </summary>
    Dim b_OptionsButtonDoubleClicked As Boolean = False

#Region "Sizing Variables"
    ''' <summary>
    ''' Column metrics filled by ResetCharacterTraitsListSizes and ResetCharacterTraitsListSubHeads.
    ''' Hit tests treat index 0 as a column, and the highest index (numCols) is the column whose
    ''' right edge places the edit button.
    ''' </summary>
    Dim CharColWidths(4) As Integer
    Dim CharColLefts(4) As Integer
    Dim CharSubHeads(4) As String
    Dim CharSortFields(4) As String
    ''' <summary>
    ''' Sort column: positive for ascending, negative for descending, 0 for none (see
    ''' ChangeOrderBy). UpdateHeader reloads it from UIConfig.
    ''' </summary>
    Dim CharSortCol As Integer = 0
    ''' <summary>
    ''' Single-line row height. ResetCharacterTraitsListSizes recomputes it, and it sets row Tops,
    ''' the header row and the options button height.
    ''' </summary>
    Dim LineHeight As Integer = 16
    Dim ellipsisWidth As Integer = 0

#End Region

#Region "Data and Mouse Trackers"

    Private ActiveItem As New TrackingItem
    Private MousePoint As New MouseTrack
    ''' <summary>
    ''' Area within a parent row where a drop means 'make a child'. It is handed to the row painter
    ''' on each draw and tested against the drop point in lstBox_DragDrop.
    ''' </summary>
    Dim MakeChildBox As RectangleF

#End Region

#Region "Selection"
    ''' <summary>
    ''' Selected rows keyed by trait CollectionKey, rebuilt by ShowCharacterInfo; SelectedFields
    ''' holds the same rows keyed by their own key. Both are Nothing until SetLists first runs, and
    ''' several handlers use them without checking.
    ''' </summary>
    Dim SelectedItems As Collection = Nothing
    Dim SelectedFields As Collection = Nothing


    ''' <summary>
    ''' Type-ahead text so far. It is cleared when the list is entered or clicked, when a
    ''' non-character key is released, or when a typed key finds no match.
    ''' </summary>
    Private SearchBuffer As String = ""
    ''' <summary>
    ''' When true, ShowCharacterInfo leaves the selection collections untouched. Enter sets it
    ''' before opening the editor, and the next press, delete or template conversion clears it.
    ''' </summary>
    Dim PreserveSelected As Boolean = False
#End Region

#Region "List Data"
    ''' <summary>
    ''' All rows in display order: group headers, traits and their nested children, as built by
    ''' CreateFields. UpdateCharList adds list box items from it in the same order, so an index into
    ''' one is an index into the other.
    ''' </summary>
    Dim Fields As ArrayList
    ''' <summary>
    ''' True while UpdateCharList refills the list, so SizeChanged and SelectedIndexChanged neither
    ''' start another rebuild nor rewrite the selection.
    ''' </summary>
    Dim Loading As Boolean = False
    ''' <summary>
    ''' True when a saved sort spec is in force. It makes GetTrait and CreateFields read the sorted
    ''' order, and makes AddField sort children by the same spec.
    ''' </summary>
    Private DoingOrderBy As Boolean = False
#End Region

#Region "Phantom Edit Variables"
    ''' <summary>
    ''' Text box laid over a cell for in-place number editing. PhantomTrait, PhantomTagItem and
    ''' PhantomCurVal record the trait, the tag being edited and its starting value, so
    ''' Phantom_Leave writes only real changes.
    ''' </summary>
    Dim PhantomEdit As New TextBox
    Dim PhantomNonNumberEntered As Boolean = False
    Dim PhantomTrait As New GCATrait
    Dim PhantomCurVal As Double = 0.0
    Dim PhantomTagItem As String = ""
#End Region

#Region "Character-Related Stuff"

#Region "Grouping Variables"
    ''' <summary>
    ''' Grouping settings copied from the character in SetLists; at most one of GroupByCat and
    ''' GroupByTag is on. SpecifiedCatsOnly limits named groups to SpecifiedCatsList and sends every
    ''' other trait to the '' group, which GroupsAtEnd places before the named groups.
    ''' </summary>
    Private GroupByCat As Boolean = False
    Private GroupByTag As Boolean = False
    Private SpecifiedTag As String = ""
    Private IncludeTagPartInHeader As Boolean = True
    Private SpecifiedCatsOnly As Boolean = False
    Private SpecifiedCatsList As String = ""
    Private GroupsAtEnd As Boolean = False
    ''' <summary>
    ''' Group keys in display order; GroupedTraits maps each key to its member traits keyed by
    ''' CollectionKey. The dictionary ignores case, as Collection keys do, so values that differ
    ''' only in case share one group.
    ''' </summary>
    Dim ValuesToGroupBy As New Collection
    Dim ValuesToGroupByIsAllNumeric As Boolean = False
    Dim GroupedTraits As New Dictionary(Of String, Collection)
#End Region

#End Region

#Region "General Procedures"

    Private Sub BoxTraitList_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Enter
        m_JustEntered = True
    End Sub

    Private Sub BoxTraitList_Plugin_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

    End Sub

    Private Sub BoxTraitList_Plugin_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress

    End Sub

    Private Sub BoxTraitList_Plugin_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp

    End Sub

    ''' <summary>
    ''' Hides the floating window when focus leaves the box. If the configuration marks the floater
    ''' as closed, it is left alone.
    ''' </summary>
    Private Sub BoxTraitList_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave
        If Not frmMain.WindowsConfig.FloaterClosed Then
            If Not frmMain.floater Is Nothing Then
                If frmMain.floater.Visible Then
                    frmMain.floater.Hide()
                End If
            End If
        End If
    End Sub

    Private Sub lblNothing_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblNothing.Click
        Me.Focus()
    End Sub

    Private Sub lblCharacterItems_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblCharacterItems.Click
        Me.Focus()
    End Sub

    ''' <summary>
    ''' Column widths and row wrapping depend on the client width, so any client resize triggers a
    ''' full rebuild.
    ''' </summary>
    Private Sub lstBox_ClientSizeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstBox.ClientSizeChanged
        RebuildControl()
    End Sub

    ''' <summary>
    ''' Toggles shading, writes the new value to the saved option so it persists, and repaints; rows
    ''' read ShadeAltLines on every draw.
    ''' </summary>
    Private Sub ShadeAlternateLinesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShadeAlternateLinesToolStripMenuItem.Click
        If ShadeAltLines Then
            ShadeAltLines = False
        Else
            ShadeAltLines = True
        End If
        MyOptions.SheetOption("ShadeAlts").Value = ShadeAltLines
        Me.Invalidate(True)
    End Sub

    ''' <summary>
    ''' Flips the span and tells the host the new column count; the host sets the actual width.
    ''' </summary>
    Private Sub DoubleWidthToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DoubleWidthToolStripMenuItem.Click
        If DoubleWidth Then
            DoubleWidth = False
            RaiseEvent SpanChange(1, Me)
        Else
            DoubleWidth = True
            RaiseEvent SpanChange(2, Me)
        End If
    End Sub

    ''' <summary>
    ''' Updates the tick marks to match the current settings each time the menu opens, and shows the
    ''' new-attribute item only for trait type 1.
    ''' </summary>
    Private Sub ContextMenuStrip1_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip2.Opening
        If DoubleWidth Then
            DoubleWidthToolStripMenuItem.Image = New Bitmap(My.Resources.alpha_24_tick)
        Else
            DoubleWidthToolStripMenuItem.Image = Nothing
        End If

        If ShadeAltLines Then
            ShadeAlternateLinesToolStripMenuItem.Image = New Bitmap(My.Resources.alpha_24_tick)
        Else
            ShadeAlternateLinesToolStripMenuItem.Image = Nothing
        End If

        If DoubleClickOpensTraits Then
            DoubleClickToolStripMenuItem.Image = New Bitmap(My.Resources.alpha_24_tick)
        Else
            DoubleClickToolStripMenuItem.Image = Nothing
        End If


        If MyItemType = 1 Then
            NewAttrbiuteToolStripMenuItem.Visible = True
            NewAttrbiuteToolStripMenuItem.Enabled = True
        Else
            NewAttrbiuteToolStripMenuItem.Visible = False
            NewAttrbiuteToolStripMenuItem.Enabled = False
        End If
    End Sub

    Private Sub NewAttrbiuteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewAttrbiuteToolStripMenuItem.Click
        frmMain.CreateAttribute()
    End Sub

#End Region

#Region "List Handlers"

    Private Sub lstBox_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstBox.Leave
        ClearPhantomButtons()
    End Sub

    ''' <summary>
    ''' Ignored while UpdateCharList is filling the list, so a size change caused by the refill does
    ''' not start another rebuild.
    ''' </summary>
    Private Sub lstBox_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstBox.SizeChanged
        If Loading Then Exit Sub
        RebuildControl()
    End Sub

    ''' <summary>
    ''' Raised only in variable-height mode. The measured height is also stored on the field, so
    ''' AdjustLayout can add up real row heights. With no character the default height stays.
    ''' </summary>
    Private Sub lstBox_MeasureItem(sender As Object, e As MeasureItemEventArgs) Handles lstBox.MeasureItem
        If e.Index < 0 Then Exit Sub
        If MyChar Is Nothing Then Exit Sub

        Dim curField As RefField = CType(lstBox.Items(e.Index), RefField)
        e.ItemHeight = modFuncs.MeasureCharacterListBoxField(MyItemType, curField, CharColLefts, CharColWidths, sender, e)
        curField.Size = New Size(e.ItemWidth, e.ItemHeight)

    End Sub

    ''' <summary>
    ''' Each paint records the row as ActiveItem and draws it through the shared painter. Inline
    ''' buttons are drawn straight onto the list with their own Graphics, so repainting a row erases
    ''' them. They are redrawn here when this row is the active field, the only selected field, and
    ''' shown selected; hover highlight is then reapplied.
    ''' </summary>
    Private Sub lstBox_DrawItem(sender As Object, e As System.Windows.Forms.DrawItemEventArgs) Handles lstBox.DrawItem
        If e.Index < 0 Then Exit Sub
        If MyChar Is Nothing Then Exit Sub

        Dim curField As RefField = CType(lstBox.Items(e.Index), RefField)
        ActiveItem = New TrackingItem
        ActiveItem.Bounds = e.Bounds
        ActiveItem.ActiveField = curField
        ActiveItem.ListIndex = e.Index

        modFuncs.DrawCharacterListBoxField(MyItemType, curField, CharColLefts, CharColWidths, ellipsisWidth, MyColorProfile, sender, e, m_DropTargetField, MakeChildBox, modFuncs.UIConfig.AllowMultiLineTraitDisplay, ShadeAltLines)

        If m_ActiveField IsNot Nothing Then
            If curField.IDKey = m_ActiveField.IDKey Then
                If SelectedFields.Contains(curField.CollectionKey) Then
                    If SelectedFields.Count = 1 Then
                        If (e.State And DrawItemState.Selected) <> 0 Then
                            If m_ActiveField.ObjectsDisplayed Then
                                PaintJustMyObjects(m_ActiveField)
                                CheckForObjectHilite()
                            End If
                        End If
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Delete removes the selected traits, and + or - on either the main keyboard or the keypad
    ''' steps them. The modifier flags are reset on every key release, so KeyPress stops suppressing
    ''' type-ahead.
    ''' </summary>
    Private Sub lstBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstBox.KeyUp
        If e.KeyCode = Keys.Delete Then
            e.Handled = True
            RemoveItems()
        ElseIf e.KeyCode = Keys.Add Then
            e.Handled = True
            DoIncrement()
        ElseIf e.KeyCode = Keys.Oemplus Then
            e.Handled = True
            DoIncrement()
        ElseIf e.KeyCode = Keys.Subtract Then
            e.Handled = True
            DoDecrement()
        ElseIf e.KeyCode = Keys.OemMinus Then
            e.Handled = True
            DoDecrement()
        End If
        charlist_CTRLPressed = False
        charlist_SHIFTPressed = False

        If e.Handled Then Exit Sub

        Dim PressedKey As String = e.KeyCode.ToString
        If PressedKey = "Space" Then
            PressedKey = " "
        End If

        ' Digit keys (codes 48 to 57 on the main row, 96 to 105 on the keypad) are swallowed
        ' unless Ctrl alone or Alt alone is held, so digits never reach the search below.
        If CInt(e.KeyCode) >= 48 AndAlso CInt(e.KeyCode) <= 57 Then
            If System.Windows.Forms.Control.ModifierKeys <> Keys.Control AndAlso System.Windows.Forms.Control.ModifierKeys <> Keys.Alt Then
                e.Handled = True
                Exit Sub
            End If
        End If

        If CInt(e.KeyCode) >= 96 AndAlso CInt(e.KeyCode) <= 105 Then
            If System.Windows.Forms.Control.ModifierKeys <> Keys.Control AndAlso System.Windows.Forms.Control.ModifierKeys <> Keys.Alt Then
                e.Handled = True
                Exit Sub
            End If
        End If

        ' While a search is in progress, a key whose name is longer than one character, such as
        ' Down or Tab, ends it.
        If SearchBuffer = "" Then Exit Sub
        If PressedKey.Length > 1 Then
            ClearSearchBuffer()
            e.Handled = True
            Exit Sub
        End If

        If SearchBuffer.EndsWith(PressedKey) Then
        End If

    End Sub

    ''' <summary>
    ''' Enter opens the editor for the current selection, with PreserveSelected set so the selection
    ''' survives. Other characters extend the type-ahead buffer unless Ctrl or Shift was down at the
    ''' last KeyDown.
    ''' </summary>
    Private Sub lstBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles lstBox.KeyPress
        If e.KeyChar = ChrW(13) Then
            e.Handled = True
            PreserveSelected = True
            modFuncs.Plugin_EditTraits()
        End If
        If charlist_CTRLPressed Then
            e.Handled = True
        End If

        If charlist_SHIFTPressed Then
            e.Handled = True
        End If

        If e.Handled Then
            ClearSearchBuffer()
            Exit Sub
        End If

        SetSearchBuffer(SearchBuffer & e.KeyChar)

        ' Selects the first row whose display name, lowercased, starts with the buffer; typing s
        ' then t selects the first name starting 'st'. If nothing matches, the buffer is cleared
        ' and the key is swallowed.
        Dim trt As GCATrait, itm As RefField
        For Each obj As Object In lstBox.Items
            itm = DirectCast(obj, RefField)
            trt = CType(itm.Data, GCATrait)
            If trt.DisplayName.ToLower.StartsWith(SearchBuffer) Then
                lstBox.ClearSelected()
                lstBox.SelectedItem = itm
                e.Handled = True
                Exit For
            End If
        Next

        If Not e.Handled Then
            ClearSearchBuffer()
            e.Handled = True
        End If
    End Sub

    Private Sub lstBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstBox.Enter
        ClearSearchBuffer()
    End Sub

    Private Sub lstBox_Click(sender As Object, e As EventArgs) Handles lstBox.Click
        ClearSearchBuffer()
    End Sub

    ''' <summary>
    ''' Ignored while UpdateCharList sets the selection itself; otherwise it rebuilds the selected
    ''' collections and the inline buttons.
    ''' </summary>
    Private Sub lstBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstBox.SelectedIndexChanged
        If Loading Then Exit Sub
        ShowCharacterInfo()
    End Sub

    Private Sub lstBox_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstBox.MouseLeave
        UnHiliteObject(m_HilitingObject)
    End Sub

    Private Sub lstBox_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstBox.MouseMove
        Dim idx As Integer = 0
        idx = lstBox.IndexFromPoint(New Point(e.X, e.Y))
        If idx < 0 Then Exit Sub
        If idx > lstBox.Items.Count - 1 Then Exit Sub
        Dim Top As Integer = 0
        ' Top of the first visible row in list coordinates; subtracting it turns stored Tops into
        ' client y. With 16-pixel rows and TopIndex 5 it is 80, so a button stored at 96 sits at
        ' client y 16.
        If Fields IsNot Nothing Then
            If Fields.Count > 0 Then
                Top = Fields(lstBox.TopIndex).Top
            End If
        End If

        ' A drag starts only after a left press on a row, not on a button, and only while the
        ' pointer stays on the pressed row. With easy drag, movement past the system drag size in
        ' either direction counts; otherwise only horizontal movement past the drag width does.
        If m_MouseDown AndAlso Not m_Dragging AndAlso Not m_Clicking AndAlso Not m_DoNotDrag Then
            If idx = MousePoint.DownListIndex Then
                Dim xdel As Integer = MousePoint.DownLocation.X - e.X
                Dim ydel As Integer = MousePoint.DownLocation.Y - e.Y
                If IsEasyDrag Then
                    If System.Math.Abs(xdel) > System.Windows.Forms.SystemInformation.DragSize.Width OrElse _
                        System.Math.Abs(ydel) > System.Windows.Forms.SystemInformation.DragSize.Height Then
                        BeginDragging()

                        Exit Sub
                    End If
                Else
                    If System.Math.Abs(xdel) > System.Windows.Forms.SystemInformation.DragSize.Width Then
                        BeginDragging()

                        Exit Sub
                    End If
                End If
            Else
                m_DoNotDrag = True
            End If
        End If

        m_Dragging = False

        ' Hover highlight: if the pointer is over one of the active field's shown buttons, that
        ' button gets the highlight image and any other highlight is removed first; otherwise the
        ' current highlight is removed.
        Dim curField As RefField = CType(lstBox.Items(idx), RefField)
        If m_ActiveField IsNot Nothing Then
            If curField.IDKey = m_ActiveField.IDKey Then
                If m_ActiveField.ObjectsDisplayed Then
                    Dim curObject As FieldObject
                    For Each curObject In m_ActiveField.FieldObjects
                        If e.X >= curObject.Left AndAlso _
                            e.X <= curObject.Right AndAlso _
                            e.Y >= curObject.Top - Top AndAlso _
                            e.Y <= curObject.Bottom - Top Then
                            If Not curObject.Highlighted Then
                                UnHiliteObject(m_HilitingObject)
                            End If
                            HiliteObject(curObject)
                            Exit Sub
                        End If
                    Next
                End If
            End If
        End If
        UnHiliteObject(m_HilitingObject)
    End Sub

    Private Sub lstBox_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstBox.MouseDown
        PreserveSelected = False
        If m_JustEntered Then
            m_JustEntered = False
            Exit Sub
        End If
        MousePoint.DownLocation = e.Location
        MousePoint.DownListIndex = lstBox.IndexFromPoint(New Point(e.X, e.Y))
        ' ActiveItem is whichever row lstBox_DrawItem painted last, which is not necessarily the
        ' row under the pointer, so a press on a row takes that row instead.
        If ActiveItem Is Nothing Then Exit Sub
        Dim curField As RefField = ActiveItem.ActiveField
        If MousePoint.DownListIndex >= 0 Then curField = lstBox.Items(MousePoint.DownListIndex)
        If curField Is Nothing Then Exit Sub

        ' The pressed row becomes the active field used for button painting and hover tests.
        m_ActiveField = curField
        Dim Top As Integer = 0
        If Fields IsNot Nothing Then
            If Fields.Count > 0 Then
                Top = Fields(lstBox.TopIndex).Top
            End If
        End If

        If e.Button = Windows.Forms.MouseButtons.Left Then
            m_MouseDown = True
            m_X = e.X
            m_Y = e.Y
            m_DoNotDrag = False

            ' UpListIndex still holds the previous release. Pressing a row other than the last one
            ' released hides that row's buttons and stops here, so buttons respond only on the row
            ' where they are shown.
            If MousePoint.DownListIndex <> MousePoint.UpListIndex Then
                m_ActiveField.ObjectsDisplayed = False
                Exit Sub
            End If

            ' A press inside a shown button starts a button click instead of a drag: m_MouseDown
            ' is cleared and the pressed image is drawn. ObjectClicked later runs only if the
            ' release lands inside the same button.
            If curField.IDKey = m_ActiveField.IDKey Then
                If m_ActiveField.ObjectsDisplayed Then
                    Dim curObject As Object
                    For Each curObject In curField.FieldObjects
                        If m_X >= curObject.Left AndAlso m_X <= curObject.Right AndAlso
                            m_Y >= curObject.Top - Top AndAlso m_Y <= curObject.bottom - Top Then
                            m_MouseDown = False
                            m_Clicking = True
                            m_ClickingOnObject = curObject
                            m_ClickingOnField = curField
                            m_DoubleClicking = False
                            DepressObject(curObject)
                            Exit Sub
                        End If
                    Next
                End If
            End If
        End If
    End Sub

    Private Sub lstBox_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstBox.MouseUp
        If m_Dragging Then
            m_MouseDown = False
            m_Dragging = False
        End If
        MousePoint.UpLocation = e.Location
        MousePoint.UpListIndex = lstBox.IndexFromPoint(New Point(e.X, e.Y))

        ' An in-cell edit, if one opens on this release, takes the release over and ends the
        ' press.
        If PhantomEditStart() Then
            m_DoNotDrag = False
            m_MouseDown = False
            Exit Sub
        End If

        If ActiveItem Is Nothing Then Exit Sub
        Dim curField As RefField = ActiveItem.ActiveField
        If curField Is Nothing Then Exit Sub

        Dim Top As Integer = 0
        If Fields IsNot Nothing Then
            If Fields.Count > 0 Then
                Top = Fields(lstBox.TopIndex).Top
            End If
        End If

        ' The button action runs only when the release is inside the button that was pressed;
        ' either way the click state is then cleared.
        If m_Clicking Then
            If e.X >= m_ClickingOnObject.Left And e.X <= m_ClickingOnObject.Right Then
                If e.Y >= m_ClickingOnObject.Top - Top And e.Y <= m_ClickingOnObject.Bottom - Top Then
                    ObjectClicked()
                End If
            End If
            m_Clicking = False
            m_ClickingOnField = Nothing
            m_ClickingOnObject = Nothing
            m_DoubleClicking = False
            Exit Sub
        End If

        ' A plain release reports the selection. If a DoubleClick arrived during this press
        ' (WinForms raises it before the second MouseUp), the selected traits are also opened for
        ' editing.
        If m_MouseDown Then
            If SelectedItems.Count > 0 Then
                RaiseEvent TraitsSelected(Me)
                If m_DoubleClicking Then
                    m_DoubleClicking = False
                    frmMain.CurrentlySelected_EditTraits()
                End If
            End If
        End If
        m_DoNotDrag = False
        m_MouseDown = False
    End Sub

    ''' <summary>
    ''' Only Ctrl+C and Ctrl+V are flagged as input keys; every other key keeps its default
    ''' handling.
    ''' </summary>
    Private Sub lstBox_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles lstBox.PreviewKeyDown
        e.IsInputKey = False
        Select Case e.KeyCode
            Case Keys.V, Keys.C
                If e.Control Then e.IsInputKey = True
        End Select
    End Sub

    ''' <summary>
    ''' Records Ctrl and Shift for KeyPress and handles the clipboard shortcuts: Ctrl+Shift+C copies
    ''' modifiers, Ctrl+C copies traits and Ctrl+V pastes. All of them act on frmMain's current
    ''' selection.
    ''' </summary>
    Private Sub lstBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstBox.KeyDown
        e.Handled = False
        charlist_CTRLPressed = False
        charlist_SHIFTPressed = False
        If e.Control Then
            charlist_CTRLPressed = True
        End If
        If e.Shift Then
            charlist_SHIFTPressed = True
        End If
        Select Case e.KeyCode
            Case Keys.C
                If e.Control Then
                    If e.Shift Then
                        frmMain.CurrentlySelected_CopyMods()
                    Else
                        frmMain.CurrentlySelected_CopyTraits()
                    End If
                End If
            Case Keys.V
                If e.Control Then
                    frmMain.PasteFromClipboard()
                End If
        End Select
    End Sub

    Private Sub lstBox_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstBox.DoubleClick
        m_DoubleClicking = True
    End Sub

#End Region

#Region "Buttons, Headers, Placeholders"

    Private Sub lblCharacterItems_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblCharacterItems.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            m2_MouseDown = True
            m2_X = e.X
            m2_Y = e.Y
        Else
            m2_MouseDown = False
        End If
    End Sub

    ''' <summary>
    ''' A release counts as a click when the pointer moved no more than 3 pixels each way since the
    ''' press, and only below the first LineHeight of the label. Columns 1 to UBound-1 are tested;
    ''' with UBound 4, a click on column 1, 2 or 3 changes the sort.
    ''' </summary>
    Private Sub lblCharacterItems_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblCharacterItems.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If m2_MouseDown Then
                If Math.Abs(m2_X - e.X) <= 3 Then
                    If Math.Abs(m2_Y - e.Y) <= 3 Then
                        If e.Y > LineHeight Then
                            Dim cIndex As Integer = 1
                            For cIndex = 1 To UBound(CharColLefts) - 1
                                If e.X >= CharColLefts(cIndex) And e.X <= CharColLefts(cIndex) + CharColWidths(cIndex) Then
                                    ChangeOrderBy(cIndex)
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Header drawing is shared with UpdateHeader through the same module routine.
    ''' </summary>
    Private Sub lblCharacterItems_Paint(sender As Object, e As PaintEventArgs) Handles lblCharacterItems.Paint
        modFuncs.DrawHeaderLabel(MyChar, MyItemType, MyTitle, CharSortCol, CharColLefts, CharColWidths, CharSubHeads, LineHeight, ellipsisWidth, MyColorProfile, lblCharacterItems, e, True)
    End Sub

    ''' <summary>
    ''' Paints the empty-list placeholder: the background, the text indented by one icon width, and
    ''' a 16-pixel icon at IconColLeft centred vertically. A 24-pixel label gives a 4-pixel offset.
    ''' White pixels in the icon are keyed transparent.
    ''' </summary>
    Private Sub lblNothing_Paint(sender As Object, e As PaintEventArgs) Handles lblNothing.Paint
        Dim fmts As New StringFormat
        Dim thisImage As Bitmap = Nothing
        Dim mLeft As Integer
        Dim mTop As Integer
        Dim mWidth As Integer
        Dim mHeight As Integer
        Dim mImageTopOffset As Integer
        Dim rectBox As RectangleF
        Dim mText As String
        Dim iattr As Imaging.ImageAttributes
        Dim iconPos As Point

        mLeft = lblNothing.ClientRectangle.X
        mTop = lblNothing.ClientRectangle.Y
        mWidth = lblNothing.ClientRectangle.Width
        mHeight = lblNothing.ClientRectangle.Height
        mText = lblNothing.Text

        fmts.Alignment = StringAlignment.Near
        fmts.LineAlignment = StringAlignment.Center
        fmts.FormatFlags = StringFormatFlags.NoWrap

        With e.Graphics
            .Clear(MyColorProfile.BackColor)

            Dim TextBrush As New SolidBrush(MyColorProfile.TraitForeColor)
            rectBox = New RectangleF(New Point(mLeft + IconColWidth, mTop), New Size(mWidth - IconColWidth, mHeight))
            .DrawString(mText, sender.Font, TextBrush, rectBox, fmts)

            mImageTopOffset = 0
            If mHeight > 16 Then
                mImageTopOffset = (mHeight - 16) \ 2
            End If

            iconPos = New Point(IconColLeft, mTop + mImageTopOffset)
            iattr = New Imaging.ImageAttributes
            iattr.SetColorKey(Color.White, Color.White)
            thisImage = New Bitmap(My.Resources.alpha_16_cross_disabled)
            .DrawImage(thisImage, New Rectangle(iconPos.X, iconPos.Y, thisImage.Width, thisImage.Height), 0, 0, thisImage.Width, thisImage.Height, GraphicsUnit.Pixel, iattr)

        End With
    End Sub
#End Region

#Region "Control-Based Functions"

#Region "List-Related Functions"

    ''' <summary>
    ''' With the box sized to its contents, the wheel scrolls the host's flow panel instead of the
    ''' list. Each notch (Delta 120) moves 7*16 = 112 pixels; one notch toward the user (Delta -120)
    ''' adds 112 to the scroll value, which is then clamped to the scroll range.
    ''' </summary>
    Private Sub lstBox_MouseWheel(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstBox.MouseWheel
        If FixHeightToContents Then
            With frmMain.flowUnified
                .SuspendLayout()
                Dim digets As Integer = CInt(-(e.Delta / 120) * 7 * 16)

                Dim mValue As Integer
                Dim MinScroll As Integer = .VerticalScroll.Minimum
                Dim MaxScroll As Integer = .VerticalScroll.Maximum
                Dim HScroll As Integer = .HorizontalScroll.Value
                Dim curScroll As Integer = .VerticalScroll.Value
                curScroll = curScroll + digets
                If curScroll > MaxScroll Then curScroll = MaxScroll
                If curScroll < MinScroll Then curScroll = MinScroll
                .AutoScrollPosition = New Point(HScroll, curScroll)
                .ResumeLayout()

            End With
        End If
    End Sub

    ''' <summary>
    ''' Accepts rows in this box's format or library traits, and tracks the row under the pointer.
    ''' When that row changes, the old and new rows are invalidated so the painter, which receives
    ''' m_DropTargetField, moves the drop marker.
    ''' </summary>
    Private Sub lstBox_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstBox.DragOver
        m_DropTargetField = Nothing
        If e.Data.GetDataPresent(m_DragDropFormat) Then
            e.Effect = DragDropEffects.Move
        ElseIf e.Data.GetDataPresent("GCA5.SystemTrait") Then
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
            Exit Sub
        End If
        ' Drag coordinates are in screen space and must be converted to client space before
        ' IndexFromPoint.
        Dim newidx As Integer = lstBox.IndexFromPoint(lstBox.PointToClient(New Point(e.X, e.Y)))

        Dim TargetField As RefField = Nothing
        If m_DropTargetIndex <> -1 Then
            TargetField = Fields(m_DropTargetIndex)
        End If

        Dim curField As RefField = Nothing
        If newidx >= 0 Then curField = Fields(newidx)
        Dim Top As Integer
        Top = 0
        If Fields IsNot Nothing Then
            If Fields.Count > 0 Then
                Top = Fields(lstBox.TopIndex).Top
            End If
        End If

        If newidx >= 0 Then
            If newidx <> m_DropTargetIndex Then
                If m_DropTargetIndex >= 0 Then
                    If TargetField IsNot Nothing Then
                        lstBox.Invalidate(New Rectangle(0, TargetField.Top - Top, lstBox.ClientSize.Width, TargetField.Height))
                    End If
                    lstBox.Invalidate(New Rectangle(0, curField.Top - Top, lstBox.ClientSize.Width, curField.Height))
                End If
            End If
            m_DropTargetIndex = newidx
            m_DropTargetField = CType(lstBox.Items(newidx), RefField)
        End If
    End Sub

    Private Sub lstBox_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstBox.DragDrop
        Dim Top As Integer = 0
        m_DropTargetField = Nothing
        If Fields IsNot Nothing Then
            If Fields.Count > 0 Then
                Top = Fields(lstBox.TopIndex).Top
            End If
        End If

        ' Clears the drop marker before the drop is applied relative to the row under the pointer.
        If m_DropTargetIndex >= 0 Then
            Dim curField As RefField = Fields(m_DropTargetIndex)
            lstBox.Invalidate(New Rectangle(0, curField.Top - Top, lstBox.ClientSize.Width, curField.Height))
        End If
        m_DropTargetIndex = -1

        Dim curidx As Integer = lstBox.IndexFromPoint(lstBox.PointToClient(New Point(e.X, e.Y)))
        If curidx < 0 Then Exit Sub
        Dim CurRefField As RefField = CType(Fields(curidx), RefField)
        Dim CurTrait As GCATrait = CType(Fields(curidx).data, GCATrait)
        Dim AddingToParent As Boolean = False
        Dim MakingChildOfParent As Boolean = False
        Dim DidSomething As Boolean = False
        Dim LastTraitInSequence As Boolean = False

        ' Rows in this box's format: each dragged trait other than the target is placed by the
        ' first rule that applies, and LastTraitInSequence marks it handled. A child dropped on an
        ' ordinary top-level row leaves its parent. On a parent row, it becomes a child if dropped
        ' inside MakeChildBox; otherwise it leaves any old parent and goes on to the later rules.
        ' On a child row, it joins that row's parent. Failing all these, it moves to the target's
        ' position when the character allows user ordering.
        If e.Data.GetDataPresent(m_DragDropFormat) Then
            'Handle RefField...
            Dim FromList() As RefField = CType(e.Data.GetData(m_DragDropFormat), RefField())
            Dim NewAgg As New Collection
            If Not CurTrait.ParentKey = "" Then AddingToParent = True
            If Not CurTrait.TagItem("isparent") = "" Then MakingChildOfParent = True

            For Each myRefField As RefField In FromList
                If myRefField Is Nothing Then Continue For
                Dim FromTrait As GCATrait = CType(myRefField.Data, GCATrait)
                LastTraitInSequence = False
                If FromTrait.CollectionKey = CurTrait.CollectionKey Then

                Else
                    NewAgg.Add(FromTrait, FromTrait.CollectionKey)


                    If Not AddingToParent AndAlso Not MakingChildOfParent AndAlso Not FromTrait.ParentKey = "" Then
                        'This trait is being removed from a parent...
                        Dim ParentTrait As GCATrait = MyChar.Items(FromTrait.ParentKey)
                        ParentTrait.RemoveChild(FromTrait)
                        DidSomething = True
                        LastTraitInSequence = True
                    End If
                    If Not LastTraitInSequence Then
                        If MakingChildOfParent Then
                            Dim BoxPoint As PointF = lstBox.PointToClient(New Point(e.X, e.Y))
                            If MakeChildBox.Contains(BoxPoint) Then
                                If Not FromTrait.ParentKey = CurTrait.CollectionKey Then
                                    CurTrait.AddChild(FromTrait)
                                    DidSomething = True
                                End If
                                LastTraitInSequence = True
                            Else
                                If Not FromTrait.ParentKey = "" Then
                                    Dim ParentTrait As GCATrait = MyChar.Items(FromTrait.ParentKey)
                                    ParentTrait.RemoveChild(FromTrait)
                                    DidSomething = True
                                End If
                            End If
                        End If
                    End If
                    If Not LastTraitInSequence Then
                        If AddingToParent Then
                            Dim ParentTrait As GCATrait = MyChar.Items(CurTrait.ParentKey)
                            If ParentTrait IsNot Nothing Then
                                ParentTrait.AddChild(FromTrait)
                                ParentTrait.Children.DirectPositionChange(FromTrait, CurTrait)
                                DidSomething = True
                                LastTraitInSequence = True
                            End If
                        End If
                    End If

                    If Not LastTraitInSequence Then
                        If MyChar.AllowUserTraitOrdering Then
                            MyTraits.DirectPositionChange(FromTrait, CurTrait)
                            DidSomething = True
                        End If

                    End If

                End If

            Next '/FROM LIST
            ' If the last dragged trait was not handled, a type-1 box with no sort column reorders
            ' the whole dropped set through ReorderMainWin. The dropped traits then become the
            ' selection and the rows are rebuilt.
            If Not LastTraitInSequence Then
                If NewAgg.Count > 0 Then
                    If MyItemType = 1 AndAlso CharSortCol = 0 Then
                        Call modFuncs.ReorderMainWin(CurTrait, NewAgg, MyTraits)
                        DidSomething = True
                        LastTraitInSequence = True
                    End If
                End If
            End If
            m_MouseDown = False
            m_Dragging = False
            If DidSomething Then
                RaiseEvent ListChanged(MyItemType, Me)
            End If

            If NewAgg.Count > 0 Then
                SelectedItems = NewAgg
                ReBuildCharItems()
            End If
        ElseIf e.Data.GetDataPresent("GCA5.SystemTrait") Then
            If Not CurTrait.ParentKey = "" Then AddingToParent = True
            If Not CurTrait.TagItem("isparent") = "" Then MakingChildOfParent = True
            Dim ObjArray() As SystemTrait = CType(e.Data.GetData("GCA5.SystemTrait"), SystemTrait())
            Dim SourceCollection As New Collection
            Dim FinalCollection As New Collection
            For idx As Integer = 0 To UBound(ObjArray)
                SourceCollection.Add(ObjArray(idx))
            Next
            Dim doDropLink As Boolean = False

            If (e.KeyState And 8) <> 0 Then
                doDropLink = True
            End If
            FinalCollection = frmMain.AddLibraryItemsToCharacter(SourceCollection, doDropLink)

            For Each myNewItem As GCATrait In FinalCollection
                If myNewItem Is Nothing Then Continue For
                Dim FromTrait As GCATrait = myNewItem
                LastTraitInSequence = False
                If MakingChildOfParent Then
                    Dim BoxPoint As PointF = lstBox.PointToClient(New Point(e.X, e.Y))
                    If MakeChildBox.Contains(BoxPoint) Then
                        If Not FromTrait.ParentKey = CurTrait.CollectionKey Then
                            CurTrait.AddChild(FromTrait)
                            DidSomething = True
                        End If
                        LastTraitInSequence = True
                    End If
                End If


                If Not LastTraitInSequence Then
                    If AddingToParent Then
                        Dim ParentTrait As GCATrait = MyChar.Items(CurTrait.ParentKey)
                        If ParentTrait IsNot Nothing Then
                            ParentTrait.AddChild(FromTrait)
                            ParentTrait.Children.DirectPositionChange(FromTrait, CurTrait)
                            DidSomething = True
                            LastTraitInSequence = True
                        End If
                    End If
                End If

                If Not LastTraitInSequence Then
                    If MyChar.AllowUserTraitOrdering Then
                        MyTraits.DirectPositionChange(FromTrait, CurTrait)
                        DidSomething = True
                    End If

                End If


            Next
            If DidSomething Then
                RaiseEvent ListChanged(MyItemType, Me)
            End If

            If FinalCollection.Count > 0 Then
                SelectedItems = FinalCollection
                ReBuildCharItems()
            End If
        End If


    End Sub

    ''' <summary>
    ''' Removes the drop marker by invalidating the marked row and resetting the target.
    ''' </summary>
    Private Sub lstBox_DragLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstBox.DragLeave
        m_DropTargetField = Nothing
        If m_DropTargetIndex >= 0 Then
            Dim curField As RefField = Fields(m_DropTargetIndex)
            Dim Top As Integer = 0
            If Fields IsNot Nothing Then
                If Fields.Count > 0 Then
                    Top = Fields(lstBox.TopIndex).Top
                End If
            End If
            lstBox.Invalidate(New Rectangle(0, curField.Top - Top, lstBox.ClientSize.Width, curField.Height))
        End If
        m_DropTargetIndex = -1
        m_DropTargetField = Nothing
    End Sub

    ''' <summary>
    ''' Applies the same acceptance test as DragOver, so the cursor shows Move for rows in this
    ''' box's format or library traits and None for anything else.
    ''' </summary>
    Private Sub lstBox_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstBox.DragEnter
        m_DropTargetField = Nothing
        If e.Data.GetDataPresent(m_DragDropFormat) Then
            e.Effect = DragDropEffects.Move
        ElseIf e.Data.GetDataPresent("GCA5.SystemTrait") Then
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
            Exit Sub
        End If

        Dim newidx As Integer = lstBox.IndexFromPoint(lstBox.PointToClient(New Point(e.X, e.Y)))

        Dim SourceField As RefField = Nothing
        Dim TargetField As RefField = Nothing
        If m_DropTargetIndex <> -1 Then
            SourceField = Fields(m_DropTargetIndex)
        End If

        If newidx >= 0 Then TargetField = Fields(newidx)

        If newidx >= 0 Then
            If newidx <> m_DropTargetIndex Then
                If m_DropTargetIndex >= 0 Then
                    Dim Top As Integer = 0
                    If Fields IsNot Nothing Then
                        If Fields.Count > 0 Then
                            Top = Fields(lstBox.TopIndex).Top
                        End If
                    End If
                    If SourceField IsNot Nothing Then
                        lstBox.Invalidate(New Rectangle(0, SourceField.Top - Top, lstBox.ClientSize.Width, SourceField.Height))
                    End If
                    lstBox.Invalidate(New Rectangle(0, TargetField.Top - Top, lstBox.ClientSize.Width, TargetField.Height))
                End If
            End If
            m_DropTargetIndex = 0
            m_DropTargetField = CType(lstBox.Items(newidx), RefField)

        End If

    End Sub

    ''' <summary>
    ''' Cancels the drag once MouseUp has cleared m_Dragging.
    ''' </summary>
    Private Sub lstBox_QueryContinueDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.QueryContinueDragEventArgs) Handles lstBox.QueryContinueDrag
        If Not m_Dragging Then
            e.Action = DragAction.Cancel
        End If
    End Sub

    ''' <summary>
    ''' Packs the selected rows into a RefField array under this box's format, so only boxes using
    ''' the same format accept them. DoDragDrop blocks until the drop ends, and the list then
    ''' repaints to clear any marks.
    ''' </summary>
    Private Sub BeginDragging()
        Dim objRefField As RefField
        Dim idx As Integer
        Dim FromList(lstBox.SelectedItems.Count - 1) As RefField
        idx = 0
        For Each objRefField In lstBox.SelectedItems
            FromList(idx) = objRefField
            idx = idx + 1
        Next
        m_Dragging = True
        m_DoNotDrag = False
        lstBox.DoDragDrop(New DataObject(m_DragDropFormat, FromList), DragDropEffects.Move)
        lstBox.Invalidate()
    End Sub

#End Region

#Region "Color Changer Handlers"
    ''' <summary>
    ''' Each sort-marker choice changes the profile in place and rebuilds, so the header and rows
    ''' pick up the new marker.
    ''' </summary>
    Private Sub GrayToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GrayToolStripMenuItem.Click
        MyColorProfile.SortOrderMarker = BoxSettingsBasic.SortOrderMarkerType.Gray
        ReBuildCharItems()
    End Sub

    Private Sub RedToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RedToolStripMenuItem.Click
        MyColorProfile.SortOrderMarker = BoxSettingsBasic.SortOrderMarkerType.Red
        ReBuildCharItems()
    End Sub

    Private Sub YellowToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles YellowToolStripMenuItem.Click
        MyColorProfile.SortOrderMarker = BoxSettingsBasic.SortOrderMarkerType.Yellow
        ReBuildCharItems()
    End Sub
#End Region

#Region "Button Handler"

    Private Sub ToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem2.Click
        frmMain.ShowTraitsDialog(MyChar, MyItemType)
    End Sub

    Private Sub RebuildToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RebuildToolStripMenuItem.Click
        Rebuild()
    End Sub

    ''' <summary>
    ''' Clears this type's sort in both the box and UIConfig, then reloads; type 1 then falls back
    ''' to its 'mainwin' order.
    ''' </summary>
    Private Sub ClearOrderByToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearOrderByToolStripMenuItem.Click
        CharSortCol = 0
        modFuncs.UIConfig.OrderByColumn(MyItemType) = 0
        modFuncs.UIConfig.OrderBy(MyItemType) = ""
        Rebuild()
    End Sub

    ''' <summary>
    ''' The header and placeholder labels accept only library traits; rows dragged from lists cannot
    ''' be dropped there.
    ''' </summary>
    Private Sub HandleDragOver_SysOnly(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lblNothing.DragOver, lblCharacterItems.DragOver
        If e.Data.GetDataPresent("GCA5.SystemTrait") Then
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' Adds the dropped library traits to the character without linking them and without
    ''' positioning them against any row.
    ''' </summary>
    Private Sub HandleDragDrop_SysOnly(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lblNothing.DragDrop, lblCharacterItems.DragDrop
        If e.Data.GetDataPresent("GCA5.SystemTrait") Then
            Dim ObjArray() As SystemTrait = CType(e.Data.GetData("GCA5.SystemTrait"), SystemTrait())
            Dim SourceCollection As New Collection
            Dim idx As Integer = 0

            For idx = 0 To UBound(ObjArray)
                SourceCollection.Add(ObjArray(idx))
            Next
            frmMain.AddLibraryItemsToCharacter(SourceCollection, False)
        End If

    End Sub
    ''' <summary>
    ''' After a double press with DoubleClickOpensTraits on, Click hides any menu the first click
    ''' opened and shows the traits dialog. A single click shows the context menu at the button's
    ''' right edge.
    ''' </summary>
    Private Sub btnOptions_Click(sender As Object, e As EventArgs) Handles btnOptions.Click
        Dim Location As Point = Me.PointToScreen(btnOptions.Location)
        If b_OptionsButtonDoubleClicked Then
            b_OptionsButtonDoubleClicked = False
            ContextMenuStrip2.Hide()
            frmMain.ShowTraitsDialog(MyChar, MyItemType)

        Else
            ContextMenuStrip2.Show(Location.X + btnOptions.Width, Location.Y)
        End If

    End Sub

    ''' <summary>
    ''' e.Clicks is 2 on the second press of a double click; only then, and only when the option is
    ''' on, is the next Click redirected.
    ''' </summary>
    Private Sub btnOptions_MouseDown(sender As Object, e As MouseEventArgs) Handles btnOptions.MouseDown
        If DoubleClickOpensTraits Then
            If e.Clicks = 2 Then
                b_OptionsButtonDoubleClicked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Toggles the option and saves the new value in the options manager.
    ''' </summary>
    Private Sub DoubleClickToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DoubleClickToolStripMenuItem.Click
        If DoubleClickOpensTraits Then
            DoubleClickOpensTraits = False
        Else
            DoubleClickOpensTraits = True
        End If
        MyOptions.SheetOption("DoubleClickOpensTraits").Value = DoubleClickOpensTraits

    End Sub

#End Region

#Region "Field Object Handlers"

    ''' <summary>
    ''' Runs the button's action on frmMain's current selection, which is the button's row, since
    ''' buttons appear only when one row is selected. Expand and collapse both call the same toggle.
    ''' Nothing happens if the active field's buttons were hidden between press and release.
    ''' </summary>
    Private Sub ObjectClicked()
        If Not m_ActiveField.ObjectsDisplayed Then Exit Sub
        UnDepressObject(m_ClickingOnObject)

        Dim curTrait As GCATrait = m_ClickingOnField.Data

        Select Case m_ClickingOnObject.ObjectType
            Case FOType.Delete
                frmMain.CurrentlySelected_DeleteTraits()

            Case FOType.Edit
                frmMain.CurrentlySelected_EditTraits()

            Case FOType.Minus
                frmMain.CurrentlySelected_DecrementTraits()

            Case FOType.Plus
                frmMain.CurrentlySelected_IncrementTraits()

            Case FOType.ExpandAll
                frmMain.CurrentlySelected_ExpandOrCollapse()

            Case FOType.CollapseAll
                frmMain.CurrentlySelected_ExpandOrCollapse()
        End Select
    End Sub

    ''' <summary>
    ''' Draws the field's buttons straight onto the list with its own Graphics and marks them shown.
    ''' A later repaint of the row erases them unless lstBox_DrawItem draws them again. Fuchsia
    ''' pixels are keyed transparent; any type not listed, including Plus, uses the plus image.
    ''' </summary>
    Private Sub PaintJustMyObjects(ByVal curField As RefField)
        Dim pic As Bitmap
        Dim curObject As FieldObject
        Dim mTop As Integer = 0
        Dim mLeft As Integer = 0
        Dim g As Graphics
        Dim iattr As System.Drawing.Imaging.ImageAttributes

        curField.ObjectsDisplayed = True
        g = lstBox.CreateGraphics()
        If curField.FieldObjects IsNot Nothing Then
            If curField.FieldObjects.Count > 0 Then
                For Each curObject In curField.FieldObjects
                    mLeft = curObject.Left
                    Dim mwidth As Integer = curObject.Width
                    ' Button Tops are in list coordinates, so the first visible row's Top is
                    ' subtracted; Fields must not be empty here.
                    mTop = curObject.Top - Fields(lstBox.TopIndex).Top

                    Select Case curObject.objecttype
                        Case FOType.Delete
                            pic = New Bitmap(My.Resources.list_btn_16_delete)
                        Case FOType.Edit
                            pic = New Bitmap(My.Resources.list_btn_16_edit)
                        Case FOType.Minus
                            pic = New Bitmap(My.Resources.list_btn_16_minus)
                        Case FOType.CollapseAll
                            pic = New Bitmap(My.Resources.alpha_16_tree_collapse)
                        Case FOType.ExpandAll
                            pic = New Bitmap(My.Resources.alpha_16_tree_expand)
                        Case Else
                            pic = New Bitmap(My.Resources.list_btn_16_plus)
                    End Select

                    iattr = New System.Drawing.Imaging.ImageAttributes
                    iattr.SetColorKey(Color.Fuchsia, Color.Fuchsia)
                    g.DrawImage(pic, New Rectangle(mLeft, mTop, pic.Width, pic.Height), 0, 0, pic.Width, pic.Height, GraphicsUnit.Pixel, iattr)
                Next
            End If
        End If
        g.Dispose()
    End Sub
#End Region

#Region "General Control Void Procedures"

    ''' <summary>
    ''' Marks each selected field's buttons hidden and invalidates its row, so the owner draw
    ''' repaints it without buttons; the active field is marked hidden as well. SelectedFields must
    ''' exist, which SetLists ensures.
    ''' </summary>
    Private Sub ClearPhantomButtons()
        m_HilitingObject = Nothing
        Dim CurTop As Integer = 0
        If Fields IsNot Nothing Then
            If Fields.Count > 0 Then
                CurTop = Fields(lstBox.TopIndex).Top
            End If
        End If
        Dim curField As RefField
        For Each curField In SelectedFields
            curField.ObjectsDisplayed = False
            lstBox.Invalidate(New Rectangle(0, curField.Top - CurTop, maxWidth, curField.Bottom - curField.Top))
        Next
        If m_ActiveField Is Nothing Then Exit Sub
        m_ActiveField.ObjectsDisplayed = False
    End Sub

    ''' <summary>
    ''' Redoes the layout without rebuilding rows: column metrics and subheads are recomputed for
    ''' the current width, then the existing Fields are resized and their buttons placed again. When
    ''' no rows exist yet, it falls back to a full rebuild.
    ''' </summary>
    Private Sub ResizeDisplay()
        If MyTraits Is Nothing Then Exit Sub
        If Fields Is Nothing Then
            ReBuildCharItems()
            Exit Sub
        End If

        If UIConfig.AllowMultiLineTraitDisplay Then
            lstBox.DrawMode = DrawMode.OwnerDrawVariable
        Else
            lstBox.DrawMode = DrawMode.OwnerDrawFixed
        End If

        modFuncs.ResetCharacterTraitsListSizes(MyItemType, LineHeight, CharColLefts, CharColWidths, ellipsisWidth, lstBox)
        lstBox.ItemHeight = LineHeight

        maxWidth = lstBox.ClientSize.Width
        numCols = UBound(CharColLefts)
        modFuncs.ResetCharacterTraitsListSubHeads(MyChar, MyItemType, CharSubHeads, CharSortFields, lstBox)
        lstBox.Invalidate()
        AdjustLayout()
        CreateFieldObjects()
    End Sub

    ''' <summary>
    ''' Same metric refresh as ResizeDisplay, followed by a full ReBuildCharItems. Variable draw
    ''' mode follows the multi-line setting, so MeasureItem is raised for each row.
    ''' </summary>
    Private Sub RebuildControl()
        If UIConfig.AllowMultiLineTraitDisplay Then
            lstBox.DrawMode = DrawMode.OwnerDrawVariable
        Else
            lstBox.DrawMode = DrawMode.OwnerDrawFixed
        End If

        modFuncs.ResetCharacterTraitsListSizes(MyItemType, LineHeight, CharColLefts, CharColWidths, ellipsisWidth, lstBox)
        lstBox.ItemHeight = LineHeight

        maxWidth = lstBox.ClientSize.Width
        numCols = UBound(CharColLefts)

        modFuncs.ResetCharacterTraitsListSubHeads(MyChar, MyItemType, CharSubHeads, CharSortFields, lstBox)

        ReBuildCharItems()

    End Sub

    ''' <summary>
    ''' Builds the rows from scratch: it sorts the trait list, groups it if asked, then calls
    ''' CreateFields, UpdateCharList, AdjustLayout and CreateFieldObjects in that order, because
    ''' button positions use the row Tops that UpdateCharList assigns.
    ''' </summary>
    Public Sub ReBuildCharItems()

        Fields = New ArrayList
        ' With no character only the header and the empty-state layout are refreshed; Fields stays
        ' empty, so AdjustLayout shows the placeholder.
        If MyChar Is Nothing Then
            UpdateHeader()
            AdjustLayout()
            Exit Sub
        End If
        HasSuperST = False
        If MyItemType = 1 Then
            Dim curTrait As GCATrait = MyChar.ItemByNameAndExt("Super-Effort Basic Lift", 1, 0)
            If curTrait IsNot Nothing Then
                If curTrait.TagItem("hide") = "" Then
                    HasSuperST = True
                End If
            End If
        End If

        DoingOrderBy = False
        ' Type 1 with no sort column is ordered by its 'mainwin' tag with the same '+#' suffix
        ' ChangeOrderBy uses for ascending numeric sorts. Other types use the saved sort spec, or
        ' their current order when none is saved.
        If MyItemType = 1 AndAlso CharSortCol = 0 Then
            MyTraits.OrderBy("mainwin+#")
            MyTraits.OrderItems()
        Else

            If UIConfig.OrderBy(MyItemType) <> "" Then
                MyTraits.OrderBy(UIConfig.OrderBy(MyItemType))
                DoingOrderBy = True
            End If
            MyTraits.OrderItems()
        End If
        ValuesToGroupBy = New Collection
        GroupedTraits = New Dictionary(Of String, Collection)(StringComparer.OrdinalIgnoreCase)

        ' Category grouping makes one group per character category of this type, or only the
        ' listed ones when SpecifiedCatsOnly. A trait joins every group its 'cat' tag matches, so
        ' it can appear under several headers.
        If GroupByCat Then
            ValuesToGroupByIsAllNumeric = False

            Dim curCat As Category
            For Each curCat In MyChar.Cats
                If curCat.ItemType <> MyItemType Then Continue For
                If SpecifiedCatsOnly Then
                    If InCat(curCat.Name, SpecifiedCatsList) Then
                        ValuesToGroupBy.Add(curCat.Name, curCat.Name)
                        Dim TraitMembers As New Collection
                        GroupedTraits.Add(curCat.Name, TraitMembers)
                    End If
                Else
                    ValuesToGroupBy.Add(curCat.Name, curCat.Name)
                    Dim TraitMembers As New Collection
                    GroupedTraits.Add(curCat.Name, TraitMembers)
                End If
            Next

            ' A '' group is added when no category already has an empty name.
            If Not ValuesToGroupBy.Contains("") Then
                ValuesToGroupBy.Add("", "")
                Dim TraitMembers As New Collection
                GroupedTraits.Add("", TraitMembers)

            End If
            Dim TraitIdx As Integer
            Dim curTrait As GCATrait
            Dim gGrouping As String
            For TraitIdx = 1 To MyTraits.Count
                curTrait = GetTrait(TraitIdx, DoingOrderBy)

                If ItemCanBeField(curTrait) Then
                    gGrouping = curTrait.TagItem("cat")
                    For Each itm As String In ValuesToGroupBy
                        If InCat(itm, gGrouping) Then
                            Dim TraitMembers As Collection = GroupedTraits.Item(itm)
                            If Not TraitMembers.Contains(curTrait.CollectionKey) Then
                                TraitMembers.Add(curTrait, curTrait.CollectionKey)
                            End If
                        Else
                            ' With a specified list, a trait that misses a group is put in ''
                            ' during testing. After the loop it is taken out of '' again if it
                            ' matched any named group, so '' keeps only the traits that matched
                            ' none.
                            If SpecifiedCatsOnly Then
                                Dim TraitMembers As Collection = GroupedTraits.Item("")
                                If Not TraitMembers.Contains(curTrait.CollectionKey) Then
                                    TraitMembers.Add(curTrait, curTrait.CollectionKey)
                                End If
                            End If
                        End If
                    Next
                End If
            Next
            If SpecifiedCatsOnly Then
                Dim UngroupedCat As Collection = GroupedTraits.Item("")
                For Each itm As String In ValuesToGroupBy
                    If itm <> "" Then
                        Dim TraitMembers As Collection = GroupedTraits.Item(itm)
                        For Each objTrait As GCATrait In TraitMembers
                            If UngroupedCat.Contains(objTrait.CollectionKey) Then
                                UngroupedCat.Remove(objTrait.CollectionKey)
                            End If

                        Next
                    End If
                Next
            End If
        End If

        ' Tag grouping uses each trait's value for the chosen tag as its group key, creating
        ' groups as values appear. With a specified list, values not in it go to the '' group. An
        ' empty tag name turns grouping off for this build; SetLists reads the setting from the
        ' character again next time.
        If GroupByTag Then
            ValuesToGroupByIsAllNumeric = True
            SpecifiedTag = MyChar.TraitGrouping(MyItemType).SpecifiedTag.Trim.ToLower
            IncludeTagPartInHeader = MyChar.TraitGrouping(MyItemType).IncludeTagPartInHeader
            If SpecifiedTag = "" Then
                GroupByTag = False
            Else
                Dim TraitIdx As Integer
                Dim curTrait As GCATrait
                Dim gGrouping As String
                For TraitIdx = 1 To MyTraits.Count
                    curTrait = GetTrait(TraitIdx, DoingOrderBy)

                    If ItemCanBeField(curTrait) Then
                        gGrouping = curTrait.TagItem(SpecifiedTag)
                        If SpecifiedCatsOnly Then
                            If InCatStripContainers(gGrouping, SpecifiedCatsList) Then
                                If ValuesToGroupBy.Contains(gGrouping) Then
                                    Dim TraitMembers As Collection = GroupedTraits.Item(gGrouping)
                                    If Not TraitMembers.Contains(curTrait.CollectionKey) Then
                                        TraitMembers.Add(curTrait, curTrait.CollectionKey)
                                    End If

                                Else

                                    Dim TraitMembers As New Collection
                                    TraitMembers.Add(curTrait, curTrait.CollectionKey)
                                    GroupedTraits.Add(gGrouping, TraitMembers)
                                    ValuesToGroupBy.Add(gGrouping, gGrouping)
                                    If Not IsNumeric(gGrouping) Then
                                        ValuesToGroupByIsAllNumeric = False
                                    End If
                                End If
                            Else
                                gGrouping = ""
                                If ValuesToGroupBy.Contains(gGrouping) Then
                                    Dim TraitMembers As Collection = GroupedTraits.Item(gGrouping)
                                    If Not TraitMembers.Contains(curTrait.CollectionKey) Then
                                        TraitMembers.Add(curTrait, curTrait.CollectionKey)
                                    End If

                                Else

                                    Dim TraitMembers As New Collection
                                    TraitMembers.Add(curTrait, curTrait.CollectionKey)
                                    GroupedTraits.Add(gGrouping, TraitMembers)
                                    ValuesToGroupBy.Add(gGrouping, gGrouping)
                                    If Not IsNumeric(gGrouping) Then
                                        ValuesToGroupByIsAllNumeric = False
                                    End If
                                End If
                            End If
                        Else
                            If ValuesToGroupBy.Contains(gGrouping) Then
                                Dim TraitMembers As Collection = GroupedTraits.Item(gGrouping)
                                If Not TraitMembers.Contains(curTrait.CollectionKey) Then
                                    TraitMembers.Add(curTrait, curTrait.CollectionKey)
                                End If

                            Else

                                Dim TraitMembers As New Collection
                                TraitMembers.Add(curTrait, curTrait.CollectionKey)
                                GroupedTraits.Add(gGrouping, TraitMembers)
                                ValuesToGroupBy.Add(gGrouping, gGrouping)
                                If Not IsNumeric(gGrouping) Then
                                    ValuesToGroupByIsAllNumeric = False
                                End If
                            End If


                        End If
                    End If
                Next
                If SpecifiedCatsOnly AndAlso GroupedTraits.ContainsKey("") Then
                    Dim UngroupedCat As Collection = GroupedTraits.Item("")
                    For Each itm As String In ValuesToGroupBy
                        If itm <> "" Then
                            Dim TraitMembers As Collection = GroupedTraits.Item(itm)
                            For Each objTrait As GCATrait In TraitMembers
                                If UngroupedCat.Contains(objTrait.CollectionKey) Then
                                    UngroupedCat.Remove(objTrait.CollectionKey)
                                End If

                            Next
                        End If
                    Next
                End If
                ' If every key is numeric, keys are ordered by value rather than as text: '10',
                ' '2', '9' become '2', '9', '10'.
                If ValuesToGroupByIsAllNumeric Then
                    'arrange ValuesToGroupBy in order
                    Dim VA(ValuesToGroupBy.Count - 1) As Double
                    Dim cIdx As Integer = 0
                    For cIdx = 0 To UBound(VA)
                        VA(cIdx) = CDbl(ValuesToGroupBy(cIdx + 1))
                    Next

                    SortDoubleArray(VA)
                    Dim OldValues As Collection = ValuesToGroupBy
                    ValuesToGroupBy = New Collection
                    For cIdx = 0 To UBound(VA)
                        ' The keys keep their original text, placed in the sorted array's order.
                        For Each itm As String In OldValues
                            If CDbl(itm) = VA(cIdx) AndAlso Not ValuesToGroupBy.Contains(itm) Then
                                ValuesToGroupBy.Add(itm, itm)
                            End If
                        Next
                    Next

                Else
                    ' Otherwise keys are sorted as text through a SortedStringCollection and
                    ' copied back into a new Collection.
                    Dim declark As New SortedStringCollection
                    For Each itm As String In ValuesToGroupBy
                        declark.Add(itm, itm)
                    Next
                    ValuesToGroupBy = New Collection
                    For Each itm As String In declark
                        ValuesToGroupBy.Add(itm, itm)
                    Next
                End If
            End If
        End If

        CreateFields()
        UpdateCharList()
        AdjustLayout()
        CreateFieldObjects()

    End Sub

    ''' <summary>
    ''' Refills the list box from Fields with Loading set, so selection events are ignored. Each
    ''' row's Top is the running sum of LineHeight; with 16-pixel rows the third row spans 32 to 48.
    ''' The selection is then restored by key or, if nothing was selected before, set to traits
    ''' flagged IsAdding, whose flag is cleared.
    ''' </summary>
    Private Sub UpdateCharList()
        Dim curField As RefField
        Dim curItem As GCATrait
        Dim idx As Integer
        Dim Top As Integer = 0
        Dim NothingWasSelected As Boolean = False
        Loading = True

        If SelectedFields.Count = 0 Then NothingWasSelected = True

        lstBox.BeginUpdate()
        lstBox.Items.Clear()

        For idx = 0 To Fields.Count - 1
            curField = CType(Fields(idx), RefField)
            curField.Top = Top
            curField.Height = LineHeight
            lstBox.Items.Add(curField)
            curField.Bottom = curField.Top + curField.Height
            Top = Top + LineHeight
        Next
        AdjustLayout()

        For idx = 0 To Fields.Count - 1
            curField = CType(Fields(idx), RefField)
            curItem = CType(Fields(idx).data, GCATrait)
            If NothingWasSelected Then
                If curItem.IsAdding Then
                    lstBox.SetSelected(idx, True)
                    curItem.IsAdding = False
                End If

            Else

                If SelectedFields.Contains(CStr(Fields(idx).CollectionKey)) Then
                    lstBox.SetSelected(idx, True)
                End If
            End If
        Next
        lstBox.EndUpdate()
        Loading = False
        If lstBox.SelectedItems.Count > 0 Then
            ShowCharacterInfo()
        End If

    End Sub

    ''' <summary>
    ''' Reloads the sort column from UIConfig and redraws the header at once with a temporary
    ''' Graphics; it needs both a character and a color profile.
    ''' </summary>
    Private Sub UpdateHeader()
        Dim G As Graphics, E As PaintEventArgs
        If MyChar Is Nothing Then Exit Sub
        If MyColorProfile Is Nothing Then Exit Sub

        CharSortCol = modFuncs.UIConfig.OrderByColumn(MyItemType)
        G = lblCharacterItems.CreateGraphics
        E = New PaintEventArgs(G, New Rectangle(lblCharacterItems.Location, lblCharacterItems.Size))
        modFuncs.DrawHeaderLabel(MyChar, MyItemType, MyTitle, CharSortCol, CharColLefts, CharColWidths, CharSubHeads, LineHeight, ellipsisWidth, MyColorProfile, lblCharacterItems, E, True)
        G.Dispose()

    End Sub

    ''' <summary>
    ''' Sizes the header and the box. The top panel is the bold title height (font one point
    ''' larger), plus one LineHeight row and 2 pixels. The list needs its border plus its rows: a
    ''' 4-pixel border and 10 rows of 16 give 164; in multi-line mode the stored row heights are
    ''' summed. With FixHeightToContents the box takes that height; with no rows the placeholder
    ''' label replaces the list.
    ''' </summary>
    Private Sub AdjustLayout()
        If Not MyItemType = 0 AndAlso MyTitle = "" Then MyTitle = modHelperFunctions.ReturnListNameNew(MyItemType)

        Dim actualHeight As Integer = 0

        If MyColorProfile Is Nothing Then Exit Sub

        SetBorder()
        Dim g As Graphics = Nothing
        Dim f As Font = Nothing

        Dim HeaderHeight As Integer = 0
        g = lblCharacterItems.CreateGraphics
        f = New Font(Me.Font.FontFamily, Me.Font.Size + 1, FontStyle.Bold)
        HeaderHeight = CInt(g.MeasureString(Title, f).Height)
        g.Dispose()

        pnlTop.Height = HeaderHeight + 1 + LineHeight + 1

        UpdateHeader()

        actualHeight = lstBox.Bounds.Height - lstBox.ClientSize.Height
        If Fields.Count > 0 Then
            actualHeight = actualHeight + (LineHeight * Fields.Count)
            lstBox.TopIndex = 0
            lstBox.Show()
            lblNothing.Hide()

            If UIConfig.AllowMultiLineTraitDisplay Then
                actualHeight = lstBox.Bounds.Height - lstBox.ClientSize.Height
                Dim FieldIdx As Integer
                Dim curField As RefField
                For FieldIdx = 0 To Fields.Count - 1
                    curField = CType(Me.Fields(FieldIdx), RefField)
                    actualHeight = actualHeight + curField.Height
                Next
                If FixHeightToContents Then
                    lstBox.Height = actualHeight
                Else
                    lstBox.Height = Me.ClientSize.Height - lstBox.Top - pnlSurface.Padding.Bottom
                End If

            End If
            If FixHeightToContents Then
                ' The box height is the list top plus the list height plus the bottom padding; the
                ' list then fills down to that padding.
                Me.ClientSize = New Size(Me.ClientSize.Width, lstBox.Top + actualHeight + pnlSurface.Padding.Bottom)
                lstBox.Height = Me.ClientSize.Height - lstBox.Top - pnlSurface.Padding.Bottom
            End If


            lstBox.ContextMenuStrip = frmMain.popupTraitBoxes
        Else
            ' With no rows, the height is the header plus one line for the placeholder.
            actualHeight = pnlTop.Height + LineHeight
            If FixHeightToContents Then
                Me.ClientSize = New Size(Me.ClientSize.Width, actualHeight + pnlSurface.Padding.Vertical)
            End If

            lblNothing.Dock = DockStyle.Fill
            lblNothing.Text = "No traits to display."
            lblNothing.Show()
            lblNothing.ContextMenuStrip = frmMain.popupTraitBoxes
            lstBox.Hide()
        End If

    End Sub

    ''' <summary>
    ''' Resets the trait list, the selection and the grouping settings from the character and type,
    ''' then rebuilds everything. It runs when either is set or Rebuild is called, and with no
    ''' character it leaves an empty list.
    ''' </summary>
    Private Sub SetLists()
        MyTraits = New SortedTraitCollection
        SelectedItems = New Collection
        SelectedFields = New Collection
        lstBox.SelectedItems.Clear()

        If MyChar IsNot Nothing Then
            Select Case MyItemType
                Case 1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12
                    MyTraits = MyChar.ItemsByType(MyItemType)
            End Select

            GroupByCat = False
            GroupByTag = False
            SpecifiedCatsOnly = False
            SpecifiedCatsList = ""
            GroupsAtEnd = False

            Dim CurrentGroupingOption As TraitListGroupingOptions = MyChar.TraitGrouping(MyItemType)
            Select Case CurrentGroupingOption.GroupingType
                Case TraitGroupingType.ByCategory
                    GroupByCat = True
                    If CurrentGroupingOption.SpecifiedValuesOnly Then
                        SpecifiedCatsOnly = True
                        SpecifiedCatsList = CurrentGroupingOption.SpecifiedValuesList
                        If CurrentGroupingOption.GroupsAtEnd Then
                            GroupsAtEnd = True
                        End If
                    End If
                Case TraitGroupingType.ByTag
                    GroupByTag = True
                    If CurrentGroupingOption.SpecifiedValuesOnly Then
                        SpecifiedCatsOnly = True
                        SpecifiedCatsList = CurrentGroupingOption.SpecifiedValuesList
                        If CurrentGroupingOption.GroupsAtEnd Then
                            GroupsAtEnd = True
                        End If
                    End If
            End Select

            CurrentGroupingOption = Nothing
        End If

        ' Type-1 boxes use a format of their own, so their rows can be dropped only into another
        ' type-1 box; all other types share one format and accept each other's rows.
        If MyItemType = 1 Then
            m_DragDropFormat = "GCA5.RefField." & CStr(CInt(MyItemType))
        Else
            m_DragDropFormat = "GCA5.RefField"
        End If

        RebuildControl()

    End Sub

#End Region

#Region "GENERAL OPERATIONS"
    ''' <summary>
    ''' A trait is shown unless it has a non-empty 'hide' tag while hidden traits are off for this
    ''' type; type 1 also needs a non-empty 'mainwin' tag.
    ''' </summary>
    Private Function ValidTrait(curItem As GCATrait) As Boolean
        If curItem.TagItem("hide") <> "" AndAlso Not modFuncs.UIConfig.ShowHidden(Me.ItemType) Then
            Return False
        End If
        Select Case Me.ItemType
            Case 1
                If curItem.TagItem("mainwin") = "" Then
                    Return False
                End If
        End Select

        Return True
    End Function

    ''' <summary>
    ''' Gives each row its point, size and inline buttons. Rows that are locked (non-empty 'locked'
    ''' tag) or are group headers (ItemType 0) get no buttons, and with AllowInColumnEdits no row
    ''' gets any. Button Tops reuse the row Tops from UpdateCharList, so this must run after it.
    ''' </summary>
    Private Sub CreateFieldObjects()
        Dim idx As Integer
        Dim curField As RefField
        Dim curItem As GCATrait
        Dim curObject As FieldObject
        Dim mTop As Integer
        Dim AllowInColumnEdit As Boolean = False
        Dim CanIncDec As Boolean = False
        Dim ItemLocked As Boolean = False
        Dim mTopAdj As Integer = 0
        Dim mLeft As Integer = 0
        Dim mWidth As Integer = 0

        mTopAdj = 0
        mTop = 0

        If Fields Is Nothing Then Exit Sub
        If MyChar Is Nothing Then Exit Sub

        For idx = 0 To Fields.Count - 1
            curField = CType(Fields(idx), RefField)
            curItem = CType(curField.Data, GCATrait)
            Dim curPoint As Point = New Point(0, mTop)
            If UIConfig.AllowMultiLineTraitDisplay Then

            Else
                curField.Height = LineHeight
            End If

            curField.Point = curPoint
            curField.Size = New Size(maxWidth, curField.Height)
            curField.Alt = AllowInColumnEdit
            curField.FieldObjects = New Collection
            If AllowInColumnEdits Then

                Continue For
            End If

            ' Minus goes just left of mLeft and plus just right of mLeft + mWidth. Type 1 steps
            ' only with an 'up' or 'down' tag; types 9, 10 and 11 always step; others step only
            ' when 'cost' contains '/'. For those others mWidth is 0, so with CharColLefts(2) at
            ' 200, minus sits at 168 and plus at 184.
            Select Case ItemType
                Case 1
                    mLeft = CharColLefts(2)
                    mWidth = CharColWidths(2)
                    CanIncDec = False
                    If curItem.TagItem("up") <> "" OrElse curItem.TagItem("down") <> "" Then
                        CanIncDec = True
                    End If

                Case 11
                    mLeft = CharColLefts(2)
                    mWidth = CharColWidths(2)
                    CanIncDec = True

                Case 9, 10
                    mLeft = CharColLefts(3) + IconColWidth
                    mWidth = CharColWidths(3) - IconColWidth
                    CanIncDec = True

                Case Else
                    mLeft = CharColLefts(2) - IconColWidth
                    mWidth = 0
                    CanIncDec = False
                    If curItem.TagItem("cost").Contains("/") Then
                        CanIncDec = True
                    End If
            End Select

            If curItem.TagItem("locked") <> "" Then
                ItemLocked = True
            Else
                ItemLocked = False
            End If

            If curItem.ItemType = 0 Then
                ItemLocked = True
            End If

            ' Centres 16-pixel buttons in taller rows: a 28-pixel row gives a 6-pixel offset.
            mTopAdj = 0
            If curField.Height > 16 Then
                mTopAdj = (curField.Height - 16) \ 2
            End If


            If Not ItemLocked Then
                If CanIncDec Then
                    'MINUS
                    curObject = New FieldObject
                    curObject.ObjectType = FOType.Minus
                    curObject.Point = New Point(mLeft - IconColWidth, curField.Top + mTopAdj)
                    curObject.Size = New Size(IconColWidth, IconColWidth)
                    curField.FieldObjects.Add(curObject)

                    'PLUS
                    curObject = New FieldObject
                    curObject.ObjectType = FOType.Plus
                    curObject.Point = New Point(mLeft + mWidth, curField.Top + mTopAdj)
                    curObject.Size = New Size(IconColWidth, IconColWidth)
                    curField.FieldObjects.Add(curObject)
                End If
                'EDIT
                curObject = New FieldObject
                curObject.ObjectType = FOType.Edit
                curObject.Point = New Point(CharColLefts(numCols) + CharColWidths(numCols) - 16, curField.Top + mTopAdj)
                curObject.Size = New Size(IconColWidth, IconColWidth)
                curField.FieldObjects.Add(curObject)
                ' The collapse/expand button's x is 16 pixels per nesting level, since the
                ' IconColWidth terms cancel; a row at level 2 gets x = 32. Collapse appears only
                ' when there are children or 'pkids', while a row with 'collapse' set always gets
                ' expand.
                Dim tPoint As Point = New Point(IconColWidth - IconColWidth + (16 * curField.IsComponent), curField.Top + mTopAdj)
                If curItem.TagItem("collapse") = "" Then
                    'COLLAPSE
                    If curItem.TagItem("pkids") <> "" OrElse curItem.Children.Count > 0 Then
                        curObject = New FieldObject
                        curObject.ObjectType = FOType.CollapseAll
                        curObject.Point = tPoint
                        curObject.Size = New Size(IconColWidth, IconColWidth)
                        curField.FieldObjects.Add(curObject)
                    End If
                Else
                    'EXPAND
                    curObject = New FieldObject
                    curObject.ObjectType = FOType.ExpandAll
                    curObject.Point = tPoint
                    curObject.Size = New Size(IconColWidth, IconColWidth)
                    curField.FieldObjects.Add(curObject)
                End If

            End If
            mTop = mTop + curField.Height
            ' Alt alternates row by row, true on every second row.
            AllowInColumnEdit = Not AllowInColumnEdit
        Next
    End Sub

    ''' <summary>
    ''' The same filter CreateFields applies inline. The trait must be valid, must not be a child of
    ''' another trait, and, when components are shown, must not be kept by an item of this same
    ''' type. Children are added under their parent by AddField, and the 'keep' tag gets a 'k'
    ''' prefix to form the item key.
    ''' </summary>
    Private Function ItemCanBeField(curItem As GCATrait) As Boolean
        If Not ValidTrait(curItem) Then Return False
        If curItem.ParentKey <> "" Then Return False
        If UIConfig.ShowComponents(ItemType) Then
            If curItem.TagItem("keep") <> "" Then
                Dim strKey As String = "k" & curItem.TagItem("keep")
                If CInt(MyChar.Items(strKey).ItemType) = ItemType Then
                    Return False
                End If
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Picks the access order by 1-based index. The sorted order is used when a sort spec is active
    ''' or for type 1, whose order was just applied; the direct order when the character allows user
    ''' ordering; otherwise the collection's default indexer.
    ''' </summary>
    Private Function GetTrait(curTrait As Integer, DoingOrderBy As Boolean) As GCATrait
        Dim curItem As GCATrait

        If DoingOrderBy Then
            curItem = MyTraits.OrderedItem(curTrait)
        ElseIf MyItemType = 1 Then
            curItem = MyTraits.OrderedItem(curTrait)
        Else
            If MyChar.AllowUserTraitOrdering Then
                curItem = MyTraits.DirectItem(curTrait)
            Else
                curItem = MyTraits(curTrait)
            End If

        End If
        Return curItem
    End Function

    ''' <summary>
    ''' Builds Fields, either flat in trait order or grouped. In grouped mode each non-empty group
    ''' gets a made-up header trait with IDKey 0 and ItemType 0, then its members. ItemType 0 makes
    ''' CreateFieldObjects treat the header as locked, and IDKey 0 makes ShowCharacterInfo skip it.
    ''' </summary>
    Private Sub CreateFields()
        Dim idx As Integer
        Dim curField As RefField
        Dim curItem As GCATrait
        Dim CanBeAdded As Boolean = True
        Dim ComponentKey As String = ""
        idx = 0
        Dim ComponentLevel As Integer = 0
        Dim ColoredParentLinesToDraw As Integer = 0

        If GroupByCat Then
            If ValuesToGroupBy.Count = 0 Then GroupByCat = False
        End If
        If GroupByTag Then
            If ValuesToGroupBy.Count = 0 Then GroupByTag = False

        End If
        ' With a specified list, the '' group is titled 'Ungrouped' plus the long list name, and
        ' comes first when GroupsAtEnd and last otherwise. Without a list, groups follow
        ' ValuesToGroupBy order and '' is titled '(no value)'. Tag headers may include the tag:
        ' tag 'size' with value '3' gives 'size = 3'.
        If GroupByTag OrElse GroupByCat Then

            Dim FieldContainer As Collection
            Dim WhichGroup As String
            Dim curTrait As GCATrait
            If SpecifiedCatsOnly Then
                If GroupsAtEnd Then
                    WhichGroup = ""
                    If ValuesToGroupBy.Contains(WhichGroup) Then
                        ' key exists
                        FieldContainer = GroupedTraits(WhichGroup)
                        If FieldContainer.Count > 0 Then
                            Dim ParentTrait As New GCATrait
                            ParentTrait.Name = "Ungrouped " & modHelperFunctions.ReturnLongListName(MyItemType)
                            ParentTrait.Owner = MyChar
                            ParentTrait.IDKey = 0
                            ParentTrait.ItemType = 0

                            AddField(ParentTrait)
                            For Each curTrait In FieldContainer
                                AddField(curTrait)


                            Next
                        End If
                    End If
                    For Each WhichGroup In ValuesToGroupBy
                        If WhichGroup <> "" Then
                            If ValuesToGroupBy.Contains(WhichGroup) Then
                                ' key exists
                                FieldContainer = GroupedTraits(WhichGroup)
                                If FieldContainer.Count > 0 Then
                                    Dim ParentTrait As New GCATrait
                                    If GroupByTag AndAlso IncludeTagPartInHeader Then
                                        ParentTrait.Name = SpecifiedTag & " = " & WhichGroup
                                    Else
                                        ParentTrait.Name = WhichGroup
                                    End If
                                    ParentTrait.Owner = MyChar
                                    ParentTrait.IDKey = 0
                                    ParentTrait.ItemType = 0

                                    AddField(ParentTrait)
                                    For Each curTrait In FieldContainer
                                        AddField(curTrait)


                                    Next
                                End If
                            End If

                        End If
                    Next

                Else

                    For Each WhichGroup In ValuesToGroupBy
                        If WhichGroup <> "" Then
                            If ValuesToGroupBy.Contains(WhichGroup) Then
                                ' key exists
                                FieldContainer = GroupedTraits(WhichGroup)
                                If FieldContainer.Count > 0 Then
                                    Dim ParentTrait As New GCATrait
                                    If GroupByTag AndAlso IncludeTagPartInHeader Then
                                        ParentTrait.Name = SpecifiedTag & " = " & WhichGroup
                                    Else
                                        ParentTrait.Name = WhichGroup
                                    End If
                                    ParentTrait.Owner = MyChar
                                    ParentTrait.IDKey = 0
                                    ParentTrait.ItemType = 0

                                    AddField(ParentTrait)
                                    For Each curTrait In FieldContainer
                                        AddField(curTrait)


                                    Next
                                End If
                            End If

                        End If
                    Next

                    WhichGroup = ""
                    If ValuesToGroupBy.Contains(WhichGroup) Then
                        ' key exists
                        FieldContainer = GroupedTraits(WhichGroup)
                        If FieldContainer.Count > 0 Then
                            Dim ParentTrait As New GCATrait
                            ParentTrait.Name = "Ungrouped " & modHelperFunctions.ReturnLongListName(MyItemType)
                            ParentTrait.Owner = MyChar
                            ParentTrait.IDKey = 0
                            ParentTrait.ItemType = 0

                            AddField(ParentTrait)
                            For Each curTrait In FieldContainer
                                AddField(curTrait)


                            Next
                        End If
                    End If

                End If


            Else


                For Each WhichGroup In ValuesToGroupBy
                    FieldContainer = GroupedTraits(WhichGroup)
                    If FieldContainer.Count > 0 Then

                        Dim ParentTrait As New GCATrait
                        If WhichGroup = "" Then
                            If GroupByTag AndAlso IncludeTagPartInHeader Then
                                ParentTrait.Name = SpecifiedTag & " = (no value)"
                            Else
                                ParentTrait.Name = "(no value)"
                            End If
                        Else
                            If GroupByTag AndAlso IncludeTagPartInHeader Then
                                ParentTrait.Name = SpecifiedTag & " = " & WhichGroup
                            Else
                                ParentTrait.Name = WhichGroup
                            End If
                        End If
                        ParentTrait.Owner = MyChar
                        ParentTrait.IDKey = 0
                        ParentTrait.ItemType = 0

                        AddField(ParentTrait)
                        For Each curTrait In FieldContainer
                            AddField(curTrait)


                        Next
                    End If

                Next
            End If

        Else

            For idx = 1 To MyTraits.Count
                If DoingOrderBy Then
                    curItem = MyTraits.OrderedItem(idx)
                ElseIf MyItemType = 1 Then
                    curItem = MyTraits.OrderedItem(idx)
                Else
                    If MyChar.AllowUserTraitOrdering Then
                        curItem = MyTraits.DirectItem(idx)
                    Else
                        curItem = MyTraits(idx)
                    End If

                End If
                If Not ValidTrait(curItem) Then Continue For
                CanBeAdded = True

                If curItem.ParentKey <> "" Then
                    CanBeAdded = False
                End If
                If modFuncs.UIConfig.ShowComponents(ItemType) Then
                    If CanBeAdded Then
                        If curItem.TagItem("keep") <> "" Then
                            ComponentKey = "k" & curItem.TagItem("keep")
                            If MyChar.Items(ComponentKey).ItemType = ItemType Then
                                CanBeAdded = False
                            End If

                        End If
                    End If
                End If

                If CanBeAdded Then
                    AddField(curItem)

                End If

            Next
        End If

        ' Works bottom-up to give each row a bit mask of nesting levels whose connecting lines
        ' pass beside it, where bit n stands for level n. Levels 0, 1, 2, 1 give masks 1, 2, 6, 2:
        ' the level-2 row keeps the next row's level-1 bit and adds its own 4. Moving up to a
        ' shallower level clears the deeper bit and sets the new one.
        If Fields.Count = 0 Then Exit Sub

        ComponentLevel = 0
        ColoredParentLinesToDraw = 0

        ComponentLevel = CType(Fields(Fields.Count - 1), RefField).IsComponent
        ColoredParentLinesToDraw = 2 ^ ComponentLevel
        For idx = Fields.Count - 1 To 0 Step -1
            curField = CType(Fields(idx), RefField)
            If curField.IsComponent > ComponentLevel Then
                ComponentLevel = curField.IsComponent
                If idx + 1 < Fields.Count Then
                    ColoredParentLinesToDraw = CType(Fields(idx + 1), RefField).OutsideComponentLinesToDraw Or 2 ^ curField.IsComponent
                End If

            ElseIf curField.IsComponent < ComponentLevel Then
                ColoredParentLinesToDraw = ColoredParentLinesToDraw Xor 2 ^ ComponentLevel
                ComponentLevel = curField.IsComponent
                ColoredParentLinesToDraw = ColoredParentLinesToDraw Or 2 ^ ComponentLevel

            Else

            End If

            curField.OutsideComponentLinesToDraw = ColoredParentLinesToDraw

        Next

    End Sub

    ''' <summary>
    ''' Appends a row for the trait, then, recursively and one level deeper, rows for its components
    ''' and children, unless the trait has a 'collapse' tag. IDKey is the row's 1-based position in
    ''' Fields, which the draw and hover code compare. IsLastComponent marks the final entry of each
    ''' list.
    ''' </summary>
    Private Sub AddField(curItem As GCATrait, Optional SubComponentLevel As Integer = 0, Optional IsLastComponent As Boolean = False, Optional ParentField As RefField = Nothing)
        Dim curField As New RefField
        Dim tTrait As GCATrait
        curField.Data = curItem
        curField.LinePen = New Pen(MyColorProfile.TraitForeColor)

        Fields.Add(curField)
        curField.IDKey = Fields.Count
        If ItemType = 9 Then
            If Not curItem.TagItem("combolevel") = "" Then
                curField.IsCombo = True
            Else
                curField.IsCombo = False
            End If
        End If
        curField.IsComponent = SubComponentLevel
        If SubComponentLevel > 0 Then
            curField.ComponentParent = ParentField
            curField.IsLastComponent = IsLastComponent
        End If

        Dim idx, idxi As Integer
        Dim strBaseKey, strChildKeyList As String
        Dim strChildKeys() As String
        Dim strChildKeysi() As String
        ' Components come from the 'pkids' key list, each key getting a 'k' prefix, and parsed
        ' arrays are read from index 1. Children come from the trait's child collection, sorted by
        ' the box's sort spec when one is active.
        If UIConfig.ShowComponents(ItemType) Then
            strChildKeyList = Trim(curItem.TagItem("pkids"))
            If Not strChildKeyList = "" Then
                If Not curItem.TagItem("collapse") = "" Then

                Else
                    ReDim strChildKeys(0)
                    strChildKeys = modTools.ParseArray(strChildKeyList)
                    For idx = 1 To UBound(strChildKeys)
                        strBaseKey = "k" & strChildKeys(idx)

                        tTrait = MyChar.Items(strBaseKey)
                        If tTrait Is Nothing Then
                            'This is a child stored on a character made in an earlier edition of GCA-Mobile
                        Else

                            AddField(tTrait, SubComponentLevel + 1, (idx = UBound(strChildKeys)), curField)
                        End If
                    Next
                End If
            End If
        End If

        If curItem.Children.Count > 0 Then
            If Not curItem.TagItem("collapse") = "" Then

            Else
                If DoingOrderBy Then
                    curItem.children.OrderBy(UIConfig.OrderBy(MyItemType))
                    curItem.children.OrderItems()
                    strChildKeyList = curItem.ChildKeyList(True)

                Else
                    strChildKeyList = curItem.ChildKeyList(False)
                End If
                If Not strChildKeyList = "" Then

                    ReDim strChildKeysi(0)
                    strChildKeysi = modTools.ParseArray(strChildKeyList)
                    For idxi = 1 To UBound(strChildKeysi)
                        tTrait = MyChar.Items(strChildKeysi(idxi))
                        If tTrait Is Nothing Then
                            'Error...
                        Else

                            AddField(tTrait, SubComponentLevel + 1, (idxi = UBound(strChildKeysi)), curField)
                        End If
                    Next
                End If
            End If
        End If

    End Sub

#End Region

#Region "SEARCH BUFFER"

    Private Sub ClearSearchBuffer()
        SearchBuffer = ""
        frmMain.StatusSearchHide()
    End Sub

    ''' <summary>
    ''' Also shows the buffer through the main window's status search display.
    ''' </summary>
    Private Sub SetSearchBuffer(ByVal NewText As String)
        SearchBuffer = NewText
        frmMain.StatusSearchShow(SearchBuffer, 1)
    End Sub

#End Region

#Region "INCREMENT DECREMENT TV REMOVE"

    ''' <summary>
    ''' Increment, decrement, remove and template conversion all act on frmMain's current selection.
    ''' </summary>
    Private Sub DoIncrement()
        frmMain.CurrentlySelected_IncrementTraits()
    End Sub

    Private Sub DoDecrement()
        frmMain.CurrentlySelected_DecrementTraits()
    End Sub

    ''' <summary>
    ''' Clears PreserveSelected, so the selection change after deleting refreshes the collections.
    ''' </summary>
    Public Sub RemoveItems()
        PreserveSelected = False
        frmMain.CurrentlySelected_DeleteTraits()
    End Sub

    Public Sub DoTemplateConversion()
        PreserveSelected = False
        frmMain.CurrentlySelected_ConvertTemplatesToParents()
    End Sub

#End Region

    ''' <summary>
    ''' Rebuilds SelectedItems and SelectedFields from the list box selection. It skips group
    ''' headers (trait IDKey 0) and repeated traits, since category grouping can list one trait
    ''' under several headers. Buttons are painted only for a single selected row with at least one
    ''' unlocked trait, and the floater then gets the selection. TraitsSelected is raised unless
    ''' PreserveSelected ends the call early.
    ''' </summary>
    Public Sub ShowCharacterInfo()
        Dim obj As RefField
        Dim HasFields As Boolean = False
        Dim AddItems As Boolean = False
        If PreserveSelected Then Exit Sub
        ClearPhantomButtons()
        SelectedItems = New Collection
        SelectedFields = New Collection

        For Each obj In lstBox.SelectedItems
            If obj.data.IDKey = 0 Then Continue For
            If SelectedItems.Contains(obj.data.CollectionKey) Then Continue For
            SelectedFields.Add(obj, obj.CollectionKey)
            SelectedItems.Add(obj, obj.data.CollectionKey)
            HasFields = True
            If obj.data.TagItem("locked") = "" Then
                AddItems = True
            End If
        Next
        If HasFields Then
            If AddItems Then

                If SelectedFields.Count = 1 Then
                    m_ActiveField = SelectedFields(1)
                    PaintJustMyObjects(m_ActiveField)
                End If
                If Not frmMain.WindowsConfig.FloaterClosed Then
                    If frmMain.floater IsNot Nothing Then
                        frmMain.floater.SetSelectedItems(GetSelectedTraits)
                    End If
                End If
            End If
        End If

        RaiseEvent TraitsSelected(Me)
    End Sub

#Region "Mouse Events"

    ''' <summary>
    ''' Redraws a button with its normal image and clears the hover reference. A Nothing argument is
    ''' ignored, so callers can pass m_HilitingObject without checking it.
    ''' </summary>
    Private Sub UnHiliteObject(ByVal curObject As FieldObject)

        If curObject Is Nothing Then Exit Sub
        Dim pic As Bitmap
        Dim g As Graphics
        Dim iattr As System.Drawing.Imaging.ImageAttributes
        Dim mTop As Integer = 0
        Dim mLeft As Integer = 0
        Dim mWidth As Integer = 0
        Dim mHeight As Integer = 0

        curObject.Highlighted = False
        m_HilitingObject = Nothing

        g = lstBox.CreateGraphics()
        mLeft = curObject.Left
        mWidth = curObject.Width
        mHeight = curObject.Height
        mTop = curObject.Top - Fields(lstBox.TopIndex).Top

        Select Case curObject.objecttype
            Case FOType.Delete
                pic = New Bitmap(My.Resources.list_btn_16_delete)
            Case FOType.Edit
                pic = New Bitmap(My.Resources.list_btn_16_edit)
            Case FOType.Minus
                pic = New Bitmap(My.Resources.list_btn_16_minus)
            Case FOType.CollapseAll
                pic = New Bitmap(My.Resources.alpha_16_tree_collapse)
            Case FOType.ExpandAll
                pic = New Bitmap(My.Resources.alpha_16_tree_expand)
            Case Else
                pic = New Bitmap(My.Resources.list_btn_16_plus)
        End Select
        iattr = New System.Drawing.Imaging.ImageAttributes
        iattr.SetColorKey(Color.Fuchsia, Color.Fuchsia)
        g.DrawImage(pic, New Rectangle(mLeft, mTop, pic.Width, pic.Height), 0, 0, pic.Width, pic.Height, GraphicsUnit.Pixel, iattr)
        g.Dispose()

    End Sub

    ''' <summary>
    ''' Draws the hover image and remembers the button, so the next move or leave can undo it;
    ''' collapse and expand use their normal images for hover.
    ''' </summary>
    Private Sub HiliteObject(ByVal curObject As FieldObject)
        Dim pic As Bitmap = Nothing
        Dim g As Graphics
        Dim iattr As System.Drawing.Imaging.ImageAttributes
        Dim mTop As Integer = 0
        Dim mLeft As Integer = 0
        Dim mWidth As Integer = 0
        Dim mHeight As Integer = 0
        curObject.Highlighted = True
        m_HilitingObject = curObject
        g = lstBox.CreateGraphics()
        mLeft = curObject.Left
        mWidth = curObject.Width
        mHeight = curObject.Height
        mTop = curObject.Top - Fields(lstBox.TopIndex).Top
        Select Case curObject.objecttype
            Case FOType.Delete
                pic = New Bitmap(My.Resources.list_btn_16_delete_hi)
            Case FOType.Edit
                pic = New Bitmap(My.Resources.list_btn_16_edit_hi)
            Case FOType.Minus
                pic = New Bitmap(My.Resources.list_btn_16_minus_hi)
            Case FOType.CollapseAll
                pic = New Bitmap(My.Resources.alpha_16_tree_collapse)
            Case FOType.ExpandAll
                pic = New Bitmap(My.Resources.alpha_16_tree_expand)
            Case Else
                pic = New Bitmap(My.Resources.list_btn_16_plus_hi)
        End Select
        iattr = New System.Drawing.Imaging.ImageAttributes
        iattr.SetColorKey(Color.Fuchsia, Color.Fuchsia)
        g.DrawImage(pic, New Rectangle(mLeft, mTop, pic.Width, pic.Height), 0, 0, pic.Width, pic.Height, GraphicsUnit.Pixel, iattr)
        g.Dispose()

    End Sub

    ''' <summary>
    ''' Draws the pressed image while the button is held. UnDepressObject then draws the hover
    ''' image, because the pointer is still over the button at release.
    ''' </summary>
    Private Sub DepressObject(ByVal curObject As FieldObject)
        Dim pic As Bitmap
        Dim g As Graphics
        Dim iattr As System.Drawing.Imaging.ImageAttributes
        Dim mTop As Integer = 0
        Dim mLeft As Integer = 0
        Dim mWidth As Integer = 0
        Dim mHeight As Integer = 0

        g = lstBox.CreateGraphics()
        mLeft = curObject.Left
        mWidth = curObject.Width
        mHeight = curObject.Height
        mTop = curObject.Top - Fields(lstBox.TopIndex).Top

        Select Case curObject.objecttype
            Case FOType.Delete
                pic = New Bitmap(My.Resources.list_btn_16_delete_hi_pressed)
            Case FOType.Edit
                pic = New Bitmap(My.Resources.list_btn_16_edit_hi_pressed)
            Case FOType.Minus
                pic = New Bitmap(My.Resources.list_btn_16_minus_hi_pressed)
            Case FOType.CollapseAll
                pic = New Bitmap(My.Resources.alpha_16_tree_collapse)
            Case FOType.ExpandAll
                pic = New Bitmap(My.Resources.alpha_16_tree_expand)
            Case Else
                pic = New Bitmap(My.Resources.list_btn_16_plus_hi_pressed)
        End Select

        iattr = New System.Drawing.Imaging.ImageAttributes
        iattr.SetColorKey(Color.Fuchsia, Color.Fuchsia)
        g.DrawImage(pic, New Rectangle(mLeft, mTop, pic.Width, pic.Height), 0, 0, pic.Width, pic.Height, GraphicsUnit.Pixel, iattr)
        g.Dispose()

    End Sub

    Private Sub UnDepressObject(ByVal curObject As FieldObject)
        Dim pic As Bitmap
        Dim g As Graphics
        Dim iattr As System.Drawing.Imaging.ImageAttributes
        Dim mTop As Integer = 0
        Dim mLeft As Integer = 0
        Dim mWidth As Integer = 0
        Dim mHeight As Integer = 0

        g = lstBox.CreateGraphics()
        mLeft = curObject.Left
        mWidth = curObject.Width
        mHeight = curObject.Height
        mTop = curObject.Top - Fields(lstBox.TopIndex).Top

        Select Case curObject.objecttype
            Case FOType.Delete
                pic = New Bitmap(My.Resources.list_btn_16_delete_hi)
            Case FOType.Edit
                pic = New Bitmap(My.Resources.list_btn_16_edit_hi)
            Case FOType.Minus
                pic = New Bitmap(My.Resources.list_btn_16_minus_hi)
            Case FOType.CollapseAll
                pic = New Bitmap(My.Resources.alpha_16_tree_collapse)
            Case FOType.ExpandAll
                pic = New Bitmap(My.Resources.alpha_16_tree_expand)
            Case Else
                pic = New Bitmap(My.Resources.list_btn_16_plus_hi)
        End Select
        iattr = New System.Drawing.Imaging.ImageAttributes
        iattr.SetColorKey(Color.Fuchsia, Color.Fuchsia)
        g.DrawImage(pic, New Rectangle(mLeft, mTop, pic.Width, pic.Height), 0, 0, pic.Width, pic.Height, GraphicsUnit.Pixel, iattr)
        g.Dispose()

    End Sub

    ''' <summary>
    ''' Reapplies the hover highlight after a repaint, reading the current mouse position because no
    ''' mouse event supplies one; the hit test matches lstBox_MouseMove.
    ''' </summary>
    Private Sub CheckForObjectHilite()
        Dim curField As RefField
        Dim idx As Integer = 0
        Dim MousePoint As Point
        Dim curTop As Integer = 0
        Dim curObject As FieldObject

        If Fields IsNot Nothing Then
            If Fields.Count > 0 Then
                curTop = Fields(lstBox.TopIndex).Top
            End If
        End If

        MousePoint = lstBox.PointToClient(Control.MousePosition)
        idx = lstBox.IndexFromPoint(MousePoint)
        If idx >= 0 AndAlso idx < lstBox.Items.Count Then
            curField = CType(lstBox.Items(idx), RefField)
            If m_ActiveField IsNot Nothing Then
                If curField.IDKey = m_ActiveField.IDKey Then
                    If Not m_ActiveField.ObjectsDisplayed Then Exit Sub
                    If m_ActiveField.FieldObjects Is Nothing Then Exit Sub
                    For Each curObject In m_ActiveField.FieldObjects
                        If MousePoint.X >= curObject.Left AndAlso _
                            MousePoint.X <= curObject.Right AndAlso _
                            MousePoint.Y >= curObject.Top - curTop AndAlso _
                            MousePoint.Y <= curObject.Bottom - curTop Then
                            If Not curObject.Highlighted Then
                                UnHiliteObject(m_HilitingObject)
                            End If

                            HiliteObject(curObject)
                            Exit Sub
                        End If
                    Next
                End If
            End If
        End If
    End Sub

#End Region

#Region "PHANTOM EDIT"

    ''' <summary>
    ''' Opens an in-cell text box on release when in-column edits are on and press and release hit
    ''' the same row; the column is the first whose span contains the release x. Editable cells are
    ''' 'level' and 'points' for types 9 and 10 (not when Maneuver is 2), and 'qty' for type 11,
    ''' edited as tag 'count'. Returns True when a box opens, so MouseUp does nothing else.
    ''' </summary>
    Private Function PhantomEditStart() As Boolean
        Dim idx As Integer = -1
        Dim iCol As Integer
        Dim SupportedBox As Boolean = False

        If Not AllowInColumnEdits Then Return False

        'Set up a PHANTOM TEXTBOX
        If ActiveItem Is Nothing Then Return False
        If ActiveItem.ActiveField.Data Is Nothing Then Return False
        If MousePoint.DownListIndex = MousePoint.UpListIndex AndAlso MousePoint.UpListIndex >= 0 Then
            For iCol = 0 To UBound(CharColLefts)
                If MousePoint.UpLocation.X >= CharColLefts(iCol) AndAlso MousePoint.UpLocation.X <= CharColLefts(iCol) + CharColWidths(iCol) Then
                    idx = iCol
                    Exit For
                End If
            Next
        End If
        ' Any earlier edit box is removed first, even when no new one opens.
        If lstBox.Controls.Contains(PhantomEdit) Then
            lstBox.Controls.Remove(PhantomEdit)
        End If
        If idx = -1 Then Return False

        PhantomTrait = lstBox.Items(MousePoint.UpListIndex).Data
        SupportedBox = False
        Select Case ItemType
            Case 9, 10

                If PhantomTrait.Maneuver = 2 Then
                    SupportedBox = False
                Else

                    Select Case CharSubHeads(idx).ToLower
                        Case "level"
                            PhantomTagItem = "level"
                            SupportedBox = True
                        Case "points"
                            PhantomTagItem = "basepoints"
                            SupportedBox = True
                    End Select
                End If
            Case 11
                Select Case CharSubHeads(idx).ToLower
                    Case "qty"
                        PhantomTagItem = "count"
                        SupportedBox = True
                End Select
        End Select
        If SupportedBox Then
            PhantomCurVal = Val(PhantomTrait.TagItem(PhantomTagItem))

            ' Each edit gets a new text box, wired to the handlers, placed one pixel down over the
            ' cell, loaded with the current tag text and given focus.
            PhantomEdit = New TextBox

            AddHandler PhantomEdit.KeyDown, AddressOf Phantom_KeyDown
            AddHandler PhantomEdit.KeyPress, AddressOf Phantom_KeyPress
            AddHandler PhantomEdit.Leave, AddressOf Phantom_Leave
            AddHandler PhantomEdit.Validating, AddressOf Phantom_Validating

            lstBox.Controls.Add(PhantomEdit)

            PhantomEdit.BorderStyle = BorderStyle.None
            PhantomEdit.Top = lstBox.GetItemRectangle(MousePoint.UpListIndex).Top + 1
            PhantomEdit.Height = lstBox.GetItemRectangle(MousePoint.UpListIndex).Height
            PhantomEdit.Left = CharColLefts(idx)
            PhantomEdit.Width = CharColWidths(idx)
            PhantomEdit.Text = PhantomTrait.TagItem(PhantomTagItem)
            PhantomEdit.TextAlign = HorizontalAlignment.Right
            PhantomEdit.Enabled = True
            PhantomEdit.Visible = True
            PhantomEdit.Focus()
            Return True
        End If


        Return False


    End Function

    ''' <summary>
    ''' Decides whether the coming KeyPress is accepted. Digits, Backspace and a first decimal point
    ''' pass; a second point, any other key such as minus, or any key with Shift held (Shift+1, for
    ''' example) is blocked.
    ''' </summary>
    Private Sub Phantom_KeyDown(sender As Object, e As KeyEventArgs)
        PhantomNonNumberEntered = False
        If CInt(e.KeyCode) >= 48 AndAlso CInt(e.KeyCode) <= 57 Then
            'Numeric keys at top of board

        ElseIf CInt(e.KeyCode) >= 96 AndAlso CInt(e.KeyCode) <= 105 Then
            'Numeric keys on keypad
        Else
            If e.KeyCode = Keys.OemPeriod OrElse e.KeyCode = Keys.Decimal Then
                If Not PhantomEdit.Text.Contains(".") Then
                    Exit Sub
                Else
                    PhantomNonNumberEntered = True
                    Exit Sub
                End If
            Else
                Select Case e.KeyCode
                    Case Keys.Back
                    Case Else
                        PhantomNonNumberEntered = True
                End Select
            End If
        End If
        If System.Windows.Forms.Control.ModifierKeys = Keys.Shift Then
            PhantomNonNumberEntered = True
        End If

    End Sub

    ''' <summary>
    ''' Swallows characters that KeyDown flagged. Enter moves focus back to the list, which raises
    ''' Leave and commits the value.
    ''' </summary>
    Private Sub Phantom_KeyPress(sender As Object, e As KeyPressEventArgs)
        If PhantomNonNumberEntered Then e.Handled = True

        If e.KeyChar = ChrW(13) Then
            lstBox.Focus()

        End If
    End Sub

    ''' <summary>
    ''' Commits the edit when the parsed number differs from the starting value. Val reads the
    ''' leading number, so '12' gives 12 and empty text gives 0. Base points are set as a property
    ''' and a count as tag text, each followed by Calculate; anything else, the level, goes through
    ''' SetScoreTo. The scroll position is restored after the text box is removed.
    ''' </summary>
    Private Sub Phantom_Leave(sender As Object, e As EventArgs)
        PhantomEdit.Hide()
        Dim newTopItem As Integer = lstBox.TopIndex
        Dim newval As Double = Val(PhantomEdit.Text)
        If Not newval = PhantomCurVal Then
            Select Case PhantomTagItem
                Case "basepoints"
                    PhantomTrait.BasePoints = newval
                    PhantomTrait.Calculate()
                Case "count"
                    PhantomTrait.TagItem(PhantomTagItem) = CStr(newval)
                    PhantomTrait.Calculate()
                Case Else
                    PhantomTrait.SetScoreTo(newval)
            End Select
        End If
        If lstBox.Controls.Contains(PhantomEdit) Then
            lstBox.Controls.Remove(PhantomEdit)
        End If
        lstBox.TopIndex = newTopItem
    End Sub

    Private Sub Phantom_Validating(sender As Object, e As ComponentModel.CancelEventArgs)

    End Sub

#End Region

    ''' <summary>
    ''' Cycles a column through ascending, descending and unsorted. The spec is the field name, '+'
    ''' or '-', then '#' for numeric fields or '$' for text, with ',fullname+$' added as a tie-break
    ''' unless the spec already has fullname. For 'points': first click gives 'points+#,fullname+$',
    ''' the second 'points-#,fullname+$', the third clears the sort. A 'qty' column sorts on
    ''' 'count'. The spec and column are saved in UIConfig and everything reloads.
    ''' </summary>
    Private Sub ChangeOrderBy(ByVal Col As Integer)
        Dim csStr, PrevOrderBy As String
        Dim o_Char, s_Char As String
        o_Char = ""
        s_Char = ""
        PrevOrderBy = UIConfig.OrderBy(MyItemType).ToLower

        If CharSortCol = Col Then
            'Already set to this column.
            'If ascending this time, we want descending.
            s_Char = "-"
            CharSortCol = 0 - Col
        Else
            If CharSortCol = 0 - Col Then
                CharSortCol = 0
                csStr = ""
                UIConfig.OrderByColumn(MyItemType) = CharSortCol
                UIConfig.OrderBy(MyItemType) = csStr
                Rebuild()
                Exit Sub
            Else


                s_Char = "+"
                CharSortCol = Col
            End If
        End If

        o_Char = LCase(CharSortFields(Col))
        Select Case o_Char
            Case "level", "count", "cost", "points", "weight", "score"
                PrevOrderBy = o_Char
                s_Char = s_Char & "#"
            Case "qty"
                PrevOrderBy = "count"
                s_Char = s_Char & "#"
            Case Else
                PrevOrderBy = o_Char
                s_Char = s_Char & "$"
        End Select
        csStr = PrevOrderBy & s_Char
        Dim addendum As String
        If csStr.Contains("fullname") Then
            addendum = ""
        Else
            addendum = ",fullname+$"
            csStr = csStr & addendum
        End If
        UIConfig.OrderByColumn(MyItemType) = CharSortCol
        UIConfig.OrderBy(MyItemType) = csStr
        Rebuild()
    End Sub

    ''' <summary>
    ''' The border is the surface panel's color seen through its padding. The options button is 16
    ''' wide and one LineHeight tall, at the right end of the top panel level with the header label.
    ''' It takes the title color, or the header color when the title color is empty or transparent.
    ''' </summary>
    Public Sub SetBorder()
        pnlSurface.BackColor = MyColorProfile.BorderColor
        btnOptions.Size = New Size(16, LineHeight)
        btnOptions.Location = New Point(pnlTop.Width - 16, lblCharacterItems.Top)
        If MyColorProfile.TitleBackColor = Color.Empty OrElse MyColorProfile.TitleBackColor = Color.Transparent Then
            btnOptions.BackColor = MyColorProfile.HeaderBackColor
        Else
            btnOptions.BackColor = MyColorProfile.TitleBackColor
        End If

    End Sub

    ''' <summary>
    ''' Grouped boxes are rebuilt whole, since an edited trait can change groups, and the first
    ''' visible row is kept. Otherwise only rows whose trait is dirty or touched are measured again
    ''' and repainted; if any height changed, the layout is redone, otherwise just the header.
    ''' </summary>
    Public Sub UpdateYourDirtyItems()
        Dim curField As RefField
        Dim curTrait As GCATrait
        Dim idx As Integer
        Dim Top As Integer
        Dim FieldResized As Boolean = False
        Dim g As Graphics

        If GroupByCat OrElse GroupByTag Then
            Dim Currentidx As Integer = lstBox.TopIndex
            RebuildControl()
            UpdateHeader()
            lstBox.TopIndex = Currentidx
            Exit Sub
        End If
        Top = 0
        If Fields IsNot Nothing Then
            If Fields.Count > 0 Then
                Top = Fields(lstBox.TopIndex).Top
            End If
        End If
        g = lstBox.CreateGraphics()
        For idx = 0 To Fields.Count - 1
            curField = CType(Fields(idx), RefField)
            curTrait = CType(curField.Data, GCATrait)
            If curTrait.Dirty OrElse curTrait.Touched Then
                Dim tME As New MeasureItemEventArgs(g, idx)
                tME.ItemHeight = modFuncs.MeasureCharacterListBoxField(MyItemType, curField, CharColLefts, CharColWidths, lstBox, tME)
                If Not tME.ItemHeight = curField.Height Then
                    curField.Height = tME.ItemHeight
                    FieldResized = True
                End If
                lstBox.Invalidate(New Rectangle(0, curField.Top - Top, maxWidth, curField.Bottom - curField.Top))
            End If
        Next
        g.Dispose()
        If lstBox.SelectedItems.Count > 0 Then
            ShowCharacterInfo()
        End If
        If FieldResized Then
            AdjustLayout()
        Else
            UpdateHeader()
        End If
    End Sub

#End Region


    ''' <summary>
    ''' Hides the buttons while the old selection is still known, then reloads everything through
    ''' SetLists.
    ''' </summary>
    Public Overloads Sub Rebuild()
        ClearPhantomButtons()
        SetLists()

    End Sub

#End Region


End Class
