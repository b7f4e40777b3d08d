Option Strict Off
Option Explicit On
Imports GCA5Engine
Imports System.ComponentModel

Partial Public Class usrClassicTraitLists
    Inherits System.Windows.Forms.UserControl

#Region " Character Trait List Events"
    '========================================================================
    '========================================================================
    '  Character Section Stuff
    '========================================================================
    '========================================================================
    Public Sub ShowCharacterInfo()
        Dim thisTrait As RefField
        Dim anySelected As Boolean = False
        Dim lockedSelected As Boolean = False

        ' While PreserveSelected is set, the buttons, SelectedItems and the floater are all left
        ' exactly as they were.
        If PreserveSelected Then
            Exit Sub
        End If
        usrEditButtons.ButtonEditEnabled = False
        usrEditButtons.ButtonModifiersEnabled = False
        usrEditButtons.ButtonIncrementEnabled = False
        usrEditButtons.ButtonDecrementEnabled = False
        btnRemove.Enabled = False

        'get a list of selected GCATraits
        SelectedItems = New Collection
        For Each thisTrait In lstCharList.SelectedItems
            ' Items are keyed by CollectionKey, so each selected trait needs a distinct key;
            ' Collection.Add rejects a key it already holds.
            SelectedItems.Add(thisTrait.Data, thisTrait.Data.CollectionKey)
            anySelected = True
            ' The flag is set when any selected trait has an empty "locked" tag. The edit,
            ' modifier, step and remove buttons are enabled only in that case.
            If thisTrait.Data.TagItem("locked") = "" Then
                lockedSelected = True
            End If
        Next

        If anySelected Then
            If lockedSelected Then
                usrEditButtons.ButtonEditEnabled = True
                usrEditButtons.ButtonModifiersEnabled = True
                usrEditButtons.ButtonIncrementEnabled = True
                usrEditButtons.ButtonDecrementEnabled = True
                btnRemove.Enabled = True

                ' Update the selected items for the floater.  Note that this
                ' must be done because the floater retains its own list of selected 
                ' items in order to keep track of them.
                If frmMain.WindowsConfig.FloaterClosed = False AndAlso Not frmMain.floater Is Nothing Then
                    frmMain.floater.SetSelectedItems(GetSelectedItems)
                End If
            End If
        End If
        ' Listeners are notified even when nothing is selected or every selected trait is locked.
        RaiseEvent ItemsSelected(Me)
    End Sub

#End Region

    Public Sub ShowLibraryInfo()
        Dim thisTrait As SystemTrait
        Dim CollectionChoice As New Collection
        Dim AnySelected As Boolean = False

        btnAdd.Enabled = False
        For Each thisTrait In lstSysList.SelectedItems
            ' The key is Nothing, so items are stored unkeyed and duplicate traits cannot collide.
            CollectionChoice.Add(thisTrait, Nothing)
            AnySelected = True
        Next

        If AnySelected Then
            btnAdd.Enabled = True
            frmMain.InfoPrint(CollectionChoice)
        End If
    End Sub

