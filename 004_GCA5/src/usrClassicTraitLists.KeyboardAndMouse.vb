' Handles the keyboard and mouse input for a control that pairs a character trait list
' (lstCharList) with a library trait list (lstSysList). The ItemType and Character setters hold
' back Rebuild until both have been assigned. Header clicks change the sort column, and context
' menu items raise highlight and expand events. Typed letters build a shared search buffer that
' selects the first matching display name. Mouse flags decide when a drag starts from the library
' list, and drops on the character list either add library items or move existing traits among
' parents and positions. KeyDown records modifier flags that KeyPress then reads, and KeyUp clears
' them.
Imports GCA5.modFuncs
Imports GCA5Engine

Partial Public Class usrClassicTraitLists
    Inherits System.Windows.Forms.UserControl

#Region "Local Variables"

    ' add events for parent-children relationships removal userflag

    ' add events to check important columns

    ' for loadout character

    'these values store the actual location of the columns in the list.

#End Region 'Local Variables

#Region "Property Procedures"

    ''' <summary>
    ''' Sets which list(s) to show, character or template.  Template cannot show for now.
    ''' 0=Char
    ''' 1=Template
    ''' </summary>
    ''' <value>0=char 1=template</value>
    ''' <remarks></remarks>
    Public Property ItemType() As Integer
        Get
            Return MyCurrentListType
        End Get
        Set(ByVal Value As Integer)
            MyCurrentListType = Value
            ' Type 0 gets fresh default color profiles for both panes, while any other value takes
            ' its colors from SetColors.
            If MyCurrentListType = 0 Then
                MyCharColorProfile = New BoxSettingsTraits
                MySysColorProfile = New BoxSettingsTraits
            Else
                SetColors()
            End If

            '+++++
            ' clear the filter when user changes item type
            '-----
            FilterText = ""
            ' Both the stored filter and the combo box text are cleared, so the visible filter
            ' matches what SetFilterPane and the rebuild use.
            cmbFilter.Text = ""
            SetFilterPane()
            ' The sort column is read from UIConfig for the new type, so each list type keeps its
            ' own ordering.
            CharSortCol = UIConfig.OrderByColumn(MyCurrentListType)

            ' This flag pairs with WaitingForCharacter. Rebuild runs only after both ItemType and
            ' Character have been set at least once. From then on, setting either property
            ' rebuilds the lists.
            WaitingForType = False
            If WaitingForCharacter = False Then
                Rebuild()
            End If
        End Set
    End Property

    Public Property Character() As GCACharacter
        Get
            Return MyCharacter
        End Get
        Set(ByVal Value As GCACharacter)
            MyCharacter = Value
            ' This mirrors the ItemType setter: it clears its own waiting flag and rebuilds only
            ' if the type is already known.
            WaitingForCharacter = False
            If WaitingForType = False Then
                Rebuild()
            End If
        End Set
    End Property

    Public Property ShowFilterPane() As Boolean
        Get
            Return UIConfig.ShowClassicTraitsFilterPane
        End Get
        Set(ByVal Value As Boolean)
            ' The value is kept in UIConfig rather than in a field, so the getter always reports
            ' what UIConfig currently holds.
            UIConfig.ShowClassicTraitsFilterPane = Value
            SetFilterPane()
        End Set
    End Property

    Public Property BorderWidths() As Integer
        Get
            Return MyBorderWidths
        End Get
        Set(ByVal Value As Integer)
            MyBorderWidths = Value
            ' Padding is twice the border width on every side, so a width of 3 gives 6 pixels
            ' around each pane.
            pnlCharStuff.Padding = New Padding(MyBorderWidths * 2)
            pnlSysStuff.Padding = New Padding(MyBorderWidths * 2)

        End Set
    End Property

    ' add a property for easydrag
    Public Property IsEasyDrag() As Boolean
        Get
            Return _IsEasyDrag
        End Get
        Set(ByVal Value As Boolean)
            ' lstSysList_MouseMove reads this flag. When it is true, movement on either axis can
            ' start a drag. When it is false, only horizontal movement can.
            _IsEasyDrag = Value
        End Set
    End Property

#End Region 'Property Procedures

#Region "Methods"

#Region "Sort"

    ''' <summary>
    ''' Only a left-button press arms a header click, and it records where the press happened. Any
    ''' other button disarms it.
    ''' </summary>
    Private Sub lblCharacterItems_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblCharacterItems.MouseDown

        If e.Button = MouseButtons.Left Then
            m2_MouseDown = True
            m2_X = e.X
            m2_Y = e.Y
        Else
            m2_MouseDown = False
        End If

    End Sub

    Private Sub lblCharacterItems_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblCharacterItems.MouseUp

        If e.Button = MouseButtons.Left AndAlso m2_MouseDown Then
            ' A release counts as a click only if it lands within 3 pixels of the press on both
            ' axes. A press at (50,10) released at (53,12) sorts, but one released at (54,10) does
            ' not.
            If Math.Abs(m2_X - e.X) <= 3 AndAlso Math.Abs(m2_Y - e.Y) <= 3 Then
                ' Releases within the first LineHeight pixels from the top of the label are not
                ' matched to any column.
                If e.Y > LineHeight Then
                    Dim i As Integer
                    ' The scan skips index 0 and the last entry. The first column whose span
                    ' contains X wins, with both edges inclusive. With a left of 0 and width 100
                    ' for column 1 and a left of 100 for column 2, X=100 selects column 1.
                    For i = 1 To UBound(CharColLefts) - 1
                        If e.X >= CharColLefts(i) AndAlso e.X <= CharColLefts(i) + CharColWidths(i) Then
                            ChangeOrderBy(i)
                            Exit For
                        End If
                    Next
                End If
            End If
        End If
    End Sub

    Private Sub lblCharacterItems_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles lblCharacterItems.MouseDoubleClick

    End Sub

#End Region 'Sort

#Region "RightClick"

    ''' <summary>
    ''' Each highlight item raises the same event with a lowercase color name and this control as
    ''' the sender, leaving the listener to act on the color.
    ''' </summary>
    Private Sub mnuRightClickHighlightYellow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuRightClickHighlightYellow.Click
        RaiseEvent HighlightChange("yellow", Me, New EventArgs)
    End Sub

    Private Sub mnuRightClickHighlightPink_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuRightClickHighlightPink.Click
        RaiseEvent HighlightChange("pink", Me, New EventArgs)
    End Sub

    Private Sub mnuRightClickHighlightMagenta_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuRightClickHighlightMagenta.Click
        RaiseEvent HighlightChange("magenta", Me, New EventArgs)
    End Sub

    Private Sub mnuRightClickHighlightLime_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuRightClickHighlightLime.Click
        RaiseEvent HighlightChange("lime", Me, New EventArgs)
    End Sub

    Private Sub mnuRightClickHighlightCyan_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuRightClickHighlightCyan.Click
        RaiseEvent HighlightChange("cyan", Me, New EventArgs)
    End Sub

    Private Sub mnuRightClickHighlightRed_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuRightClickHighlightRed.Click
        RaiseEvent HighlightChange("red", Me, New EventArgs)
    End Sub

    Private Sub mnuRightClickHighlightGreen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuRightClickHighlightGreen.Click
        RaiseEvent HighlightChange("green", Me, New EventArgs)
    End Sub

    Private Sub mnuRightClickHighlightBlue_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuRightClickHighlightBlue.Click
        RaiseEvent HighlightChange("blue", Me, New EventArgs)
    End Sub

    Private Sub mnurightclickExpand_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnurightclickExpand.Click

        ' Expand or Collapse all cost categories visible to show or hide their sub-points
        RaiseEvent CollapseExpand(Me, New EventArgs)

    End Sub

#End Region 'RightClick

#Region "Keyboard events"

#Region "Sys Pane"

    ''' <summary>
    ''' The flags are reset on every key press, so the KeyPress that follows sees the modifiers of
    ''' the current key only.
    ''' </summary>
    Private Sub lstSysList_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstSysList.KeyDown
        syslist_CTRLPressed = False
        syslist_SHIFTPressed = False
        If e.Control = True Then syslist_CTRLPressed = True
        If e.Shift = True Then syslist_SHIFTPressed = True
    End Sub

    Private Sub lstSysList_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles lstSysList.KeyPress

        ' Enter adds the selected library items to the character instead of searching.
        If e.KeyChar = Chr(13) Then
            'Press of the Enter key will add an item if available
            e.Handled = True
            AddItems()
        End If

        ' A key typed with Ctrl or Shift held, capital letters included, cancels the search and
        ' clears the buffer rather than extending it.
        If syslist_CTRLPressed Then
            e.Handled = True
        End If

        If syslist_SHIFTPressed Then
            e.Handled = True
        End If

        If e.Handled = True Then
            ClearSearchBuffer()
            Return
        End If

        'append
        SetSearchBuffer(SearchBuffer & e.KeyChar.ToString.ToLower)
        ' Both the name and the buffer are lowercased, so matching ignores case. After typing "s"
        ' then "w", the first item in list order whose name starts with "sw" is selected.
        For Each sys As SystemTrait In lstSysList.Items
            If sys.DisplayName.ToLower.StartsWith(SearchBuffer) Then
                lstSysList.ClearSelected()
                lstSysList.SelectedItem = sys
                Dim idx As Integer = lstSysList.SelectedIndex
                Dim r As Rectangle = lstSysList.GetItemRectangle(idx)

                ' The list scrolls down one row when the selected row does not fit above the
                ' bottom edge. With a client height of 200 and rows 16 high, a row whose top is at
                ' 190 triggers the scroll, since 190 > 184.
                If r.Top > lstSysList.ClientRectangle.Height - r.Height Then
                    lstSysList.TopIndex = lstSysList.TopIndex + 1
                End If

                e.Handled = True
                Exit For
            End If
        Next

        ' When nothing matches, the buffer is cleared but the key is still marked handled, so it
        ' never reaches the list box's built-in first-letter navigation.
        If e.Handled = False Then
            ClearSearchBuffer()
            e.Handled = True
        End If
    End Sub

    Private Sub lstSysList_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstSysList.KeyUp
        ' The keypad plus and the main keyboard plus/equals key both add the selected items.
        If e.KeyCode = Keys.Add Then
            'add
            e.Handled = True
            AddItems()
        ElseIf e.KeyCode = Keys.Oemplus Then
            'this would be the + key also
            e.Handled = True
            AddItems()
        End If
        ' Modifier flags are cleared on every key release, whether or not the key was handled.
        syslist_CTRLPressed = False
        syslist_SHIFTPressed = False
        If e.Handled = True Then Return

        ' A key code name is one character for letter keys, such as "A", and longer for other
        ' keys, such as "Return". Space is turned into a literal blank so it compares like a typed
        ' character.
        Dim KeyChar As String = e.KeyCode.ToString

        If KeyChar = "Space" Then KeyChar = " "
        ' Codes 48 to 57 are the top-row digit keys and 96 to 105 are the keypad digits. They are
        ' swallowed here unless exactly Ctrl or exactly Alt is held. Ctrl+Shift matches neither,
        ' so it is swallowed too.
        If CInt(e.KeyCode) >= 48 And CInt(e.KeyCode) <= 57 Then
            If Control.ModifierKeys <> Keys.Control AndAlso _
               Control.ModifierKeys <> Keys.Alt Then
                e.Handled = True
                Exit Sub
            End If
        End If

        If CInt(e.KeyCode) >= 96 And CInt(e.KeyCode) <= 105 Then
            If Control.ModifierKeys <> Keys.Control AndAlso _
               Control.ModifierKeys <> Keys.Alt Then
                e.Handled = True
                Exit Sub
            End If
        End If

        ' With no search in progress there is nothing to cancel.
        If SearchBuffer = "" Then Return
        'and if this is not the end of the SearchBuffer, then clear
        If KeyChar.Length > 1 Then
            ' Any key with a multi-character name, such as an arrow, Back or Tab, ends the current
            ' search.
            ClearSearchBuffer()
            e.Handled = True
            Exit Sub
        End If
        If SearchBuffer.EndsWith(KeyChar) = False Then
            Exit Sub
        End If
    End Sub

    Private Sub lstSysList_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstSysList.Enter
        ' Focusing or clicking the list starts the next search from an empty buffer.
        ClearSearchBuffer()
    End Sub

    Private Sub lstSysList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstSysList.Click
        ClearSearchBuffer()
    End Sub

    Private Sub lstSysList_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstSysList.MouseUp
        ' Releasing the mouse always ends a drag that was under way.
        If m_Dragging Then
            m_MouseDown = False
            m_Dragging = False
        End If

        ' IndexFromPoint gives -1 when the release is not over an item.
        MousePoint.UpLocation = e.Location
        MousePoint.UpListIndex = lstSysList.IndexFromPoint(New Point(e.X, e.Y))

        ' A pending click takes precedence: it is consumed and also cancels any double-click, so
        ' no items are added on this release.
        If m_Clicking Then
            m_Clicking = False
            m_DoubleClicking = False
            Exit Sub
        End If

        ' A release that completes a double-click while the button was down adds the selected
        ' library items.
        If m_MouseDown AndAlso m_DoubleClicking Then
            AddItems()
            m_DoubleClicking = False
        End If

        m_DoNotDrag = False
        m_MouseDown = False
    End Sub

    ''' <summary>
    ''' Losing mouse capture resets every mouse flag, so a stale press cannot later start a drag or
    ''' add items.
    ''' </summary>
    Private Sub lstSysList_MouseCaptureChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstSysList.MouseCaptureChanged
        m_MouseDown = False
        m_Dragging = False
        m_DoNotDrag = False
        m_Clicking = False
        m_DoubleClicking = False
    End Sub

    Private Sub lstSysList_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstSysList.MouseMove
        Dim ListIndex As Integer = 0
        Dim dx, dy As Integer

        ListIndex = lstSysList.IndexFromPoint(New Point(e.X, e.Y))
        ' Moves outside the items change no state at all, not even the drag flag at the end.
        If ListIndex < 0 Then Exit Sub
        If ListIndex > lstSysList.Items.Count - 1 Then Exit Sub

        If m_MouseDown AndAlso Not m_Dragging AndAlso Not m_Clicking AndAlso Not m_DoNotDrag Then
            ' A drag starts only while the pointer stays on the row where the press happened.
            ' Sweeping onto another row sets m_DoNotDrag, which blocks dragging until MouseUp or a
            ' capture change clears it.
            If ListIndex = MousePoint.DownListIndex Then
                dx = MousePoint.DownLocation.X - e.X
                dy = MousePoint.DownLocation.Y - e.Y
                If IsEasyDrag Then
                    ' DragSize is the system threshold. With a 4x4 size, moving 2 pixels right and
                    ' 6 down starts a drag only in easy-drag mode, because the normal mode tests
                    ' only the horizontal distance.
                    If Math.Abs(dx) > SystemInformation.DragSize.Width OrElse Math.Abs(dy) > SystemInformation.DragSize.Height Then
                        BeginDraggingSysList()
                        Exit Sub
                    End If
                Else
                    If Math.Abs(dx) > SystemInformation.DragSize.Width Then
                        BeginDraggingSysList()
                        Exit Sub
                    End If
                End If
            Else
                m_DoNotDrag = True
            End If
        End If

        ' Any move that does not begin a drag leaves m_Dragging false.
        m_Dragging = False
    End Sub

#End Region 'Sys Pane

#Region "Char Pane"

    Private Sub lstCharList_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstCharList.DragDrop
        Dim DraggedTrait As GCATrait
        Dim Done As Boolean
        Dim i As Integer = 0
        Dim Changed As Boolean = False

        Done = False
        ' Clearing the drop target field means the next paint of the list draws no drop highlight.
        m_DropTargetField = Nothing

        Dim TargetField As RefField
        Dim TargetIndex As Integer
        Dim TargetIsChild, TargetIsParent As Boolean
        Dim TargetTrait As GCATrait

        If m_DropTargetIndex >= 0 Then
            ' Fields holds every row, and a field's Top counts from the first row, so the Top of the
            ' first visible row is taken off: Top 200 with that row at 160 repaints at y 40.
            ' The row's stored Height lets only the old highlight strip be repainted.
            Dim OldField As RefField = DirectCast(Fields(m_DropTargetIndex), RefField)
            lstCharList.Invalidate(New Rectangle(0, OldField.Top - Fields(lstCharList.TopIndex).Top, lstCharList.ClientSize.Width, OldField.Height))
        End If
        ' A value of -1 marks that no row is highlighted as a drop target.
        m_DropTargetIndex = -1

        ' Drag coordinates are in screen space, so they are converted to list client space before
        ' hit-testing.
        TargetIndex = lstCharList.IndexFromPoint(lstCharList.PointToClient(New Point(e.X, e.Y)))

        ' A drop on empty list space ignores moves of the list's own rows, but it still adds
        ' dragged library traits.
        If TargetIndex < 0 Then
            If e.Data.GetDataPresent(m_DragDropFormat) Then
                Exit Sub
            End If

            If e.Data.GetDataPresent("GCA5.SystemTrait") Then
                Dim SysTraits() As SystemTrait = DirectCast(e.Data.GetData("GCA5.SystemTrait"), SystemTrait())
                Dim ToAdd As New Collection
                Dim Added As New Collection
                For i = 0 To UBound(SysTraits)
                    ToAdd.Add(SysTraits(i))
                Next

                Dim CtrlPressed As Boolean = False
                ' Bit 8 of KeyState is the Ctrl key. Whether Ctrl was held during the drop is
                ' passed on to the add routine.
                If (e.KeyState And 8) <> 0 Then
                    CtrlPressed = True
                End If

                Added = My.Forms.frmMain.AddLibraryItemsToCharacter(ToAdd, CtrlPressed)
                ' The selection and the rebuild change only when at least one item was actually
                ' added.
                If Added.Count > 0 Then
                    SelectedItems = Added
                    ReBuildCharItems(True)
                End If
                Exit Sub
            End If
        Else
            ' Fields is indexed like the list items, so the hit index selects both the row field
            ' and its trait.
            TargetField = DirectCast(Fields(TargetIndex), RefField)
            TargetTrait = CType(Fields(TargetIndex).data, GCATrait)
            TargetIsParent = False
            TargetIsChild = False

            If e.Data.GetDataPresent(m_DragDropFormat) Then
                Dim DraggedFields() As RefField = DirectCast(e.Data.GetData(m_DragDropFormat), RefField())

                ' A target is a child when it has a parent key and a parent when its "isparent"
                ' tag is non-empty. Both can be true at once.
                If TargetTrait.ParentKey <> "" Then TargetIsChild = True
                If TargetTrait.TagItem("isparent") <> "" Then TargetIsParent = True

                ' Each dragged trait is handled on its own, and the first rule that applies wins.
                ' Detach from the old parent when dropped on a plain trait. Otherwise become a
                ' child when dropped inside MakeChildBox of a parent. Otherwise join the target's
                ' parent when the target is a child. Otherwise reorder, if the character allows
                ' user ordering. Dropping a trait on itself does nothing.
                For Each DraggedField As RefField In DraggedFields
                    If DraggedField IsNot Nothing Then
                        DraggedTrait = DirectCast(DraggedField.Data, GCATrait)
                        Done = False

                        If DraggedTrait.CollectionKey <> TargetTrait.CollectionKey Then
                            If Not TargetIsChild AndAlso Not TargetIsParent AndAlso DraggedTrait.ParentKey <> "" Then
                                ' Detaching only removes the trait from its old parent and does
                                ' not reposition it.
                                Dim OldParent As GCATrait = MyCharacter.Items(DraggedTrait.ParentKey)
                                OldParent.RemoveChild(DraggedTrait)
                                Changed = True
                                Done = True
                            End If

                            If Not Done Then
                                If TargetIsParent Then
                                    Dim DropPoint As PointF = lstCharList.PointToClient(New Point(e.X, e.Y))
                                    ' The drop point is tested against MakeChildBox, the rectangle
                                    ' that is also handed to the row painter. A drop elsewhere on
                                    ' a parent row falls through to the later rules.
                                    If MakeChildBox.Contains(DropPoint) Then
                                        ' A trait that is already this parent's child is left
                                        ' unchanged, but Done is still set so it is not reordered
                                        ' either.
                                        If DraggedTrait.ParentKey <> TargetTrait.CollectionKey Then
                                            TargetTrait.AddChild(DraggedTrait)
                                            Changed = True
                                        End If
                                        Done = True
                                    End If
                                End If
                            End If

                            If Not Done Then
                                If TargetIsChild Then
                                    Dim NewParent As GCATrait = MyCharacter.Items(TargetTrait.ParentKey)
                                    If NewParent IsNot Nothing Then
                                        NewParent.AddChild(DraggedTrait)
                                        ' After joining the new parent, the trait is positioned
                                        ' among that parent's children relative to the target row.
                                        NewParent.Children.DirectPositionChange(DraggedTrait, TargetTrait)
                                        Changed = True
                                        Done = True
                                    End If
                                End If
                            End If

                            If Not Done AndAlso MyCharacter.AllowUserTraitOrdering Then
                                MyTraits.DirectPositionChange(DraggedTrait, TargetTrait)
                                Changed = True
                            End If
                        End If
                    End If
                Next

                ' The drag state is reset after a move from within the list, whether or not
                ' anything changed.
                m_MouseDown = False
                m_Dragging = False
                If Changed Then
                    ' The list is rebuilt only when some trait actually moved. The rebuild here
                    ' passes False, while drops that add library items pass True.
                    ReBuildCharItems(False)
                End If

            ElseIf e.Data.GetDataPresent("GCA5.SystemTrait") Then
                ' Newly added library traits follow the same placement rules, except the detach
                ' rule and the same-trait check.
                If TargetTrait.ParentKey <> "" Then TargetIsChild = True
                If TargetTrait.TagItem("isparent") <> "" Then TargetIsParent = True

                Dim SysTraits() As SystemTrait = DirectCast(e.Data.GetData("GCA5.SystemTrait"), SystemTrait())
                Dim ToAdd As New Collection
                Dim Added As New Collection
                For i = 0 To UBound(SysTraits)
                    ToAdd.Add(SysTraits(i))
                Next

                Dim CtrlPressed As Boolean = False
                If (e.KeyState And 8) <> 0 Then
                    CtrlPressed = True
                End If

                Added = My.Forms.frmMain.AddLibraryItemsToCharacter(ToAdd, CtrlPressed)

                ' Each entry returned by the add routine is assigned to a GCATrait variable, so
                ' the collection must hold GCATrait objects.
                For Each DraggedTrait In Added
                    If DraggedTrait IsNot Nothing Then
                        Done = False

                        If TargetIsParent Then
                            Dim DropPoint As PointF = lstCharList.PointToClient(New Point(e.X, e.Y))
                            If MakeChildBox.Contains(DropPoint) Then
                                If DraggedTrait.ParentKey <> TargetTrait.CollectionKey Then
                                    TargetTrait.AddChild(DraggedTrait)
                                    Changed = True
                                End If
                                Done = True
                            End If
                        End If

                        If Not Done Then
                            If TargetIsChild Then
                                Dim NewParent As GCATrait = MyCharacter.Items(TargetTrait.ParentKey)
                                If NewParent IsNot Nothing Then
                                    NewParent.AddChild(DraggedTrait)
                                    NewParent.Children.DirectPositionChange(DraggedTrait, TargetTrait)
                                    Changed = True
                                    Done = True
                                End If
                            End If
                        End If

                        If Not Done AndAlso MyCharacter.AllowUserTraitOrdering Then
                            MyTraits.DirectPositionChange(DraggedTrait, TargetTrait)
                            Changed = True
                        End If
                    End If
                Next

                ' Any added item makes the new items the selection and forces a rebuild, even if
                ' none was positioned.
                If Added.Count > 0 Then
                    SelectedItems = Added
                    Changed = True
                End If
                If Changed Then
                    ReBuildCharItems(True)
                End If
            End If
        End If
    End Sub

    Private Sub lstCharList_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstCharList.KeyDown
        ' Modifier flags are refreshed for the following KeyPress, which swallows keys typed with
        ' Ctrl or Shift held.
        e.Handled = False
        charlist_CTRLPressed = False
        charlist_SHIFTPressed = False
        If e.Control = True Then charlist_CTRLPressed = True
        If e.Shift = True Then charlist_SHIFTPressed = True
        '+++++
        'Key short-cuts for Copy and Paste
        '-----
        Select Case e.KeyCode
            ' Ctrl+C copies the items and Ctrl+Shift+C copies the modifiers. Listeners receive
            ' this control.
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
                    ' The selection is emptied before PasteItems is raised, so a paste starts with
                    ' no selected items.
                    SelectedItems.Clear()
                    RaiseEvent PasteItems(Me)
                End If
        End Select
    End Sub

    Private Sub lstCharList_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles lstCharList.KeyPress

        If e.KeyChar = Chr(13) Then
            'Press of the Enter key will edit the chosen item if applicable
            e.Handled = True
            ' PreserveSelected is set before the edit is requested. Unlike the other events, this
            ' one passes the list box as the sender.
            PreserveSelected = True
            RaiseEvent EditButtonClick(sender, New EventArgs)
        End If

        If charlist_CTRLPressed Then
            e.Handled = True
        End If

        If charlist_SHIFTPressed Then
            e.Handled = True
        End If

        If e.Handled = True Then
            ClearSearchBuffer()
            Return
        End If
        '+++++
        'append IMPORTANT set this to the dispayname
        '-----
        SetSearchBuffer(SearchBuffer & e.KeyChar.ToString.ToLower)
        ' Searching works as in the library list, but matches the display name of the trait behind
        ' each row's field.
        For Each Field As RefField In Me.lstCharList.Items
            Dim trait As GCATrait = DirectCast(Field.Data, GCATrait)
            If trait.DisplayName.ToLower.StartsWith(SearchBuffer) Then
                lstCharList.ClearSelected()
                lstCharList.SelectedItem = Field
                Dim idx As Integer = lstCharList.SelectedIndex
                Dim r As Rectangle = lstCharList.GetItemRectangle(idx)

                If r.Top > lstCharList.ClientRectangle.Height - r.Height Then
                    lstCharList.TopIndex = lstCharList.TopIndex + 1
                End If

                e.Handled = True
                Exit For
            End If
        Next

        If e.Handled = False Then
            ClearSearchBuffer()
            e.Handled = True
        End If
    End Sub

    Private Sub lstCharList_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstCharList.KeyUp
        ' Delete removes the selected items, either plus key increments them and either minus key
        ' decrements them.
        If e.KeyCode = Keys.Delete Then
            'delete
            e.Handled = True
            RemoveItems()
        ElseIf e.KeyCode = Keys.Add Then
            'add
            e.Handled = True
            DoIncrement()
        ElseIf e.KeyCode = Keys.Oemplus Then
            'this would be the + key also
            e.Handled = True
            DoIncrement()
        ElseIf e.KeyCode = Keys.Subtract Then
            '- for characters
            e.Handled = True
            DoDecrement()
        ElseIf e.KeyCode = Keys.OemMinus Then
            'again for characters
            e.Handled = True
            DoDecrement()
        End If
        charlist_CTRLPressed = False
        charlist_SHIFTPressed = False
        If e.Handled = True Then
            Exit Sub
        End If

        Dim KeyChar As String = e.KeyCode.ToString

        If KeyChar = "Space" Then KeyChar = " "
        ' Digit keys are swallowed under the same rule as in the library list.
        If CInt(e.KeyCode) >= 48 And CInt(e.KeyCode) <= 57 Then
            If Control.ModifierKeys <> Keys.Control AndAlso _
               Control.ModifierKeys <> Keys.Alt Then
                e.Handled = True
                Exit Sub
            End If
        End If

        If CInt(e.KeyCode) >= 96 And CInt(e.KeyCode) <= 105 Then
            If Control.ModifierKeys <> Keys.Control AndAlso _
               Control.ModifierKeys <> Keys.Alt Then
                e.Handled = True
                Exit Sub
            End If
        End If

        If SearchBuffer = "" Then
            Exit Sub
        End If
        'and if this is not the end of the SearchBuffer, then clear
        If KeyChar.Length > 1 Then
            ' A non-character key ends the search, as in the library list.
            ClearSearchBuffer()
            e.Handled = True
            Exit Sub
        End If
        If SearchBuffer.EndsWith(KeyChar) = False Then
            Exit Sub
        End If
    End Sub

    Private Sub lstCharList_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstCharList.Enter
        ' Each new focus or click starts searching from an empty buffer.
        ClearSearchBuffer()
    End Sub

    Private Sub lstCharList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstCharList.Click
        ClearSearchBuffer()
    End Sub

    ' Paint and change row height if necessary for CHARACTER
    Private Sub lstCharList_MeasureItem(ByVal sender As Object, ByVal e As System.Windows.Forms.MeasureItemEventArgs) Handles lstCharList.MeasureItem
        ' Measuring is skipped for index -1, for a missing character, or for an index beyond the
        ' current items.
        If e.Index < 0 Then Exit Sub

        If MyCharacter Is Nothing Then Exit Sub

        If e.Index > lstCharList.Items.Count - 1 Then Exit Sub

        Dim Field As RefField = DirectCast(lstCharList.Items(e.Index), RefField)
        e.ItemHeight = MeasureCharacterListBoxField(MyCurrentListType, Field, CharColLefts, CharColWidths, sender, e)
        ' The measured height is stored on the field. DragDrop relies on it to repaint exactly the
        ' old drop highlight strip.
        Field.Height = e.ItemHeight
    End Sub

#End Region 'Char Pane

#End Region 'Keyboard events

    Private Sub lstCharList_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles lstCharList.DrawItem
        If e.Index < 0 Then Exit Sub

        If MyCharacter Is Nothing Then Exit Sub

        If e.Index > lstCharList.Items.Count - 1 Then Exit Sub

        Dim Field As RefField = DirectCast(lstCharList.Items(e.Index), RefField)
        ' ActiveItem is replaced for every row painted, so it describes the most recently drawn
        ' row.
        ActiveItem = New TrackingItem
        ActiveItem.Bounds = e.Bounds
        ActiveItem.ActiveField = Field
        ActiveItem.ListIndex = e.Index

        ' The painter receives the drop target field and MakeChildBox, which links these drag
        ' visuals to the DragDrop placement rules.
        Call DrawCharacterListBoxField(MyCurrentListType, Field, _
                                            CharColLefts, CharColWidths, _
                                            ellipsisWidth, _
                                            MyCharColorProfile, _
                                            sender, e, _
                                            m_DropTargetField, MakeChildBox, _
                                            UIConfig.AllowMultiLineTraitDisplay, True)

    End Sub

#End Region 'Methods

End Class
