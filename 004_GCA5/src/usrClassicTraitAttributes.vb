Imports GCA5Engine
Imports GCA5Engine.modStatics
Imports pb = C1.Win.C1Input
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1SuperTooltip
Imports GCA5Engine.modConstants
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.IO.Path


''' <summary>
''' usrEditButtons works with the main list and usrEditButtons2 with the all list; ShowCharacterInfo
''' enables only the bar that belongs to the list holding the selection.
''' </summary>
Public Class usrClassicTraitAttributes

#Region "Helper Classes"

    ''' <summary>
    ''' Record of one painted row of the main list: its rectangle, its list index and its RefField;
    ''' ListIndex stays -1 until a row has been drawn.
    ''' </summary>
    Private Class TrackingItem
        Public Bounds As Rectangle = New Rectangle
        Public ListIndex As Integer = -1
        Public ActiveField As New RefField
    End Class

    ''' <summary>
    ''' Row indices and positions of the last press and release over the main list; -1 is no row.
    ''' </summary>
    Private Class MouseTrack
        Public DownLocation As New Point
        ''' <summary>
        ''' Set in lstCharList_MouseDown from IndexFromPoint, which gives -1 when the press is below
        ''' the last row; PhantomEditStart compares it with UpListIndex.
        ''' </summary>
        Public DownListIndex As Integer = 0
        Public UpLocation As New Point
        Public UpListIndex As Integer = 0
    End Class

#End Region

#Region "Shared Properties"


    ''' <summary>
    ''' Events handled by the host form. Keyboard shortcuts, the edit-button bars, the context menu
    ''' and selection changes raise them; the sender is this control, or the control that started
    ''' the action for the edit and modifiers events.
    ''' </summary>
    Public Event ItemsSelected(ByVal sender As Object)
    Public Event PasteItems(ByVal sender As Object)
    Public Event CopyItems(ByVal sender As Object)
    Public Event CopyMods(ByVal sender As Object)
    Public Event IncrementButtonClick(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event DecrementButtonClick(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event EditButtonClick(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event ModifiersButtonClick(ByVal sender As Object, ByVal e As System.EventArgs)

    ''' <summary>
    ''' Colours used for every row, header and border. SetColors replaces it, and AddField builds
    ''' each row's LinePen from its TraitForeColor when the row is created.
    ''' </summary>
    Dim MyCharColorProfile As New BoxSettingsTraits
    ''' <summary>
    ''' Character name, player and campaign, copied each time Character is set to a non-Nothing
    ''' value.
    ''' </summary>
    Dim oldCharName As String = ""
    Dim oldPlayerName As String = ""
    Dim oldCampaign As String = ""
    ''' <summary>
    ''' True while UpdateCharList refills the lists or ShowCharacterInfo rewrites the selections;
    ''' both SelectedIndexChanged handlers return at once while it is set, so selection changes made
    ''' by code do not call ShowCharacterInfo again.
    ''' </summary>
    Dim Refreshing As Boolean = False
    ''' <summary>
    ''' Lower-case type-ahead text for the focused list. Focus, a click, a modified key or a failed
    ''' match clears it, and each change is shown in the main form's status area.
    ''' </summary>
    Dim SearchBuffer As String = ""
    Dim MyCurActiveLoadout As String = ""
    ''' <summary>
    ''' Header text for the two lists; Rebuild replaces both with the character's custom tab name
    ''' for this item type, the second with "All " in front.
    ''' </summary>
    Dim LongListName As String = "Attributes"
    Dim AllLongListName As String = "All Attributes"
    ''' <summary>
    ''' GCATrait objects keyed by CollectionKey for whichever list last owned the selection.
    ''' UpdateCharList uses the keys to reselect rows after a refill, and increment, decrement and
    ''' GetSelectedItems read the traits.
    ''' </summary>
    Dim SelectedItems As New Collection
    ''' <summary>
    ''' When True, ShowCharacterInfo returns without touching SelectedItems or the buttons. Enter,
    ''' double-click and Edit set it so the selection seen by the edit handler stays as it was; a
    ''' mouse press, RemoveItems and ReBuildCharItems clear it.
    ''' </summary>
    Dim PreserveSelected As Boolean = False
    ''' <summary>
    ''' True when the main list owns the selection and False when the all list does. Each list's
    ''' SelectedIndexChanged sets it, and UpdateCharList and ShowCharacterInfo read it to decide
    ''' which list to use.
    ''' </summary>
    Dim SelectingFromMain As Boolean = True
    ''' <summary>
    ''' Set while UpdateCatsCombo changes the combo selection, so comboCats_SelectedIndexChanged
    ''' does not call CategoryChanged, which would call Rebuild and refill the combo again.
    ''' </summary>
    Dim Loading As Boolean = False
    ''' <summary>
    ''' List type used for category and custom filter settings; it also has to be 1 for a drop to
    ''' call ReOrderMainWin. MyBaseItemType picks which traits and columns are shown.
    ''' </summary>
    Dim MyListType As Integer = 1
    ''' <summary>
    ''' Each border panel gets a padding of twice this value, so the default of 2 gives 4 pixels.
    ''' </summary>
    Dim MyBorderWidths As Integer = 2
    Dim MyBaseItemType As Integer = 1

    ''' <summary>
    ''' Column captions filled by ResetCharacterTraitsListSubHeads; PhantomEditStart compares them,
    ''' lower-cased, with "score".
    ''' </summary>
    Dim SubHeads(4) As String
    ''' <summary>
    ''' Sort keys filled alongside SubHeads by ResetCharacterTraitsListSubHeads.
    ''' </summary>
    Dim SortFields(4) As String
    ''' <summary>
    ''' Sort column shown in the headers. A drop calls ReOrderMainWin only while it is 0, and
    ''' nothing here changes it.
    ''' </summary>
    Dim SortCol As Integer = 0
    ''' <summary>
    ''' Column left edges and widths for each list, filled by ResetCharacterTraitsListSizes whenever
    ''' that list is resized or rebuilt. PhantomEditStart uses the main pair to find which column a
    ''' click landed in.
    ''' </summary>
    Dim AllColWidths(4) As Integer
    Dim AllColLefts(4) As Integer
    Dim MainColWidths(4) As Integer
    Dim MainColLefts(4) As Integer
    ''' <summary>
    ''' Row height set by ResetCharacterTraitsListSizes. UpdateCharList uses it to give each row its
    ''' Top, and RefreshCharList uses it to work out the rectangle to repaint.
    ''' </summary>
    Dim LineHeight As Integer = 16
    ''' <summary>
    ''' Width kept free for the "..." drawn after truncated text in rows, headers and the category
    ''' combo.
    ''' </summary>
    Dim ellipsisWidth As Integer = 0

    Dim MyCharacter As GCACharacter
    Dim MyCats As SortedCatCollection
    ''' <summary>
    ''' Rebuild fills both from ItemsByType with the same type. CreateMainFields then orders the
    ''' main collection with OrderBy, while CreateAllFields walks the other in its own Item order.
    ''' </summary>
    Dim MyMainTraits As SortedTraitCollection
    Dim MyAllTraits As SortedTraitCollection
    ''' <summary>
    ''' RefField rows in display order. Index n matches list box index n, which the drag handlers
    ''' and RefreshCharList rely on when they index these lists with list box positions.
    ''' </summary>
    Dim MyMainFields As ArrayList
    Dim MyAllFields As ArrayList

    Dim ActiveItem As New TrackingItem
    Dim MousePoint As New MouseTrack

    ''' <summary>
    ''' The in-place score editor. PhantomTrait is the trait being edited, PhantomCurVal is the
    ''' numeric value when editing began (an unchanged value writes nothing), and PhantomTagItem
    ''' names the tag being edited.
    ''' </summary>
    Dim PhantomEdit As New TextBox
    Dim PhantomNonNumberEntered As Boolean = False
    Dim PhantomTrait As New GCATrait
    Dim PhantomCurVal As Double = 0
    Dim PhantomTagItem As String = ""

    ''' <summary>
    ''' Modifier state from the last KeyDown in either list. KeyPress reads it so that Ctrl or Shift
    ''' combinations never reach type-ahead search, and KeyUp clears it.
    ''' </summary>
    Dim charlist_CTRLPressed As Boolean = False
    Dim charlist_SHIFTPressed As Boolean = False
    Dim syslist_CTRLPressed As Boolean = False
    Dim syslist_SHIFTPressed As Boolean = False
    ''' <summary>
    ''' Drag state. m_MouseDown is set from a left press until release; m_Dragging is set while
    ''' DoDragDrop runs; m_DoNotDrag is set once the pointer reaches another row before the drag
    ''' threshold, and then blocks a drag until the next press.
    ''' </summary>
    Dim m_MouseDown As Boolean = False
    Dim m_X As Integer = 0
    Dim m_Y As Integer = 0
    Dim m_Clicking As Boolean = False
    Dim m_Dragging As Boolean = False
    Dim m_DoNotDrag As Boolean = False
    ''' <summary>
    ''' Data format name under which BeginDragging puts the array of dragged RefFields; DragOver and
    ''' DragDrop act only on data in this format.
    ''' </summary>
    Dim m_DragDropFormat As String = "GCA5.RefField." & CStr(1)
    Dim m_JustEntered As Boolean = False
    ''' <summary>
    ''' Row under the pointer during a drag and its index, or Nothing and -1 when there is none.
    ''' lstCharList_DrawItem passes the field to DrawCharacterListBoxField so that row can be drawn
    ''' as the drop point.
    ''' </summary>
    Dim m_DropTargetField As GCA5Engine.RefField
    Dim m_DropTargetIndex As Integer = -1
    ''' <summary>
    ''' Chooses whether vertical pointer movement can start a drag; see lstCharList_MouseMove.
    ''' </summary>
    Dim IsEasyDrag As Boolean = False
#End Region

#Region "Properties"

    ''' <summary>
    ''' Setting a character, or Nothing, reapplies colours, passes the character to the two side
    ''' boxes, records its names and rebuilds both lists.
    ''' </summary>
    Public Property Character() As GCACharacter
        Get
            Return MyCharacter
        End Get
        Set(ByVal value As GCACharacter)
            MyCharacter = value
            SetColors()
            boxMove.Character = MyCharacter
            boxInfo.Character = MyCharacter
            If Not MyCharacter Is Nothing Then
                oldCharName = MyCharacter.Name
                oldPlayerName = MyCharacter.Player
                oldCampaign = MyCharacter.CampaignName
            End If
            ' Rebuild comes last so the colour profile is already set when AddField reads
            ' TraitForeColor for new rows.
            Rebuild()
        End Set
    End Property

    ''' <summary>
    ''' Setting the width pads both list border panels by twice the value.
    ''' </summary>
    Public Property BorderWidths() As Integer
        Get
            Return Me.MyBorderWidths
        End Get
        Set(ByVal value As Integer)
            Me.MyBorderWidths = value
            pnlCharStuff.Padding = New Padding(MyBorderWidths * 2)
            pnlAllTraits.Padding = New Padding(MyBorderWidths * 2)
        End Set
    End Property

    ''' <summary>
    ''' When True, a drag starts on horizontal or vertical movement past SystemInformation.DragSize;
    ''' when False, only horizontal movement counts, so moving straight down a row never starts a
    ''' drag.
    ''' </summary>
    Public Property EasyDrag() As Boolean
        Get
            Return Me.IsEasyDrag
        End Get
        Set(ByVal value As Boolean)
            Me.IsEasyDrag = value
        End Set
    End Property

#End Region


    ''' <summary>
    ''' Owner-draws one row of the all list. Index -1 comes when the list is empty. This list passes
    ''' no drop target and always turns off multi-line display, unlike the main list.
    ''' </summary>
    Private Sub lstAllTraits_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles lstAllTraits.DrawItem
        If e.Index < 0 Then Exit Sub
        If MyCharacter Is Nothing Then Exit Sub

        Dim curItem As RefField = lstAllTraits.Items(e.Index)
        Call DrawCharacterListBoxField(MyBaseItemType, curItem, AllColLefts, AllColWidths, ellipsisWidth, MyCharColorProfile, sender, e, Nothing, New RectangleF, False, True)
    End Sub

    ''' <summary>
    ''' A new width means new column positions, so the sizes are recomputed and the whole list is
    ''' repainted.
    ''' </summary>
    Private Sub lstAllTraits_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstAllTraits.Resize
        Call ResetCharacterTraitsListSizes(MyBaseItemType, LineHeight, AllColLefts, AllColWidths, ellipsisWidth, lstAllTraits)
        lstAllTraits.ItemHeight = LineHeight
        lstAllTraits.Invalidate()
    End Sub

    ''' <summary>
    ''' Changes made by code during a refill are ignored; a user change moves selection ownership to
    ''' the all list and refreshes the buttons and SelectedItems.
    ''' </summary>
    Private Sub lstAllTraits_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstAllTraits.SelectedIndexChanged
        If Refreshing Then Exit Sub
        SelectingFromMain = False
        Call ShowCharacterInfo()
    End Sub

    ''' <summary>
    ''' Ctrl+C raises CopyItems, Ctrl+Shift+C raises CopyMods, and Ctrl+V clears SelectedItems
    ''' before raising PasteItems. The modifier flags recorded here let KeyPress keep these keys out
    ''' of type-ahead.
    ''' </summary>
    Private Sub lstCharList_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstCharList.KeyDown
        'this should grab all of my copy/paste command infrastructure.
        e.Handled = False
        charlist_CTRLPressed = False
        charlist_SHIFTPressed = False
        If e.Control Then charlist_CTRLPressed = True
        If e.Shift Then charlist_SHIFTPressed = True
        Select Case e.KeyCode
            Case Keys.C
                If e.Control Then
                    If e.Shift Then
                        RaiseEvent CopyMods(Me)
                    Else
                        RaiseEvent CopyItems(Me)
                    End If
                End If

            Case Keys.V
                If e.Control Then
                    'just clear the selected items.  We don't really need to preserve selection
                    '  through pictures and modifiers through systemitems.  Its very confusing.
                    SelectedItems.Clear()
                    RaiseEvent PasteItems(Me)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Handles key releases for both lists. Delete removes the selected rows of the list that
    ''' raised the event, and both the keypad and main-keyboard plus and minus keys increment or
    ''' decrement. Any other key may end the type-ahead search.
    ''' </summary>
    Private Sub lstCharList_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstCharList.KeyUp, lstAllTraits.KeyUp
        Dim testkey As String

        If e.KeyCode = Keys.Delete Then
            ' sender is the list box whose selected rows RemoveItems collects.
            e.Handled = True
            Call RemoveItems(sender)
        ElseIf e.KeyCode = Keys.Add Then
            'plus key
            e.Handled = True
            DoIncrement()
        ElseIf e.KeyCode = Keys.OemPlus Then
            'plus key
            e.Handled = True
            DoIncrement()
        ElseIf e.KeyCode = Keys.Subtract Then
            'minus key
            e.Handled = True
            Call DoDecrement()
        ElseIf e.KeyCode = Keys.OemMinus Then
            'minus key
            e.Handled = True
            Call DoDecrement()
        End If

        ' Modifier flags are cleared on every release, so a later plain KeyPress is not taken as
        ' modified.
        charlist_CTRLPressed = False
        charlist_SHIFTPressed = False

        If e.Handled Then Exit Sub

        ' Key names longer than one character, such as arrows or Back, count as non-typing keys;
        ' "Space" is changed to " " so it counts as a typed character.
        testkey = e.KeyCode.ToString()
        If testkey = "Space" Then testkey = " "

        ' Digit keys, on the top row or the keypad, pressed without only Ctrl or only Alt held,
        ' are marked handled and leave the search buffer as it is.
        If (e.KeyCode >= Keys.D0 AndAlso e.KeyCode <= Keys.D9) AndAlso
                System.Windows.Forms.Control.ModifierKeys <> Keys.Control AndAlso System.Windows.Forms.Control.ModifierKeys <> Keys.Alt Then
            e.Handled = True
        ElseIf (e.KeyCode >= Keys.NumPad0 AndAlso e.KeyCode <= Keys.NumPad9) AndAlso
                    System.Windows.Forms.Control.ModifierKeys <> Keys.Control AndAlso System.Windows.Forms.Control.ModifierKeys <> Keys.Alt Then
            e.Handled = True
        ElseIf SearchBuffer <> "" Then
            If testkey.Length > 1 Then
                ClearSearchBuffer()
                e.Handled = True
            ElseIf SearchBuffer.EndsWith(testkey) Then
            End If
        End If
    End Sub

    Private Sub lstAllTraits_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstAllTraits.KeyDown
        'this should grab all of my copy/paste command infrastructure.
        e.Handled = False
        charlist_CTRLPressed = False
        charlist_SHIFTPressed = False
        If e.Control Then charlist_CTRLPressed = True
        If e.Shift Then charlist_SHIFTPressed = True

        Select Case e.KeyCode
            Case Keys.C
                If e.Control Then
                    If e.Shift Then
                        RaiseEvent CopyMods(Me)
                    Else
                        RaiseEvent CopyItems(Me)
                    End If
                End If

            Case Keys.V
                If e.Control Then
                    SelectedItems.Clear()
                    RaiseEvent PasteItems(Me)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Handles typed characters for both lists. Enter starts an edit with the selection kept. Any
    ''' other character goes into type-ahead: it is added to SearchBuffer and the first row whose
    ''' DisplayName starts with the buffer is selected. For example, typing "d" then "e" selects the
    ''' first row starting with "de".
    ''' </summary>
    Private Sub lstCharList_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles lstCharList.KeyPress, lstAllTraits.KeyPress
        Dim curItem As RefField


        If e.KeyChar = Chr(13) Then
            e.Handled = True
            'This code enables me to use the enter functionality to edit the list.  Very useful.
            PreserveSelected = True
            RaiseEvent EditButtonClick(sender, New EventArgs)
        End If
        ' Ctrl or Shift held during the press blocks type-ahead, so a shifted letter clears the
        ' buffer instead of searching.
        If charlist_CTRLPressed Then e.Handled = True
        If charlist_SHIFTPressed Then e.Handled = True

        If e.Handled Then
            ClearSearchBuffer()
            Exit Sub
        End If
        SetSearchBuffer(SearchBuffer & e.KeyChar.ToString.ToLower)
        ' sender is untyped and its members are resolved at run time. Setting SelectedItem raises
        ' SelectedIndexChanged, which in turn calls ShowCharacterInfo.
        For Each curItem In sender.Items
            If curItem.Data.DisplayName.ToLower.StartsWith(SearchBuffer) Then
                sender.ClearSelected()
                sender.SelectedItem = curItem
                e.Handled = True
                Exit For
            End If
        Next
        ' With no match the buffer starts over, and the key is marked handled so the list box does
        ' not run its own first-letter search.
        If Not e.Handled Then
            ClearSearchBuffer()
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Entering either list starts a fresh search.
    ''' </summary>
    Private Sub lstCharList_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstCharList.Enter, lstAllTraits.Enter
        ClearSearchBuffer()
    End Sub

    Private Sub lstCharList_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstCharList.Click, lstAllTraits.Click
        ClearSearchBuffer()
    End Sub

    ''' <summary>
    ''' Owner-draws one row of the main list. It passes the current drop target so that row can be
    ''' marked during a drag, and follows the user setting for multi-line rows.
    ''' </summary>
    Private Sub lstCharList_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles lstCharList.DrawItem
        If e.Index < 0 Then Exit Sub
        If MyCharacter Is Nothing Then Exit Sub

        Dim curItem As RefField = lstCharList.Items(e.Index)
        ' Every painted row overwrites ActiveItem, so it holds the last row drawn.
        ActiveItem = New TrackingItem
        ActiveItem.Bounds = e.Bounds
        ActiveItem.ActiveField = curItem
        ActiveItem.ListIndex = e.Index
        Call DrawCharacterListBoxField(MyBaseItemType, curItem, MainColLefts, MainColWidths, ellipsisWidth, MyCharColorProfile, sender, e, m_DropTargetField, New RectangleF, UIConfig.AllowMultiLineTraitDisplay, True)
    End Sub

    ''' <summary>
    ''' Only Ctrl+C and Ctrl+V are marked as input keys for the lists; IsInputKey is False for every
    ''' other key.
    ''' </summary>
    Private Sub lstAllTraits_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles lstAllTraits.PreviewKeyDown, lstCharList.PreviewKeyDown
        e.IsInputKey = False
        Select Case e.KeyCode
            Case Keys.C, Keys.V
                If e.Control Then e.IsInputKey = True
        End Select

    End Sub

    ''' <summary>
    ''' Finishes a drag inside the main list. It clears the insertion marker and finds the target
    ''' row; a drop that is not on any row does nothing. Each dragged trait other than the target is
    ''' either detached from its parent or moved to the target's position, and the list may then be
    ''' renumbered through ReOrderMainWin. Changes are reported to the character and main form, and
    ''' the moved traits become the selection.
    ''' </summary>
    Private Sub lstCharList_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstCharList.DragDrop
        Dim newItem As GCATrait
        Dim newTraitList As Collection
        Dim DraggedFields() As RefField
        Dim RaiseResort As Boolean = False
        Dim targetIndex As Integer = 0
        Dim targetTrait As GCATrait
        Dim newField As RefField
        Dim targetField As RefField
        Dim IsDragChild As Boolean = False
        Dim IsDropChild As Boolean = False
        Dim ParentTrait As GCATrait
        Dim Handled As Boolean = False

        'need to set target index to control if we are adding to the end... becase we are allowing to drag
        'targets that we drop on to
        m_DropTargetField = Nothing
        ' newtop is the Top of the first visible row, so field.Top - newtop converts a row offset
        ' to a client y. Example: 16-pixel rows with TopIndex 5 give newtop 80, so a row with Top
        ' 112 is repainted at y 32.
        Dim newtop As Integer = 0
        'perform insertion marker erasure
        If MyMainFields IsNot Nothing Then
            If MyMainFields.Count > 0 Then
                newtop = MyMainFields(lstCharList.TopIndex).Top
            End If
        End If

        ' The row that carried the marker is repainted before the index is reset, so the marker
        ' does not stay on screen.
        If m_DropTargetIndex >= 0 Then
            newField = MyMainFields.Item(m_DropTargetIndex)
            'draw line below new insert point
            lstCharList.Invalidate(New Rectangle(0, newField.Top - newtop, lstCharList.ClientSize.Width, newField.Height))
        End If
        m_DropTargetIndex = -1

        ' Drag coordinates are in screen space and must be converted to client coordinates before
        ' IndexFromPoint.
        targetIndex = lstCharList.IndexFromPoint(lstCharList.PointToClient(New Point(e.X, e.Y)))
        ' A drop below the last row has no target and moves nothing.
        If targetIndex < 0 Then Exit Sub
        targetField = MyMainFields.Item(targetIndex)
        targetTrait = MyMainFields(targetIndex).data
        IsDragChild = False
        IsDropChild = False
        RaiseResort = False
        Handled = False

        ' Only data put there by BeginDragging is used; data in any other format is ignored.
        If e.Data.GetDataPresent(m_DragDropFormat) Then
            'first, check for make linkage.
            DraggedFields = e.Data.GetData(m_DragDropFormat)

            newTraitList = New Collection
            ' IsDragChild is set when the target row itself has a parent, and IsDropChild when the
            ' target is tagged "isparent". Either one keeps dragged children attached to their
            ' parents.
            If targetTrait.ParentKey <> "" Then
                IsDragChild = True
            End If
            If targetTrait.TagItem("isparent") <> "" Then
                IsDropChild = True
            End If

            For Each newField In DraggedFields
                If Not newField Is Nothing Then
                    newItem = newField.Data
                    Handled = False
                    ' Dropping a row on itself does nothing for that row. The others are
                    ' collected, keyed by CollectionKey, for reordering and for the new selection.
                    If newItem.CollectionKey <> targetTrait.CollectionKey Then
                        newTraitList.Add(newItem, newItem.CollectionKey)
                        If Not IsDragChild Then
                            If Not IsDropChild Then
                                ' A dragged child dropped on a row that is neither a child nor a
                                ' parent is removed from its parent; that counts as handling it,
                                ' so no position change is made for it.
                                If newItem.ParentKey <> "" Then
                                    'this is a child we are trying to move out of its parent.
                                    'allow uncoupling unless OUR target item is the child of a particular parent.
                                    'this should probably be a changeable option in the future.
                                    ParentTrait = MyCharacter.Items(newItem.ParentKey)
                                    ParentTrait.RemoveChild(newItem)
                                    RaiseResort = True
                                    Handled = True
                                End If
                            End If
                        End If
                        ' A dragged trait that was not detached is moved to the target's position
                        ' only when the character allows user ordering.
                        If Not Handled Then
                            If MyCharacter.AllowUserTraitOrdering Then
                                MyMainTraits.DirectPositionChange(newItem, targetTrait)
                                RaiseResort = True
                            End If
                        End If
                    End If
                End If
            Next

            ' Handled holds the result for the last dragged field processed. When that field was
            ' not detached, and this is list type 1 sorted by column 0, the main list numbering is
            ' redone around the target.
            If Not Handled Then
                If newTraitList.Count > 0 Then
                    If MyListType = 1 Then
                        'we are allowed to reorder the main traits.
                        If SortCol = 0 Then
                            'we are reordering the main window.  Need to adjust main window numbers.
                            Call ReOrderMainWin(targetTrait, newTraitList, MyMainTraits)
                            RaiseResort = True
                            'for each trait, get its item
                            'send item and the collection to traitcontainer
                            Handled = True
                        End If
                    End If
                End If
            End If

            ' Clearing the drag flags makes QueryContinueDrag cancel and keeps MouseMove from
            ' starting another drag.
            m_MouseDown = False
            m_Dragging = False

            ' Marks list type 1 as changed on the character and lets the main form refresh the
            ' other views.
            If RaiseResort Then
                MyCharacter.ListChanged(1) = True
                frmMain.ListsChanged(False)
            End If

            ' The dropped traits become SelectedItems, so UpdateCharList reselects them after the
            ' rows are rebuilt from the existing trait collections.
            If newTraitList.Count > 0 Then
                SelectedItems = newTraitList
                'don't need to call rebuild because we are not changing the current display
                'we only need to update the "dirty" things that are now checked.
                ReBuildCharItems()
            End If
        End If
    End Sub

    ''' <summary>
    ''' A drag entering the main list is accepted as a move when it carries this control's RefField
    ''' format or "GCA5.SystemTrait". When a row is under the pointer it becomes the drop target
    ''' field, and the rows holding the old and new markers are repainted.
    ''' </summary>
    Private Sub lstCharList_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstCharList.DragEnter
        Dim targetIndex As Integer = 0
        Dim oldField As RefField
        Dim newField As RefField
        Dim newtop As Integer = 0

        m_DropTargetField = Nothing
        ' Any other format gets no drop effect and leaves the target cleared.
        If e.Data.GetDataPresent(m_DragDropFormat) OrElse e.Data.GetDataPresent("GCA5.SystemTrait") Then
            e.Effect = DragDropEffects.Move
        Else
            'this is an unexpected data type.  We won't handle this drop.
            e.Effect = DragDropEffects.None
            Exit Sub
        End If

        targetIndex = lstCharList.IndexFromPoint(lstCharList.PointToClient(New Point(e.X, e.Y)))

        oldField = Nothing
        newField = Nothing
        If m_DropTargetIndex <> -1 Then
            oldField = MyMainFields.Item(m_DropTargetIndex)
        End If
        If targetIndex >= 0 Then newField = MyMainFields(targetIndex)
        'we are probably on some character trait.  This is a valid drop point.
        If targetIndex >= 0 Then
            If targetIndex <> m_DropTargetIndex AndAlso m_DropTargetIndex >= 0 Then
                newtop = 0
                If MyMainFields IsNot Nothing Then
                    If MyMainFields.Count > 0 Then
                        newtop = MyMainFields(lstCharList.TopIndex).Top
                    End If
                End If
                'remove old insertion line
                If Not oldField Is Nothing Then
                    lstCharList.Invalidate(New Rectangle(0, oldField.Top - newtop, lstCharList.ClientSize.Width, oldField.Height))
                End If
                'draw line below new insert point
                lstCharList.Invalidate(New Rectangle(0, newField.Top - newtop, lstCharList.ClientSize.Width, newField.Height))
            End If
            'need to handle the DragEnter case here:
            m_DropTargetIndex = 0
            m_DropTargetField = lstCharList.Items(targetIndex)
        End If
    End Sub

    ''' <summary>
    ''' When a drag leaves the list, the marked row is repainted without its marker and the target
    ''' is reset to none, so later drag events do not repaint a stale row.
    ''' </summary>
    Private Sub lstCharList_DragLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstCharList.DragLeave
        m_DropTargetField = Nothing
        If m_DropTargetIndex >= 0 Then
            Dim targetField As RefField = MyMainFields(m_DropTargetIndex)
            Dim newtop As Integer = 0

            If MyMainFields IsNot Nothing Then
                If MyMainFields.Count > 0 Then
                    newtop = MyMainFields(lstCharList.TopIndex).Top
                End If
            End If

            lstCharList.Invalidate(New Rectangle(0, targetField.Top - newtop, lstCharList.ClientSize.Width, targetField.Height))
        End If
        m_DropTargetIndex = -1
        m_DropTargetField = Nothing
    End Sub

    ''' <summary>
    ''' Runs again and again during a drag. It clears the target, then sets it again when the
    ''' pointer is over a row. When the row changes, both the old and the new marker rows are
    ''' repainted, and DrawItem then draws the marker on m_DropTargetField.
    ''' </summary>
    Private Sub lstCharList_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstCharList.DragOver
        Dim targetIndex As Integer = 0
        Dim oldField As RefField
        Dim newField As RefField
        Dim newtop As Integer = 0

        m_DropTargetField = Nothing
        ' Unlike DragEnter, only this control's own format is accepted here.
        If e.Data.GetDataPresent(m_DragDropFormat) Then
            e.Effect = DragDropEffects.Move
        Else
            'this is an unexpected data type.  We won't handle this drop.
            e.Effect = DragDropEffects.None
            Exit Sub
        End If

        targetIndex = lstCharList.IndexFromPoint(lstCharList.PointToClient(New Point(e.X, e.Y)))

        oldField = Nothing
        newField = Nothing
        If m_DropTargetIndex <> -1 Then
            oldField = MyMainFields.Item(m_DropTargetIndex)
        End If
        If targetIndex >= 0 Then newField = MyMainFields(targetIndex)

        newtop = 0
        If MyMainFields IsNot Nothing Then
            If MyMainFields.Count > 0 Then
                newtop = MyMainFields(lstCharList.TopIndex).Top
            End If
        End If

        'we are probably on some character trait.  This is a valid drop point.
        If targetIndex >= 0 Then
            If targetIndex <> m_DropTargetIndex AndAlso m_DropTargetIndex >= 0 Then
                'remove old insertion line
                If Not oldField Is Nothing Then
                    lstCharList.Invalidate(New Rectangle(0, oldField.Top - newtop, lstCharList.ClientSize.Width, oldField.Height))
                End If
                'draw line below new insert point
                lstCharList.Invalidate(New Rectangle(0, newField.Top - newtop, lstCharList.ClientSize.Width, newField.Height))
            End If
            m_DropTargetIndex = targetIndex
            m_DropTargetField = lstCharList.Items(targetIndex)
        End If

    End Sub

    ''' <summary>
    ''' Decides whether a left press followed by movement becomes a drag. Example: with a DragSize
    ''' width of 4, a press at x 100 and a move to x 95 on the same row gives xmove 5, which starts
    ''' a drag. A move of 10 pixels straight down starts one only when EasyDrag is set.
    ''' </summary>
    Private Sub lstCharList_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstCharList.MouseMove
        Dim targetIndex As Integer = 0
        targetIndex = lstCharList.IndexFromPoint(New Point(e.X, e.Y))
        Dim xmove As Integer
        Dim ymove As Integer


        ' Movement over no row leaves all drag flags as they are.
        If targetIndex < 0 Then Exit Sub
        If targetIndex > lstCharList.Items.Count - 1 Then Exit Sub

        If m_MouseDown AndAlso Not m_Dragging AndAlso Not m_Clicking AndAlso Not m_DoNotDrag Then
            'Filter out movement caused by clicks:
            If targetIndex = MousePoint.DownListIndex Then
                xmove = MousePoint.DownLocation.X - e.X
                ymove = MousePoint.DownLocation.Y - e.Y
                If IsEasyDrag Then
                    If Math.Abs(xmove) > SystemInformation.DragSize.Width OrElse Math.Abs(ymove) > SystemInformation.DragSize.Height Then
                        Call BeginDragging()
                        Exit Sub
                    End If
                Else
                    If Math.Abs(xmove) > SystemInformation.DragSize.Width Then
                        Call BeginDragging()
                        Exit Sub
                    End If
                End If
            Else
                'cancel dragging.  This should not be a drag situation.
                m_DoNotDrag = True
            End If
        End If
        ' DoDragDrop in BeginDragging blocks until the drop ends, so any move that reaches this
        ' line happens outside a drag and the flag is cleared.
        m_Dragging = False
    End Sub

    ''' <summary>
    ''' Once DragDrop or a move has cleared m_Dragging, the running drag is cancelled.
    ''' </summary>
    Private Sub lstCharList_QueryContinueDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.QueryContinueDragEventArgs) Handles lstCharList.QueryContinueDrag
        If Not m_Dragging Then
            e.Action = DragAction.Cancel
        End If
    End Sub

    ''' <summary>
    ''' Asks the shared measuring routine for the row's height in the main list and also stores the
    ''' measured size on the RefField.
    ''' </summary>
    Private Sub lstCharList_MeasureItem(ByVal sender As Object, ByVal e As System.Windows.Forms.MeasureItemEventArgs) Handles lstCharList.MeasureItem
        If e.Index < 0 Then Exit Sub
        If (MyCharacter Is Nothing) Then Exit Sub

        Dim curField As RefField = lstCharList.Items(e.Index)
        'without multicolumn tabs the height is always one. we need to vary the height of autowrapped columns. future enhancement.
        e.ItemHeight = MeasureCharacterListBoxField(MyListType, curField, MainColLefts, MainColWidths, sender, e)
        curField.Size = New Size(e.ItemWidth, e.ItemHeight)
    End Sub

    ''' <summary>
    ''' Changes made by code during a refill are ignored; a user change gives the selection to the
    ''' main list and refreshes the buttons and SelectedItems.
    ''' </summary>
    Private Sub lstCharList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstCharList.SelectedIndexChanged
        If Refreshing Then Exit Sub
        SelectingFromMain = True
        Call ShowCharacterInfo()
    End Sub

    ''' <summary>
    ''' Records where the press happened for drag detection and for the score editor.
    ''' PreserveSelected is cleared so the selection change that follows a click refreshes the
    ''' buttons, and only the left button arms dragging.
    ''' </summary>
    Private Sub lstCharList_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstCharList.MouseDown
        PreserveSelected = False
        MousePoint.DownLocation = e.Location
        MousePoint.DownListIndex = lstCharList.IndexFromPoint(e.Location)
        If e.Button = Windows.Forms.MouseButtons.Left Then
            m_MouseDown = True
            m_X = e.X
            m_Y = e.Y
            m_DoNotDrag = False
        End If

    End Sub

    ''' <summary>
    ''' Records the release point and tries to open the score editor, which opens only when press
    ''' and release hit the same row in the score column. The drag-arming flags are cleared whether
    ''' or not it opens.
    ''' </summary>
    Private Sub lstCharList_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstCharList.MouseUp

        ' A release after a drag ends all drag state.
        If m_Dragging Then
            m_MouseDown = False
            m_Dragging = False
        End If
        MousePoint.UpLocation = e.Location
        MousePoint.UpListIndex = lstCharList.IndexFromPoint(e.Location)
        If Me.PhantomEditStart Then
            m_DoNotDrag = False
            m_MouseDown = False
            Exit Sub
        End If
        m_DoNotDrag = False
        m_MouseDown = False
    End Sub

    ''' <summary>
    ''' A press in the all list lets the coming selection change refresh the buttons.
    ''' </summary>
    Private Sub lstAllTraits_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstAllTraits.MouseDown
        PreserveSelected = False
    End Sub

    Private Sub lstAllTraits_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstAllTraits.MouseUp
    End Sub

    ''' <summary>
    ''' Recomputes the main list's column positions and row height for the new width and repaints
    ''' it.
    ''' </summary>
    Private Sub lstCharList_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstCharList.Resize
        Call ResetCharacterTraitsListSizes(MyBaseItemType, LineHeight, MainColLefts, MainColWidths, ellipsisWidth, lstCharList)
        lstCharList.ItemHeight = LineHeight
        lstCharList.Invalidate()
    End Sub

    ''' <summary>
    ''' Both bars read the same button order from UIConfig; when one bar changes it, the other
    ''' rechecks so the two stay in step. sender is untyped, so .name is resolved at run time.
    ''' </summary>
    Private Sub usrEditButtons_ButtonOrderChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles usrEditButtons.ButtonOrderChanged, usrEditButtons2.ButtonOrderChanged
        If sender.name = "usrEditButtons" Then
            usrEditButtons2.CheckButtonOrder(UIConfig.CharacterEditToolsButtonOrder, UIConfig.CharacterEditToolsShowModsText)
        Else
            usrEditButtons.CheckButtonOrder(UIConfig.CharacterEditToolsButtonOrder, UIConfig.CharacterEditToolsShowModsText)
        End If
    End Sub

    ''' <summary>
    ''' Passes the button bar on as sender, so the host can tell which bar was used.
    ''' </summary>
    Private Sub btnMods_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles usrEditButtons.ModifiersButtonClick, usrEditButtons2.ModifiersButtonClick
        RaiseEvent ModifiersButtonClick(sender, e)
    End Sub

    ''' <summary>
    ''' The edit buttons of both bars and the context menu Edit item all keep the current selection
    ''' and raise EditButtonClick.
    ''' </summary>
    Private Sub btnEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles usrEditButtons.EditButtonClick, usrEditButtons2.EditButtonClick, mnuRightClickEdit.Click
        'This code enables me to use the enter functionality to edit the list.  Very useful.
        PreserveSelected = True
        RaiseEvent EditButtonClick(sender, e)
    End Sub

    ''' <summary>
    ''' A double-click in either list edits the selection as it is, with the list as sender.
    ''' </summary>
    Private Sub lstCharList_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstCharList.DoubleClick, lstAllTraits.DoubleClick
        'This code enables me to use the doubleclick functionality to edit the list.  Very useful.
        PreserveSelected = True
        RaiseEvent EditButtonClick(sender, e)
    End Sub

    ''' <summary>
    ''' The buttons, the context menu and the plus keys all call DoIncrement; the minus path calls
    ''' DoDecrement.
    ''' </summary>
    Private Sub btnIncrement_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles usrEditButtons.IncrementButtonClick, usrEditButtons2.IncrementButtonClick, mnuRightClickIncrement.Click
        Call DoIncrement()
    End Sub

    Private Sub btnDecrement_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles usrEditButtons.DecrementButtonClick, usrEditButtons2.DecrementButtonClick, mnuRightClickDecrement.Click
        Call DoDecrement()
    End Sub

    ''' <summary>
    ''' Each header is painted with its own list's column positions, while both share SubHeads,
    ''' SortCol and the line height.
    ''' </summary>
    Private Sub lblAllCharacterItems_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles lblAllCharacterItems.Paint
        Call DrawHeaderLabel(MyCharacter, MyBaseItemType, AllLongListName, SortCol, AllColLefts, AllColWidths, SubHeads, LineHeight, ellipsisWidth, MyCharColorProfile, sender, e, False)
    End Sub

    Private Sub lblCharacterItems_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles lblCharacterItems.Paint
        Call DrawHeaderLabel(MyCharacter, MyBaseItemType, LongListName, SortCol, MainColLefts, MainColWidths, SubHeads, LineHeight, ellipsisWidth, MyCharColorProfile, sender, e, False)
    End Sub

    ''' <summary>
    ''' Returns Nothing, not an empty collection, when nothing is selected, so callers must check
    ''' for Nothing. Otherwise it returns a new SortedTraitCollection holding the same trait objects
    ''' as SelectedItems.
    ''' </summary>
    Public Function GetSelectedItems() As SortedTraitCollection
        Dim TraitList As GCATrait
        Dim retval As SortedTraitCollection = Nothing


        If SelectedItems.Count > 0 Then
            retval = New SortedTraitCollection
            For Each TraitList In SelectedItems
                retval.Add(TraitList)
            Next
        End If
        Return retval
    End Function

    ''' <summary>
    ''' Recomputes column layout and captions for both lists. For a character, it takes the header
    ''' names, the traits of this item type and the categories of that type from CombinedCats, then
    ''' rebuilds the rows. With no character it empties both lists, and ReBuildCharItems stops
    ''' early.
    ''' </summary>
    Public Sub Rebuild()
        Call ResetCharacterTraitsListSizes(MyBaseItemType, LineHeight, MainColLefts, MainColWidths, ellipsisWidth, lstCharList)
        lstCharList.ItemHeight = LineHeight
        Call ResetCharacterTraitsListSizes(MyBaseItemType, LineHeight, AllColLefts, AllColWidths, ellipsisWidth, lstAllTraits)
        lstAllTraits.ItemHeight = LineHeight

        ' The captions are taken from the main list and shared by both headers.
        Call ResetCharacterTraitsListSubHeads(MyCharacter, MyBaseItemType, SubHeads, SortFields, lstCharList)
        Me.lblSpacer.BackColor = pnlGenInfo.BackColor
        If MyCharacter Is Nothing Then

            lstCharList.Items.Clear()
            lstAllTraits.Items.Clear()
        Else
            LongListName = MyCharacter.CustomTabName(MyBaseItemType)
            AllLongListName = "All " & MyCharacter.CustomTabName(MyBaseItemType)
            Me.lblCharacterItems.Text = LongListName
            Me.lblAllCharacterItems.Text = AllLongListName

            ' Both collections come from the same call, and CreateMainFields applies its own order
            ' to the main one.
            MyMainTraits = MyCharacter.ItemsByType(MyBaseItemType)
            MyAllTraits = MyCharacter.ItemsByType(MyBaseItemType)

            Dim x As Integer
            MyCats = New SortedCatCollection
            ' CombinedCats is walked from 1 to Count, and only categories whose ItemType matches
            ' this control's type are kept for the combo.
            For x = 1 To MyCharacter.CombinedCats.Count
                With MyCharacter.CombinedCats.Item(x)
                    If .ItemType = MyBaseItemType Then
                        MyCats.Add(MyCharacter.CombinedCats.Item(x))
                    End If
                End With
            Next x
        End If
        ReBuildCharItems()
    End Sub

    ''' <summary>
    ''' Rebuilds both row lists from the current trait collections without reading the traits again,
    ''' then refills both list boxes and the category combo. With no character the row lists are
    ''' left empty and the list boxes are not touched.
    ''' </summary>
    Public Sub ReBuildCharItems()
        'the lister will be passed a blank character
        '  when it is told to "rebuild" the character.
        MyMainFields = New ArrayList
        MyAllFields = New ArrayList
        If MyCharacter Is Nothing Then
            Exit Sub
        End If

        Call CreateMainFields()
        Call CreateAllFields()

        ' Clearing PreserveSelected lets the next user selection change refresh the buttons and
        ' SelectedItems again.
        PreserveSelected = False
        UpdateCharList()
        UpdateCatsCombo()
    End Sub

    ''' <summary>
    ''' Main list filter: a trait with a "hide" tag appears only when hidden traits are shown for
    ''' this type, and for type 1 a trait also needs a non-empty "mainwin" tag.
    ''' </summary>
    Private Function ValidTraitMain(ByVal curItem As GCATrait) As Boolean
        'check if the traits are qualified.  'hide', 'parent', 'mainwin'
        If curItem.TagItem("hide") <> "" Then
            If Not UIConfig.ShowHidden(MyBaseItemType) Then
                Return False
            End If
        End If

        Select Case MyBaseItemType
            Case 1
                If curItem.TagItem("mainwin") = "" Then Return False
        End Select

        Return True
    End Function

    ''' <summary>
    ''' All list filter: only the hidden check applies; the category filter is applied in
    ''' CreateAllFields.
    ''' </summary>
    Private Function ValidTraitAll(ByVal curItem As GCATrait) As Boolean
        If curItem.TagItem("hide") <> "" Then
            If Not UIConfig.ShowHidden(MyBaseItemType) Then
                Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Builds the main list rows in two passes. The first orders traits by "mainwin+#" and adds
    ''' each top-level trait through AddField, which places its components and children below it.
    ''' The second computes a mask of component lines to draw on each row.
    ''' </summary>
    Private Sub CreateMainFields()
        Dim curItem As GCATrait
        Dim fieldcount As Integer
        Dim lastcomplevel As Integer
        Dim NewKomplev As Integer
        Dim thiscomplev As Integer
        Dim CompLines As Integer
        Dim ShowHim As Boolean = True
        Dim ItemKey As String = ""
        Dim mychild As GCATrait

        fieldcount = 0


        MyMainTraits.OrderBy("mainwin+#")
        MyMainTraits.OrderItems()

        For fieldcount = 1 To MyMainTraits.Count
            curItem = MyMainTraits.OrderedItem(fieldcount)
            ' Rows are read through OrderedItem, which counts from 1, so the list follows the
            ' order set by OrderBy and OrderItems.
            If Not ValidTraitMain(curItem) Then Continue For

            ShowHim = True
            'don't display children top level
            If curItem.ParentKey <> "" Then
                ShowHim = False
            End If

            If UIConfig.ShowComponents(MyBaseItemType) Then
                'show all appropriate "parent" traits
                If ShowHim Then
                    ' When components are shown, a trait whose "keep" tag names an item of the
                    ' same type, looked up as "k" plus the tag, is not listed at top level.
                    If curItem.TagItem("keep") <> "" Then
                        'linked item exists
                        ItemKey = "k" & curItem.TagItem("keep")
                        mychild = MyCharacter.Items(ItemKey)
                        If mychild.ItemType = MyBaseItemType Then
                            ShowHim = False
                        End If

                    End If
                End If
            End If

            If ShowHim Then
                AddField(MyMainFields, curItem)
            End If

        Next fieldcount

        ' Second pass, walking rows from last to first. Bit n of OutsideComponentLinesToDraw says
        ' a line at component depth n runs through the row. Example: depths 0,1,1,0 from top to
        ' bottom give masks 1,3,3,1. The last row starts with 2^0 = 1, the depth-1 rows add bit 2
        ' to get 3, and the first row drops bit 2 and sets bit 1 again.
        If MyMainFields.Count = 0 Then Exit Sub

        lastcomplevel = 0
        CompLines = 0

        lastcomplevel = MyMainFields(MyMainFields.Count - 1).IsComponent
        CompLines = CInt(2 ^ lastcomplevel)
        For fieldcount = MyMainFields.Count - 1 To 0 Step -1
            With MyMainFields(fieldcount)
                NewKomplev = .IsComponent
                ' Going one level deeper adds that level's bit to the mask of the row below.
                If NewKomplev > lastcomplevel Then
                    'this is a sub level 2 compared to 1, so ad CompLInes of level 2
                    'reperform this for each new level.
                    lastcomplevel = NewKomplev
                    If fieldcount + 1 < MyMainFields.Count Then
                        CompLines = MyMainFields(fieldcount + 1).OutsideComponentLinesToDraw Or 2 ^ .IsComponent
                    End If
                ElseIf NewKomplev < lastcomplevel Then
                    'remove old..
                    thiscomplev = CInt(2 ^ lastcomplevel)
                    CompLines = CompLines Xor thiscomplev
                    lastcomplevel = NewKomplev
                    thiscomplev = CInt(2 ^ lastcomplevel)
                    CompLines = CompLines Or thiscomplev
                End If
                'now working correctly.  posting line info.
                .OutsideComponentLinesToDraw = CompLines
            End With
        Next 'fieldcount
    End Sub

    ''' <summary>
    ''' Builds the all list rows. The filter text from CurDisplayCat(1), lower-cased, picks a mode:
    ''' empty or "all categories" shows every trait, six prefixes test a category list against each
    ''' trait's "cat" tag, and any other text goes to InCat. Component line masks are then computed
    ''' as for the main list.
    ''' </summary>
    Private Sub CreateAllFields()
        Dim i As Integer
        Dim lastcomplevel As Integer
        Dim NewKomplev As Integer
        Dim thiscomplev As Integer
        Dim CompLines As Integer
        Dim ShowHim As Boolean = True
        Dim ItemKey As String = ""
        Dim mychild As GCATrait

        Dim curfilter As String
        Dim curItem As GCATrait
        Dim curcat As String
        Dim pos As Integer
        Dim CQLMode As Integer
        Dim testcat As String

        i = 0
        CQLMode = 0
        curfilter = UIConfig.CurDisplayCat(1).ToLower
        testcat = ""
        CQLMode = 0
        ' Prefixes are checked only when the filter is long enough for Substring; a shorter or
        ' unknown filter falls through to mode 10.
        If (curfilter = "all categories" OrElse curfilter = "") Then
            CQLMode = 0
        ElseIf Len(curfilter) >= 7 AndAlso curfilter.Substring(0, 7) = "catany:" Then
            CQLMode = 1
        ElseIf Len(curfilter) >= 7 AndAlso curfilter.Substring(0, 7) = "catall:" Then
            CQLMode = 2
        ElseIf Len(curfilter) >= 8 AndAlso curfilter.Substring(0, 8) = "catnone:" Then
            CQLMode = 3
        ElseIf Len(curfilter) >= 8 AndAlso curfilter.Substring(0, 8) = "catxany:" Then
            CQLMode = 4
        ElseIf Len(curfilter) >= 8 AndAlso curfilter.Substring(0, 8) = "catxall:" Then
            CQLMode = 5
        ElseIf Len(curfilter) >= 9 AndAlso curfilter.Substring(0, 9) = "catxnone:" Then
            CQLMode = 6
        Else
            CQLMode = 10
        End If

        Select Case CQLMode
            Case 1, 2, 3, 4, 5, 6
                ' InStr counts from 1 and Substring from 0, so Substring(pos + 1) starts two
                ' characters after the colon. For "catany: fire", InStr gives 7 and testcat is
                ' "fire".
                pos = InStr(1, curfilter, ":")
                testcat = curfilter.Substring(pos + 1)
        End Select

        ' This list follows the collection's Item order, counting from 1, not the main list's
        ' "mainwin" order.
        For i = 1 To MyAllTraits.Count
            curItem = MyAllTraits.Item(i)
            If Not ValidTraitAll(curItem) Then Continue For

            ShowHim = True
            'don't display children top level
            If curItem.ParentKey <> "" Then
                ShowHim = False
            End If

            If UIConfig.ShowComponents(MyBaseItemType) Then
                'show all appropriate "parent" traits
                If ShowHim Then
                    If curItem.TagItem("keep") <> "" Then
                        'linked item exists
                        ItemKey = "k" & curItem.TagItem("keep")
                        mychild = MyCharacter.Items(ItemKey)
                        If mychild.ItemType = MyBaseItemType Then
                            ShowHim = False
                        End If

                    End If
                End If
            End If
            If ShowHim Then
                ' Modes 1 to 3 keep traits that pass CatAny, CatAll or CatNone; modes 4 to 6 keep
                ' traits that fail the same tests.
                Select Case CQLMode
                    Case 0
                        AddField(MyAllFields, curItem)
                        'CQLMode 0 just show me all.  This is The main window equivalent
                    Case 1
                        'catany:
                        'a particular category in the list.
                        If CatAny(curItem.TagItem("cat"), testcat) Then
                            AddField(MyAllFields, curItem)
                        End If
                    Case 2
                        'catall:
                        'a particular category in the list.
                        If CatAll(curItem.TagItem("cat"), testcat) Then
                            AddField(MyAllFields, curItem)
                        End If
                    Case 3
                        'catnone:
                        'a particular category in the list.
                        If CatNone(curItem.TagItem("cat"), testcat) Then
                            AddField(MyAllFields, curItem)
                        End If
                    Case 4
                        'does not have any of these categories
                        If Not CatAny(curItem.TagItem("cat"), testcat) Then
                            AddField(MyAllFields, curItem)
                        End If
                    Case 5
                        If Not CatAll(curItem.TagItem("cat"), testcat) Then
                            AddField(MyAllFields, curItem)
                        End If
                    Case 6
                        'does not have any of these categories
                        If Not CatNone(curItem.TagItem("cat"), testcat) Then
                            AddField(MyAllFields, curItem)
                        End If
                    ' Mode 10 hands the whole filter text, together with the trait's "cat" tag, to
                    ' InCat.
                    Case Else
                        'has a string in the list.
                        curcat = curItem.TagItem("cat")
                        If InCat(curfilter, curcat) Then
                            AddField(MyAllFields, curItem)
                        End If
                End Select
            End If

        Next 'this item is called 'i'

        ' Same bottom-up line-mask pass as in CreateMainFields, applied to the all list.
        If MyAllFields.Count = 0 Then Exit Sub

        lastcomplevel = 0
        CompLines = 0

        lastcomplevel = MyAllFields(MyAllFields.Count - 1).IsComponent
        CompLines = CInt(2 ^ lastcomplevel)
        For i = MyAllFields.Count - 1 To 0 Step -1
            With MyAllFields(i)
                NewKomplev = .IsComponent
                If NewKomplev > lastcomplevel Then
                    'this is a sub level 2 compared to 1, so ad CompLInes of level 2
                    'reperform this for each new level.
                    lastcomplevel = NewKomplev
                    If i + 1 < MyAllFields.Count Then
                        CompLines = MyAllFields(i + 1).OutsideComponentLinesToDraw Or 2 ^ .IsComponent
                    End If
                ElseIf NewKomplev < lastcomplevel Then
                    'remove old..
                    thiscomplev = CInt(2 ^ lastcomplevel)
                    CompLines = CompLines Xor thiscomplev
                    lastcomplevel = NewKomplev
                    thiscomplev = CInt(2 ^ lastcomplevel)
                    CompLines = CompLines Or thiscomplev
                End If
                'now working correctly.  posting line info.
                .OutsideComponentLinesToDraw = CompLines
            End With
        Next 'fieldcount
    End Sub

    ''' <summary>
    ''' Adds one row and then, depth first, rows for its components and children, each one level
    ''' deeper, pointing back to this row and flagged last when it comes from the final key of its
    ''' list. The row is added before the recursion, so a parent always comes directly before its
    ''' descendants.
    ''' </summary>
    Private Sub AddField(ByVal Fields As ArrayList, ByVal curItem As GCATrait, Optional ByVal SubComponentLevel As Integer = 0, Optional ByVal IsLastComponent As Boolean = False, Optional ByVal ParentField As RefField = Nothing)

        Dim fieldcount As Integer
        Dim ItemKey As String = ""
        Dim mychildstring As String
        Dim mychild As GCATrait
        Dim arychildstring() As String
        Dim arykidstring() As String

        Dim mynewfield As New RefField
        mynewfield.Data = curItem
        ' Each row gets its own pen in the current trait foreground colour, which is kept until
        ' the rows are rebuilt.
        mynewfield.LinePen = New Pen(MyCharColorProfile.TraitForeColor)
        Fields.Add(mynewfield)
        ' Depth 0 rows have no ComponentParent; deeper rows point to the row that added them.
        mynewfield.IsComponent = SubComponentLevel
        If SubComponentLevel > 0 Then
            mynewfield.ComponentParent = ParentField
            mynewfield.IsLastComponent = IsLastComponent
        End If


        ' With components shown, each entry of the "pkids" tag is looked up as "k" plus the entry.
        ' ParseArray's result is read from index 1 to UBound, and keys that are not found are
        ' skipped.
        If UIConfig.ShowComponents(MyBaseItemType) Then
            'show all appropriate "parent" traits
            mychildstring = Trim(curItem.TagItem("pkids"))
            If mychildstring <> "" Then

                ReDim arykidstring(0)
                arykidstring = ParseArray(mychildstring, ",")

                For fieldcount = 1 To UBound(arykidstring)
                    ItemKey = "k" & arykidstring(fieldcount)
                    mychild = MyCharacter.Items(ItemKey)
                    If Not (mychild Is Nothing) Then
                        ' The last-component flag compares the loop position with the final key,
                        ' so if the final key is not found, no row from that list is flagged last.
                        AddField(Fields, mychild, SubComponentLevel + 1, fieldcount = UBound(arykidstring), mynewfield)
                    End If
                Next fieldcount
            End If
        End If

        ' Children come from ChildKeyList, whose entries are used as keys without adding a prefix;
        ' they are listed after any components.
        mychildstring = Trim(curItem.ChildKeyList(False))
        If mychildstring <> "" Then

            ReDim arychildstring(0)
            arychildstring = ParseArray(mychildstring, ",")

            For fieldcount = 1 To UBound(arychildstring)
                'kKEY
                mychild = MyCharacter.Items(arychildstring(fieldcount))
                If Not (mychild Is Nothing) Then
                    AddField(Fields, mychild, SubComponentLevel + 1, fieldcount = UBound(arychildstring), mynewfield)
                End If
            Next fieldcount
        End If

    End Sub

    ''' <summary>
    ''' Loads the rows into both list boxes. Each main row gets Top, Height and Bottom, with Top
    ''' equal to the total height of the rows above it. Example: with LineHeight 16, the fourth row
    ''' (index 3) gets Top 48 and Bottom 64. Only the list that owns the selection has its rows
    ''' reselected from SelectedItems.
    ''' </summary>
    Private Sub UpdateCharList()
        Dim curField As RefField
        Dim topit As Integer = 0
        Dim x As Integer
        ' BeginUpdate and EndUpdate hold off repainting while the list is refilled. Refreshing keeps
        ' the selection changes below from re-reading SelectedItems before it is all restored.
        Refreshing = True
        lstCharList.BeginUpdate()
        lstCharList.Items.Clear()
        For x = 0 To MyMainFields.Count - 1
            curField = MyMainFields(x)
            curField.Top = topit
            curField.Height = LineHeight
            lstCharList.Items.Add(curField)
            curField.Bottom = curField.Top + curField.Height
            topit += curField.Height

            If SelectingFromMain Then
                If SelectedItems.Contains(curField.Data.CollectionKey) Then lstCharList.SelectedItems.Add(curField)
            End If
        Next
        lstCharList.EndUpdate()

        lstAllTraits.BeginUpdate()
        lstAllTraits.Items.Clear()
        For x = 0 To MyAllFields.Count - 1
            lstAllTraits.Items.Add(MyAllFields(x))
            If Not SelectingFromMain Then
                If SelectedItems.Contains(MyAllFields(x).Data.CollectionKey) Then lstAllTraits.SelectedItems.Add(MyAllFields(x))
            End If
        Next

        lstAllTraits.EndUpdate()
        Refreshing = False

        ' The side boxes update their changed items after the lists are refilled.
        RefreshGenInfo()
    End Sub

    ''' <summary>
    ''' Repaints just the rows whose trait is Dirty, or Touched but not Dirty when ShowMeDirty is
    ''' on. A row's y is (index - TopIndex) * LineHeight; for example, index 12 with TopIndex 10 and
    ''' 16-pixel rows is repainted at y 32. It then redraws both headers at once and refreshes the
    ''' side boxes, buttons and selection.
    ''' </summary>
    Public Sub RefreshCharList()
        Dim i As Integer
        Dim curField As RefField
        Dim curTrait As GCATrait
        Dim eventarge As System.Windows.Forms.PaintEventArgs
        Dim RectX As System.Drawing.Rectangle
        Dim curtop As Integer = 0

        For i = 0 To MyMainFields.Count - 1
            curField = MyMainFields(i)
            curTrait = curField.Data
            ' And evaluates both sides here, so ShowMeDirty is always read; only the Touched check
            ' is skipped when the trait is Dirty.
            If EngineConfig.ShowMeDirty And (Not curTrait.Dirty) AndAlso curTrait.Touched Then
                curtop = (i - lstCharList.TopIndex) * LineHeight
                RectX = New Rectangle(0, curtop, lstCharList.Width, LineHeight)
                lstCharList.Invalidate(RectX)
            End If
            If curTrait.Dirty Then
                curtop = (i - lstCharList.TopIndex) * LineHeight
                RectX = New Rectangle(0, curtop, lstCharList.Width, LineHeight)
                lstCharList.Invalidate(RectX)
            End If
        Next

        For i = 0 To MyAllFields.Count - 1
            curField = MyAllFields(i)
            curTrait = curField.Data
            If EngineConfig.ShowMeDirty And (Not curTrait.Dirty) AndAlso curTrait.Touched Then
                curtop = (i - lstAllTraits.TopIndex) * LineHeight
                RectX = New Rectangle(0, curtop, lstAllTraits.Width, LineHeight)
                lstAllTraits.Invalidate(RectX)
            End If
            If curTrait.Dirty Then
                curtop = (i - lstAllTraits.TopIndex) * LineHeight
                RectX = New Rectangle(0, curtop, lstAllTraits.Width, LineHeight)
                lstAllTraits.Invalidate(RectX)
            End If
        Next

        ' Headers are drawn at once on a Graphics from CreateGraphics, which is disposed right
        ' after each draw.
        RectX = New Rectangle(Me.lblCharacterItems.Location, Me.lblCharacterItems.Size)
        eventarge = New System.Windows.Forms.PaintEventArgs(Me.lblCharacterItems.CreateGraphics(), RectX)
        Call DrawHeaderLabel(MyCharacter, MyBaseItemType, LongListName, SortCol, MainColLefts, MainColWidths, SubHeads, LineHeight, ellipsisWidth, MyCharColorProfile, Me.lblCharacterItems, eventarge, False)
        eventarge.Graphics.Dispose()
        RectX = New Rectangle(Me.lblAllCharacterItems.Location, Me.lblAllCharacterItems.Size)
        eventarge = New System.Windows.Forms.PaintEventArgs(Me.lblAllCharacterItems.CreateGraphics(), RectX)
        Call DrawHeaderLabel(MyCharacter, MyBaseItemType, AllLongListName, SortCol, AllColLefts, AllColWidths, SubHeads, LineHeight, ellipsisWidth, MyCharColorProfile, Me.lblAllCharacterItems, eventarge, False)
        eventarge.Graphics.Dispose()
        RefreshGenInfo()
        Call ShowCharacterInfo()
    End Sub

    ''' <summary>
    ''' Rebuilds SelectedItems from whichever list owns the selection and clears the other list's
    ''' selection. All eight edit buttons are disabled first; the bar for the active list is enabled
    ''' again when at least one selected trait has no "locked" tag. For example, two selected traits
    ''' with one locked still enable that bar.
    ''' </summary>
    Public Sub ShowCharacterInfo()
        Dim curField As RefField
        Dim retval As Boolean = False
        Dim openitemstorage As Boolean = False

        ' While an edit is pending nothing changes, and ItemsSelected is not raised.
        If PreserveSelected Then Exit Sub
        'if charlist is populated, then mycutItem = charlist selected item else sys...
        Refreshing = True


        Me.usrEditButtons.ButtonEditEnabled = False
        Me.usrEditButtons.ButtonModifiersEnabled = False
        Me.usrEditButtons.ButtonIncrementEnabled = False
        Me.usrEditButtons.ButtonDecrementEnabled = False

        Me.usrEditButtons2.ButtonEditEnabled = False
        Me.usrEditButtons2.ButtonModifiersEnabled = False
        Me.usrEditButtons2.ButtonIncrementEnabled = False
        Me.usrEditButtons2.ButtonDecrementEnabled = False

        If SelectingFromMain Then
            Me.lstAllTraits.SelectedItems.Clear()
            SelectedItems = New Collection
            For Each curField In Me.lstCharList.SelectedItems
                SelectedItems.Add(curField.Data, curField.Data.CollectionKey)
                retval = True
                If curField.Data.TagItem("locked") = "" Then openitemstorage = True
            Next
            If retval Then
                If openitemstorage Then
                    Me.usrEditButtons.ButtonEditEnabled = True
                    Me.usrEditButtons.ButtonModifiersEnabled = True
                    Me.usrEditButtons.ButtonIncrementEnabled = True
                    Me.usrEditButtons.ButtonDecrementEnabled = True
                End If
            End If
        Else
            Me.lstCharList.SelectedItems.Clear()
            SelectedItems = New Collection
            For Each curField In Me.lstAllTraits.SelectedItems
                SelectedItems.Add(curField.Data, curField.Data.CollectionKey)
                retval = True
                If curField.Data.TagItem("locked") = "" Then openitemstorage = True
            Next
            If retval Then
                If openitemstorage Then
                    Me.usrEditButtons2.ButtonEditEnabled = True
                    Me.usrEditButtons2.ButtonModifiersEnabled = True
                    Me.usrEditButtons2.ButtonIncrementEnabled = True
                    Me.usrEditButtons2.ButtonDecrementEnabled = True
                End If
            End If
        End If
        Refreshing = False
        RaiseEvent ItemsSelected(Me)
    End Sub

    ''' <summary>
    ''' Increments every trait in SelectedItems, which may have come from either list, and shows
    ''' progress while the main form holds off its event handling. It then refreshes the character
    ''' display once. The step count given to WorkingStart is the main list's selection count.
    ''' IncrementButtonClick is raised even when nothing is selected.
    ''' </summary>
    Private Sub DoIncrement()
        Dim curTrait As GCATrait
        Dim ContextKey As String = "btnIncrement"

        If SelectedItems.Count > 0 Then
            EngineConfig.WorkingStart(ContextKey, Me.lstCharList.SelectedItems.Count, "Incrementing...")
            frmMain.WaitOnEvents = True
            For Each curTrait In SelectedItems
                curTrait.Increment()
                EngineConfig.WorkingNextStep()
            Next
            EngineConfig.WorkingEnd()
            frmMain.WaitOnEvents = False
            frmMain.RefreshCharDisplay()
        End If

        RaiseEvent IncrementButtonClick(Me, New EventArgs)
    End Sub

    ''' <summary>
    ''' Same as DoIncrement, but calls Decrement on each selected trait and raises
    ''' DecrementButtonClick.
    ''' </summary>
    Private Sub DoDecrement()
        Dim curTrait As GCATrait
        Dim ContextKey As String = "btnDecrement"

        If SelectedItems.Count > 0 Then
            EngineConfig.WorkingStart(ContextKey, Me.lstCharList.SelectedItems.Count, "Decrementing...")
            frmMain.WaitOnEvents = True
            For Each curTrait In SelectedItems
                curTrait.Decrement()
                EngineConfig.WorkingNextStep()
            Next
            EngineConfig.WorkingEnd()
            frmMain.WaitOnEvents = False
            frmMain.RefreshCharDisplay()
        End If

        RaiseEvent DecrementButtonClick(Me, New EventArgs)
    End Sub

    ''' <summary>
    ''' Has the two side boxes update only the items they hold as changed.
    ''' </summary>
    Private Sub RefreshGenInfo()
        Dim newcol As Integer = 0
        boxMove.UpdateYourDirtyItems()
        boxInfo.UpdateYourDirtyItems()
    End Sub

    ''' <summary>
    ''' Opens the in-place editor when press and release were on the same row and the release X
    ''' falls in a column whose caption is "score". Example: a column with left 150 and width 40
    ''' matches a release at x 170. Any earlier editor is removed first. It returns True only when
    ''' an editor is opened.
    ''' </summary>
    Private Function PhantomEditStart() As Boolean

        Dim z As Integer
        Dim x As Integer = -1
        Dim subhead As String

        If MousePoint.DownListIndex = MousePoint.UpListIndex AndAlso MousePoint.UpListIndex >= 0 Then

            ' The first column whose span contains X wins, so a point on the shared edge of two
            ' columns picks the left one.
            For z = 0 To UBound(MainColLefts)
                If MousePoint.UpLocation.X >= MainColLefts(z) AndAlso MousePoint.UpLocation.X <= MainColLefts(z) + MainColWidths(z) Then
                    x = z
                    Exit For
                End If
            Next z
        End If

        If lstCharList.Controls.Contains(PhantomEdit) Then
            lstCharList.Controls.Remove(PhantomEdit)
        End If

        If x = -1 Then
            Return False
        End If

        ' The trait comes from the row under the release point; Data is resolved at run time.
        PhantomTrait = lstCharList.Items(MousePoint.UpListIndex).Data


        Dim exit_edit As Boolean = False
        subhead = SubHeads(x).ToLower
        Select Case subhead
            Case "score"
                PhantomTagItem = "score"
                exit_edit = True
        End Select

        If exit_edit Then
            ' Val reads only the leading number, so a tag such as "12 pts" gives 12 and a
            ' non-numeric tag gives 0.
            PhantomCurVal = Val(PhantomTrait.TagItem(PhantomTagItem))
            ' A new TextBox with its own handlers is made for each edit, and the previous one has
            ' already been removed from the list.
            PhantomEdit = New TextBox
            AddHandler PhantomEdit.KeyDown, AddressOf Phantom_KeyDown
            AddHandler PhantomEdit.KeyPress, AddressOf Phantom_KeyPress
            AddHandler PhantomEdit.Leave, AddressOf Phantom_Leave
            AddHandler PhantomEdit.Validating, AddressOf Phantom_Validating

            lstCharList.Controls.Add(PhantomEdit)
            PhantomEdit.BorderStyle = BorderStyle.None
            ' Placed one pixel below the top of the clicked row, covering just the score column.
            PhantomEdit.Top = lstCharList.GetItemRectangle(MousePoint.UpListIndex).Top + 1
            PhantomEdit.Height = lstCharList.GetItemRectangle(MousePoint.UpListIndex).Height
            PhantomEdit.Left = MainColLefts(x)
            PhantomEdit.Width = MainColWidths(x)
            PhantomEdit.Text = PhantomTrait.TagItem(PhantomTagItem)
            PhantomEdit.TextAlign = HorizontalAlignment.Right
            PhantomEdit.Enabled = True
            PhantomEdit.Visible = True
            ' Focus is needed so that Leave fires, and the value is saved, when the user clicks
            ' elsewhere or presses Enter.
            PhantomEdit.Focus()
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Sorts the key for the KeyPress that follows. Top-row digits, keypad digits and Backspace are
    ''' allowed; any other key, or any key with only Shift held (such as Shift+1), sets
    ''' PhantomNonNumberEntered.
    ''' </summary>
    Private Sub Phantom_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        PhantomNonNumberEntered = False
        If e.KeyCode < Keys.D0 OrElse e.KeyCode > Keys.D9 Then
            If e.KeyCode < Keys.NumPad0 OrElse e.KeyCode > Keys.NumPad9 Then
                If e.KeyCode <> Keys.Back Then
                    PhantomNonNumberEntered = True
                End If
            End If
        End If

        If Control.ModifierKeys = Keys.Shift Then PhantomNonNumberEntered = True
    End Sub

    ''' <summary>
    ''' Rejects characters that KeyDown flagged, except a first "." (so "12" accepts "." and "12.5"
    ''' refuses another). Enter moves focus back to the list, which ends the edit through Leave.
    ''' </summary>
    Private Sub Phantom_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        If PhantomNonNumberEntered Then
            If e.KeyChar = "." AndAlso InStr(PhantomEdit.Text, ".") = 0 Then
                'allow for one "." in the entry...
            Else
                e.Handled = True
            End If
        End If
        If e.KeyChar = ChrW(Keys.Return) Then
            lstCharList.Focus()
        End If


    End Sub

    ''' <summary>
    ''' Ends the edit. It hides the editor, writes the new value through SetScoreTo when it differs
    ''' from the value at the start, removes the editor from the list, and repaints the changed rows
    ''' and headers.
    ''' </summary>
    Private Sub Phantom_Leave(ByVal sender As Object, ByVal e As System.EventArgs)
        'validate the entry, put the val into the character string, etc.
        Dim newVal As Double

        PhantomEdit.Hide()
        newVal = Val(PhantomEdit.Text)
        If newVal <> PhantomCurVal Then
            Select Case PhantomTagItem
                ' With no tag name set, nothing is written.
                Case ""
                Case Else
                    'validate the trait can be changed.
                    PhantomTrait.SetScoreTo(newVal)
            End Select
        End If
        'might  need to call a revalidatetraitdependencies.

        If lstCharList.Controls.Contains(PhantomEdit) Then
            lstCharList.Controls.Remove(PhantomEdit)
        End If
        RefreshCharList()
    End Sub

    ''' <summary>
    ''' Writes the typed value through SetScoreTo when it differs from the value when editing began;
    ''' an unchanged value does nothing.
    ''' </summary>
    Private Sub Phantom_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        'validate the entry, put the val into the character string, etc.
        Dim newVal As Double

        newVal = Val(PhantomEdit.Text)
        If newVal = PhantomCurVal Then Exit Sub
        Select Case PhantomTagItem
            Case ""
            Case Else
                'validate the trait can be changed.
                PhantomTrait.SetScoreTo(newVal)
        End Select
        'might  need to call a revalidatetraitdependencies.

    End Sub

    ''' <summary>
    ''' User selections rebuild the lists for the new category; changes made by UpdateCharList are
    ''' skipped while Loading is set.
    ''' </summary>
    Private Sub comboCats_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles comboCats.SelectedIndexChanged
        If Loading Then Exit Sub
        Call CategoryChanged()
    End Sub

    ''' <summary>
    ''' Owner-draws one category entry when the combo is in owner-draw mode. It fills the
    ''' background, draws the name 16 pixels in, leaving room for an icon, and draws "..." when the
    ''' name is too wide. Flag 1 or 2 adds a 16-pixel icon at the left, centred vertically.
    ''' </summary>
    Private Sub comboCats_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles comboCats.DrawItem
        If e.Index < 0 Then Exit Sub
        If MyCharacter Is Nothing Then Exit Sub

        Dim bmTest As Bitmap
        Dim x As Integer, y As Integer, intBoxWidth As Integer, intBoxHeight As Integer
        Dim TextBrush As Brush
        Dim bgBrush As Brush
        Dim StrFmt As StringFormat
        Dim strFmtX As StringFormat
        Dim gr As Graphics
        Dim r As RectangleF
        Dim SizeR As SizeF
        Dim MyCatstart As Integer = 0
        Dim MyTextWidth As Integer = 0
        Dim itemtext As String = ""
        Dim itemFlag As Integer = 0
        Dim StartLoc As Point
        Dim BoxSize As SizeF
        Dim imgAttrib As Imaging.ImageAttributes
        Dim ImageOffset As Integer

        x = e.Bounds.Left
        y = e.Bounds.Top
        intBoxWidth = e.Bounds.Width
        intBoxHeight = e.Bounds.Height

        MyCatstart = 0
        MyTextWidth = 0

        itemtext = ""
        itemFlag = 0


        StrFmt = New System.Drawing.StringFormat
        strFmtX = New System.Drawing.StringFormat

        bmTest = Nothing

        itemFlag = 0
        ' Index 0 is the "All categories" entry and index 1 the custom filter when one is used.
        ' The MyCats entries follow in order, so they start one index later with the custom filter.
        If e.Index = 0 Then
            itemtext = "All categories"
        ElseIf UIConfig.UseCustomFilter(MyListType) AndAlso e.Index = 1 Then
            itemtext = UIConfig.CustomFilter(MyListType)
        ElseIf UIConfig.UseCustomFilter(MyListType) Then
            itemtext = MyCats.Item(e.Index - 1).Name
            itemFlag = MyCats.Item(e.Index - 1).Flag
        Else
            itemtext = MyCats.Item(e.Index).Name
            itemFlag = MyCats.Item(e.Index).Flag
        End If


        StrFmt.Alignment = System.Drawing.StringAlignment.Near
        StrFmt.LineAlignment = System.Drawing.StringAlignment.Center
        StrFmt.FormatFlags = StringFormatFlags.NoWrap

        strFmtX.Alignment = System.Drawing.StringAlignment.Near
        strFmtX.LineAlignment = System.Drawing.StringAlignment.Center
        strFmtX.FormatFlags = StringFormatFlags.NoWrap

        gr = e.Graphics
        e.DrawBackground()

        TextBrush = System.Drawing.SystemBrushes.ControlText

        StartLoc = New Point(x, y)
        SizeR = New SizeF(intBoxWidth, intBoxHeight)
        If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
            TextBrush = System.Drawing.SystemBrushes.HighlightText
            bgBrush = System.Drawing.SystemBrushes.Highlight
        Else
            bgBrush = System.Drawing.SystemBrushes.Window
        End If
        gr.FillRectangle(bgBrush, New System.Drawing.RectangleF(StartLoc, SizeR))

        MyCatstart = x + 16
        MyTextWidth = intBoxWidth - MyCatstart
        StartLoc = New Point(MyCatstart, y)
        SizeR = New SizeF(MyTextWidth, intBoxHeight)

        BoxSize = gr.MeasureString(itemtext, sender.Font)
        ' A name too wide for the space is measured again with the ellipsis width taken off, and
        ' "..." is drawn right after the shortened text.
        If BoxSize.Width > MyTextWidth Then
            BoxSize = gr.MeasureString(itemtext, sender.Font, MyTextWidth - ellipsisWidth, StrFmt)
            SizeR = New SizeF(BoxSize.Width, intBoxHeight)
            gr.DrawString("...", sender.Font, TextBrush, New RectangleF(New Point(MyCatstart + SizeR.Width, y), New SizeF(ellipsisWidth, intBoxHeight)), strFmtX)
        End If

        r = New RectangleF(StartLoc, SizeR)
        gr.DrawString(itemtext, sender.Font, TextBrush, r, StrFmt)

        If itemFlag > 0 Then
            ImageOffset = 0
            ' Example: a 20-pixel row gives an offset of (20 - 16) \ 2 = 2, so the icon is
            ' centred; rows 16 pixels high or less draw it at the top.
            If intBoxHeight > 16 Then
                ImageOffset = (intBoxHeight - 16) \ 2
            End If
            StartLoc = New Point(x, y + ImageOffset)
            Select Case itemFlag
                Case 1
                    bmTest = New Bitmap(My.Resources.alpha_16_user_red)
                Case 2
                    bmTest = New Bitmap(My.Resources.alpha_16_books)
                Case Else
                    bmTest = Nothing
            End Select
            imgAttrib = New Imaging.ImageAttributes
            ' White pixels in the icon are treated as transparent.
            imgAttrib.SetColorKey(System.Drawing.Color.White, System.Drawing.Color.White)
            gr.DrawImage(bmTest, New Rectangle(StartLoc.X, StartLoc.Y, bmTest.Width, bmTest.Height), 0, 0, bmTest.Width, bmTest.Height, GraphicsUnit.Pixel, imgAttrib)
        End If
        e.DrawFocusRectangle()

    End Sub

    ''' <summary>
    ''' When the character's category count for this list type differs from the combined count, a
    ''' warning strip is shown above the combo. Its three labels share the width in thirds (300
    ''' pixels gives 100, 100, 100 and 301 gives 100, 100, 101), and the combo, button and panel are
    ''' moved down below it. Otherwise the strip is hidden and the panel is 30 pixels high.
    ''' </summary>
    Private Sub AdjustLayout()
        If MyCharacter Is Nothing Then Exit Sub
        If MyCharacter.Cats.TypeCount(MyListType) <> MyCharacter.CombinedCats.TypeCount(MyListType) Then
            pnlWarning.Location = New Point(pnlCategory.Padding.Left, pnlCategory.Padding.Top)
            pnlWarning.Width = btnCustomize.Right - comboCats.Left
            Dim eqWidth As Integer = pnlWarning.Width
            Dim mHeight As Integer = 0
            lblLib.Width = eqWidth \ 3
            lblChar.Width = eqWidth \ 3
            lblResync.Width = eqWidth - lblLib.Width - lblChar.Width
            mHeight = lblLib.Height
            If lblChar.Height > mHeight Then mHeight = lblChar.Height
            If lblResync.Height > mHeight Then mHeight = lblResync.Height
            pnlWarning.Height = mHeight

            pnlWarning.Location = New Point(pnlCategory.Padding.Left, pnlCategory.Padding.Top)
            comboCats.Location = New Point(pnlCategory.Padding.Left, pnlWarning.Bottom + pnlWarning.Margin.Bottom + comboCats.Margin.Top)
            btnCustomize.Location = New Point(btnCustomize.Left, comboCats.Top)
            pnlCategory.Height = comboCats.Top + comboCats.Height + pnlCategory.Padding.Bottom + comboCats.Margin.Bottom
            pnlWarning.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
            pnlWarning.Show()
        Else
            pnlWarning.Hide()
            comboCats.Location = New Point(pnlCategory.Padding.Left + comboCats.Margin.Left, pnlCategory.Padding.Top + comboCats.Margin.Top)
            btnCustomize.Location = New Point(btnCustomize.Left, comboCats.Top)
            pnlCategory.Height = 30
        End If
    End Sub

    ''' <summary>
    ''' Fills the combo with "All categories", then the custom filter if one is in use, then the
    ''' categories of this list type, and selects the entry that matches CurDisplayCat. It uses
    ''' owner-draw mode when the character's and combined category counts differ, so category icons
    ''' can be drawn.
    ''' </summary>
    Private Sub UpdateCatsCombo()
        Dim c As Integer = 0
        Dim x As Integer
        Dim y As Integer
        Dim p As Integer = 0

        If MyCharacter Is Nothing Then Exit Sub

        If Not MyCharacter.Cats.Count = MyCharacter.CombinedCats.Count Then
            comboCats.DrawMode = DrawMode.OwnerDrawFixed

            comboCats.ItemHeight = LineHeight
            AdjustLayout()
        Else
            comboCats.DrawMode = DrawMode.Normal
            AdjustLayout()
        End If

        With comboCats
            .BeginUpdate()
            .Items.Clear()

            .Items.Add("All categories")
            ' c counts the entries added after "All categories", so it equals the combo index of
            ' the last one added; y keeps the index of the match, or 0 if there is none.
            c = 0 'number of items in the combobox
            y = 0 'Current combobox item

            If UIConfig.UseCustomFilter(MyListType) Then
                c += 1
                .Items.Add(UIConfig.CustomFilter(MyListType))
                ' The custom filter must match exactly, while category names are compared without
                ' regard to case.
                If UIConfig.CurDisplayCat(MyListType) = UIConfig.CustomFilter(MyListType) Then y = c
            End If

            With MyCats
                p = .Count
                For x = 1 To p
                    If .Item(x).ItemType = MyListType Then
                        c += 1
                        comboCats.Items.Add(.Item(x).Name)
                        If LCase(UIConfig.CurDisplayCat(MyListType)) = LCase(.Item(x).Name) Then y = c
                    End If
                Next x
            End With 'MyCats

            ' Loading is set around the SelectedIndex change because CategoryChanged would call
            ' Rebuild, which calls this method again; when Loading is already set, the first entry
            ' is chosen.
            If Loading Then
                .SelectedIndex = 0
            Else
                Loading = True
                .SelectedIndex = y
                Loading = False
            End If
            .EndUpdate()
        End With 'comboCats
    End Sub

    ''' <summary>
    ''' Saves the chosen combo text as the display category, which CreateAllFields reads
    ''' lower-cased, and rebuilds both lists.
    ''' </summary>
    Private Sub CategoryChanged()
        UIConfig.CurDisplayCat(MyListType) = CType(Me.comboCats.Items.Item(comboCats.SelectedIndex), String)
        Call Rebuild()
    End Sub

    ''' <summary>
    ''' Empties the type-ahead text and hides the main form's search status.
    ''' </summary>
    Private Sub ClearSearchBuffer()
        SearchBuffer = ""
        frmMain.StatusSearchHide()
    End Sub

    ''' <summary>
    ''' Stores the type-ahead text and shows it in the main form's status area.
    ''' </summary>
    Private Sub SetSearchBuffer(ByVal NewText As String)
        SearchBuffer = NewText
        frmMain.StatusSearchShow(SearchBuffer, 1)
    End Sub

    ''' <summary>
    ''' Collects the traits of the rows selected in the given list, has the main form delete them,
    ''' and repaints the changed rows.
    ''' </summary>
    Sub RemoveItems(ByVal activelistbox As ListBox)
        Dim TempSelection As New SortedTraitCollection
        Dim curfield As RefField
        For Each curfield In activelistbox.SelectedItems
            TempSelection.Add(curfield.Data)
        Next curfield
        PreserveSelected = False
        frmMain.DeleteItems(TempSelection)
        RefreshCharList()
    End Sub

    ''' <summary>
    ''' Puts the main list's selected rows into an array under m_DragDropFormat and starts a move.
    ''' m_Dragging is set first because QueryContinueDrag cancels while it is False. DoDragDrop
    ''' blocks until the drop or cancel, and then the list is repainted to clear any marker.
    ''' </summary>
    Private Sub BeginDragging()
        Dim curItem As RefField
        Dim x As Integer = 0
        Dim SelectedFields(lstCharList.SelectedItems.Count - 1) As RefField

        For Each curItem In Me.lstCharList.SelectedItems
            SelectedFields(x) = curItem
            x += 1
        Next

        m_Dragging = True
        m_DoNotDrag = False 'success here - if it *sorta* worked...
        lstCharList.DoDragDrop(New DataObject(m_DragDropFormat, SelectedFields), DragDropEffects.Move)

        lstCharList.Invalidate()


    End Sub

#Region "Colors"
    ''' <summary>
    ''' Applies colour profile 1 to both lists, their header panels and border panels, and the side
    ''' boxes. Existing rows keep the pen colour they got in AddField until they are rebuilt.
    ''' </summary>
    Public Sub SetColors()
        MyCharColorProfile = EngineConfig.SystemBoxColors.CharacterTraitColors(1)

        lstCharList.ForeColor = MyCharColorProfile.TraitForeColor
        lstCharList.BackColor = MyCharColorProfile.TraitBackColor
        pnlCharacterItems.BackColor = MyCharColorProfile.HeaderBackColor
        pnlCharacterItems.ForeColor = MyCharColorProfile.HeaderForeColor
        pnlCharStuff.BackColor = MyCharColorProfile.BorderColor

        lstAllTraits.ForeColor = MyCharColorProfile.TraitForeColor
        lstAllTraits.BackColor = MyCharColorProfile.TraitBackColor
        pnlAllCharItems.BackColor = MyCharColorProfile.HeaderBackColor
        pnlAllCharItems.ForeColor = MyCharColorProfile.HeaderForeColor
        pnlAllTraits.BackColor = MyCharColorProfile.BorderColor

        boxInfo.RefreshColors()
        boxMove.RefreshColors()

    End Sub

    ''' <summary>
    ''' Reapplies colours and repaints the control.
    ''' </summary>
    Public Sub RefreshColors()
        SetColors()
        Me.Invalidate()
    End Sub

#End Region

#Region "Old Version Compat."


    ''' <summary>
    ''' The context menu item and the options button both ask the main form to create an attribute.
    ''' </summary>
    Private Sub mnuRightclickNewAttribute_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRightclickNewAttribute.Click
        frmMain.CreateAttribute()
    End Sub

    Private Sub btnOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOptions.Click
        frmMain.CreateAttribute()
    End Sub
#End Region

#Region "Constructor"

    ''' <summary>
    ''' Starts with no character and empty trait collections; the lists stay empty until Character
    ''' is set.
    ''' </summary>
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        MyCharacter = Nothing
        MyMainTraits = New SortedTraitCollection
        MyAllTraits = New SortedTraitCollection
    End Sub
#End Region

End Class