#Region "Increment/Decrement, Reorder, and other Events"
    'Increments SelectedItems if there are any.
    Private Sub DoIncrement()
        Dim thisTrait As GCATrait
        If SelectedItems.Count > 0 Then
            ' The progress bar counts the selected items, and WaitOnEvents is cleared before the
            ' single display refresh that follows the loop.
            EngineConfig.WorkingStart("btnIncrement", SelectedItems.Count, "Incrementing...")
            frmMain.WaitOnEvents = True
            For Each thisTrait In SelectedItems
                thisTrait.Increment()
                EngineConfig.WorkingNextStep()
            Next
            EngineConfig.WorkingEnd()
            frmMain.WaitOnEvents = False
            frmMain.RefreshCharDisplay()
        End If
        ' The click event is raised even when no items were selected.
        RaiseEvent IncrementButtonClick(Me, New EventArgs)
    End Sub
    'Decrements SelectedItems if there are any.
    Private Sub DoDecrement()
        Dim thisTrait As GCATrait
        If SelectedItems.Count > 0 Then
            EngineConfig.WorkingStart("btnDecrement", lstCharList.SelectedItems.Count, "Decrementing...")
            frmMain.WaitOnEvents = True
            For Each thisTrait In SelectedItems
                thisTrait.Decrement()
                EngineConfig.WorkingNextStep()
            Next
            EngineConfig.WorkingEnd()
            frmMain.WaitOnEvents = False
            frmMain.RefreshCharDisplay()
        End If
        RaiseEvent DecrementButtonClick(Me, New EventArgs)
    End Sub
    'Changes the order of the list by ordinal column Col.
    Private Sub ChangeOrderBy(ByVal Col As Integer)
        ' The field name is lowercased to match the lowercase case labels below.
        Dim myCurrentFieldName As String = LCase(CharSortFields(Col))
        Dim myOrderBy As String = UIConfig.OrderBy(MyCurrentListType).ToLower
        Dim myNumStart As String = ""
        Dim myNumEnd As String = ""
        Dim NewDirection As String = ""
        Dim myFullCommand As String = ""
        Dim fn As String = ""

        ' CharSortCol carries the direction in its sign: +Col sorts ascending, -Col descending, 0
        ' means no sort. Repeated clicks on one column cycle ascending, descending, cleared.
        If CharSortCol = Col Then	'same column chosen, switch to descending...
            NewDirection = "-"
            CharSortCol = -Col
        Elseif CharSortCol = -Col Then 'remove this sort col...
            CharSortCol = 0
            myFullCommand = ""
            UIConfig.OrderByColumn(MyCurrentListType) = CharSortCol
            UIConfig.OrderBy(MyCurrentListType) = myFullCommand
            Me.Rebuild()
            Exit Sub
        Else							'new column chosen
            NewDirection = "+"
            CharSortCol = Col
        End If

        'this should take care of>
        '	level+
        '	count+	trans to level+
        '	cost+	trans to level+
        '	points+ trans to level+	
        '	weight+ trans to level+	
        '	score+ trans to level+	
        ' all other columns go to alpha sort

        Select Case myCurrentFieldName
            Case "level", "count", "cost", "points", "weight", "score"
                myNumStart = myCurrentFieldName
                NewDirection &= "#"
            Case "qty"
                myNumStart = "count"
                NewDirection &= "#"
            Case Else
                myNumStart = myCurrentFieldName
                NewDirection &= "$"
        End Select

        ' '#' marks a numeric sort and '$' an alphabetical one. For example, a first click on Qty
        ' gives "count+#,fullname+$", and a second click on Points gives "points-#,fullname+$".
        myNumEnd = myNumStart & NewDirection

        ' Every sort except one on fullname itself gets fullname ascending as a tie-breaker, so
        ' rows with equal values keep a stable alphabetical order.
        If myNumEnd.Contains("fullname") Then fn = ""
        If Not myNumEnd.Contains("fullname") Then fn = ",fullname+$"

        myFullCommand = myNumEnd & fn
        UIConfig.OrderByColumn(MyCurrentListType) = CharSortCol
        UIConfig.OrderBy(MyCurrentListType) = myFullCommand
        Me.Rebuild()

    End Sub
    'Clears any text in the search panel and hides the search panel.
    Private Sub ClearSearchBuffer()
        SearchBuffer = ""
        frmMain.StatusSearchHide()
    End Sub
    'Sets the serach buffer to the new text and shows the search panel.
    Private Sub SetSearchBuffer(ByVal NewText As String)
        SearchBuffer = NewText
        ' The search panel is shown with the current buffer text.
        frmMain.StatusSearchShow(SearchBuffer, 1)
    End Sub
#End Region

