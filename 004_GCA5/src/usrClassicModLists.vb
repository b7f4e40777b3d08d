' Shows two owner-drawn lists side by side: library modifiers that can be applied to an owner item
' (lstSysList) and the modifiers already applied to it (lstCharList). Owner and Character can be
' set in either order, and Rebuild runs once both are present. Rebuild derives the owner's allowed
' categories, refills the category combo, filters the library modifiers, and wraps the owner's
' modifiers in RefField rows. Add, remove, increment and decrement go through the character or the
' modifier, then the owner's Calculate, then a rebuild of the applied list. Selection in the
' applied list is mirrored into SelectedItems, and typed characters drive a prefix search shown in
' the main form's status bar.
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Text.RegularExpressions
Imports GCA5.Interfaces
Imports GCA5Engine
Imports System.Linq

Public Class usrClassicModLists

    Public Event ItemsSelected(ByVal sender As Object)
    Public Event EditButtonClick(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event ModifiersButtonClick(ByVal sender As Object, ByVal e As System.EventArgs)

    ''' <summary>
    ''' Modifiers highlighted in the applied list, keyed by CollectionKey. ShowCharacterInfo refills
    ''' it, and increment, decrement, remove and GetSelectedItems read it.
    ''' </summary>
    Private SelectedItems As New Collection
    ''' <summary>
    ''' While True, ShowCharacterInfo returns at once, so an edit started from the applied list
    ''' keeps its selection and button states. It is set before EditButtonClick is raised and
    ''' cleared on mouse down and in ReBuildCharItems.
    ''' </summary>
    Private PreserveSelected As Boolean = False
    ''' <summary>
    ''' While True, comboCats.SelectedIndexChanged does not call CategoryChanged. UpdateCatsCombo
    ''' raises it around its own index change so that change does not trigger Rebuild again.
    ''' </summary>
    Private Loading As Boolean = False

    ''' <summary>
    ''' Lowercased characters typed into either list for prefix search. It is emptied on focus, on
    ''' click, on a non-character key, or when no item matches.
    ''' </summary>
    Private SearchBuffer As String = ""

    ''' <summary>
    ''' Each flag is cleared by its own property setter, and Rebuild runs from whichever setter
    ''' finishes second.
    ''' </summary>
    Private WaitingForCharacter As Boolean = True
    Private WaitingForOwner As Boolean = True
    Private MyBorderWidths As Integer = 2

    Private MySysColorProfile As New BoxSettingsTraits

    Private LibraryTitle As String = "Applicable Modifiers"
    Private CharacterTitle As String = "Applied Modifiers"

    ''' <summary>
    ''' Column lefts and widths for the two lists. The resize handlers pass these ByRef and replace
    ''' them with three-entry arrays.
    ''' </summary>
    Private SysColWidths(0 To 4) As Integer
    Private SysColLefts(0 To 4) As Integer
    Private CharColWidths(0 To 4) As Integer
    Private CharColLefts(0 To 4) As Integer
    Private CharSubHeads(0 To 4) As String
    Private CharSortFields(0 To 4) As String
    Private CharSortCol As Integer = 0

    ''' <summary>
    ''' Row height for both lists, recomputed from the measured font height on resize and never
    ''' below 16.
    ''' </summary>
    Private LineHeight As Integer = 16

    ''' <summary>
    ''' Measured width of "..." plus one pixel, passed to the row drawing routines.
    ''' </summary>
    Private ellipsisWidth As Integer = 0

    Private MyOwner As Object = Nothing
    Private MyCharacter As GCACharacter = Nothing

    ''' <summary>
    ''' Group names offered in the category combo after its two fixed entries.
    ''' </summary>
    Dim ModGroups As SortedStringCollection

    ''' <summary>
    ''' Categories named by the owner's "mods" tag, trimmed and joined with commas without spaces,
    ''' plus "Equipment" for traits whose ItemType is 11.
    ''' </summary>
    Dim pOwnerSpecifiedMods As String = ""
    ''' <summary>
    ''' Text of the chosen combo entry. ReBuildSysMods uses it to decide which library modifiers to
    ''' list.
    ''' </summary>
    Dim CurDisplayCat As String = "Specified categories"

    'Will be an array of fields to display
    Dim MySysMods As SortedModCollection
    ''' <summary>
    ''' The owner's applied modifiers, taken from Owner.Mods. CreateFields walks them from index 1.
    ''' </summary>
    Dim MyMods As MultiSortedModCollection
    ''' <summary>
    ''' RefField wrappers built from MyMods in the same order. They are the items of lstCharList.
    ''' </summary>
    Dim Fields As ArrayList

    ''' <summary>
    ''' The owner is typed Object and used late-bound, so whatever is assigned must expose Mods,
    ''' TagItem, DisplayName and Calculate as used in this class.
    ''' </summary>
    Public Property Owner() As Object
        'This is what we contain stuff for
        Get
            Return MyOwner
        End Get
        Set(ByVal value As Object)
            MyOwner = value


            ' The applied-modifier list is read from the owner once here. Rows are rebuilt from
            ' this same reference after each change.
            MyMods = MyOwner.Mods
            MySysColorProfile = modConstants.EngineConfig.SystemBoxColors.LibraryTraitColors

            WaitingForOwner = False

            ' Rebuild needs both owner and character. If the character is not set yet, its setter
            ' triggers the rebuild instead.
            If WaitingForCharacter = False Then Rebuild()

        End Set
    End Property

    Public Property Character() As GCACharacter
        Get
            Return MyCharacter
        End Get
        Set(ByVal value As GCACharacter)
            MyCharacter = value
            MySysColorProfile = modConstants.EngineConfig.SystemBoxColors.LibraryTraitColors

            WaitingForCharacter = False

            ' Mirrors the Owner setter: the first of the two setters only records its value, and
            ' the second builds the lists.
            If WaitingForOwner = False Then Rebuild()
        End Set
    End Property

    Public Property BorderWidths() As Integer
        Get
            Return MyBorderWidths
        End Get
        Set(ByVal value As Integer)
            MyBorderWidths = value
            ' The padding is twice the border width on every side, so the default of 2 gives 4
            ' pixels around each list.
            pnlCharStuff.Padding = New Padding(MyBorderWidths * 2)
            pnlSysStuff.Padding = New Padding(MyBorderWidths * 2)
        End Set
    End Property

    Private Sub usrClassicModLists_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.FontChanged
        ' Both caption labels use a bold copy of the control's current font, so they follow any
        ' font change.
        Me.lblModsFor.Font = New Font(Me.Font.Name, Me.Font.Size, FontStyle.Bold)
        Me.lblModsForValue.Font = Me.lblModsFor.Font
    End Sub

    Private Sub lstSysList_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstSysList.KeyUp
        ' The numeric-keypad plus and the main-keyboard plus key both add the selected library
        ' modifiers.
        If e.KeyCode = Keys.Add Then
            e.Handled = True
            AddItems()
        ElseIf e.KeyCode = Keys.Oemplus Then
            e.Handled = True
            AddItems()
        End If
        If e.Handled = True Then Return
        Dim c As String
        ' The key name is a single character for letter keys, such as "A", and longer for keys
        ' such as "Down" or "ShiftKey". Space is turned into " " so it counts as a character.
        c = e.KeyCode.ToString
        If c = "Space" Then
            'Possibly allow space to be input into the search buffer
            c = " "
        End If
        ' Digit keys pressed without Ctrl or Alt are marked handled and stop here, so they never
        ' reach the search-ending check below.
        If e.KeyCode >= Keys.D0 AndAlso e.KeyCode <= Keys.D9 AndAlso Not Control.ModifierKeys = Keys.Control AndAlso Not Control.ModifierKeys = Keys.Alt Then
            'allow + and - for increment/decrement to handle quantities
            e.Handled = True
            Return
        End If
        If e.KeyCode >= Keys.NumPad0 AndAlso e.KeyCode <= Keys.NumPad9 AndAlso Not Control.ModifierKeys = Keys.Control AndAlso Not Control.ModifierKeys = Keys.Alt Then
            'allow + and - for increment/decrement to handle quantities
            e.Handled = True
            Return
        End If
        ' While a search is active, any key whose name is longer than one character ends the
        ' search. For example, pressing Down or releasing Shift empties the buffer and hides the
        ' status text.
        If Not SearchBuffer = "" Then
            If c.Length > 1 Then
                ClearSearchBuffer()
                e.Handled = True
                Return
            ElseIf SearchBuffer.EndsWith(c) Then
                'Already in the list
                'Just do a skip to the next item starting with those characters.
            End If
        End If

    End Sub

    Private Sub lstSysList_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles lstSysList.KeyPress
        ' Enter adds the selected library modifiers and also empties the search buffer through the
        ' handled branch below.
        If e.KeyChar = ChrW(Keys.Enter) Then
            e.Handled = True
            AddItems()

        End If
        If e.Handled = True Then
            ClearSearchBuffer()
            Return
        End If

        Dim curMod As GCAModifier
        ' The lowercased character is appended and the first item whose display name starts with
        ' the buffer becomes the only selection. Typing "s" then "h" looks for "sh"; if nothing
        ' matches, the buffer resets and the keystroke is swallowed.
        SetSearchBuffer(SearchBuffer & e.KeyChar.ToString.ToLower)
        For Each curMod In lstSysList.Items
            If curMod.DisplayName.ToLower.StartsWith(SearchBuffer) Then
                ' Clearing first keeps exactly one highlighted item in a list that otherwise
                ' allows several.
                lstSysList.ClearSelected()
                lstSysList.SelectedItem = curMod
                e.Handled = True
                Exit For
            End If
        Next
        If e.Handled = False Then
            ClearSearchBuffer()
            e.Handled = True
        End If

    End Sub

    Private Sub lstSysList_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstSysList.Enter
        ClearSearchBuffer()
    End Sub

    Private Sub lstSysList_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstSysList.Click
        ClearSearchBuffer()
    End Sub

    Private Sub lstCharList_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstCharList.KeyUp
        ' Delete removes the selected applied modifiers. Plus and minus, on either the keypad or
        ' the main keyboard, step their levels up or down.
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
        If e.Handled = True Then Return
        Dim c As String
        c = e.KeyCode.ToString
        If c = "Space" Then
            'Possibly allow space to be input into the search buffer
            c = " "
        End If
        If e.KeyCode >= Keys.D0 AndAlso e.KeyCode <= Keys.D9 AndAlso Not Control.ModifierKeys = Keys.Control AndAlso Not Control.ModifierKeys = Keys.Alt Then
            'allow + and - for increment/decrement to handle quantities
            e.Handled = True
            Return
        End If
        If e.KeyCode >= Keys.NumPad0 AndAlso e.KeyCode <= Keys.NumPad9 AndAlso Not Control.ModifierKeys = Keys.Control AndAlso Not Control.ModifierKeys = Keys.Alt Then
            'allow + and - for increment/decrement to handle quantities
            e.Handled = True
            Return
        End If
        ' Same rule as the library list: a non-character key ends an active search. Here the
        ' buffer is cleared inline rather than through ClearSearchBuffer.
        If Not SearchBuffer = "" Then
            If c.Length > 1 Then
                SearchBuffer = ""
                frmMain.StatusSearchHide()
                e.Handled = True
                Return
            ElseIf SearchBuffer.EndsWith(c) Then
                'Already in the list
                'Just do a skip to the next item starting with those characters.
            End If
        End If

    End Sub

    Private Sub lstCharList_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles lstCharList.KeyPress
        ' Enter opens the editor for the current selection. PreserveSelected keeps
        ' ShowCharacterInfo from resetting the selection while editing.
        If e.KeyChar = ChrW(Keys.Enter) Then
            e.Handled = True
            PreserveSelected = True
            RaiseEvent EditButtonClick(sender, New System.EventArgs)
        End If
        If e.Handled = True Then
            'If handled this way, completely ignore the skip routine
            SearchBuffer = ""
            frmMain.StatusSearchHide()
            Return
        End If

        Dim curItem As RefField
        Dim curObject As GCAModifier

        SearchBuffer = SearchBuffer & e.KeyChar.ToString.ToLower
        frmMain.StatusSearchShow(SearchBuffer, 1)

        ' Rows here are RefField wrappers, so the match is tested against the wrapped modifier's
        ' DisplayName.
        For Each curItem In lstCharList.Items
            curObject = curItem.Data
            If curObject.DisplayName.ToLower.StartsWith(SearchBuffer) Then
                lstCharList.ClearSelected()
                lstCharList.SelectedItem = curItem
                e.Handled = True
                Exit For
            End If
        Next

        If e.Handled = False Then
            SearchBuffer = ""
            frmMain.StatusSearchHide()
            e.Handled = True
        End If
    End Sub

    Private Sub lstCharList_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstCharList.Enter
        SearchBuffer = ""
    End Sub

    Private Sub lstCharList_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstCharList.Click
        SearchBuffer = ""
    End Sub

    Private Sub lstCharList_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles lstCharList.DrawItem
        ' A negative index arrives when there is no item to draw, such as an empty list.
        If e.Index < 0 Then Return
        Dim curField As RefField = lstCharList.Items(e.Index)

        DrawCharacterModifierListBoxField(curField, CharColLefts, CharColWidths, ellipsisWidth, MySysColorProfile, sender, e)

    End Sub

    Private Sub lstCharList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstCharList.SelectedIndexChanged

        ShowCharacterInfo()

    End Sub

    Private Sub lstCharList_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstCharList.MouseDown
        PreserveSelected = False
    End Sub

    Private Sub lstCharList_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstCharList.Resize
        ' The columns and row height are recomputed for the new width. The whole list is then
        ' invalidated so every row redraws with the new layout.
        ResetCharacterModifiersListSizes(LineHeight, CharColLefts, CharColWidths, ellipsisWidth, lstCharList)
        lstCharList.ItemHeight = LineHeight

        lstCharList.Invalidate()

    End Sub

    Private Sub lstSysList_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles lstSysList.DrawItem
        If e.Index < 0 Then Return
        Dim curItem As GCAModifier = lstSysList.Items(e.Index)

        DrawLibraryModifierListBoxItem(curItem, SysColLefts, SysColWidths, ellipsisWidth, MySysColorProfile, sender, e)
    End Sub

    Private Sub lstSysList_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstSysList.DoubleClick
        AddItems()
    End Sub

    Private Sub lstSysList_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstSysList.Resize
        ResetLibraryModifiersListSizes(LineHeight, SysColLefts, SysColWidths, ellipsisWidth, lstSysList)
        lstSysList.ItemHeight = LineHeight
        lstSysList.Invalidate()
    End Sub

    Private Sub lstSysList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstSysList.SelectedIndexChanged
        ShowLibraryInfo()
    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        AddItems()
    End Sub

    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click, mnurightclickDelete.Click
        RemoveItems()

    End Sub

    Private Sub btnMods_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles usrEditButtons.ModifiersButtonClick
        RaiseEvent ModifiersButtonClick(Me, e)
    End Sub

    Private Sub btnEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles usrEditButtons.EditButtonClick, mnuRightClickEdit.Click
        PreserveSelected = True
        RaiseEvent EditButtonClick(Me, e)

    End Sub

    Private Sub lstCharList_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstCharList.DoubleClick
        PreserveSelected = True
        RaiseEvent EditButtonClick(Me, e)

    End Sub

    Private Sub btnIncrement_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles usrEditButtons.IncrementButtonClick, mnuRightClickIncrement.Click
        DoIncrement()

    End Sub

    Private Sub btnDecrement_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles usrEditButtons.DecrementButtonClick, mnuRightClickDecrement.Click
        DoDecrement()
    End Sub

    Private Sub lblCharacterItems_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles lblCharacterItems.Paint

    End Sub

    Private Sub comboCats_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles comboCats.SelectedIndexChanged
        ' Changes made while Loading is True come from UpdateCatsCombo itself and are ignored,
        ' which prevents a rebuild loop.
        If Loading = False Then CategoryChanged()
    End Sub

    ''' <summary>
    ''' InitializeComponent must run before anything touches the child controls. Empty collections
    ''' are created so members that read them before Owner and Character are set find valid objects.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        InitializeComponent()

        MyOwner = Nothing
        MyCharacter = Nothing
        MySysColorProfile = New BoxSettingsTraits

        ModGroups = New SortedStringCollection

        MySysMods = New SortedModCollection

        MyMods = New MultiSortedModCollection
        Fields = New ArrayList


        SelectedItems = New Collection

    End Sub

    ''' <summary>
    ''' Returns a new collection holding the selected modifiers keyed by CollectionKey, so the
    ''' caller can change it without affecting SelectedItems. It returns Nothing, not an empty
    ''' collection, when nothing is selected.
    ''' </summary>
    Public Function GetSelectedItems() As Collection
        Dim MyItems As GCAModifier
        Dim MyCol As Collection = Nothing
        Dim MyObj As Object
        If SelectedItems.Count > 0 Then
            MyCol = New Collection
            For Each MyItems In SelectedItems
                MyCol.Add(MyItems, MyItems.CollectionKey)
            Next
        End If
        Return MyCol
    End Function

    Public Sub Rebuild()

        ' Both owner and character are required because every later step reads the library and the
        ' owner.
        If MyOwner Is Nothing Then Return
        If MyCharacter Is Nothing Then Return

        lstSysList.ForeColor = MySysColorProfile.TraitForeColor
        lstSysList.BackColor = MySysColorProfile.TraitBackColor
        pnlSysStuff.BackColor = MySysColorProfile.TitleBackColor
        pnlSysStuff.ForeColor = MySysColorProfile.TitleForeColor

        lstCharList.ForeColor = MySysColorProfile.TraitForeColor
        lstCharList.BackColor = MySysColorProfile.TraitBackColor
        pnlCharStuff.BackColor = MySysColorProfile.TitleBackColor
        pnlCharStuff.ForeColor = MySysColorProfile.TitleForeColor

        lblLibraryItems.Text = LibraryTitle
        lblCharacterItems.Text = CharacterTitle

        ' An empty title fore color falls back to the header fore color. An empty or transparent
        ' title back color falls back to the header back color, replacing the values set just
        ' above.
        If MySysColorProfile.TitleForeColor = Color.Empty Then
            pnlSysStuff.ForeColor = MySysColorProfile.HeaderForeColor
        Else
            pnlSysStuff.ForeColor = MySysColorProfile.TitleForeColor
        End If

        If MySysColorProfile.TitleBackColor = Color.Empty OrElse MySysColorProfile.TitleBackColor = Color.Transparent Then
            pnlSysStuff.BackColor = MySysColorProfile.HeaderBackColor
        Else
            pnlSysStuff.BackColor = MySysColorProfile.TitleBackColor
        End If

        lstSysList.ItemHeight = LineHeight
        lstCharList.ItemHeight = LineHeight

        ' The order matters: the owner's categories must exist before the groups and the library
        ' filter read pOwnerSpecifiedMods. The combo is filled before ReBuildSysMods uses
        ' CurDisplayCat.
        BuildOwnerSpecifiedMods()
        RebuildModifierGroups()
        ReBuildSysMods()
        ReBuildCharItems()

    End Sub

    Public Sub BuildOwnerSpecifiedMods()
        'We need to know if there are specified modifier categories for
        'this trait or other item (skills, etc)

        If MyOwner Is Nothing Then Return

        Dim MyMods As String = ""
        Dim tempkey As String
        Dim tempstring As String
        Dim TempParser As Parser
        Dim i As Integer 'Loop counter

        Dim TempSortedStringCollection As New SortedStringCollection
        TempParser = New Parser

        'K, we have the object. Does it specify limitation to a category?
        MyMods = MyOwner.TagItem("mods")

        ' Each field is trimmed and keyed by itself. For example, "Enhancements, Limitations"
        ' yields "Enhancements" and "Limitations".
        TempParser.ParseWithMatching(MyMods, ",")
        For i = 1 To TempParser.NumFields
            tempkey = Trim(TempParser.Field(i))
            TempSortedStringCollection.Add(tempkey, tempkey)
        Next

        ' Traits whose ItemType is 11 get "Equipment" added to their categories.
        If TypeOf MyOwner Is GCATrait Then
            'As a special case, the modifier category "Equipment" applies to all pieces
            'of equipment.
            'this code will need to change when the trait editor is redone to use a 
            'listbox with these options on the left
            If MyOwner.ItemType = 11 Then
                TempSortedStringCollection.Add("Equipment", "Equipment")
            End If
        End If

        ' The names are rejoined in the collection's order with commas and no spaces, giving a
        ' string such as "Enhancements,Limitations".
        MyMods = ""
        For i = 1 To TempSortedStringCollection.Count
            If MyMods = "" Then
                MyMods = TempSortedStringCollection(i)
            Else
                MyMods &= "," & TempSortedStringCollection(i)
            End If

        Next i

        pOwnerSpecifiedMods = MyMods
    End Sub

    Public Sub RebuildModifierGroups()

        'We have to list hidden modifier groups if they are specified by the
        'owner. These all begin with an underbar
        Dim TempStr As String
        Dim i As Integer 'Loop counter

        If MyCharacter Is Nothing Then Return

        ModGroups = New SortedStringCollection

        ' A library group is offered when all system modifiers are shown, when its name starts
        ' with an underscore, or when InCat finds it among the owner's specified categories.
        For i = 1 To MyCharacter.Library.Mods.Count
            If UIConfig.ShowAllSystemModifiers Then
                ModGroups.Add(MyCharacter.Library.Mods(i).Group, MyCharacter.Library.Mods(i).Group)
            ElseIf MyCharacter.Library.Mods(i).Group.StartsWith("_") Then
                'If the modifier starts with an underbar, show it.
                ModGroups.Add(MyCharacter.Library.Mods(i).Group, MyCharacter.Library.Mods(i).Group)
            ElseIf InCat(MyCharacter.Library.Mods(i).Group, pOwnerSpecifiedMods) Then
                ModGroups.Add(MyCharacter.Library.Mods(i).Group, MyCharacter.Library.Mods(i).Group)

            End If
        Next i

        ' The combo is refilled from the new groups at once so it matches ModGroups.
        UpdateCatsCombo()
    End Sub

    Public Sub ReBuildSysMods()
        Dim curMod As GCAModifier
        Dim DisplayType As Integer = 0
        Dim i As Integer

        If MyOwner Is Nothing Then Return
        If MyCharacter Is Nothing Then Return

        MySysMods = New SortedModCollection

        ' The combo text selects a filter. Mode 1 is the specified categories, also used for an
        ' empty value. Mode 2 is every library modifier. Mode 4 is the specified categories plus
        ' underscore groups. Mode 3 is one group whose name equals the text exactly. The fixed
        ' entries are compared case-insensitively.
        If LCase(CurDisplayCat) = "specified categories" Or CurDisplayCat = "" Then    'Will display all mods that are specified for this trait through the Mods tag item.
            DisplayType = 1
        ElseIf LCase(CurDisplayCat) = "all categories" Then
            DisplayType = 2
        ElseIf LCase(CurDisplayCat) = "all relevant categories" Then
            DisplayType = 4
        Else
            DisplayType = 3
        End If

        For i = 1 To MyCharacter.Library.Mods.Count
            curMod = MyCharacter.Library.Mods(i)
            If DisplayType = 1 Then
                If InCat(curMod.Group, pOwnerSpecifiedMods) Then
                    MySysMods.Add(curMod, curMod.CollectionKey)
                End If
            ElseIf DisplayType = 2 Then
                'Show all Modifiers
                MySysMods.Add(curMod, curMod.CollectionKey)

            ElseIf DisplayType = 4 Then
                'Show all relevant modifiers plus any modifiers that match with underbar
                If InCat(curMod.Group, pOwnerSpecifiedMods) Then
                    MySysMods.Add(curMod, curMod.CollectionKey)
                ElseIf curMod.Group.StartsWith("_") Then
                    MySysMods.Add(curMod, curMod.CollectionKey)
                End If

            Else
                ' Mode 3 example: choosing "Limitations" lists only modifiers whose Group is
                ' exactly "Limitations".
                If CurDisplayCat = curMod.Group Then
                    MySysMods.Add(curMod, curMod.CollectionKey)
                End If
            End If
        Next
        ' The list box is refilled from MySysMods in that collection's order.
        UpdateSysList()
    End Sub

    Public Sub ReBuildCharItems()

        Dim MyTrait As New GCATrait
        Dim curMod As GCAModifier
        ' Fields is reset before the guards, and CreateFields then appends one row per applied
        ' modifier.
        Fields = New ArrayList

        If MyOwner Is Nothing Then Return
        If MyCharacter Is Nothing Then Return

        CreateFields()

        ' Clearing the flag lets selection changes made by UpdateCharList reach ShowCharacterInfo,
        ' so buttons and SelectedItems follow the rebuilt rows.
        PreserveSelected = False
        UpdateCharList()
        UpdateCatsCombo()

        ' The header shows the owner's name and a value. A GCAModifier owner shows its "value"
        ' tag, a trait with ItemType 11 shows its "cost" tag, and any other trait shows its
        ' Points.
        lblModsFor.Text = MyOwner.DisplayName

        'Show the mod for string.
        If TypeOf MyOwner Is GCAModifier Then
            lblModsForValue.Text = MyOwner.TagItem("value")
        Else
            ' Any owner that is not a GCAModifier must be a GCATrait for this assignment to
            ' succeed.
            MyTrait = MyOwner
            Select Case MyTrait.ItemType
                Case 11
                    lblModsForValue.Text = MyTrait.TagItem("cost")
                Case Else
                    lblModsForValue.Text = MyTrait.Points
            End Select
        End If

    End Sub

    Private Sub UpdateCatsCombo()

        Dim CurIndex As Integer = 0
        Dim SkipIndex As Integer = 0

        Dim i As Integer

        comboCats.BeginUpdate()
        ' Layout: index 0 is "Specified categories" and index 1 is "All categories" or "All
        ' relevant categories", depending on the setting. Groups start at index 2.
        With comboCats.Items
            .Clear()
            CurIndex = 0
            .Add("Specified categories")
            If UIConfig.ShowAllSystemModifiers Then
                .Add("All categories")
            Else
                .Add("All relevant categories")
            End If
            CurIndex = 1
            ' SkipIndex is the entry to reselect: 0 for specified, otherwise 1 unless a group name
            ' matches. With groups "A" and "B" and CurDisplayCat "B", the groups sit at indexes 2
            ' and 3, so SkipIndex becomes 3.
            If CurDisplayCat = "Specified categories" Then
                SkipIndex = 0
            Else
                SkipIndex = 1
            End If

            For i = 1 To ModGroups.Count
                CurIndex = CurIndex + 1
                .Add(ModGroups(i))
                If CurDisplayCat = ModGroups(i) Then SkipIndex = CurIndex 'This way it works just fine.
            Next
        End With
        ' Loading is raised around the index change so SelectedIndexChanged does not call
        ' CategoryChanged, and through it Rebuild, again.
        If Loading = True Then
            comboCats.SelectedIndex = 0
        Else
            Loading = True
            comboCats.SelectedIndex = SkipIndex
            Loading = False
        End If
        comboCats.EndUpdate()
    End Sub

    Private Sub CategoryChanged()

        ' The chosen text is stored before the full rebuild so UpdateCatsCombo can find and
        ' reselect the same entry.
        CurDisplayCat = comboCats.Items(comboCats.SelectedIndex)
        Rebuild()
    End Sub

    Private Function ValidTrait(ByVal curItem As GCATrait) As Boolean
        Return True

    End Function

    Private Sub CreateFields()

        Dim curMod As GCAModifier
        Dim parfield As RefField = Nothing
        Dim i As Integer = 0

        ' MyMods is 1-based, and Fields receives one row per modifier in the same order.
        For i = 1 To MyMods.Count
            curMod = MyMods(i)
            AddField(curMod)
        Next
    End Sub

    Private Sub AddField(ByVal curItem As GCAModifier, _
    Optional ByVal SubComponentLevel As Integer = 0, _
    Optional ByVal IsLastComponent As Boolean = False, _
    Optional ByVal ParentField As RefField = Nothing)
        ' The row keeps the modifier in Data and gets a pen in the current trait fore color.
        Dim curfield As New RefField
        curfield.Data = curItem

        curfield.LinePen = New Pen(MySysColorProfile.TraitForeColor)

        Fields.Add(curfield)
        curfield.IsCombo = False

        curfield.IsComponent = 0 'used for link

    End Sub

    Public Sub AddItems()
        Dim CurItem As GCAModifier
        'We're assuming that the addition of a new modifier is adding an array of
        'items (without the index).
        'Thus, just add the key in to the name
        Dim ArrayIndex As Integer = 0
        ' Each selected library modifier is added to the character under this owner by its library
        ' key. The owner then recalculates, and the applied list is rebuilt. With nothing
        ' selected, only the recalculation and rebuild happen.
        For Each CurItem In lstSysList.SelectedItems
            MyCharacter.AddModFromSystem(CurItem.SysCollectionKey, MyOwner)
        Next
        'if the owner is a piece of equipment, we may need to recalc fields
        MyOwner.Calculate()
        ReBuildCharItems()
    End Sub

    Public Sub RemoveItems()

        Dim CurItem As New GCAModifier
        'We're assuming  that the removal of a trait removes all instances
        'of a series of traits.
        'Thus, just add the key in to the name
        For Each CurItem In SelectedItems
            MyCharacter.RemoveMod(MyOwner, CurItem.CollectionKey)

        Next

        MyOwner.Calculate()

        'Trigger recalculation of the following scores if the
        'trait removed belongs to that score.

        SelectedItems = New Collection
        ' SelectedItems is emptied before the rebuild, so UpdateCharList selects rows by flag 8
        ' instead of restoring removed keys.
        ReBuildCharItems()


    End Sub

    Private Sub UpdateSysList()
        Dim i As Integer
        ' BeginUpdate and EndUpdate keep the list from redrawing once per added item.
        lstSysList.BeginUpdate()
        lstSysList.Items.Clear()
        For i = 1 To MySysMods.Count()
            lstSysList.Items.Add(MySysMods(i))
        Next
        lstSysList.EndUpdate()
    End Sub

    Private Sub UpdateCharList()

        'The flag fields in the record will let us know if a new trait was just added, or the
        'trait was just incremented/decremented
        'If previously selected items were not incremented/decremented/added(flagged 0), then
        'scroll the first highlightted item into view.


        Dim i As Integer
        ' With no earlier selection, rows whose modifier flag has bit 8 set are selected.
        ' Otherwise rows whose CollectionKey was selected before are reselected.
        Dim LookForFirst As Boolean = False
        ' Selecting rows below raises SelectedIndexChanged, and ShowCharacterInfo then assigns a
        ' new SelectedItems. PrevSelected keeps the earlier collection so the membership test
        ' still sees the old selection.
        Dim PrevSelected As Collection = SelectedItems
        If SelectedItems.Count = 0 Then LookForFirst = True
        lstCharList.BeginUpdate()
        lstCharList.Items.Clear()
        For i = 0 To Fields.Count - 1
            lstCharList.Items.Add(Fields(i))

            If LookForFirst Then
                If Fields(i).data.flag And 8 Then
                    lstCharList.SelectedItems.Add(Fields(i))
                    ' Xor clears bit 8 once the row is selected, so a flag of 9 becomes 1 and the
                    ' row is not auto-selected again.
                    Fields(i).data.flag = Fields(i).data.flag Xor 8
                End If
            Else
                If PrevSelected.Contains(Fields(i).Data.CollectionKey) Then lstCharList.SelectedItems.Add(Fields(i))
            End If
        Next
        lstCharList.EndUpdate()

        ' This makes the buttons and info panel follow rows selected by flag, even when no row was
        ' selected.
        If LookForFirst Then ShowCharacterInfo()

    End Sub

    Public Sub RefreshCharList()
        'go through the list of fields that are currently displayed, and just redraw the ones that
        'were changed due to a new trait being added or an old trait changing value.
        Dim curfield As RefField
        Dim curtrait As GCATrait
        Dim i As Integer
        Dim StartY As Integer = 0
        ' Only rows whose data is Dirty are invalidated. The row's top is (index - TopIndex) *
        ' LineHeight; for example, row 12 with TopIndex 10 and height 16 starts at y 32.
        For i = 0 To Fields.Count - 1
            curfield = Fields(i)
            curtrait = curfield.Data
            If curtrait.Dirty Then 'There is likely a change in the quantity or item name
                StartY = (i - lstCharList.TopIndex) * LineHeight
                lstCharList.Invalidate(New Rectangle(0, StartY, lstCharList.Width, LineHeight))
            End If
        Next

        ShowCharacterInfo()
    End Sub

    Public Sub ShowCharacterInfo()

        Dim mytraits As Collection
        Dim temptrait As RefField
        Dim FoundHighlighted As Boolean = False

        Dim AllowModify As Boolean = False

        ' Returns early while an edit is in progress so the current selection and buttons stay as
        ' they are.
        If PreserveSelected = True Then Return

        ' All action buttons are disabled first and re-enabled only if the scan below finds an
        ' editable selection.
        usrEditButtons.ButtonEditEnabled = False
        usrEditButtons.ButtonModifiersEnabled = False
        usrEditButtons.ButtonIncrementEnabled = False
        usrEditButtons.ButtonDecrementEnabled = False
        btnRemove.Enabled = False

        SelectedItems = New Collection
        For Each temptrait In lstCharList.SelectedItems
            SelectedItems.Add(temptrait.Data, temptrait.Data.CollectionKey)
            FoundHighlighted = True
            ' A single selected modifier with an empty "locked" tag enables all actions. Two
            ' selected items with only one locked still enable them.
            If temptrait.data.TagItem("locked") = "" Then
                AllowModify = True
            End If
        Next

        If FoundHighlighted = True Then
            If AllowModify Then
                usrEditButtons.ButtonEditEnabled = True
                usrEditButtons.ButtonModifiersEnabled = True
                usrEditButtons.ButtonIncrementEnabled = True
                usrEditButtons.ButtonDecrementEnabled = True
                btnRemove.Enabled = True
            End If


            frmMain.InfoPrint(SelectedItems)
        End If

        ' ItemsSelected is raised even when nothing is selected, so listeners also see a cleared
        ' selection.
        RaiseEvent ItemsSelected(Me)
    End Sub

    Public Sub ShowLibraryInfo()
        Dim mytraits As New Collection
        Dim temptrait As GCAModifier
        Dim FoundHighlighted As Boolean = False

        ' Add is enabled only while at least one library modifier is selected, and the info panel
        ' then shows the selection.
        btnAdd.Enabled = False
        For Each temptrait In lstSysList.SelectedItems
            mytraits.Add(temptrait)
            FoundHighlighted = True
        Next

        If FoundHighlighted = True Then
            btnAdd.Enabled = True
            frmMain.InfoPrint(mytraits)
        End If

    End Sub

    Private Sub DoIncrement()
        Dim MyItem As GCAModifier

        ' With nothing selected this does nothing. Otherwise each selected modifier steps once,
        ' the owner recalculates, and the rebuild reselects the same modifiers by key.
        If SelectedItems.Count > 0 Then
            For Each MyItem In SelectedItems
                MyItem.Increment()
            Next
            MyOwner.Calculate()
            ReBuildCharItems()
        End If

    End Sub

    Private Sub DoDecrement()
        Dim MyItem As GCAModifier

        If SelectedItems.Count > 0 Then
            For Each MyItem In SelectedItems
                MyItem.Decrement()
            Next
            MyOwner.Calculate()
            ReBuildCharItems()
        End If
    End Sub

    ''' <summary>
    ''' The ByRef parameters receive the class fields, so the measured row height, ellipsis width
    ''' and column arrays are written back to those fields.
    ''' </summary>
    Public Sub ResetLibraryModifiersListSizes(ByRef LineHeight As Integer, ByRef ColLefts() As Integer, ByRef ColWidths() As Integer, ByRef ellipsisWidth As Integer, ByVal sender As Object)
        Dim LineHeight2 As Integer = 16
        Dim modificationWidth As Integer
        Dim g As Graphics
        Dim ClientWidth As Integer
        Dim CurField As Integer = 0

        Dim drawFont As Font

        Dim sizeF As SizeF
        g = sender.CreateGraphics()

        ClientWidth = sender.ClientSize.Width()
        ' Int truncates and the added pixel rounds up, so a measured width of 11.4 becomes 12.
        sizeF = g.MeasureString("...", sender.Font)
        'Record the width of the ellipsis (...)
        ellipsisWidth = Int(sizeF.Width) + 1
        ' The sample text sizes the fixed right column, and its measured height also sets the row
        ' height, never below 16.
        sizeF = g.MeasureString("+100%/+150%/+", sender.Font, ClientWidth, StringFormat.GenericDefault)
        modificationWidth = sizeF.Width

        LineHeight = Int(sizeF.Height) + 1
        If LineHeight < 16 Then LineHeight = 16
        CurField = 2

        'Column 2 is for the display name (adjustable)
        'Column 3 is for the modification (fixed)
        ReDim ColWidths(0 To 2)
        ReDim ColLefts(0 To 2)
        ColLefts(0) = 0
        ColWidths(0) = LineHeight2
        ColLefts(2) = ClientWidth - modificationWidth
        ColWidths(2) = modificationWidth
        ColLefts(1) = ColLefts(0) + ColWidths(0)
        ColWidths(1) = ColLefts(2) - ColLefts(1)


        ' The Graphics object from CreateGraphics is disposed here once measuring is done.
        g.Dispose()
    End Sub

    Public Sub ResetCharacterModifiersListSizes(ByRef LineHeight As Integer, ByRef ColLefts() As Integer, ByRef ColWidths() As Integer, ByRef ellipsisWidth As Integer, ByVal sender As Object)
        'Length of the value for the modification
        Dim LineHeight2 As Integer = 16
        Dim modificationWidth As Integer
        Dim g As Graphics
        Dim ClientWidth As Integer
        Dim CurField As Integer = 0

        Dim drawFont As Font

        Dim sizeF As SizeF
        g = sender.CreateGraphics()

        ClientWidth = sender.ClientSize.Width()
        sizeF = g.MeasureString("...", sender.Font)
        'Record the width of the ellipsis (...)
        ellipsisWidth = Int(sizeF.Width) + 1
        ' Same layout as the library list, but the fixed column is sized to the word "variables".
        sizeF = g.MeasureString("variables", sender.Font, ClientWidth, StringFormat.GenericDefault)
        modificationWidth = sizeF.Width

        LineHeight = Int(sizeF.Height) + 1
        If LineHeight < 16 Then LineHeight = 16
        CurField = 2

        'Column 2 is for the display name (adjustable)
        'Column 3 is for the modification (fixed)
        ReDim ColWidths(0 To 2)
        ReDim ColLefts(0 To 2)
        ColLefts(0) = 0
        ColWidths(0) = LineHeight2
        ColLefts(2) = ClientWidth - modificationWidth
        ColWidths(2) = modificationWidth
        ColLefts(1) = ColLefts(0) + ColWidths(0)
        ColWidths(1) = ColLefts(2) - ColLefts(1)

        g.Dispose()
    End Sub

    ''' <summary>
    ''' Keeps the buffer and the status-bar search text in step; both list handlers use this pair.
    ''' </summary>
    Private Sub ClearSearchBuffer()
        SearchBuffer = ""
        frmMain.StatusSearchHide()
    End Sub

    Private Sub SetSearchBuffer(ByVal NewText As String)
        SearchBuffer = NewText
        frmMain.StatusSearchShow(SearchBuffer, 1)
    End Sub

End Class
