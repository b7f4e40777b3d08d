Public Class usrModifiersApplied
    Inherits System.Windows.Forms.UserControl


#Region "Events"
    ''' <summary>
    ''' Each selection event receives a Collection of the selected GCAModifier objects keyed by
    ''' their CollectionKey, built by GetSelectedMods, and is raised only when that collection holds
    ''' at least one item; sender is this control.
    ''' </summary>
    Public Event ItemsSelected(ByVal SelectedModifiers As Collection, ByVal sender As Object)
    Public Event Increment(ByVal SelectedModifiers As Collection, ByVal sender As Object)
    Public Event Decrement(ByVal SelectedModifiers As Collection, ByVal sender As Object)
    Public Event Edit(ByVal SelectedModifiers As Collection, ByVal sender As Object)
    Public Event Delete(ByVal SelectedModifiers As Collection, ByVal sender As Object)
    Public Event CopyMods(ByVal SelectedModifiers As Collection, ByVal sender As Object)
    ''' <summary>
    ''' PasteItems carries no selection: Ctrl+V raises it whatever is selected, even with nothing
    ''' selected.
    ''' </summary>
    Public Event PasteItems(ByVal sender As Object)
#End Region

#Region "Private Variables"
    ''' <summary>
    ''' The object whose Mods are listed; while it is Nothing the rebuild and paint paths exit early
    ''' and the empty-state label is shown.
    ''' </summary>
    Private MyOwner As GCA5Engine.IModifiableObject
    ''' <summary>
    ''' Points at Owner.Mods once an owner is set, otherwise at the empty collection SetLists
    ''' creates; it holds only top-level modifiers, and nested ones are reached through each
    ''' modifier's own Mods.
    ''' </summary>
    Private MyMods As GCA5Engine.MultiSortedModCollection
    Private MyTitle As String = ""
    ''' <summary>
    ''' Colors for every painted part; replaced with the library trait colors each time Owner is
    ''' assigned.
    ''' </summary>
    Private MyColorProfile As New GCA5Engine.BoxSettingsTraits
    Private MyBorderWidth As Integer = 2
    Private MyNoHeader As Boolean = False
    Private MyNoSubHeads As Boolean = False
    Private maxWidth As Integer = 0
    Private maxHeight As Integer = 0
    Private minColWidth As Integer = 0
    Private IconColLeft As Integer = 0
    ''' <summary>
    ''' Left edge and size of the 16-pixel icon slot at the start of a row, used for the delete
    ''' button and the empty-state icon.
    ''' </summary>
    Private IconColWidth As Integer = 16 'hard coded here
    ''' <summary>
    ''' Highest index of the column arrays, taken from UBound(CharColLefts) in RebuildDisplay; with
    ''' the four columns ResetListSizes lays out it is 3, and CreateFieldObjects uses it to reach
    ''' the rightmost column.
    ''' </summary>
    Private numCols As Integer = 0

    'MouseUp and MouseDown
    Private m2_MouseDown As Boolean = False
    Private m2_X As Integer = 0
    Private m2_Y As Integer = 0
    Private charlist_CTRLPressed As Boolean = False
    Private charlist_SHIFTPressed As Boolean = False

    'dragdrop
    Private m_MouseDown As Boolean = False
    Private m_X As Integer = 0
    Private m_Y As Integer = 0
    ''' <summary>
    ''' Set when a press lands on a row button; m_ClickingOnObject and m_ClickingOnField remember
    ''' which, so MouseUp fires the button only if the release is still inside it.
    ''' </summary>
    Private m_Clicking As Boolean = False
    Private m_ClickingOnObject As GCA5Engine.FieldObject
    Private m_ClickingOnField As GCA5Engine.RefField
    ''' <summary>
    ''' The row whose buttons are shown or were last pressed; hover, press and repaint logic compare
    ''' rows against it by IDKey.
    ''' </summary>
    Private m_ActiveField As GCA5Engine.RefField
    ''' <summary>
    ''' Set by the list's DoubleClick event, which WinForms raises before the second MouseUp, so
    ''' that MouseUp can also raise Edit.
    ''' </summary>
    Private m_DoubleClicking As Boolean = False
    ''' <summary>
    ''' The button currently drawn with its hover image, remembered so it can be restored when the
    ''' pointer moves off.
    ''' </summary>
    Private m_HilitingObject As GCA5Engine.FieldObject
    Private m_Dragging As Boolean = False
    Private m_DoNotDrag As Boolean = False
    Private m_DragDropFormat As String = ""
    ''' <summary>
    ''' When true, the next MouseDown is swallowed and the flag cleared.
    ''' </summary>
    Private m_JustEntered As Boolean = False
    Private m_DropTargetField As GCA5Engine.RefField
    Private m_DropTargetIndex As Integer = -1

    ''' <summary>
    ''' Column layout: ResetListSizes and ResetSubHeads replace these arrays with four entries,
    ''' indexes 0 to 3: left icon slot, name, value, right icon slot.
    ''' </summary>
    Private CharColWidths() As Integer = New Integer(4) {}
    Private CharColLefts() As Integer = New Integer(4) {}
    Private CharSubHeads() As String = New String(4) {}
    Private CharSortFields() As String = New String(4) {}
    ''' <summary>
    ''' Header column that gets a sort arrow; a negative value means descending order of that
    ''' column, see DrawHeaderLabel.
    ''' </summary>
    Private CharSortCol As Integer = 0
    ''' <summary>
    ''' Row height in pixels, recomputed from the list font by ResetListSizes and never below 16.
    ''' </summary>
    Private LineHeight As Integer = 16
    ''' <summary>
    ''' Width of "..." in the list font plus one pixel, kept free when a cell's text has to be cut
    ''' short.
    ''' </summary>
    Private ellipsisWidth As Integer = 0
    ''' <summary>
    ''' Every row in display order, one RefField per modifier with each nested modifier right after
    ''' its parent; rebuilt from scratch by ReBuildCharItems, and indexed by list position in the
    ''' scroll-offset calculations.
    ''' </summary>
    Private Fields As ArrayList
    ''' <summary>
    ''' The row most recently painted by lstBox_DrawItem.
    ''' </summary>
    Private ActiveItem As New TrackingItem
    ''' <summary>
    ''' List index and location of the last press and the last release; MouseDown compares the two
    ''' indexes.
    ''' </summary>
    Private MousePoint As New MouseTrack
    Private MakeChildBox As RectangleF

    ''' <summary>
    ''' Selected rows keyed by their modifier's CollectionKey; because it survives a rebuild,
    ''' UpdateCharList can reselect the same modifiers afterward.
    ''' </summary>
    Private SelectedItems As Collection = Nothing
    ''' <summary>
    ''' The same rows keyed by the RefField's own CollectionKey; GetSelectedMods and
    ''' ClearPhantomButtons walk this one.
    ''' </summary>
    Private SelectedFields As Collection = Nothing
    ''' <summary>
    ''' Characters typed so far for the prefix search in lstBox_KeyPress.
    ''' </summary>
    Private SearchBuffer As String = ""
    ''' <summary>
    ''' Set by Enter and cleared by a press, Edit or Delete; while set, ShowCharacterInfo only
    ''' re-raises ItemsSelected and leaves the selection collections as they are.
    ''' </summary>
    Private PreserveSelected As Boolean = False
    ''' <summary>
    ''' True while UpdateCharList refills the list, so the list's SelectedIndexChanged and
    ''' SizeChanged handlers ignore the changes that the refill itself causes.
    ''' </summary>
    Private Loading As Boolean = False
    Private WaitingOnChar As Boolean = True
    Private WaitingOnType As Boolean = True

    Private PhantomEdit As New TextBox
    Private PhantomNonNumberEntered As Boolean = False
    Private PhantomTrait As New GCA5Engine.GCAModifier
    Private PhantomCurVal As Double = 0
    Private PhantomTagItem As String = ""
#End Region

#Region "Public Properties"
    Public Property Owner() As GCA5Engine.IModifiableObject
        Get
            Return MyOwner
        End Get
        Set(ByVal value As GCA5Engine.IModifiableObject)
            MyOwner = value
            ' The color profile has to be in place before SetLists, because AddField reads
            ' TraitForeColor for each row's line pen and AdjustLayout exits without a profile.
            MyColorProfile = GCA5Engine.EngineConfig.SystemBoxColors.LibraryTraitColors
            SetLists()
        End Set
    End Property
    ''' <summary>
    ''' When true, AdjustLayout resizes the control to show every row, and the mouse wheel scrolls
    ''' the main form's flow panel instead of this list.
    ''' </summary>
    Public Property FixHeightToContents As Boolean = True
    ''' <summary>
    ''' When true, CreateFieldObjects gives the rows no buttons.
    ''' </summary>
    Public Property AllowInColumnEdits As Boolean = False
    ''' <summary>
    ''' When true, the name column shows Caption(False) instead of DisplayName.
    ''' </summary>
    Public Property ShowCaption As Boolean = False
    ''' <summary>
    ''' When false, the title is drawn one point larger and bold; AdjustLayout measures with the
    ''' same font so the header height matches what DrawHeaderLabel paints.
    ''' </summary>
    Public Property SubduedTitle As Boolean = True
    Public Property BorderWidth() As Integer
        Get
            Return MyBorderWidth
        End Get
        Set(ByVal value As Integer)
            MyBorderWidth = value
            ' The padding around the surface panel is the visible border; AdjustLayout paints the
            ' panel in the profile's BorderColor.
            pnlSurface.Padding = New System.Windows.Forms.Padding(MyBorderWidth)
        End Set
    End Property
    Public Property Title() As String
        Get
            Return MyTitle
        End Get
        Set(ByVal value As String)
            MyTitle = value
            AdjustLayout()
        End Set
    End Property
    Public Property NoHeader() As Boolean
        Get
            Return MyNoHeader
        End Get
        Set(ByVal value As Boolean)
            MyNoHeader = value
            AdjustLayout()
        End Set
    End Property
    Public Property NoSubheads() As Boolean
        Get
            Return MyNoSubHeads
        End Get
        Set(ByVal value As Boolean)
            MyNoSubHeads = value
            AdjustLayout()
        End Set
    End Property
#End Region