#Region "Phantom Editing (Points/Level/Qty)"

    Private Function PhantomEditStart() As Boolean
        'used to determine if we should do a phantom edit click.
        Dim phantomColID As Integer = -1
        Dim X As Integer
        Dim PhantomEditApproved As Boolean = False

        If ActiveItem Is Nothing Then
            Return False
        End If

        If ActiveItem.ActiveField.Data Is Nothing Then
            Return False
        End If

        'can we even consider this?
        If MousePoint.DownListIndex = MousePoint.UpListIndex AndAlso MousePoint.UpListIndex >= 0 Then
            For X = 0 To UBound(CharColLefts)
                If MousePoint.UpLocation.X >= CharColLefts(X) AndAlso _
                    MousePoint.UpLocation.X <= CharColLefts(X) + CharColWidths(X) Then
                    phantomColID = X
                    Exit For
                End If
            Next
        End If

        'For debug for now, I have to stop forgetting to remove it at the end.
        If lstCharList.Controls.Contains(PhantomEdit) Then lstCharList.Controls.Remove(PhantomEdit)

        If phantomColID = -1 Then
            Return False
        End If

        PhantomTrait = lstCharList.Items(MousePoint.UpListIndex).Data
        'phantomcolid is one of those magic "this is phantom-editable" values.
        PhantomEditApproved = False
        ' Only list types 9 and 10 (level or points) and 11 (qty) are editable in place, and types
        ' 9 and 10 are excluded when Maneuver is 2. The column is identified by its lowercased
        ' header text.
        Select Case ItemType
            Case 9, 10
                If PhantomTrait.Maneuver = 2 Then
                    PhantomEditApproved = False
                Else
                    Select Case CharSubHeads(phantomColID).ToLower 'not certain this is safe for cultures other than English
                        Case "level" 'level edit.
                            PhantomTagItem = "level"
                            PhantomEditApproved = True
                        Case "points" 'points edit
                            PhantomTagItem = "basepoints"
                            PhantomEditApproved = True
                    End Select
                End If
            Case 11
                Select Case CharSubHeads(phantomColID).ToLower 'qty edit
                    Case "qty"
                        PhantomTagItem = "count"
                        PhantomEditApproved = True
                End Select
        End Select

        If PhantomEditApproved Then
            'create textbox over the location and load up tagitems versions (in the case of level/quantity, since changing points require a trait "Calculate"
            PhantomCurVal = Val(PhantomTrait.TagItem(PhantomTagItem))
            If PhantomEdit IsNot Nothing Then PhantomEdit.Dispose()
            PhantomEdit = New System.Windows.Forms.TextBox
            AddHandler PhantomEdit.KeyDown, AddressOf Phantom_KeyDown
            AddHandler PhantomEdit.KeyPress, AddressOf Phantom_KeyPress
            AddHandler PhantomEdit.Leave, AddressOf Phantom_Leave
            AddHandler PhantomEdit.Validating, AddressOf Phantom_Validating
            lstCharList.Controls.Add(PhantomEdit)
            PhantomEdit.BorderStyle = BorderStyle.None
            ' The box is sized to the clicked row and the hit column and right-aligned to sit over
            ' the drawn value.
            PhantomEdit.Top = lstCharList.GetItemRectangle(MousePoint.UpListIndex).Top + 1
            PhantomEdit.Height = lstCharList.GetItemRectangle(MousePoint.UpListIndex).Height
            PhantomEdit.Left = CharColLefts(phantomColID)
            PhantomEdit.Width = CharColWidths(phantomColID)
            PhantomEdit.Text = PhantomTrait.TagItem(PhantomTagItem)
            PhantomEdit.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
            PhantomEdit.Enabled = True
            PhantomEdit.Visible = True
            PhantomEdit.Focus()
            Return True
        End If
        Return False
    End Function

    Private Sub Phantom_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        'is new Key a number?
        PhantomNonNumberEntered = False
        ' Any key that is not a top-row or keypad digit is flagged, with two exceptions: Backspace
        ' always passes, and a period or keypad decimal passes only while the text has no dot yet.
        ' A minus sign is flagged, so negative values cannot be typed.
        If (e.KeyCode < Keys.D0 OrElse e.KeyCode > Keys.D9) AndAlso _
            (e.KeyCode < Keys.NumPad0 OrElse e.KeyCode > Keys.NumPad9) Then
            If e.KeyCode = Keys.OemPeriod OrElse e.KeyCode = Keys.Decimal Then
                ' it's either dot key, or some other key...
                If Not PhantomEdit.Text.Contains(".") Then
                    Exit Sub
                Else
                    PhantomNonNumberEntered = True
                    Exit Sub
                End If
            ElseIf e.KeyCode = Keys.Back Then
                'Allow backspaces through, in case they need to delete something.
            Else
                PhantomNonNumberEntered = True
            End If
        End If

        ' Shift turns digit keys into symbols, so any key pressed with Shift held is flagged too.
        If System.Windows.Forms.Control.ModifierKeys = Keys.Shift Then
            PhantomNonNumberEntered = True
        End If

    End Sub

    Private Sub Phantom_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' KeyPress follows KeyDown for the same key, so the flag set there suppresses the
        ' character here.
        If PhantomNonNumberEntered Then
            e.Handled = True
        End If
        ' Enter moves focus back to the list, and leaving the box is what commits the value.
        If e.KeyChar = ControlChars.Cr Then
            lstCharList.Focus()
        End If

    End Sub

    Private Sub Phantom_Leave(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The box is hidden before the trait is changed, and the change may recalculate the trait.
        PhantomEdit.Hide()
        Dim NewVal As Double = Val(PhantomEdit.Text)

        If NewVal <> PhantomCurVal Then
            'need to change it!
            Select Case PhantomTagItem
                ' Points go through the BasePoints property and quantity through the "count" tag,
                ' and both need Calculate afterwards. Only "level" reaches Case Else, which uses
                ' SetScoreTo.
                Case "basepoints"
                    PhantomTrait.BasePoints = NewVal
                    PhantomTrait.Calculate()
                Case "count"
                    PhantomTrait.TagItem(PhantomTagItem) = NewVal
                    PhantomTrait.Calculate()
                Case Else
                    PhantomTrait.SetScoreTo(NewVal)
            End Select
        End If

        'and, at the end... remove it.
        If lstCharList.Controls.Contains(PhantomEdit) Then lstCharList.Controls.Remove(PhantomEdit)
        Call Me.RefreshCharList()

    End Sub

    Private Sub Phantom_Validating(ByVal sender As Object, ByVal e As CancelEventArgs)
        Dim NewVal As Double

        NewVal = Val(PhantomEdit.Text)

        If NewVal <> PhantomCurVal Then
            'need to change it!
            Select Case PhantomTagItem
                Case "basepoints"
                    PhantomTrait.BasePoints = NewVal
                    PhantomTrait.Calculate()
                Case "count"
                    PhantomTrait.TagItem(PhantomTagItem) = NewVal
                    PhantomTrait.Calculate()
                Case Else
                    PhantomTrait.SetScoreTo(NewVal)
            End Select
        End If
    End Sub

#End Region

    Private Sub popupRightClick_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles popupRightClick.Opening
        'Right Click event in lstCharList
        Dim ThisTrait As GCATrait
        Dim AnySelected As Boolean = False
        Dim AnyKeepers As Boolean = False
        Dim AnyLockedSelected As Boolean = False
        Dim AnyTemplates As Boolean = False
        Dim AnyChildrenSelected As Boolean = False
        Dim AnyParentSelected As Boolean = False


        If SelectedItems.Count > 0 Then AnySelected = True
        If Clipboard.ContainsText Then
            Dim paste As String = Clipboard.GetText
            ' Clipboard text starting with "<traits>" (in any case) keeps Paste enabled even when
            ' nothing is selected.
            If paste.ToLower.StartsWith("<traits>") Then AnyLockedSelected = True
            If paste.ToLower.StartsWith("<modifiers>") Then AnyParentSelected = True
        End If
        'disable all buttons that only apply to a single selected item in the menu...
        mnuRightClickBonuses.Enabled = True
        mnuRightClickComponent.Enabled = True
        mnuRightClickCopy.Enabled = True
        mnurightclickDelete.Enabled = True
        mnuRightClickEdit.Enabled = True
        mnuRightClickGMSheet.Enabled = True
        mnuRightClickHighlight.Enabled = True
        mnurightclickModifiers.Enabled = True
        mnuRightClickNeeds.Enabled = True
        mnuRightClickParent.Enabled = True
        mnuRightClickPaste.Enabled = True
        mnuRightClickLoadout.Enabled = True

        mnuRightClickConvertTemplate.Enabled = False
        mnuRightClickConvertTemplate.Visible = False


        If Not AnySelected Then
            mnuRightClickBonuses.Enabled = False
            mnuRightClickComponent.Enabled = False
            mnuRightClickCopy.Enabled = False
            mnurightclickDelete.Enabled = False
            mnuRightClickEdit.Enabled = False
            mnuRightClickGMSheet.Enabled = False
            mnuRightClickHighlight.Enabled = False
            mnurightclickModifiers.Enabled = False
            mnuRightClickNeedsCheckSelected.Enabled = False
            mnuRightClickParent.Enabled = False
            mnuRightClickPaste.Enabled = False
            If AnyLockedSelected Then
                mnuRightClickPaste.Enabled = True
            End If

        End If

        ' Loadouts only apply to list type 11, and the Needs menu only to types 1 through 12.
        If Not MyCurrentListType = 11 Then
            mnuRightClickLoadout.Enabled = False
        End If
        If MyCurrentListType > 0 AndAlso MyCurrentListType <= 12 Then
            mnuRightClickNeeds.Enabled = True
            mnuRightClickNeedsCheckAll.Text = "Check All " & ReturnListNameNew(MyCurrentListType)
            mnuRightClickNeedsCheckSelected.Text = "Check Selected " & ReturnListNameNew(MyCurrentListType)
        Else
            mnuRightClickNeeds.Enabled = False
        End If

        If AnySelected Then
            mnuRightClickNeedsCheckSelected.Enabled = True
        Else
            mnuRightClickNeedsCheckSelected.Enabled = False
        End If

        If AnySelected Then
            For Each ThisTrait In SelectedItems
                With ThisTrait
                    Dim tmp As String
                    'does the char have the one this one depends on?
                    If Not .TagItem("keep") = "" Then
                        ' A "keep" tag points at another item by its key, for example a keep of 42
                        ' looks up "k42". The Component menu is enabled only if that item exists
                        ' on the character.
                        tmp = String.Format("k{0}", .TagItem("keep"))
                        If Not MyCharacter.Items(tmp) Is Nothing Then
                            AnyKeepers = True
                        End If
                    End If

                    If Not ThisTrait.TagItem("pkids") = "" Then AnyTemplates = True
                    If Not .ParentKey = "" Then AnyChildrenSelected = True
                End With
                ' Once a child is found, scanning continues only until a keeper is also found.
                ' Items after that point are not checked for templates.
                If AnyChildrenSelected Then
                    If Not AnyKeepers Then
                        Continue For
                    End If
                    Exit For
                End If
            Next
        End If

        'finally, figure out whether to enable/disable the component menu
        If AnyKeepers Then
            mnuRightClickComponent.Enabled = True
        Else
            mnuRightClickComponent.Enabled = False
        End If

        If AnyChildrenSelected Then
            mnuRightClickParentRemoveFrom.Enabled = True
        Else
            mnuRightClickParentRemoveFrom.Enabled = False
        End If

        'and the templates menu
        If AnyTemplates Then
            ' Converting a template requires exactly one selected item.
            If SelectedItems.Count = 1 Then
                mnuRightClickConvertTemplate.Enabled = True
                mnuRightClickConvertTemplate.Visible = True
            End If
        End If

    End Sub


    'Events for setting up and draging
    '========================================================================
    '========================================================================
    '  Draw ComboCats items
    '========================================================================
    '========================================================================

    Private Sub comboCats_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles comboCats.DrawItem
        'Custom-draws the combo box items

        Dim bounds = e.Bounds
        Dim Left As Integer = bounds.Left
        Dim Top As Integer = bounds.Top
        Dim Width As Integer = bounds.Width
        Dim Height As Integer = bounds.Height
        Dim SubLeft As Integer = 0
        Dim SubWidth As Integer = 0
        Dim myText As String = ""
        Dim myFlag As Integer = 0
        Dim myStringFormat As New System.Drawing.StringFormat()
        Dim myStringFormatLeftTop As New System.Drawing.StringFormat()
        Dim myImage As Bitmap = Nothing
        Dim myPosition As Point
        Dim myBrush As Brush
        Dim myTextBrush As Brush
        Dim myPerCatSize As SizeF
        Dim myTextSize As SizeF
        Dim myB As Graphics
        Dim myRectF As RectangleF
        Dim myRect As Rectangle
        Dim OrdinalOffset As Integer

        myFlag = 0
        If e.Index < 0 Then
            Exit Sub
        End If
        If MyCharacter Is Nothing Then
            Exit Sub
        End If

        ' Index 0 is the "All categories" entry. Every other index draws the entry the combo lists
        ' there, with the flag of this type's category of that name in MyCats, if there is one.
        If e.Index = 0 Then
            myText = "All categories"
        Else
            myText = comboCats.Items(e.Index)
            If MyCats.Contains(MyCurrentListType & LCase(myText)) Then myFlag = MyCats.Item(MyCurrentListType & LCase(myText)).Flag
        End If

        myStringFormatLeftTop.Alignment = StringAlignment.Near
        myStringFormatLeftTop.LineAlignment = StringAlignment.Center
        myStringFormatLeftTop.FormatFlags = StringFormatFlags.NoWrap

        myStringFormat.Alignment = StringAlignment.Near
        myStringFormat.LineAlignment = StringAlignment.Center
        myStringFormat.FormatFlags = StringFormatFlags.NoWrap

        myB = e.Graphics
        e.DrawBackground()
        myTextBrush = SystemBrushes.ControlText

        myPosition = New Point(Left, Top)
        myPerCatSize = New SizeF(Width, Height)

        If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
            myTextBrush = SystemBrushes.HighlightText
            myBrush = SystemBrushes.Highlight
        Else
            myBrush = SystemBrushes.Window 'Background
        End If
        myB.FillRectangle(myBrush, New RectangleF(myPosition, myPerCatSize))

        ' Text starts 16 pixels in, which leaves room for the 16x16 flag icon.
        SubLeft = Left + 16
        SubWidth = Width - SubLeft

        myPosition = New Point(SubLeft, Top)
        myPerCatSize = New SizeF(SubWidth, Height)
        myTextSize = myB.MeasureString(myText, sender.Font)
        ' When the text is too wide, it is measured into the width left after the ellipsis, and
        ' "..." is drawn right after the cut text.
        If myTextSize.Width > SubWidth Then
            'ugh, evidently ellipses are super expensive, so I am doing my own drawing here for the width...
            myTextSize = myB.MeasureString(myText, sender.Font, SubWidth - ellipsisWidth, myStringFormatLeftTop)
            myPerCatSize = New SizeF(myTextSize.Width, Height)
            Call myB.DrawString("...", sender.Font, myTextBrush, New RectangleF(New Point(SubLeft + myPerCatSize.Width, Top), New SizeF(ellipsisWidth, Height)), myStringFormat)
        End If
        myRectF = New RectangleF(myPosition, myPerCatSize)
        myB.DrawString(myText, sender.Font, myTextBrush, myRectF, myStringFormatLeftTop)

        If myFlag > 0 Then
            ' draw the image at the leftmost edge...
            OrdinalOffset = 0
            ' This centres the 16-pixel icon vertically; for example, a 20-pixel row gives an
            ' offset of 2.
            If Height > 16 Then OrdinalOffset = (Height - 16) \ 2
            myPosition = New Point(Left, Top + OrdinalOffset)
            Select Case myFlag
                Case 1
                    myImage = New Bitmap(My.Resources.alpha_16_user_red)
                Case 2
                    myImage = New Bitmap(My.Resources.alpha_16_books)
                Case Else
                    myImage = Nothing
            End Select
            Dim attr As New System.Drawing.Imaging.ImageAttributes()
            ' The colour key makes white pixels in the icon transparent.
            attr.SetColorKey(Color.White, Color.White)
            myRect = New Rectangle(myPosition.X, myPosition.Y, myImage.Width, myImage.Height)
            myB.DrawImage(myImage, myRect, 0, 0, myImage.Width, myImage.Height, GraphicsUnit.Pixel, attr)
            attr.Dispose()
            myImage.Dispose()
        End If

        e.DrawFocusRectangle()
    End Sub

    Private Sub usrClassicTraitLists_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Call AdjustLayout()
    End Sub

    Private Sub AdjustLayout()
        Dim W As Integer
        Dim X As Integer
        lblSpacer.BackColor = Nothing
        If MyCharacter Is Nothing Then Exit Sub
        ' The warning shows whenever the character's category count for this type differs from the
        ' combined count. The labels split its width into thirds and the resync label takes the
        ' remainder, so a width of 100 gives 33, 33 and 34.
        If MyCharacter.Cats.TypeCount(ItemType) <> MyCharacter.CombinedCats.TypeCount(ItemType) Then
            pnlWarning.Show()
            W = pnlWarning.Width
            X = 0
            lblLib.Width = W \ 3
            lblChar.Width = W \ 3
            lblResync.Width = W - lblLib.Width - lblChar.Width
            X = lblLib.Height
            If lblChar.Height > X Then X = lblChar.Height
            If lblResync.Height > X Then X = lblResync.Height
            ' The panel height is set to the tallest of the three labels.
            pnlWarning.Height = X
        Else
            pnlWarning.Hide()
        End If

        If ShowFilter Then
            pnlFilter.Show()
        Else
            pnlFilter.Hide()
        End If

    End Sub


    'Library Drag and drop events
    Private Sub lstSysList_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstSysList.MouseDown
        'Event is setup for when a mouse button is pushed down in lstSysList - allows drag and drop
        'Mose Point is kept track of with MouseDownPoint hidden variable.  Mouse button flag is set with m_MouseDown

        MousePoint.DownLocation = e.Location
        ' The location and index are recorded for any mouse button, but the drag flags are set
        ' only for the left button.
        MousePoint.DownListIndex = lstSysList.IndexFromPoint(New Point(e.X, e.Y))
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            m_MouseDown = True
            m_X = e.X
            m_Y = e.Y
            m_DoNotDrag = False
        End If

    End Sub

    'Character Drag Events.
    Private Sub lstCharList_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstCharList.MouseMove
        'getting the information when the mouse button is down and moving - decides when to perform drag and drop (EASYDRAGDROP is very sensitive)
        Dim pntIndex As Integer = 0
        pntIndex = lstCharList.IndexFromPoint(New Point(e.X, e.Y))

        ' Moves outside any item return early and leave m_Dragging unchanged.
        If pntIndex < 0 Then Exit Sub
        If pntIndex > lstCharList.Items.Count - 1 Then Exit Sub

        If m_MouseDown AndAlso Not m_Dragging AndAlso Not m_Clicking AndAlso Not m_DoNotDrag Then
            ' A drag starts only while the pointer stays over the item it was pressed on. Moving
            ' to another item sets m_DoNotDrag, which blocks dragging until it is cleared again.
            If pntIndex = MousePoint.DownListIndex Then
                Dim DeltaX As Integer = MousePoint.DownLocation.X - e.X
                Dim DeltaY As Integer = MousePoint.DownLocation.Y - e.Y
                ' Easy drag starts when either axis passes the system drag size; otherwise only
                ' horizontal movement starts a drag.
                If IsEasyDrag Then
                    If Math.Abs(DeltaX) > System.Windows.Forms.SystemInformation.DragSize.Width OrElse _
                            Math.Abs(DeltaY) > System.Windows.Forms.SystemInformation.DragSize.Height Then
                        Call BeginDraggingCharList()
                        Exit Sub
                    End If
                Else
                    If Math.Abs(DeltaX) > System.Windows.Forms.SystemInformation.DragSize.Width Then
                        Call BeginDraggingCharList()
                        Exit Sub
                    End If
                End If
            Else
                m_DoNotDrag = True
            End If
        End If
        m_Dragging = False
    End Sub

    'Library Drag Events
    Private Sub BeginDraggingCharList()
        'when draggin can begin - sets initial variables then builds array and begins the drag drop procedure
        Dim thisTrait As RefField
        Dim ListItems() As RefField
        Dim ThisIndex As Integer
        ' The array is sized to the current selection, and ReDim to -1 gives an empty array when
        ' nothing is selected.
        ReDim ListItems(lstCharList.SelectedItems.Count - 1)

        ThisIndex = 0
        For Each thisTrait In lstCharList.SelectedItems
            ListItems(ThisIndex) = thisTrait
            ThisIndex += 1
        Next
        m_Dragging = True
        m_DoNotDrag = False

        ' DoDragDrop blocks until the drop ends, so the repaint below runs after the drop. Drop
        ' targets must ask for m_DragDropFormat to read the array.
        lstCharList.DoDragDrop(New System.Windows.Forms.DataObject(m_DragDropFormat, ListItems), DragDropEffects.Move)
        lstCharList.Invalidate()
    End Sub

    'System Drag Events
    Private Sub BeginDraggingSysList()
        'when dragging can begin - sets initial variables then builds array and begins drag drop procedure
        Dim thisTrait As SystemTrait
        Dim ListItems() As SystemTrait
        Dim ThisIndex As Integer
        ReDim ListItems(lstSysList.SelectedItems.Count - 1)

        ThisIndex = 0
        For Each thisTrait In lstSysList.SelectedItems
            ListItems(ThisIndex) = thisTrait
            ThisIndex += 1
        Next
        m_Dragging = True
        m_DoNotDrag = False

        ' Drop targets must ask for the format "GCA5.SystemTrait" to receive these library traits.
        lstSysList.DoDragDrop(New System.Windows.Forms.DataObject("GCA5.SystemTrait", ListItems), DragDropEffects.Move)
        lstSysList.Invalidate()
    End Sub

    'Decide if dargdrop will occur
    Private Sub DragDropHighlightCharList()
        'sets up graphics object and draw highlight slot for the purposes of drag drop in CharList

        Dim g As Graphics
        Dim Location As Point
        Dim Size As SizeF
        Dim myPen As Pen

        g = lstCharList.CreateGraphics

        Location = New Point(g.VisibleClipBounds.Left, g.VisibleClipBounds.Top)
        Size = New SizeF(g.VisibleClipBounds.Size)

        myPen = New Pen(Brushes.Black, 3)

        ' The border is drawn straight onto the control and is not kept, so the next repaint
        ' erases it. Width and height minus one keep the rectangle inside the visible area.
        g.DrawRectangle(myPen, Location.X, Location.Y, Size.Width - 1, Size.Height - 1)
        myPen.Dispose()
        g.Dispose()
    End Sub

#Region " Column&Sort "
    Private Sub ResetHeaderColumnInfo()
        'this should only be run once, during InitVariables (this means we do it the first time you change what type of item you are viewing) It should NOT be run when the library gets rebuilt or anything like that.
        'and there are a couple of small exceptions, that will show within the function.
        Dim X As Integer
        Dim ColAdjust As Integer
        Dim starter As Integer

        ' The header arrays are sized to match SysColLefts. Entries that are not assigned below
        ' stay at zero or Nothing.
        ReDim SysHeaderColLefts(UBound(SysColLefts))
        ReDim SysSubHeads(UBound(SysColLefts))

        'lstSysList has a 20-something pixel GCA5 image.  I would like to leave it there for reasons 
        '   but then make the lib columns line up with their description and so on, so no scrolling 
        '   will be needed beyond that.  Thus, HeaderColLefts(i) = ColLeftsOrig(i) - ColumnOffset
        ' Also, however, note that we should not subtack the an offset if we are the very first column.
        ColAdjust = lblLibImage.Width
        ' Columns from index 2 on are shifted left by the library image width to line up with the
        ' header labels. The first columns keep a left of zero.
        starter = 2
        For X = starter To UBound(SysHeaderColLefts)
            SysHeaderColLefts(X) = SysColLefts(X) - ColAdjust
        Next

        'headers will vary depends on MyCurrentListType; in some cases it'll be the same as the char list, others not.

        Select Case MyCurrentListType
            Case 9, 10
                SysSubHeads(1) = CharSubHeads(1) 'ummm this has nothing to do with the class name...?
            Case 11
                SysSubHeads(1) = CharSubHeads(1)
                SysSubHeads(2) = "Cost"
                SysSubHeads(3) = "Weight"
                ' With EQLC shown, LC takes column 2 and pushes Cost and Weight one column right.
                ' This assumes there are at least five system columns.
                If UIConfig.ShowLibraryEQLC Then
                    SysSubHeads(2) = "LC"
                    SysSubHeads(3) = "Cost"
                    SysSubHeads(4) = "Weight"
                End If
            Case Else
                SysSubHeads(1) = CharSubHeads(1)
                SysSubHeads(2) = "Cost"
        End Select
    End Sub

#End Region


End Class
