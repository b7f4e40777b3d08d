' Hosts one classic trait editor control for a single character and trait type, docked into
' Panel1. Setting Character or ItemType rebuilds that control, but nothing is built until a
' character is set and the type is not NoType. The hosted control raises events for user actions.
' Most handlers pass the action to frmMain, call ListsChanged to rebuild items when the character
' reports its list changed, then call RefreshForm to redraw. Window placement is restored from and
' saved to frmMain.WindowsConfig, except in tablet mode, where the dialog takes the main window's
' bounds.
Imports GCA5Engine
Public Class frmTraitDialog

    ''' <summary>
    ''' Stored as a plain Control. RefreshForm, ListsChanged, EditClick and ModifiersClick cast it
    ''' to usrClassicTraitAttributes when MyItemType is Attributes and to usrClassicTraitLists
    ''' otherwise, so it must have been built by BuildUI for the current type before they run.
    ''' </summary>
    Private MyBox As Control
    Private MyChar As GCACharacter
    ''' <summary>
    ''' The NoType default makes BuildUI return early until a real type is assigned.
    ''' </summary>
    Private MyItemType As TraitTypes = TraitTypes.NoType
    Public Property Character As GCACharacter
        Get
            Return MyChar
        End Get
        Set(value As GCACharacter)
            MyChar = value
            ' Whichever of Character or ItemType is assigned second produces the first built
            ' control, since BuildUI needs both.
            BuildUI()
        End Set
    End Property
    Public Property ItemType As TraitTypes
        Get
            Return MyItemType
        End Get
        Set(value As TraitTypes)
            MyItemType = value
            ' The window title follows the long list name of the chosen type.
            Me.Text = ReturnLongListName(MyItemType)
            BuildUI()
        End Set
    End Property
    Private Sub frmTraitDialog_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Nothing is saved in tablet mode, so the full-window tablet bounds never overwrite the
        ' stored desktop placement.
        If frmMain.DisplayConfig.InTabletMode = True Then
        Else
            frmMain.WindowsConfig.TraitsState = Me.WindowState
            ' WindowState is always saved, but location and size only in Normal state, so a
            ' maximized or minimized window keeps the last normal bounds for the next load.
            If Me.WindowState = FormWindowState.Normal Then
                frmMain.WindowsConfig.TraitsLocation = Me.Location
                frmMain.WindowsConfig.TraitsSize = Me.Size

            End If
        End If

        frmMain.ClearBoxSelections()
    End Sub

    Private Sub frmTraitDialog_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        If frmMain.DisplayConfig.InTabletMode = True Then
            Me.WindowState = FormWindowState.Normal
            Me.Location = frmMain.Location
            Me.Size = frmMain.Size
        Else
            ' Stored bounds are applied only when both width and height are positive. A zero size,
            ' such as one never saved, leaves the designer defaults, and the saved state is
            ' applied either way.
            If frmMain.WindowsConfig.TraitsSize.Width > 0 Then
                If frmMain.WindowsConfig.TraitsSize.Height > 0 Then
                    Me.Location = frmMain.WindowsConfig.TraitsLocation
                    Me.Size = frmMain.WindowsConfig.TraitsSize
                End If
            End If
            Me.WindowState = frmMain.WindowsConfig.TraitsState
        End If
        frmMain.ClearBoxSelections()
    End Sub

    Private Sub btnOK_Click(sender As System.Object, e As System.EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Redraws the hosted control through RefreshCharList without rebuilding its items.
    ''' </summary>
    Private Sub RefreshForm()
        If MyItemType = TraitTypes.Attributes Then
            Dim TempBox As usrClassicTraitAttributes = MyBox
            TempBox.RefreshCharList()
        Else
            Dim TempBox As usrClassicTraitLists = MyBox
            TempBox.RefreshCharList()
        End If
    End Sub
    Private Sub ListsChanged()
        ' Items are rebuilt only when the character reports that the list for MyItemType changed.
        ' Handlers that can add, remove or restructure traits call this before RefreshForm.
        If MyChar.ListChanged(MyItemType) Then
            If MyItemType = TraitTypes.Attributes Then
                Dim TempBox As usrClassicTraitAttributes = MyBox
                TempBox.ReBuildCharItems()
            Else
                Dim TempBox As usrClassicTraitLists = MyBox
                TempBox.ReBuildCharItems()
            End If
        End If
    End Sub

    Private Sub BuildUI()
        If MyChar Is Nothing Then Exit Sub
        If MyItemType = TraitTypes.NoType Then Exit Sub

        ' Attributes get the attribute control with only four button events. Every other type gets
        ' the list control with the full set of events.
        Select Case MyItemType
            Case TraitTypes.Attributes
                Dim tmpBox As New usrClassicTraitAttributes
                MyBox = tmpBox
                AddHandler tmpBox.IncrementButtonClick, AddressOf IncrementClick
                AddHandler tmpBox.DecrementButtonClick, AddressOf DecrementClick
                AddHandler tmpBox.EditButtonClick, AddressOf EditClick
                AddHandler tmpBox.ModifiersButtonClick, AddressOf ModifiersClick
                Panel1.Controls.Add(tmpBox)
                tmpBox.Dock = DockStyle.Fill
                tmpBox.Visible = True
                ' The character is assigned last, after the control is docked and its handlers are
                ' attached.
                tmpBox.Character = MyChar
            Case Else
                Dim tmpBox As New usrClassicTraitLists
                MyBox = tmpBox
                AddHandler tmpBox.IncrementButtonClick, AddressOf IncrementClick
                AddHandler tmpBox.DecrementButtonClick, AddressOf DecrementClick
                AddHandler tmpBox.EditButtonClick, AddressOf EditClick
                AddHandler tmpBox.ModifiersButtonClick, AddressOf ModifiersClick
                AddHandler tmpBox.AddButtonClick, AddressOf AddClick
                AddHandler tmpBox.RemoveButtonClick, AddressOf RemoveClick
                AddHandler tmpBox.ItemsSelected, AddressOf ItemsSelected
                AddHandler tmpBox.PasteItems, AddressOf PasteItems
                AddHandler tmpBox.CopyItems, AddressOf CopyItems
                AddHandler tmpBox.CopyMods, AddressOf CopyMods
                AddHandler tmpBox.HighlightOn, AddressOf HighlightOn
                AddHandler tmpBox.HighlightOff, AddressOf HighlightOff
                AddHandler tmpBox.GMSheetOn, AddressOf GMSheetOn
                AddHandler tmpBox.GMSheetOff, AddressOf GMSheetOff
                AddHandler tmpBox.ActivateTraits, AddressOf ActivateTraits
                AddHandler tmpBox.DeActivateTraits, AddressOf DeActivateTraits

                AddHandler tmpBox.EnableComponents, AddressOf EnableComponents
                AddHandler tmpBox.DisableComponents, AddressOf DisableComponents
                AddHandler tmpBox.ParentAddTo, AddressOf ParentAddTo
                AddHandler tmpBox.ParentRemoveFrom, AddressOf ParentRemoveFrom
                AddHandler tmpBox.ParentAddFlag, AddressOf ParentAddFlag
                AddHandler tmpBox.ParentRemoveFlag, AddressOf ParentRemoveFlag
                AddHandler tmpBox.NeedsCheckAll, AddressOf NeedsCheckAll
                AddHandler tmpBox.NeedsCheckSelected, AddressOf NeedsCheckSelected

                AddHandler tmpBox.LoadoutAdd, AddressOf LoadoutAdd
                AddHandler tmpBox.LoadoutRemove, AddressOf LoadoutRemove

                AddHandler tmpBox.HighlightChange, AddressOf HighlightChange
                AddHandler tmpBox.CollapseExpand, AddressOf CollapseExpand

                Panel1.Controls.Add(tmpBox)
                tmpBox.Dock = DockStyle.Fill
                tmpBox.Visible = True
                ' The list control receives its ItemType before Character. The attributes control
                ' is never given a type.
                tmpBox.ItemType = MyItemType
                tmpBox.Character = MyChar

        End Select

    End Sub

    ''' <summary>
    ''' Selection and copy events only forward to frmMain, with no rebuild or refresh here.
    ''' </summary>
    Private Sub ItemsSelected(sender As Object)
        frmMain.ClassicTraitsListItemsSelected(sender)
    End Sub
    ''' <summary>
    ''' Pasting can add traits, so the items are rebuilt if needed before the redraw.
    ''' </summary>
    Private Sub PasteItems(sender As Object)
        frmMain.ClassicTraitsListPasteItems(sender)

        ListsChanged()
        RefreshForm()
    End Sub
    Private Sub CopyItems(sender As Object)
        frmMain.ClassicTraitsListCopyItems(sender)
    End Sub
    Private Sub CopyMods(sender As Object)
        frmMain.ClassicTraitsListCopyMods(sender)
    End Sub
    ''' <summary>
    ''' Highlight, GM sheet and activation toggles go through frmMain and then only redraw, with no
    ''' ListsChanged check.
    ''' </summary>
    Private Sub HighlightOn(sender As Object, e As EventArgs)
        frmMain.HighlightOn()
        RefreshForm()
    End Sub
    Private Sub HighlightOff(sender As Object, e As EventArgs)
        frmMain.HighlightOff()
        RefreshForm()
    End Sub
    Private Sub GMSheetOn(sender As Object, e As EventArgs)
        frmMain.GMSOn()
        RefreshForm()
    End Sub
    Private Sub GMSheetOff(sender As Object, e As EventArgs)
        frmMain.GMSOff()
        RefreshForm()
    End Sub
    Private Sub ActivateTraits(sender As Object, e As EventArgs)
        frmMain.ActivateTraits()
        RefreshForm()
    End Sub
    Private Sub DeActivateTraits(sender As Object, e As EventArgs)
        frmMain.DeActivateTraits()
        RefreshForm()
    End Sub


    ''' <summary>
    ''' Component toggles, child make/unmake and collapse/expand can change the list's shape, so
    ''' ListsChanged runs before RefreshForm.
    ''' </summary>
    Private Sub EnableComponents(sender As Object, e As EventArgs)
        frmMain.EnableComponents()
        ListsChanged()
        RefreshForm()
    End Sub
    Private Sub DisableComponents(sender As Object, e As EventArgs)
        frmMain.DisableComponents()
        ListsChanged()
        RefreshForm()
    End Sub

    Private Sub ParentAddTo(sender As Object, e As EventArgs)
        frmMain.ChildMake()
        ListsChanged()
        RefreshForm()
    End Sub
    Private Sub ParentRemoveFrom(sender As Object, e As EventArgs)
        frmMain.ChildUnMake()
        ListsChanged()
        RefreshForm()
    End Sub
    ''' <summary>
    ''' Parent flag changes only redraw.
    ''' </summary>
    Private Sub ParentAddFlag(sender As Object, e As EventArgs)
        frmMain.ParentMake()
        RefreshForm()
    End Sub
    Private Sub ParentRemoveFlag(sender As Object, e As EventArgs)
        frmMain.ParentUnMake()
        RefreshForm()
    End Sub
    Private Sub NeedsCheckAll(sender As Object, e As EventArgs)
        frmMain.NeedsCheckAll()
        RefreshForm()
    End Sub
    Private Sub NeedsCheckSelected(sender As Object, e As EventArgs)
        frmMain.NeedsCheckSelected()
        RefreshForm()
    End Sub

    ''' <summary>
    ''' Loadout changes neither rebuild nor redraw this dialog.
    ''' </summary>
    Private Sub LoadoutAdd(sender As Object, e As EventArgs)
        frmMain.AddToCurrentLoadout()
    End Sub
    Private Sub LoadoutRemove(sender As Object, e As EventArgs)
        frmMain.RemoveFromCurrentLoadout()
    End Sub

    ''' <summary>
    ''' The color name chosen in the control is passed straight to frmMain.
    ''' </summary>
    Private Sub HighlightChange(ColorName As String, sender As Object, e As EventArgs)
        frmMain.HighlightChange(ColorName)
        RefreshForm()
    End Sub
    Private Sub CollapseExpand(sender As Object, e As EventArgs)
        frmMain.CurrentlySelected_ExpandOrCollapse()
        ListsChanged()
        RefreshForm()
    End Sub

    ''' <summary>
    ''' Increment and decrement only redraw the hosted control.
    ''' </summary>
    Private Sub IncrementClick()
        RefreshForm()
    End Sub
    Private Sub DecrementClick()
        RefreshForm()
    End Sub
    Private Sub EditClick()
        Dim TheseItems As SortedTraitCollection

        ' Gets the selection from whichever control type is hosted for MyItemType.
        If MyItemType = TraitTypes.Attributes Then
            Dim TempBox As usrClassicTraitAttributes = MyBox
            TheseItems = TempBox.GetSelectedItems()
        Else
            Dim TempBox As usrClassicTraitLists = MyBox
            TheseItems = TempBox.GetSelectedItems()
        End If
        ' EditItems is called only when at least one trait is selected. Selections are cleared and
        ' the form redrawn either way.
        If TheseItems.Count() > 0 Then
            frmMain.EditItems(TheseItems)
        End If

        frmMain.ClearMySelections()
        RefreshForm()
    End Sub
    Private Sub ModifiersClick()
        ' The new empty collection is replaced by GetSelectedItems, and the same count check
        ' guards EditMods.
        Dim TheseItems As New SortedTraitCollection
        If MyItemType = TraitTypes.Attributes Then
            Dim TempBox As usrClassicTraitAttributes = MyBox
            TheseItems = TempBox.GetSelectedItems()
        Else
            Dim TempBox As usrClassicTraitLists = MyBox
            TheseItems = TempBox.GetSelectedItems()
        End If
        If TheseItems.Count() > 0 Then
            frmMain.EditMods(TheseItems)
        End If
        ' Clearing and redrawing happen even when nothing was selected.
        frmMain.ClearMySelections()
        RefreshForm()
    End Sub
    Private Sub AddClick()
        ' Add and Remove only check for list changes. There is no RefreshForm call, so items are
        ' rebuilt only if the character reports a change.
        ListsChanged()
    End Sub
    Private Sub RemoveClick()
        ListsChanged()
    End Sub
End Class