#Region "Event Handlers"
    Private Sub lblCharacterItems_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles lblCharacterItems.Paint
        ' Painting is handed to DrawHeaderLabel with this control's column layout and colors;
        ' UpdateHeader uses the same call outside Paint events.
        DrawHeaderLabel(MyTitle, CharSortCol, CharColLefts, CharColWidths, CharSubHeads, LineHeight, ellipsisWidth, MyColorProfile, lblCharacterItems, e)
    End Sub
    ''' <summary>
    ''' Paints the empty-state label: text starting after the icon slot and a disabled cross icon in
    ''' that slot, centered vertically; a 20-pixel-high label puts the 16-pixel icon (20-16)\2 = 2
    ''' pixels down.
    ''' </summary>
    Private Sub lblNothing_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles lblNothing.Paint
        Dim MyFormat As New StringFormat
        Dim myBack As Brush
        Dim curBitMap As Bitmap = Nothing
        Dim x, y, w, h As Integer
        Dim myText As String

        x = lblNothing.ClientRectangle.X
        y = lblNothing.ClientRectangle.Y
        w = lblNothing.ClientRectangle.Width
        h = lblNothing.ClientRectangle.Height
        myText = lblNothing.Text
        MyFormat.Alignment = StringAlignment.Near
        MyFormat.LineAlignment = StringAlignment.Center
        MyFormat.FormatFlags = StringFormatFlags.NoWrap

        With e.Graphics
            If MyColorProfile Is Nothing Then
                .Clear(Color.White)
                myBack = Brushes.Black
            Else
                .Clear(MyColorProfile.TraitBackColor)
                myBack = New SolidBrush(MyColorProfile.TraitForeColor)
            End If

            Dim aRect As RectangleF = New RectangleF(New Point(x + IconColWidth, y), _
                                                    New Size(w - IconColWidth, h))
            .DrawString(myText, sender.Font, myBack, aRect, MyFormat)

            Dim TextHeight As Integer = 0
            If h > 16 Then
                TextHeight = (h - 16) \ 2
            End If
            Dim DestPoint As New Point(IconColLeft, y + TextHeight)

            Dim iA As New Imaging.ImageAttributes
            ' White pixels of the icon are drawn transparent.
            iA.SetColorKey(Color.White, Color.White)

            curBitMap = New Bitmap(My.Resources.alpha_16_cross_disabled)
            .DrawImage(curBitMap, _
                New Rectangle(DestPoint.X, DestPoint.Y, curBitMap.Width, curBitMap.Height), _
                0, 0, curBitMap.Width, curBitMap.Height, _
                GraphicsUnit.Pixel, _
                iA)
        End With

    End Sub
    Private Sub lstBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstBox.Click
        ClearSearchBuffer()

    End Sub
    Private Sub lstBox_ClientSizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstBox.ClientSizeChanged
        ' Column positions depend on the client width, so any width change re-measures the columns
        ' and rebuilds every row.
        RebuildDisplay()
    End Sub
    Private Sub lstBox_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstBox.DoubleClick
        m_DoubleClicking = True
    End Sub
    Private Sub lstBox_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles lstBox.DrawItem
        ' Negative indexes and the no-owner state paint nothing.
        If e.Index < 0 Then Exit Sub
        If MyOwner Is Nothing Then Exit Sub

        Dim curField As GCA5Engine.RefField = lstBox.Items(e.Index)

        ActiveItem = New TrackingItem
        ActiveItem.Bounds = e.Bounds
        ActiveItem.ActiveField = curField
        ActiveItem.ListIndex = e.Index

        DrawListBoxField(curField, CharColLefts, CharColWidths, ellipsisWidth, MyColorProfile, sender, e, m_DropTargetField, MakeChildBox)

        ' The buttons are painted straight onto the list, so the list's own redraw of a row wipes
        ' them; when the row being drawn is the active row, the only selection, drawn selected and
        ' marked as showing buttons, the buttons are painted again on top and the one under the
        ' pointer gets its hover image back.
        If m_ActiveField IsNot Nothing AndAlso curField.IDKey = m_ActiveField.IDKey AndAlso SelectedFields.Contains(curField.CollectionKey) AndAlso SelectedFields.Count = 1 AndAlso (e.State And DrawItemState.Selected) AndAlso m_ActiveField.ObjectsDisplayed Then
            PaintJustMyObjects(m_ActiveField)
            CheckForObjectHilite()
        End If

    End Sub
    Private Sub lstBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstBox.Enter
        ClearSearchBuffer()
    End Sub
    Private Sub lstBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstBox.KeyDown
        e.Handled = False

        ' The Ctrl and Shift states are kept for KeyPress, which only sees the character, and are
        ' reset in KeyUp.
        charlist_CTRLPressed = False
        charlist_SHIFTPressed = False
        If e.Control = True Then charlist_CTRLPressed = True
        If e.Shift = True Then charlist_SHIFTPressed = True

        ' Ctrl+C and Ctrl+V reach this point because lstBox_PreviewKeyDown marks them as input
        ' keys.
        Select Case e.KeyCode
            Case Keys.C
                If e.Control = True Then
                    DoCopy()
                End If
            Case Keys.V
                If e.Control = True Then
                    RaiseEvent PasteItems(Me)
                End If
        End Select

    End Sub

    Private Sub lstBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles lstBox.KeyPress
        ' Enter sets PreserveSelected so that the selection change it brings only re-announces the
        ' selection through ItemsSelected.
        If e.KeyChar = Chr(13) Then
            e.Handled = True
            PreserveSelected = True
        End If
        ' Characters typed with Ctrl or Shift held are swallowed and end any search in progress.
        If charlist_CTRLPressed = True Then e.Handled = True
        If charlist_SHIFTPressed = True Then e.Handled = True

        If e.Handled = True Then
            ClearSearchBuffer()
            Exit Sub
        End If

        Dim CurField As GCA5Engine.RefField
        Dim CurMod As GCA5Engine.GCAModifier

        ' Each character extends the prefix, which is also shown in the main form's status area.
        SetSearchBuffer(SearchBuffer & e.KeyChar)

        For Each CurField In lstBox.Items
            CurMod = CurField.Data
            ' Matches against the lowercased DisplayName with the buffer as typed, so typing "a"
            ' then "r" selects the first row, in list order, whose name starts with "ar" in any
            ' case; that row becomes the sole selection.
            If CurMod.DisplayName.ToLower.StartsWith(SearchBuffer) Then
                lstBox.ClearSelected()
                lstBox.SelectedItem = CurField
                e.Handled = True
                Exit For
            End If
        Next

        ' With no match the buffer is dropped, so the next key starts a fresh search.
        If e.Handled = False Then ClearSearchBuffer()

    End Sub
    Private Sub lstBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstBox.KeyUp
        ' Delete, the keypad plus and minus, and the main-keyboard plus/equals and minus keys act
        ' on the whole selection, like the row buttons.
        If e.KeyCode = Keys.Delete Then
            e.Handled = True
            DoDelete()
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
    End Sub
    Private Sub lstBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstBox.Leave
        ' Leaving the list hides the row buttons of the selection.
        ClearPhantomButtons()
    End Sub
    Private Sub lstBox_MeasureItem(ByVal sender As Object, ByVal e As System.Windows.Forms.MeasureItemEventArgs) Handles lstBox.MeasureItem
        If e.Index < 0 Then Exit Sub
        If MyOwner Is Nothing Then Exit Sub

        Dim curField As GCA5Engine.RefField = lstBox.Items(e.Index)

        ' The row's height is the tallest wrapped text among its columns, and the row's RefField
        ' size is updated to match.
        e.ItemHeight = MeasureModListBoxField(curField, CharColLefts, CharColWidths, sender, e)
        curField.Size = New Size(e.ItemWidth, e.ItemHeight)
    End Sub

    ''' <summary>
    ''' A left press records the point for click and drag tracking; if it lands on one of the active
    ''' row's buttons it starts a button click instead, drawing the button pressed and clearing
    ''' m_MouseDown so MouseUp handles a button release rather than a row selection.
    ''' </summary>
    Private Sub lstBox_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstBox.MouseDown
        PreserveSelected = False
        ' A press right after m_JustEntered is set is consumed without any tracking.
        If m_JustEntered Then
            m_JustEntered = False
            Exit Sub
        End If

        MousePoint.DownLocation = e.Location

        MousePoint.DownListIndex = lstBox.IndexFromPoint(New Point(e.X, e.Y))

        If ActiveItem Is Nothing Then
            Exit Sub
        End If

        ' ActiveItem is whichever row lstBox_DrawItem painted last, which is not necessarily the
        ' row under the pointer, so a press on a row takes that row instead.
        Dim curField As GCA5Engine.RefField = ActiveItem.ActiveField
        ' ActiveItem is the row DrawItem painted last, so a press on a row takes that row instead.
        If MousePoint.DownListIndex >= 0 Then curField = lstBox.Items(MousePoint.DownListIndex)
        If curField Is Nothing Then
            Exit Sub
        End If

        m_ActiveField = curField

        Dim OffSet As Integer = 0
        If Fields IsNot Nothing Then
            If Fields.Count > 0 Then
                ' OffSet is the content top of the first visible row; subtracting it turns a
                ' button's stored content position into a client position, e.g. with row 3 at
                ' content top 48 scrolled to the top, a button stored at Top 50 is tested at
                ' client y 2.
                OffSet = Fields(lstBox.TopIndex).Top
            End If
        End If

        Dim curObject As Object

        If e.Button = Windows.Forms.MouseButtons.Left Then
            m_MouseDown = True
            m_X = e.X
            m_Y = e.Y
            m_DoNotDrag = False
            ' The buttons respond only when this press is on the same list index as the previous
            ' release; a press on another row hides the buttons and just selects that row, so the
            ' first click on a row never fires a button.
            If MousePoint.DownListIndex <> MousePoint.UpListIndex Then
                m_ActiveField.ObjectsDisplayed = False
                Exit Sub
            End If

            If curField.IDKey = m_ActiveField.IDKey Then
                If m_ActiveField.ObjectsDisplayed Then
                    'check to see if the mouse is in any of the m_ActiveField.Objects
                    For Each curObject In curField.FieldObjects
                        ' Button bounds are stored in content coordinates, so only the vertical
                        ' edges get the scroll offset.
                        If m_X >= curObject.Left AndAlso m_X <= curObject.Right AndAlso _
                           m_Y >= curObject.Top - OffSet AndAlso m_Y <= (curObject.bottom - OffSet) Then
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
    Private Sub lstBox_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstBox.MouseLeave
        ' Leaving the list restores any button drawn with its hover image.
        UnHiliteObject(m_HilitingObject)
    End Sub
    ''' <summary>
    ''' Keeps the hover image on whichever button of the active row the pointer is over, and tracks
    ''' whether a held press has moved to another row.
    ''' </summary>
    Private Sub lstBox_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstBox.MouseMove
        Dim hitIndex As Integer = 0
        hitIndex = lstBox.IndexFromPoint(New Point(e.X, e.Y))

        If hitIndex < 0 Then Exit Sub
        If hitIndex > lstBox.Items.Count - 1 Then Exit Sub

        Dim OffSet As Integer = 0
        Dim CurX As Integer
        Dim CurY As Integer
        Dim curObject As GCA5Engine.FieldObject

        If Fields IsNot Nothing Then
            If Fields.Count > 0 Then
                OffSet = Fields(lstBox.TopIndex).Top
            End If
        End If

        ' While a press not on a button is held, moving to another row sets m_DoNotDrag; on the
        ' same row, horizontal movement beyond the system drag size leaves early without updating
        ' the hover.
        If m_MouseDown = True AndAlso m_Dragging = False AndAlso m_Clicking = False AndAlso m_DoNotDrag = False Then
            If hitIndex = MousePoint.DownListIndex Then
                CurX = (MousePoint.DownLocation.X - e.X)
                CurY = (MousePoint.DownLocation.Y - e.Y)
                If Math.Abs(CurX) > SystemInformation.DragSize.Width Then
                    Exit Sub
                End If
            Else
                m_DoNotDrag = True
            End If
        End If

        m_Dragging = False
        Dim curField As GCA5Engine.RefField = lstBox.Items(hitIndex)
        If m_ActiveField IsNot Nothing Then

            ' Only the active row carries buttons, so the hover test runs only over that row.
            If curField.IDKey = m_ActiveField.IDKey Then
                If m_ActiveField.ObjectsDisplayed Then
                    For Each curObject In m_ActiveField.FieldObjects
                        If e.X >= curObject.Left AndAlso e.X <= curObject.Right AndAlso _
                           e.Y >= curObject.Top - OffSet AndAlso e.Y <= (curObject.Bottom - OffSet) Then
                            ' Going from one button straight to another restores the old one
                            ' before the new one takes the hover image.
                            If curObject.Highlighted = False Then
                                UnHiliteObject(m_HilitingObject)
                            End If
                            HiliteObject(curObject)
                            Exit Sub
                        End If
                    Next
                End If
            End If
        End If
        ' The pointer is over no button, so any hovered button is restored.
        UnHiliteObject(m_HilitingObject)

    End Sub
    Private Sub lstBox_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstBox.MouseUp
        'some mousemove dragging stuff here

        If (m_Dragging) Then
            m_MouseDown = False
            m_Dragging = False
        End If

        MousePoint.UpLocation = e.Location

        ' The release index is kept for the next MouseDown's same-row check.
        MousePoint.UpListIndex = lstBox.IndexFromPoint(New Point(e.X, e.Y))

        If ActiveItem Is Nothing Then
            Exit Sub
        End If

        Dim curField As GCA5Engine.RefField = ActiveItem.ActiveField
        If curField Is Nothing Then
            Exit Sub
        End If

        Dim OffSet As Integer = 0
        If Fields IsNot Nothing Then
            If Fields.Count > 0 Then
                OffSet = Fields(lstBox.TopIndex).Top
            End If
        End If

        ' A button fires only when the release is still inside the button that was pressed; either
        ' way the click state is reset and the release raises no selection event.
        If m_Clicking = True Then
            If e.X >= m_ClickingOnObject.Left And e.X <= m_ClickingOnObject.Right AndAlso _
               e.Y >= (m_ClickingOnObject.Top - OffSet) And e.Y <= (m_ClickingOnObject.Bottom - OffSet) Then
                ObjectClicked()
            End If
            m_Clicking = False
            m_ClickingOnField = Nothing
            m_ClickingOnObject = Nothing
            m_DoubleClicking = False
            Exit Sub
        End If

        ' An ordinary press and release raises ItemsSelected for the selection, and when
        ' DoubleClick fired before this release it raises Edit as well.
        If m_MouseDown = True AndAlso SelectedItems.Count > 0 Then
            DoSelected()
            If m_DoubleClicking = True Then
                DoEdit()
                m_DoubleClicking = False
            End If
        End If
        m_DoNotDrag = False
        m_MouseDown = False

    End Sub
    Private Sub lstBox_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstBox.MouseWheel
        ' When the control sizes itself to its rows the list has nothing to scroll, so the wheel
        ' scrolls the main form's unified flow panel; one notch away from the user (Delta 120)
        ' gives -(120/120)*7*16 = -112, moving the view 112 pixels up, clamped to the scrollbar
        ' range.
        If FixHeightToContents Then
            With frmMain.flowUnified
                .SuspendLayout()

                Dim NewValue As Integer
                NewValue = -(e.Delta / 120) * 7 * 16

                Dim CurMin As Integer
                Dim CurMax As Integer
                Dim CurHorz As Integer
                Dim CurVert As Integer

                CurMin = .VerticalScroll.Minimum
                CurMax = .VerticalScroll.Maximum
                CurHorz = .HorizontalScroll.Value
                CurVert = .VerticalScroll.Value

                CurVert += NewValue
                If CurVert > CurMax Then CurVert = CurMax
                If CurVert < CurMin Then CurVert = CurMin

                ' AutoScrollPosition is set with positive coordinates while VerticalScroll.Value
                ' is read back, so CurHorz and CurVert go in as read.
                .AutoScrollPosition = New Point(CurHorz, CurVert)

                .ResumeLayout()
            End With
        End If
    End Sub
    Private Sub lstBox_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles lstBox.PreviewKeyDown
        ' Only Ctrl+C and Ctrl+V are marked as input keys, letting them reach lstBox_KeyDown.
        e.IsInputKey = False
        Select Case e.KeyCode
            Case Keys.C, Keys.V
                If e.Control = True Then
                    e.IsInputKey = True
                End If
        End Select
    End Sub
    Private Sub lstBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstBox.SelectedIndexChanged
        ' Selection changes made by UpdateCharList's refill are ignored; it calls
        ' ShowCharacterInfo once itself.
        If Loading = True Then Exit Sub
        ShowCharacterInfo()
    End Sub
    Private Sub lstBox_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstBox.SizeChanged
        If Loading = True Then Exit Sub
        RebuildDisplay()
    End Sub

    Private Sub usrModifiersApplied_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        ' Resizing the whole control drops the stored selection, so the rebuild that follows the
        ' list's resize reselects nothing.
        ClearSelectedItems()
    End Sub
#End Region

#Region "Private Methods"
    ''' <summary>
    ''' Replaces the modifier source and both selection collections and clears the list selection,
    ''' then rebuilds; with no owner the rebuild only updates the header and layout.
    ''' </summary>
    Private Sub SetLists()
        MyMods = New GCA5Engine.MultiSortedModCollection
        SelectedItems = New Collection
        SelectedFields = New Collection
        lstBox.SelectedItems.Clear()

        If MyOwner IsNot Nothing Then
            MyMods = MyOwner.Mods
        End If
        RebuildDisplay()

    End Sub

    ''' <summary>
    ''' Re-measures columns and row height for the current font and width, then rebuilds every row;
    ''' the column arrays have to be filled first because the header and the button positions come
    ''' from them.
    ''' </summary>
    Private Sub RebuildDisplay()
        lstBox.DrawMode = DrawMode.OwnerDrawFixed
        ResetListSizes(LineHeight, CharColLefts, CharColWidths, ellipsisWidth, lstBox)
        lstBox.ItemHeight = LineHeight
        maxWidth = lstBox.ClientSize.Width
        numCols = UBound(CharColLefts)

        ResetSubHeads(CharSubHeads, CharSortFields, lstBox)
        ReBuildCharItems()
    End Sub
    ''' <summary>
    ''' The order matters: CreateFields fills Fields, UpdateCharList gives each row its Top and
    ''' loads the list, AdjustLayout sizes the control to the row count, and CreateFieldObjects
    ''' places buttons relative to each row's Top, which must already be set.
    ''' </summary>
    Public Sub ReBuildCharItems()
        Fields = New ArrayList

        If MyOwner Is Nothing Then
            UpdateHeader()
            AdjustLayout()
            Exit Sub
        End If

        CreateFields()
        UpdateCharList()
        AdjustLayout()
        CreateFieldObjects()
    End Sub
    Private Sub UpdateCharList()
        Dim CurField As GCA5Engine.RefField
        Dim NewTop As Integer = 0
        Dim cnt As Integer
        Dim CurMod As GCA5Engine.GCAModifier
        ' Loading keeps the Clear, Add and SetSelected calls below from triggering the list
        ' handlers.
        Loading = True
        lstBox.BeginUpdate()
        lstBox.Items.Clear()

        ' Rows are stacked at LineHeight each: with 16, row 0 spans 0 to 16, row 1 spans 16 to 32,
        ' row 2 spans 32 to 48.
        For cnt = 0 To Fields.Count - 1
            CurField = Fields(cnt)
            CurField.Top = NewTop
            CurField.Height = LineHeight
            lstBox.Items.Add(CurField)
            CurField.Bottom = CurField.Top + CurField.Height
            NewTop += CurField.Height
        Next
        AdjustLayout()
        For cnt = 0 To Fields.Count - 1
            CurField = Fields(cnt)
            CurMod = Fields(cnt).data

            ' Rows whose modifier was selected before the rebuild are selected again, matched by
            ' the modifier's CollectionKey.
            If SelectedItems.Contains(CurMod.CollectionKey) Then
                lstBox.SetSelected(cnt, True)
            End If
        Next

        lstBox.EndUpdate()
        Loading = False
        ' ShowCharacterInfo runs once here, after Loading is cleared, only if the reselection
        ' found anything.
        If lstBox.SelectedItems.Count > 0 Then
            ShowCharacterInfo()

        End If

    End Sub
    ''' <summary>
    ''' Gives both selection collections fresh empty instances; the list box's own selection is not
    ''' touched.
    ''' </summary>
    Public Sub ClearSelectedItems()
        SelectedItems = New Collection
        SelectedFields = New Collection
    End Sub
    ''' <summary>
    ''' Rebuilds SelectedItems and SelectedFields from the list box selection, skipping rows whose
    ''' modifier IDKey is 0 and any modifier already taken; buttons are shown only when exactly one
    ''' row ends up selected and at least one selected row has no "locked" tag, which with one row
    ''' means that row is unlocked.
    ''' </summary>
    Public Sub ShowCharacterInfo()
        Dim CurField As GCA5Engine.RefField
        Dim anyGood As Boolean = False
        Dim oneAccepted As Boolean = False

        ' After Enter the selection is kept as it is and only re-announced.
        If PreserveSelected = True Then
            DoSelected()
            Exit Sub
        End If

        ' The previous buttons are erased before the collections are replaced, because
        ' ClearPhantomButtons walks SelectedFields.
        ClearPhantomButtons()
        ClearSelectedItems()

        For Each CurField In lstBox.SelectedItems
            If CurField.Data.IDKey = 0 Then Continue For
            If SelectedItems.Contains(CurField.Data.CollectionKey) Then Continue For

            SelectedFields.Add(CurField, CurField.CollectionKey)
            SelectedItems.Add(CurField, CurField.Data.CollectionKey)
            anyGood = True
            If CurField.Data.TagItem("locked") = "" Then oneAccepted = True

        Next

        If anyGood = True Then
            If oneAccepted = True Then
                'make sure there's just one set, since that's all we currently support
                If SelectedFields.Count = 1 Then
                    m_ActiveField = SelectedFields.Item(1)
                    PaintJustMyObjects(m_ActiveField)
                End If
            End If
        End If


    End Sub

    ''' <summary>
    ''' Flattens the modifier tree into Fields, then walks the rows bottom up to set
    ''' OutsideComponentLinesToDraw, a bit mask in which bit L means the vertical connector at depth
    ''' L passes through the row because another row at that depth follows further down.
    ''' </summary>
    Private Sub CreateFields()
        Dim pos As Integer
        Dim CurField As GCA5Engine.RefField
        Dim LastDeep As Integer
        Dim Outsides As Integer

        Dim SubAlt As Boolean = True
        Dim csKey As String = ""

        Dim cnt As Integer
        Dim MyMod As GCA5Engine.GCAModifier

        pos = 0
        LastDeep = 0

        Outsides = 0

        For cnt = 1 To MyMods.Count
            MyMod = MyMods.Item(cnt)
            AddField(MyMod, 0)
        Next

        ' With no modifiers there is nothing to mark, and Fields(Fields.Count - 1) below would
        ' fail on an empty list.
        If Fields.Count = 0 Then Exit Sub

        LastDeep = 0
        Outsides = 0
        ' The walk starts from the last row's depth, with only that depth's bit set.
        LastDeep = Fields.Item(Fields.Count - 1).IsComponent
        Outsides = Math.Pow(2, LastDeep)

        ' Example with depths 0,1,2,1 top to bottom: the last row gets 2; the depth-2 row gets 2
        ' Or 4 = 6; the next depth-1 row gets (6 Xor 4) Or 2 = 2; the top row gets (2 Xor 2) Or 1
        ' = 1, so the depth-2 row draws the depth-1 line through itself.
        For pos = Fields.Count - 1 To 0 Step -1
            CurField = Fields(pos)

            ' Going deeper, the row inherits the mask of the row below it plus its own depth bit.
            If CurField.IsComponent > LastDeep Then
                LastDeep = CurField.IsComponent
                'if the next field is lower and the next field is not lower than a field before that one
                If pos + 1 < Fields.Count Then
                    Outsides = Fields.Item(pos + 1).OutsideComponentLinesToDraw Or Math.Pow(2, CurField.IsComponent)
                End If
            ElseIf CurField.IsComponent < LastDeep Then
                Outsides = Outsides Xor Math.Pow(2, LastDeep)
                LastDeep = CurField.IsComponent
                Outsides = Outsides Or Math.Pow(2, LastDeep)
            End If
            CurField.OutsideComponentLinesToDraw = Outsides
        Next

    End Sub
    ''' <summary>
    ''' Adds the row and then, recursively, its children right after it, so Fields lists parents
    ''' before children, depth first; IDKey is the row's 1-based position in Fields, IsComponent its
    ''' nesting depth with 0 for top level, and the last child of each parent is flagged so its
    ''' connector stops halfway down the row.
    ''' </summary>
    Private Sub AddField(ByVal curItem As GCA5Engine.GCAModifier, Optional ByVal SubComponentLevel As Integer = 0, Optional ByVal IsLastComponent As Boolean = False, Optional ByVal ParentField As GCA5Engine.RefField = Nothing)
        Dim ChildField As GCA5Engine.GCAModifier

        Dim curField As New GCA5Engine.RefField
        curField.Data = curItem
        ' Each row holds its own pen in the trait fore color; DrawFlagIcons draws the connector
        ' lines with it.
        curField.LinePen = New Pen(MyColorProfile.TraitForeColor)

        Fields.Add(curField)
        curField.IDKey = Fields.Count
        curField.IsComponent = SubComponentLevel

        If SubComponentLevel > 0 Then
            curField.ComponentParent = ParentField
            curField.IsLastComponent = IsLastComponent
        End If

        Dim cntField As Integer
        If curItem.Mods.Count > 0 Then
            For cntField = 1 To curItem.Mods.Count
                ChildField = curItem.Mods.Item(cntField)
                AddField(ChildField, SubComponentLevel + 1, cntField = curItem.Mods.Count, curField)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Redraws a button with its normal image and forgets it as the hovered one; RenderY carries
    ''' the horizontal position and RenderX the vertical one, converted to client coordinates by
    ''' subtracting the top of the row at TopIndex, so Fields needs a row at that index.
    ''' </summary>
    Private Sub UnHiliteObject(ByVal curObject As GCA5Engine.FieldObject)
        If curObject Is Nothing Then Exit Sub

        Dim RenderX As Integer = 0
        Dim RenderY As Integer = 0
        Dim RenderW As Integer = 0
        Dim RenderH As Integer = 0

        curObject.Highlighted = False
        m_HilitingObject = Nothing

        Dim curGraphics As Graphics
        curGraphics = lstBox.CreateGraphics

        RenderY = curObject.Left
        RenderW = curObject.Width
        RenderH = curObject.Height

        RenderX = curObject.Top - (Fields(lstBox.TopIndex).Top)

        Dim curBitMap As Bitmap
        Select Case curObject.ObjectType
            Case GCA5Engine.FOType.Del
                curBitMap = New Bitmap(My.Resources.list_btn_16_delete)
            Case GCA5Engine.FOType.Editor
                curBitMap = New Bitmap(My.Resources.list_btn_16_edit)
            Case GCA5Engine.FOType.Minus
                curBitMap = New Bitmap(My.Resources.list_btn_16_minus)
            Case Else
                curBitMap = New Bitmap(My.Resources.list_btn_16_plus)
        End Select

        Dim iA As New Imaging.ImageAttributes
        ' Fuchsia pixels of the button images are drawn transparent.
        iA.SetColorKey(Color.Fuchsia, Color.Fuchsia)

        curGraphics.DrawImage(curBitMap, _
            New Rectangle(RenderY, RenderX, curBitMap.Width, curBitMap.Height), _
            0, 0, curBitMap.Width, curBitMap.Height, _
            GraphicsUnit.Pixel, _
            iA)

        curGraphics.Dispose()
    End Sub
    ''' <summary>
    ''' Draws a button with its hover image and remembers it in m_HilitingObject so UnHiliteObject
    ''' can restore it later.
    ''' </summary>
    Private Sub HiliteObject(ByVal curObject As GCA5Engine.FieldObject)
        Dim RenderX As Integer = 0
        Dim RenderY As Integer = 0
        Dim RenderW As Integer = 0
        Dim RenderH As Integer = 0

        curObject.Highlighted = True
        m_HilitingObject = curObject

        Dim curGraphics As Graphics
        curGraphics = lstBox.CreateGraphics

        RenderY = curObject.Left
        RenderW = curObject.Width
        RenderH = curObject.Height

        RenderX = curObject.Top - (Fields(lstBox.TopIndex).Top)

        Dim curBitMap As Bitmap
        Select Case curObject.ObjectType
            Case GCA5Engine.FOType.Del
                curBitMap = New Bitmap(My.Resources.list_btn_16_delete_hi)
            Case GCA5Engine.FOType.Editor
                curBitMap = New Bitmap(My.Resources.list_btn_16_edit_hi)
            Case GCA5Engine.FOType.Minus
                curBitMap = New Bitmap(My.Resources.list_btn_16_minus_hi)
            Case Else
                curBitMap = New Bitmap(My.Resources.list_btn_16_plus_hi)
        End Select

        Dim iA As New Imaging.ImageAttributes
        iA.SetColorKey(Color.Fuchsia, Color.Fuchsia)

        curGraphics.DrawImage(curBitMap, _
            New Rectangle(RenderY, RenderX, curBitMap.Width, curBitMap.Height), _
            0, 0, curBitMap.Width, curBitMap.Height, _
            GraphicsUnit.Pixel, _
            iA)

        curGraphics.Dispose()

    End Sub
    ''' <summary>
    ''' Draws a button with its pressed image while the mouse is held on it; the Highlighted flag is
    ''' left unchanged.
    ''' </summary>
    Private Sub DepressObject(ByVal curObject As GCA5Engine.FieldObject)
        Dim RenderX As Integer = 0
        Dim RenderY As Integer = 0
        Dim RenderW As Integer = 0
        Dim RenderH As Integer = 0

        Dim curGraphics As Graphics
        curGraphics = lstBox.CreateGraphics

        RenderY = curObject.Left
        RenderW = curObject.Width
        RenderH = curObject.Height

        RenderX = curObject.Top - (Fields(lstBox.TopIndex).Top)

        Dim curBitMap As Bitmap
        Select Case curObject.ObjectType
            Case GCA5Engine.FOType.Del
                curBitMap = New Bitmap(My.Resources.list_btn_16_delete_hi_pressed)
            Case GCA5Engine.FOType.Editor
                curBitMap = New Bitmap(My.Resources.list_btn_16_edit_hi_pressed)
            Case GCA5Engine.FOType.Minus
                curBitMap = New Bitmap(My.Resources.list_btn_16_minus_hi_pressed)
            Case Else
                curBitMap = New Bitmap(My.Resources.list_btn_16_plus_hi_pressed)
        End Select

        Dim iA As New Imaging.ImageAttributes
        iA.SetColorKey(Color.Fuchsia, Color.Fuchsia)

        curGraphics.DrawImage(curBitMap, _
            New Rectangle(RenderY, RenderX, curBitMap.Width, curBitMap.Height), _
            0, 0, curBitMap.Width, curBitMap.Height, _
            GraphicsUnit.Pixel, _
            iA)

        curGraphics.Dispose()

    End Sub
    ''' <summary>
    ''' On release the pointer is still over the button, so it goes back to the hover image rather
    ''' than the normal one.
    ''' </summary>
    Private Sub UnDepressObject(ByVal curObject As GCA5Engine.FieldObject)
        Dim RenderX As Integer = 0
        Dim RenderY As Integer = 0
        Dim RenderW As Integer = 0
        Dim RenderH As Integer = 0

        Dim curGraphics As Graphics
        curGraphics = lstBox.CreateGraphics

        RenderY = curObject.Left
        RenderW = curObject.Width
        RenderH = curObject.Height

        RenderX = curObject.Top - (Fields(lstBox.TopIndex).Top)

        Dim curBitMap As Bitmap
        Select Case curObject.ObjectType
            Case GCA5Engine.FOType.Del
                curBitMap = New Bitmap(My.Resources.list_btn_16_delete_hi)
            Case GCA5Engine.FOType.Editor
                curBitMap = New Bitmap(My.Resources.list_btn_16_edit_hi)
            Case GCA5Engine.FOType.Minus
                curBitMap = New Bitmap(My.Resources.list_btn_16_minus_hi)
            Case Else
                curBitMap = New Bitmap(My.Resources.list_btn_16_plus_hi)
        End Select

        Dim iA As New Imaging.ImageAttributes
        iA.SetColorKey(Color.Fuchsia, Color.Fuchsia)

        curGraphics.DrawImage(curBitMap, _
            New Rectangle(RenderY, RenderX, curBitMap.Width, curBitMap.Height), _
            0, 0, curBitMap.Width, curBitMap.Height, _
            GraphicsUnit.Pixel, _
            iA)
        curGraphics.Dispose()
    End Sub
    ''' <summary>
    ''' Run after a row repaint to give the button under the pointer its hover image again; with no
    ''' mouse event at hand it converts the screen MousePosition to list client coordinates.
    ''' </summary>
    Private Sub CheckForObjectHilite()
        Dim CurField As GCA5Engine.RefField
        Dim CurIndex As Integer = 0
        Dim Offset As Integer = 0
        If Fields IsNot Nothing Then
            If Fields.Count > 0 Then
                Offset = Fields(lstBox.TopIndex).Top
            End If
        End If

        Dim MousePos As Point = lstBox.PointToClient(MousePosition)
        CurIndex = lstBox.IndexFromPoint(MousePos)
        If CurIndex >= 0 AndAlso CurIndex < lstBox.Items.Count Then
            CurField = lstBox.Items(CurIndex)
            If m_ActiveField IsNot Nothing AndAlso CurField.IDKey = m_ActiveField.IDKey Then
                If m_ActiveField.ObjectsDisplayed = True Then
                    If m_ActiveField.FieldObjects Is Nothing Then Exit Sub

                    Dim fo As GCA5Engine.FieldObject
                    For Each fo In m_ActiveField.FieldObjects
                        If MousePos.X >= fo.Left AndAlso MousePos.X <= fo.Right AndAlso _
                           MousePos.Y >= (fo.Top - Offset) AndAlso MousePos.Y <= (fo.Bottom - Offset) Then
                            If fo.Highlighted = False Then UnHiliteObject(m_HilitingObject)
                            HiliteObject(fo)
                            Exit Sub
                        End If
                    Next

                End If
            End If
        End If

    End Sub
    Private Sub ObjectClicked()
        ' A click whose row no longer shows buttons does nothing.
        If m_ActiveField.ObjectsDisplayed = False Then Exit Sub

        UnDepressObject(m_ClickingOnObject)

        Dim curMod As GCA5Engine.GCAModifier = m_ClickingOnField.Data

        ' Each action goes through the Do methods, which work on SelectedFields rather than on
        ' m_ClickingOnField alone.
        Select Case m_ClickingOnObject.ObjectType
            Case GCA5Engine.FOType.Del
                DoDelete()
            Case GCA5Engine.FOType.Editor
                DoEdit()
            Case GCA5Engine.FOType.Minus
                DoDecrement()
            Case GCA5Engine.FOType.Plus
                DoIncrement()
        End Select

    End Sub
    ''' <summary>
    ''' Marks the row as showing buttons and draws each button with its normal image directly on the
    ''' list; nothing of this drawing persists, which is why lstBox_DrawItem calls this again
    ''' whenever the row is repainted.
    ''' </summary>
    Private Sub PaintJustMyObjects(ByVal curField As GCA5Engine.RefField)
        Dim curObject As GCA5Engine.FieldObject
        Dim RenderX As Integer = 0
        Dim RenderY As Integer = 0
        Dim RenderW As Integer = 0

        curField.ObjectsDisplayed = True

        Dim curGraphics As Graphics
        curGraphics = lstBox.CreateGraphics

        If curField.FieldObjects Is Nothing = False AndAlso curField.FieldObjects.Count > 0 Then
            For Each curObject In curField.FieldObjects
                RenderY = curObject.Left
                RenderW = curObject.Width

                RenderX = curObject.Top - (Fields(lstBox.TopIndex).Top)

                Dim curBitMap As Bitmap

                Select Case curObject.ObjectType
                    Case GCA5Engine.FOType.Del
                        curBitMap = New Bitmap(My.Resources.list_btn_16_delete)
                    Case GCA5Engine.FOType.Editor
                        curBitMap = New Bitmap(My.Resources.list_btn_16_edit)
                    Case GCA5Engine.FOType.Minus
                        curBitMap = New Bitmap(My.Resources.list_btn_16_minus)
                    Case Else
                        curBitMap = New Bitmap(My.Resources.list_btn_16_plus)
                End Select

                Dim iA As New Imaging.ImageAttributes
                iA.SetColorKey(Color.Fuchsia, Color.Fuchsia)

                curGraphics.DrawImage(curBitMap, _
                        New Rectangle(RenderY, RenderX, curBitMap.Width, curBitMap.Height), _
                        0, 0, curBitMap.Width, curBitMap.Height, _
                        GraphicsUnit.Pixel, _
                        iA)
            Next
        End If
        curGraphics.Dispose()
    End Sub
    ''' <summary>
    ''' Clears the buttons-shown flag of every selected row and of the active row, and invalidates
    ''' each selected row's band (content Top minus the first visible row's Top) so the list
    ''' repaints it without buttons.
    ''' </summary>
    Private Sub ClearPhantomButtons()
        m_HilitingObject = Nothing
        Dim Offset As Integer = 0
        If Fields IsNot Nothing Then
            If Fields.Count > 0 Then
                Offset = Fields(lstBox.TopIndex).Top
            End If
        End If

        Dim curField As GCA5Engine.RefField

        For Each curField In SelectedFields
            curField.ObjectsDisplayed = False
            lstBox.Invalidate(New Rectangle(0, curField.Top - Offset, maxWidth, curField.Bottom - curField.Top))
        Next
        If m_ActiveField Is Nothing Then Exit Sub

        m_ActiveField.ObjectsDisplayed = False
    End Sub
    ''' <summary>
    ''' Sets the header caption of each column; columns 0 and 3 are icon slots with no caption, and
    ''' only the SubHeads array is resized.
    ''' </summary>
    Public Sub ResetSubHeads(ByRef SubHeads() As String, ByRef SortFields() As String, ByVal sender As Object)

        Dim cnt As Integer

        cnt = 3
        ReDim SubHeads(cnt)

        SubHeads(0) = ""
        SubHeads(1) = "Modifier"
        SubHeads(2) = "Cost"
        SubHeads(3) = ""
    End Sub
    ''' <summary>
    ''' Lays out four columns from the list's client width and font: 16-pixel icon slots at both
    ''' ends, the value column wide enough for the sample text "$500,000.00" against the right slot,
    ''' and the name column taking what is left; with width 300 and a 70-pixel sample, column 0 is
    ''' at 0, column 3 at 284, column 2 at 214 with width 70, and column 1 at 16 with width 198.
    ''' </summary>
    Private Sub ResetListSizes(ByRef LineHeight As Integer, ByRef ColLefts() As Integer, ByRef ColWidths() As Integer, ByRef ellipsisWidth As Integer, ByVal sender As Object)
        'here we're going to set some default values for some of the boxes we draw
        'first thing first, we're going to need the width of some things that aren't
        'going to change.  first, lets set things that don't change that much at all            
        'i'm going to abbreviate building this code by writing FnG as a var to point 
        'at my graphics object.

        Dim FirstColLeft As Integer = 0 'this one is hardcoded
        Dim FirstColWidth As Integer = 16 'hardcoded

        Dim FnG As Graphics = sender.CreateGraphics
        Dim TotalWidth As Integer = sender.ClientSize.Width
        Dim TextSize As SizeF = FnG.MeasureString("...", sender.Font)
        ' The extra pixel keeps the ellipsis from being clipped after rounding down.
        ellipsisWidth = Int(TextSize.Width) + 1

        'value
        Dim ValueWidth As Integer
        TextSize = FnG.MeasureString("10+/20+/+", sender.Font, TotalWidth, StringFormat.GenericDefault)
        ValueWidth = TextSize.Width

        'cost
        Dim CostWidth As Integer
        TextSize = FnG.MeasureString("$500,000.00", sender.Font, TotalWidth, StringFormat.GenericDefault)
        CostWidth = TextSize.Width

        ' The row height comes from the height of the cost sample text, never below 16 so the
        ' 16-pixel icons fit.
        LineHeight = Int(TextSize.Height) + 1
        If LineHeight < 16 Then LineHeight = 16

        Dim SignWidth As Integer
        TextSize = FnG.MeasureString("99.99", sender.Font, TotalWidth, StringFormat.GenericDefault)
        SignWidth = CInt(Int(TextSize.Width))

        Dim numCols As Integer = 0
        numCols = 3

        ReDim ColLefts(numCols)
        ReDim ColWidths(numCols)

        'lets start at the edge...
        ColLefts(0) = FirstColLeft
        ColWidths(0) = FirstColWidth
        ColLefts(3) = TotalWidth - FirstColWidth
        ColWidths(3) = FirstColWidth

        'go backwards to start with
        'colname
        ColLefts(2) = ColLefts(3) - CostWidth
        ColWidths(2) = CostWidth

        ColLefts(1) = ColLefts(0) + ColWidths(0)
        ColWidths(1) = ColLefts(2) - ColLefts(1)

        FnG.Dispose()
    End Sub
    ''' <summary>
    ''' Paints the header at once, outside a Paint event, by wrapping a Graphics from CreateGraphics
    ''' in PaintEventArgs; does nothing with no owner or with the header switched off.
    ''' </summary>
    Private Sub UpdateHeader()
        If MyOwner Is Nothing Then
            Exit Sub
        End If
        If NoHeader = True Then Exit Sub

        Dim ee As PaintEventArgs
        ee = New PaintEventArgs(lblCharacterItems.CreateGraphics, New Rectangle(lblCharacterItems.Location, lblCharacterItems.Size))

        DrawHeaderLabel(MyTitle, CharSortCol, CharColLefts, CharColWidths, CharSubHeads, LineHeight, ellipsisWidth, MyColorProfile, lblCharacterItems, ee)
        ee.Graphics.Dispose()
    End Sub
    ''' <summary>
    ''' Sets the header height, the visible list or empty label, and, when the control sizes to its
    ''' contents, the heights of the list and the control.
    ''' </summary>
    Private Sub AdjustLayout()
        If MyColorProfile Is Nothing Then Exit Sub

        Dim CalcHeight As Integer = 0
        pnlSurface.BackColor = MyColorProfile.BorderColor
        btnOptions.Size = New Size(16, LineHeight)
        btnOptions.Location = New Point(pnlTop.Width - 16, lblCharacterItems.Top)

        Dim CaptionHeight As Integer = 0
        Dim g As Graphics = lblCharacterItems.CreateGraphics

        If MyNoHeader = True Then
            pnlTop.Height = 0
        Else
            Dim mFont As Font
            If SubduedTitle Then
                mFont = Me.Font
            Else
                mFont = New Font(Me.Font.FontFamily, Me.Font.Size + 1, FontStyle.Bold)
            End If

            ' Header height is the title height plus 1, plus a subhead row of LineHeight plus 1; a
            ' 15-pixel title with LineHeight 16 gives 33, or 16 without subheads.
            CaptionHeight = g.MeasureString(MyTitle, mFont).Height
            If NoSubheads = True Then 'typically when aligned
                pnlTop.Height = CaptionHeight + 1
            Else
                pnlTop.Height = CaptionHeight + 1 + LineHeight + 1
            End If

            UpdateHeader()
        End If

        ' Bounds height minus client height is the list's border thickness; five rows of 16 with a
        ' 4-pixel border give 84, and the control's client height becomes the list's top plus 84
        ' plus the bottom padding.
        CalcHeight = lstBox.Bounds.Height - lstBox.ClientSize.Height
        If Fields.Count > 0 Then
            'this block is here for now since it seems as if the listbox lacks this property.
            CalcHeight += (LineHeight * Fields.Count)
            ' Scrolling back to the first row keeps Fields(TopIndex).Top at 0, which the hit tests
            ' subtract.
            lstBox.TopIndex = 0
            lstBox.Show()
            lblNothing.Hide()

            If FixHeightToContents Then
                lstBox.Height = CalcHeight
                Me.ClientSize = New Size(Me.ClientSize.Width, (lstBox.Top + CalcHeight + pnlSurface.Padding.Bottom))
            End If

        Else
            ' With no rows the control keeps room for the header and one line, and the empty-state
            ' label fills it.
            CalcHeight = pnlTop.Height + LineHeight
            If FixHeightToContents Then
                Me.ClientSize = New Size(Me.ClientSize.Width, (CalcHeight + pnlSurface.Padding.Vertical))
            End If

            lblNothing.Dock = DockStyle.Fill
            lblNothing.Text = "No modifiers to display."
            lblNothing.Show()
            lstBox.Hide()
        End If
        g.Dispose()
    End Sub
    ''' <summary>
    ''' Lays out each row's buttons in content coordinates at the row's Top plus (row height -
    ''' 16)\2. With the column example from ResetListSizes, xMiddle is 214 - 16 = 198, so minus sits
    ''' at 182 and plus at 198, the editor at 284 + 16 - 16 = 284 in the right icon slot, and delete
    ''' at 0 in the left slot.
    ''' </summary>
    Private Sub CreateFieldObjects()

        Dim AltColor As Boolean = False
        Dim cnt As Integer

        Dim CurField As GCA5Engine.RefField
        Dim CurMod As GCA5Engine.GCAModifier
        Dim CurObject As GCA5Engine.FieldObject

        Dim HasKeep As Boolean = False

        Dim BoxLeft As Integer = 0
        Dim xMiddle As Integer
        Dim HalfAndHalf As Boolean = False

        Dim ObjectTop As Integer = 0

        If Fields Is Nothing Then Exit Sub
        If MyOwner Is Nothing Then Exit Sub

        For cnt = 0 To Fields.Count - 1
            CurField = Fields(cnt)
            CurMod = CurField.Data
            Dim CurPoint As Point = New Point(0, ObjectTop)
            CurField.Height = LineHeight
            CurField.Point = CurPoint
            CurField.Size = New Size(maxWidth, CurField.Height)
            CurField.Alt = AltColor
            ' Every row gets an empty button collection, even rows that end up with no buttons, so
            ' the button loops can iterate without a null check.
            CurField.FieldObjects = New Collection

            If AllowInColumnEdits Then Continue For

            xMiddle = (CharColLefts(2) - IconColWidth)
            BoxLeft = 0
            HalfAndHalf = False

            ' Only a cost tag containing "/" gets the minus and plus buttons, the same test
            ' DrawFlagIcons uses for its "c" icon.
            If CurMod.TagItem("cost").Contains("/") Then HalfAndHalf = True
            ' Rows with a "locked" tag get no buttons at all.
            If CurMod.TagItem("locked") = "" Then
                HasKeep = False
            Else
                HasKeep = True
            End If

            Dim YOffset As Integer = 0
            ' With LineHeight 20 the 16-pixel buttons sit (20-16)\2 = 2 pixels below the row top.
            If CurField.Height > 16 Then YOffset = (CurField.Height - 16) \ 2

            If HasKeep = False Then


                If HalfAndHalf = True Then
                    CurObject = New GCA5Engine.FieldObject
                    CurObject.ObjectType = GCA5Engine.FOType.Minus
                    CurObject.Point = New Point(xMiddle - IconColWidth, CurField.Top + YOffset)
                    CurObject.Size = New Size(IconColWidth, IconColWidth)
                    CurField.FieldObjects.Add(CurObject)

                    CurObject = New GCA5Engine.FieldObject
                    CurObject.ObjectType = GCA5Engine.FOType.Plus
                    CurObject.Point = New Point((xMiddle + BoxLeft), (CurField.Top + YOffset))
                    CurObject.Size = New Size(IconColWidth, IconColWidth)
                    CurField.FieldObjects.Add(CurObject)
                End If

                'editor button
                CurObject = New GCA5Engine.FieldObject
                CurObject.ObjectType = GCA5Engine.FOType.Editor
                CurObject.Point = New Point(CharColLefts(numCols) + CharColWidths(numCols) - 16, (CurField.Top + YOffset))
                CurObject.Size = New Size(IconColWidth, IconColWidth)
                CurField.FieldObjects.Add(CurObject)

                CurObject = New GCA5Engine.FieldObject
                CurObject.ObjectType = GCA5Engine.FOType.Del
                CurObject.Point = New Point(IconColLeft, CurField.Top + YOffset)
                CurObject.Size = New Size(IconColWidth, IconColWidth)
                CurField.FieldObjects.Add(CurObject)

            End If

            ObjectTop += CurField.Height
            AltColor = Not AltColor

        Next
    End Sub

    ''' <summary>
    ''' Empties the search prefix and hides its display in the main form's status area.
    ''' </summary>
    Private Sub ClearSearchBuffer()
        SearchBuffer = ""
        frmMain.StatusSearchHide()
    End Sub
    Private Sub SetSearchBuffer(ByVal NewText As String)
        SearchBuffer = NewText
        frmMain.StatusSearchShow(SearchBuffer, 1)
    End Sub

    ''' <summary>
    ''' Collects the modifiers of the selected rows, keyed by modifier CollectionKey;
    ''' ShowCharacterInfo keeps one row per modifier, so the keys do not repeat.
    ''' </summary>
    Private Function GetSelectedMods() As Collection
        Dim results As New Collection
        Dim CurField As GCA5Engine.RefField = Nothing
        Dim CurMod As GCA5Engine.GCAModifier

        If SelectedFields.Count = 0 Then Return results

        For Each CurField In SelectedFields
            CurMod = CurField.Data
            results.Add(CurMod, CurMod.CollectionKey)
        Next

        Return results
    End Function

    ''' <summary>
    ''' Each Do method gathers the selection first and raises its event only when something is
    ''' selected.
    ''' </summary>
    Private Sub DoSelected()
        Dim curCollection As Collection = GetSelectedMods()
        If curCollection.Count = 0 Then Exit Sub

        RaiseEvent ItemsSelected(curCollection, Me)

    End Sub
    Private Sub DoCopy()
        Dim curCollection As Collection = GetSelectedMods()
        If curCollection.Count = 0 Then Exit Sub

        RaiseEvent CopyMods(curCollection, Me)

    End Sub
    Private Sub DoIncrement()
        Dim curCollection As Collection = GetSelectedMods()
        If curCollection.Count = 0 Then Exit Sub

        RaiseEvent Increment(curCollection, Me)
    End Sub
    Private Sub DoDecrement()
        Dim curCollection As Collection = GetSelectedMods()
        If curCollection.Count = 0 Then Exit Sub

        RaiseEvent Decrement(curCollection, Me)
    End Sub
    ''' <summary>
    ''' Erases the buttons and clears PreserveSelected before Delete is raised.
    ''' </summary>
    Private Sub DoDelete()
        Dim curCollection As Collection = GetSelectedMods()
        If curCollection.Count = 0 Then Exit Sub

        ClearPhantomButtons()

        PreserveSelected = False

        RaiseEvent Delete(curCollection, Me)

    End Sub
    Private Sub DoEdit()
        Dim curCollection As Collection = GetSelectedMods()
        If curCollection.Count = 0 Then Exit Sub

        ' Clearing PreserveSelected means the next selection change rebuilds the selection
        ' collections instead of only re-raising ItemsSelected.
        PreserveSelected = False

        RaiseEvent Edit(curCollection, Me)
    End Sub
#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Paints the header in two bands: the title across the full width, then a subhead band with
    ''' one caption per column, aligned near for the name column and far for the others, plus a sort
    ''' arrow on the sorted column.
    ''' </summary>
    Public Sub DrawHeaderLabel(ByVal Title As String, ByVal SortCol As Integer, ByVal ColLefts() As Integer, ByVal ColWidths() As Integer, ByVal SubHeads() As String, ByVal LineHeight As Integer, ByVal ellipsisWidth As Integer, ByVal ColorProfile As GCA5Engine.BoxSettingsTraits, ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs, Optional ByVal HasOptionsButton As Boolean = False)
        Dim HeaderLabel As Label = CType(sender, Label)

        Dim curBitMap As Bitmap = Nothing

        Dim x, y, w, h As Integer
        x = 0
        y = 0
        w = HeaderLabel.Width
        h = HeaderLabel.Height

        Dim labelPoint As New Point

        Dim OptionButtonWidth As Integer = 16
        Dim TabButtonWidth As Integer = 16

        Dim sortAscending As Boolean = True  'sort order
        ' A negative SortCol means descending order of column Abs(SortCol), so -2 marks column 2
        ' with a down arrow.
        If SortCol < 0 Then
            sortAscending = False  'sort order
            SortCol = Math.Abs(SortCol)  'sort column
        End If

        Dim ColStart As Integer

        Dim msg As String

        Dim curTextWidth As Integer = 0
        Dim ColWidth As Integer
        Dim TextSize As SizeF

        msg = ""
        Dim MyFormat As New StringFormat
        Dim AltFormat As New StringFormat
        Dim curCol As Integer

        curCol = UBound(ColLefts)

        MyFormat.Alignment = StringAlignment.Near
        MyFormat.LineAlignment = StringAlignment.Center
        MyFormat.FormatFlags = StringFormatFlags.NoWrap

        AltFormat.Alignment = StringAlignment.Near
        AltFormat.LineAlignment = StringAlignment.Center
        AltFormat.FormatFlags = StringFormatFlags.NoWrap

        With e.Graphics
            ' The title band falls back to the header back color when the profile leaves the title
            ' back color empty or transparent.
            If ColorProfile.TitleBackColor = Color.Empty OrElse ColorProfile.TitleBackColor = Color.Transparent Then
                .Clear(ColorProfile.HeaderBackColor)
            Else
                .Clear(ColorProfile.TitleBackColor)
            End If

            Dim TopPtr As Integer
            TopPtr = y    'where subsequent lines start
            'figure the height of the tile string depending on wrap or not wrap
            'then draw one column header in that area

            'PRINT TITLE HEADER
            'line 1 = title and options

            Dim TitleFore As Brush = New SolidBrush(ColorProfile.TitleForeColor)
            Dim TitleBack As Brush = New SolidBrush(ColorProfile.TitleBackColor)
            Dim TitleBorder As Pen = New Pen(ColorProfile.TitleBorderColor)

            'figure height for this row assume a nice small font size
            Dim rowHeight As Integer = 0
            Dim s As Font
            If SubduedTitle Then
                s = HeaderLabel.Font
            Else
                s = New Font(HeaderLabel.Font.FontFamily, HeaderLabel.Font.Size + 1, FontStyle.Bold)
            End If

            rowHeight = .MeasureString(Title, s).Height

            labelPoint = New Point(x, TopPtr)

            Dim LabelSize As SizeF
            LabelSize = New SizeF(w, rowHeight)

            Dim LabelBox As New RectangleF(labelPoint, LabelSize)

            .FillRectangle(TitleBack, LabelBox)
            .DrawRectangle(TitleBorder, x, TopPtr, LabelSize.Width - TitleBorder.Width, LabelSize.Height - TitleBorder.Width)

            labelPoint = New Point(x, TopPtr)
            ' The title text stops 32 pixels short of the right edge, leaving room for two
            ' 16-pixel buttons.
            LabelSize = New SizeF(w - TabButtonWidth - OptionButtonWidth, rowHeight)

            LabelBox = New RectangleF(labelPoint, LabelSize)
            .DrawString(Title, s, TitleFore, LabelBox, MyFormat)


            TopPtr += rowHeight + 1

            'line 2 = subhead row

            Dim SubHeadBack As Brush = New SolidBrush(ColorProfile.SubTitleBackColor)
            Dim SubheadBorder As Pen = New Pen(ColorProfile.SubTitleBorderColor)

            labelPoint = New Point(x, TopPtr)
            LabelSize = New SizeF(w, LineHeight)

            LabelBox = New RectangleF(labelPoint, LabelSize)

            .FillRectangle(SubHeadBack, LabelBox)
            .DrawRectangle(SubheadBorder, x, TopPtr, LabelSize.Width - SubheadBorder.Width, LabelSize.Height)


            Dim p2 As Integer
            Dim textOffsetY As Integer

            ' Column 0 is skipped; captions run from column 1 to the last column.
            For p2 = 1 To curCol
                Select Case p2
                    Case 1
                        MyFormat.Alignment = StringAlignment.Near
                    Case Else
                        MyFormat.Alignment = StringAlignment.Far
                End Select


                ColStart = ColLefts(p2)
                ColWidth = ColWidths(p2)
                If p2 <= UBound(SubHeads) Then
                    msg = SubHeads(p2)
                End If

                labelPoint = New Point(ColStart, TopPtr)
                LabelSize = New SizeF(ColWidth, LineHeight)

                TextSize = .MeasureString(msg, HeaderLabel.Font)
                curTextWidth = TextSize.Width

                ' A caption wider than its column is replaced entirely by "...", and the arrow
                ' position then uses the column width.
                If curTextWidth > ColWidth Then
                    msg = "..."
                    curTextWidth = ColWidth
                End If

                LabelBox = New RectangleF(labelPoint, LabelSize)
                SubHeadBack = New SolidBrush(ColorProfile.SubTitleForeColor)

                .DrawString(msg, HeaderLabel.Font, SubHeadBack, LabelBox, MyFormat)

                'ARROWS for column headings--sort arrows
                If SortCol = p2 Then
                    Select Case ColorProfile.SortOrderMarker
                        Case GCA5Engine.BoxSettingsBasic.SortOrderMarkerType.Red
                            If sortAscending Then
                                curBitMap = New Bitmap(My.Resources.alpha_16_indicate_sort_up_red)
                            Else
                                curBitMap = New Bitmap(My.Resources.alpha_16_indicate_sort_down_red)
                            End If
                        Case GCA5Engine.BoxSettingsBasic.SortOrderMarkerType.Yellow
                            If sortAscending Then
                                curBitMap = New Bitmap(My.Resources.alpha_16_indicate_sort_up_yellow)
                            Else
                                curBitMap = New Bitmap(My.Resources.alpha_16_indicate_sort_down_yellow)
                            End If
                        Case Else
                            If sortAscending Then
                                curBitMap = New Bitmap(My.Resources.alpha_16_indicate_sort_up_gray)
                            Else
                                curBitMap = New Bitmap(My.Resources.alpha_16_indicate_sort_down_gray)
                            End If
                    End Select


                    textOffsetY = 0
                    If LineHeight > 16 Then
                        textOffsetY = (LineHeight - 16) \ 2
                    End If

                    ' The arrow follows the text in a near-aligned column and is placed at the
                    ' column's right edge in a far-aligned one, moved down (LineHeight - 16)\2 to
                    ' center it.
                    If MyFormat.Alignment = StringAlignment.Near Then
                        labelPoint = New Point(ColStart + curTextWidth, TopPtr + textOffsetY)
                    Else
                        labelPoint = New Point(ColStart + ColWidth, TopPtr + textOffsetY)
                    End If

                    Dim iA As New Imaging.ImageAttributes
                    iA.SetColorKey(Color.Magenta, Color.Magenta)

                    .DrawImage(curBitMap, _
                            New Rectangle(labelPoint.X, labelPoint.Y, curBitMap.Width, curBitMap.Height), _
                            0, 0, curBitMap.Width, curBitMap.Height, _
                            GraphicsUnit.Pixel, _
                            iA)

                End If
            Next


        End With
    End Sub
    ''' <summary>
    ''' Paints one list row: its background, the name and value columns with an ellipsis when text
    ''' does not fit, then the status icons and tree connectors through DrawFlagIcons.
    ''' </summary>
    Public Sub DrawListBoxField(ByVal curField As GCA5Engine.RefField, ByVal ColLefts() As Integer, ByVal ColWidths() As Integer, ByVal ellipsisWidth As Integer, ByVal ColorProfile As GCA5Engine.BoxSettingsTraits, ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs, Optional ByVal m_DropTargetField As GCA5Engine.RefField = Nothing, Optional ByRef m_ChildBox As RectangleF = Nothing, Optional ByVal UseWrapping As Boolean = False)
        Dim curBitMap As Bitmap = Nothing

        Dim ColStart As Integer = 0

        ' Here y takes the row's left edge and x its top; x is used as the vertical coordinate in
        ' everything drawn below.
        Dim y As Integer = e.Bounds.Left
        Dim x As Integer = e.Bounds.Top
        Dim w As Integer = e.Bounds.Width
        Dim h As Integer = e.Bounds.Height

        Dim msg As String
        Dim ColWidth As Integer = 0
        Dim TextSize As SizeF
        msg = ""

        Dim curMod As GCA5Engine.GCAModifier
        curMod = curField.Data

        Dim HidePercent As Integer = modFuncs.UIConfig.HiddenItemTransparencyLevel
        Dim HiddenItemTransparency As Integer = modFuncs.UIConfig.HiddenItemTransparencyLevel
        Dim Hidden As Boolean = False
        If curMod.TagItem("hide") = "yes" Then Hidden = True
        ' A row counts as hidden when its "hide" tag is "yes", or when it is inactive and the root
        ' owner character grays out inactive items; hidden rows get semi-transparent text.
        If curMod.TagItem("inactive") <> "" AndAlso GCA5Engine.modHelperFunctions.RootOwnerChar(curMod).GrayOutInactiveItems = True Then Hidden = True

        Dim IsHeading As Boolean = False

        Dim MyFormat As New StringFormat
        Dim AltFormat As New StringFormat
        Dim curCol As Integer

        curCol = UBound(ColLefts)

        MyFormat.Alignment = StringAlignment.Near
        MyFormat.LineAlignment = StringAlignment.Center
        If Not UseWrapping Then
            MyFormat.FormatFlags = StringFormatFlags.NoWrap
        End If

        AltFormat.Alignment = StringAlignment.Near
        AltFormat.LineAlignment = StringAlignment.Center
        AltFormat.FormatFlags = StringFormatFlags.NoWrap

        With e.Graphics
            e.DrawBackground()

            Dim curColor As Color
            Dim curFore As Color = ColorProfile.TraitForeColor
            Dim curBack As Brush = New SolidBrush(ColorProfile.TraitBackColor)
            Dim curBorder As Pen = New Pen(ColorProfile.TraitBorderColor)


            Dim BoxRect As New Point(0, x)
            Dim BoxSize As New SizeF(w, h)
            ' Background precedence: the selected colors first, then a "highlight" tag color at
            ' alpha 100, with "yes" meaning yellow and any other tag text read as a color name,
            ' then the alternate colors on odd rows.
            If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
                curFore = ColorProfile.SelectedTraitForeColor
                curBack = New SolidBrush(ColorProfile.SelectedTraitBackColor)
                curBorder = New Pen(ColorProfile.SelectedTraitBorderColor)
                .FillRectangle(curBack, New RectangleF(BoxRect, BoxSize))
                .DrawRectangle(curBorder, BoxRect.X, BoxRect.Y, BoxSize.Width - curBorder.Width, BoxSize.Height - curBorder.Width)
            Else
                If curMod.TagItem("highlight") <> "" Then
                    Select Case curMod.TagItem("highlight").ToLower
                        Case "yes"
                            curColor = Color.FromName("yellow")
                            curColor = Color.FromArgb(100, curColor)
                            curBack = New SolidBrush(curColor)
                            curBorder = New Pen(curBack)
                        Case Else
                            curColor = Color.FromName(curMod.TagItem("highlight"))
                            curColor = Color.FromArgb(100, curColor)
                            curBack = New SolidBrush(curColor)
                            curBorder = New Pen(curBack)
                    End Select

                    .FillRectangle(curBack, New RectangleF(BoxRect, BoxSize))
                Else
                    ' Odd rows are found by comparing real and integer division: for index 3, 3/2
                    ' = 1.5 and 3\2 = 1 differ, for index 4 both give 2.
                    If e.Index / 2 <> e.Index \ 2 Then
                        curFore = ColorProfile.AltTraitForeColor
                        curBack = New SolidBrush(ColorProfile.AltTraitBackColor)
                        curBorder = New Pen(ColorProfile.AltTraitBorderColor)
                    End If
                    .FillRectangle(curBack, New RectangleF(BoxRect, BoxSize))
                    .DrawRectangle(curBorder, BoxRect.X, BoxRect.Y, BoxSize.Width - curBorder.Width, BoxSize.Height - curBorder.Width)
                End If
            End If

            Dim curText As Brush = New SolidBrush(curFore)
            ' Hidden text uses the trait fore color with the configured transparency as its alpha,
            ' even on a selected row.
            If Hidden Then curText = New SolidBrush(Color.FromArgb(HidePercent, ColorProfile.TraitForeColor))
            ' One text per column: index 1 the name, 2 the "value" tag; the icon columns stay
            ' empty.
            Dim myList() As String = New String(UBound(ColLefts)) {}
            myList(1) = curMod.DisplayName
            If ShowCaption Then
                myList(1) = curMod.Caption(False)
            End If
            myList(2) = curMod.TagItem("value")

            If IsHeading Then
                Dim curDex As Integer
                For curDex = 0 To UBound(ColLefts)
                    myList(curDex) = ""
                    myList(1) = curMod.Name
                Next
            End If


            Dim p2 As Integer
            For p2 = 1 To UBound(ColLefts)
                Select Case p2
                    Case 1
                        MyFormat.Alignment = StringAlignment.Near
                    Case Else
                        MyFormat.Alignment = StringAlignment.Far
                End Select

                msg = myList(p2)
                ColStart = ColLefts(p2)
                ColWidth = ColWidths(p2)

                If p2 = 1 Then
                    ' An "indentme" tag moves the name 16 pixels right.
                    If curMod.TagItem("indentme") <> "" Then
                        ColStart += 16
                    End If
                End If
                If p2 = 1 Then
                    ' Nested rows start the name at 16 pixels per depth level from the column edge
                    ' and lose that width, so a depth-2 name starts 32 pixels in; this replaces
                    ' any "indentme" shift.
                    If curField.IsComponent > 0 Then
                        ColStart = ColLefts(p2) + (16 * curField.IsComponent)
                        ColWidth -= (16 * curField.IsComponent)
                    End If
                End If

                Dim labelPoint As New Point(ColStart, x)
                Dim LabelSize As New SizeF(ColWidth, h)

                Dim curFont As Font = sender.font
                If IsHeading AndAlso p2 = 1 Then
                    curFont = New Font(curFont.FontFamily, curFont.Size, FontStyle.Bold)
                End If
                TextSize = .MeasureString(msg, curFont)


                ' Text too wide is re-measured in the column width minus the ellipsis width, and
                ' "..." is drawn right after that shorter width; when that width drops below 1 the
                ' text box is 1 pixel wide.
                If TextSize.Width > ColWidth Then
                    TextSize = .MeasureString(msg, curFont, ColWidth - ellipsisWidth, MyFormat)

                    If ColWidth - ellipsisWidth < 1 Then TextSize.Width = 1
                    LabelSize = New SizeF(TextSize.Width, h)
                    .DrawString("...", curFont, curText, New RectangleF(New Point(ColStart + LabelSize.Width, x), New SizeF(ellipsisWidth, h)), AltFormat)

                End If

                If IsHeading Then
                    Dim LabelBox As New RectangleF(labelPoint, LabelSize)
                    curFont = New Font(curFont.FontFamily, curFont.Size, FontStyle.Bold)
                    .DrawString(msg, curFont, curText, LabelBox, MyFormat)
                Else
                    Dim LabelBox As New RectangleF(labelPoint, LabelSize)
                    .DrawString(msg, curFont, curText, LabelBox, MyFormat)
                End If

            Next

            If IsHeading Then
                e.DrawFocusRectangle()
                Exit Sub
            End If

            ' The icon slots and connector lines are drawn last, over the row background.
            DrawFlagIcons(curField, 16, e)
            e.DrawFocusRectangle()

        End With
    End Sub
    ''' <summary>
    ''' Draws the row's extra graphics: a "c" icon in the left slot when the cost has a "/", the
    ''' tree connectors for nested rows, and one status icon in the slot before the right edge.
    ''' </summary>
    Public Sub DrawFlagIcons(ByVal curField As GCA5Engine.RefField, ByVal NameColLeft As Integer, ByVal e As System.Windows.Forms.DrawItemEventArgs)
        Dim curBitMap As Bitmap = Nothing

        Dim PointX As Integer

        Dim x As Integer = e.Bounds.Left
        Dim y As Integer = e.Bounds.Top
        Dim w As Integer = e.Bounds.Width
        Dim h As Integer = e.Bounds.Height

        Dim ColWidth As Integer = 16
        Dim ColStart As Integer = 0

        curBitMap = Nothing
        Dim curPoint As Point = New Point
        Dim csCost As String = ""

        Dim curMod As GCA5Engine.GCAModifier
        curMod = curField.Data

        Dim Hidden As Boolean = False

        Dim TextVertAlign As Integer = 0
        If h > 16 Then
            TextVertAlign = (h - 16) \ 2
        End If

        Dim iA As New Imaging.ImageAttributes
        iA.SetColorKey(Color.White, Color.White)

        Dim HiddenItemTransparency As Integer = modFuncs.UIConfig.HiddenItemTransparencyLevel
        If curMod.TagItem("hide") = "yes" Then Hidden = True

        If curMod.TagItem("inactive") <> "" AndAlso GCA5Engine.modHelperFunctions.RootOwnerChar(curMod).GrayOutInactiveItems = True Then
            Hidden = True
        End If

        If Hidden = True Then
            Dim HiddenIA As New Imaging.ImageAttributes()
            HiddenIA.SetColorKey(Color.White, Color.White)
            ' For hidden rows, unless the configured level is 250, the icons' alpha is scaled by
            ' level/255, so a level of 128 draws them at about half opacity.
            If modFuncs.UIConfig.HiddenItemTransparencyLevel <> 250 Then
                Dim matrix As New Imaging.ColorMatrix()
                matrix.Matrix33 = HiddenItemTransparency / 255
                HiddenIA.SetColorMatrix(matrix)
                iA = HiddenIA
            End If

        End If

        With e.Graphics
            If InStr(curMod.TagItem("cost"), "/") > 0 Then
                csCost = "c"
            End If

            Dim flgBitIsSet As Boolean = True
            Select Case csCost
                Case "c"
                    curBitMap = New Bitmap(My.Resources.list_16_c)
                Case Else
                    flgBitIsSet = False
            End Select
            If flgBitIsSet Then
                curPoint = New Point(ColStart, (y + TextVertAlign))
                .DrawImage(curBitMap, _
                    New Rectangle(curPoint.X, curPoint.Y, curBitMap.Width, curBitMap.Height), _
                    0, 0, curBitMap.Width, curBitMap.Height, _
                    GraphicsUnit.Pixel, _
                    iA)

            End If

            ' A nested row draws a horizontal stub from the middle of its depth slot to the slot's
            ' right edge, plus a vertical line from the row top down to the middle on a last child
            ' or to the bottom otherwise; with NameColLeft 16 at depth 2 the stub runs from x 40
            ' to 48.
            If curField.IsComponent > 0 Then
                Dim p As Pen = curField.LinePen

                Dim p1 As Point = New Point(NameColLeft - ColWidth + (16 * curField.IsComponent) + ColWidth \ 2, y + h \ 2)
                Dim p2 As Point = New Point(NameColLeft - ColWidth + (16 * curField.IsComponent) + ColWidth, p1.Y)
                Dim p3 As Point = New Point(p1.X, y)
                Dim p4 As Point
                If curField.IsLastComponent Then
                    p4 = New Point(p1.X, p1.Y)
                Else
                    p4 = New Point(p1.X, y + h)
                End If
                .DrawLine(p, p1, p2)
                .DrawLine(p, p3, p4)
                ' Ancestor levels whose bit is set in OutsideComponentLinesToDraw get a
                ' full-height vertical line at x = 16*level + 8, so at level 1 a line at x 24
                ' passes through the row.
                For CurLevel As Integer = 1 To curField.IsComponent - 1

                    If curField.OutsideComponentLinesToDraw And Math.Pow(2, CurLevel) Then 'this has to be set here, or be lost by the next object drawn

                        p3 = New Point(NameColLeft - ColWidth + (16 * CurLevel) + ColWidth \ 2, y)
                        p4 = New Point(p3.X, y + h)
                        .DrawLine(p, p3, p4)
                    End If

                Next

            End If
            '---start writing text here
            PointX = w - (ColWidth * 2)
            ColStart = w - ColWidth

            ' One status icon at most, 32 pixels from the right edge, with "locked" taking
            ' precedence over "inactive", and "inactive" over "keep".
            If curMod.TagItem("locked") <> "" Then
                curBitMap = New Bitmap(My.Resources.list_16_lock)
                curPoint = New Point(PointX, (y + TextVertAlign))
                .DrawImage(curBitMap, _
                    New Rectangle(curPoint.X, curPoint.Y, curBitMap.Width, curBitMap.Height), _
                    0, 0, curBitMap.Width, curBitMap.Height, _
                    GraphicsUnit.Pixel, _
                    iA)

            ElseIf curMod.TagItem("inactive") <> "" Then
                curBitMap = New Bitmap(My.Resources.list_16_stop)
                curPoint = New Point(PointX, (y + TextVertAlign))
                .DrawImage(curBitMap, _
                    New Rectangle(curPoint.X, curPoint.Y, curBitMap.Width, curBitMap.Height), _
                    0, 0, curBitMap.Width, curBitMap.Height, _
                    GraphicsUnit.Pixel, _
                    iA)

            ElseIf curMod.TagItem("keep") <> "" Then
                curBitMap = New Bitmap(My.Resources.list_16_link)
                curPoint = New Point(PointX, (y + TextVertAlign))
                .DrawImage(curBitMap, _
                    New Rectangle(curPoint.X, curPoint.Y, curBitMap.Width, curBitMap.Height), _
                    0, 0, curBitMap.Width, curBitMap.Height, _
                    GraphicsUnit.Pixel, _
                    iA)

            End If
        End With
    End Sub
    ''' <summary>
    ''' Returns a row height: the tallest column text wrapped in its column width, at least 16, one
    ''' pixel more when above 16, and capped at 255, the largest item height a WinForms ListBox
    ''' accepts.
    ''' </summary>
    Public Function MeasureModListBoxField(ByVal curField As GCA5Engine.RefField, ByVal ColLefts() As Integer, ByVal ColWidths() As Integer, ByVal sender As Object, ByVal e As System.Windows.Forms.MeasureItemEventArgs) As Integer
        Dim curMod As GCA5Engine.GCAModifier = curField.Data

        Dim TallestHeight As Integer = 0
        Dim ColStart As Integer = 0
        Dim ColWidth As Integer = 0
        Dim msg As String = ""
        Dim MyFormat As New StringFormat
        Dim AltFormat As New StringFormat

        Dim p2 As Integer
        Dim LabelSize As SizeF
        Dim cntCols As Integer = UBound(ColLefts)
        Dim IsHeading As Boolean = False
        ' Modifiers with ItemType 0 are measured as headings, showing only Name in bold in the
        ' name column.
        If curMod.ItemType = 0 Then IsHeading = True

        MyFormat.Alignment = StringAlignment.Near
        MyFormat.LineAlignment = StringAlignment.Center
        MyFormat.FormatFlags = StringFormatFlags.NoWrap

        AltFormat.Alignment = StringAlignment.Near
        AltFormat.LineAlignment = StringAlignment.Center
        AltFormat.FormatFlags = StringFormatFlags.NoWrap

        Dim FnG As Graphics
        FnG = e.Graphics

        Dim myList() As String = New String(UBound(ColLefts)) {}
        myList(1) = curMod.DisplayName
        myList(2) = curMod.TagItem("value")

        If IsHeading Then
            Dim curDex As Integer
            For curDex = 0 To UBound(ColLefts)
                myList(curDex) = ""
            Next
            myList(1) = curMod.Name

        End If


        TallestHeight = 16
        For p2 = 1 To UBound(ColLefts)

            Select Case p2
                Case 1
                    MyFormat.Alignment = StringAlignment.Near
                Case Else
                    MyFormat.Alignment = StringAlignment.Far
            End Select

            msg = myList(p2)
            ColStart = ColLefts(p2)
            ColWidth = ColWidths(p2)

            If p2 = 1 Then
                ' The name column loses width for "indentme" and for nesting depth in the same way
                ' DrawListBoxField shifts it.
                If curMod.TagItem("indentme") <> "" Then
                    ColStart += 16
                    ColWidth -= 16
                End If
            End If
            If p2 = 1 Then
                If curField.IsComponent > 0 Then
                    ColStart = ColLefts(p2) + (16 * curField.IsComponent)
                    ColWidth -= (16 * curField.IsComponent)
                End If
            End If

            Dim curFont As Font

            If IsHeading Then
                curFont = sender.Font
                curFont = New Font(curFont.FontFamily, curFont.Size, FontStyle.Bold)
                LabelSize = FnG.MeasureString(msg, curFont, ColWidth)
            Else
                LabelSize = FnG.MeasureString(msg, sender.Font, ColWidth)
            End If


            If LabelSize.Height > TallestHeight Then
                TallestHeight = LabelSize.Height
            End If

        Next
        If TallestHeight > 16 Then
            TallestHeight = TallestHeight + 1
        End If
        If TallestHeight > 255 Then TallestHeight = 255
        Return TallestHeight
    End Function
    ''' <summary>
    ''' Repaints the list and header and re-announces the selection through ItemsSelected without
    ''' rebuilding the rows.
    ''' </summary>
    Public Sub RefreshForm()
        lstBox.Invalidate()
        UpdateHeader()
        DoSelected()
    End Sub
#End Region

#Region "Private Classes"
    ''' <summary>
    ''' Snapshot of the row lstBox_DrawItem painted last: its bounds, list index and RefField.
    ''' </summary>
    Private Class TrackingItem
        Public Bounds As New Rectangle
        Public ListIndex As Integer = -1
        Public ActiveField As New GCA5Engine.RefField
    End Class

    ''' <summary>
    ''' Press and release positions on the list; both indexes start at 0, so the first press on row
    ''' 0 already passes MouseDown's same-row check.
    ''' </summary>
    Private Class MouseTrack
        Public DownLocation As New Point
        Public DownListIndex As Integer = 0
        Public UpLocation As New Point
        Public UpListIndex As Integer = 0
    End Class
#End Region

End Class
