' Handles the events of the control's two owner-drawn lists: lstCharList, which shows the
' character's traits, and lstSysList, which shows the library items. Its handlers cover mouse,
' drag-and-drop, resizing, header painting, buttons and the right-click menu. lstCharList's drag
' handlers track the row under the cursor in m_DropTargetIndex and m_DropTargetField, and repaint
' only the rows whose highlight changes. Row positions come from the Fields list, which is indexed
' in step with the list rows. MouseDown, DoubleClick and MouseUp share the m_MouseDown and
' m_DoubleClicking flags to tell clicks from double clicks, and MouseCaptureChanged clears them.
' ReBuildCharItems rebuilds Fields, the list and the category combo in that order, and the Loading
' flag keeps the combo from triggering a rebuild while it is being filled.
Imports System.Windows.Forms.ListBox
Imports System.ComponentModel
Imports GCA5Engine

Partial Public Class usrClassicTraitLists
    Inherits System.Windows.Forms.UserControl

#Region "members"
    'Mine
    Private MyCharColorProfile As New BoxSettingsTraits
    ''' <summary>
    ''' MySysColorProfile goes to the library row and header drawing calls. MyCharColorProfile above
    ''' goes to the character header and has its SortOrderMarker set by the Option menu items.
    ''' </summary>
    Private MySysColorProfile As New BoxSettingsTraits

#End Region


#Region "public events"
#End Region

#Region "members"
    ''' <summary>
    ''' Holds the selected GCATrait objects. MouseUp raises ItemsSelected only when it is not empty,
    ''' and GetSelectedItems copies it.
    ''' </summary>
    Private SelectedItems As New Collection
    ''' <summary>
    ''' Set True before EditButtonClick is raised and reset on every MouseDown; ReBuildCharItems
    ''' sets it from its OverridePreserve argument.
    ''' </summary>
    Private PreserveSelected As Boolean = False
    ''' <summary>
    ''' While True, comboCats_SelectedIndexChanged returns at once, so filling the combo in
    ''' UpdateCatsCombo does not call CategoryChanged.
    ''' </summary>
    Private Loading As Boolean = False
    Private SearchBuffer As String = ""
    Private WaitingForCharacter As Boolean = True
    Private WaitingForType As Boolean = True
    Private MyBorderWidths As Integer = 2
    ''' <summary>
    ''' Chooses which kind of trait both lists show: it is passed to ItemsByType, to the size and
    ''' draw routines and as the key for the per-type UIConfig settings.
    ''' </summary>
    Private MyCurrentListType As Integer = 0

    'used for the libary header
    Private SysColWidths(4) As Integer
    ''' <summary>
    ''' Filled by ResetLibraryTraitsListSizes when lstSysList resizes, then read by
    ''' DrawLibraryListBoxItem for every row.
    ''' </summary>
    Private SysColLefts(4) As Integer

    'arrays to hold the left and width values
    'specially ordered based on the number of columns
    'see modFuncs.ResetCharacterTraitsListSizes() for more clarity
    Private CharColWidths(4) As Integer
    ''' <summary>
    ''' Filled by ResetCharacterTraitsListSizes when lstCharList resizes, and read when the
    ''' character header label is painted.
    ''' </summary>
    Private CharColLefts(4) As Integer
    Private CharSubHeads(4) As String
    Private CharSortFields(4) As String
    ''' <summary>
    ''' Handed to DrawHeaderLabel as the character list's sort column.
    ''' </summary>
    Private CharSortCol As Integer = 0

    'initialize to something so we dont get the size change during window load
    Private LineHeight As Integer = 16
    ''' <summary>
    ''' Passed along with the column arrays to every size and draw routine of both lists.
    ''' </summary>
    Private ellipsisWidth As Integer = 0

    'used for the libary header
    Private SysHeaderColLefts(4) As Integer
    ''' <summary>
    ''' The library header draws with SysHeaderColLefts, while its rows draw with SysColLefts;
    ''' ResetHeaderColumnInfo runs after every library resize.
    ''' </summary>
    Private SysSubHeads(4) As String

#End Region

#Region "tracking mouse movements"
    Private ActiveItem As New TrackingItem
    ''' <summary>
    ''' Records the location and list row of the last mouse down and mouse up on lstCharList; the
    ''' row is -1 when the point is below the last item.
    ''' </summary>
    Private MousePoint As New MouseTrack
    Private m2_MouseDown As Boolean = False
    Private m2_X As Integer = 0
    Private m2_Y As Integer = 0
    Private charlist_CTRLPressed As Boolean = False
    Private charlist_SHIFTPressed As Boolean = False
    Private syslist_CTRLPressed As Boolean = False
    Private syslist_SHIFTPressed As Boolean = False
#End Region

#Region " public properties"
    Private m_MouseDown As Boolean = False
    Private m_X As Integer = 0
    Private m_Y As Integer = 0
    Private m_Clicking As Boolean = False
    Private m_DoubleClicking As Boolean = False
    Private m_Dragging As Boolean = False
    Private m_DoNotDrag As Boolean = False   'use this flag when starting a drag operation from 1 part of the lb, but not all of it. ex: dragging from the description field when the name is already filled out.

    ''' <summary>
    ''' Extra data format that the character list's drag handlers accept, besides the fixed
    ''' "GCA5.SystemTrait" format.
    ''' </summary>
    Private m_DragDropFormat As String = ""
    ''' <summary>
    ''' -1 means no row is marked as the drop target. DragOver sets it to the row under the cursor,
    ''' and DragLeave and drags over empty space reset it.
    ''' </summary>
    Private m_DropTargetIndex As Integer = -1
    Private DoingOrderBy As Boolean = False
    Private PhantomEdit As New TextBox
    Private PhantomNonNumberEntered As Boolean = False
    Private PhantomTrait As New GCATrait
    Private PhantomCurVal As Double = 0
    Private PhantomTagItem As String = ""
    Private ShowFilter As Boolean = False
    Private FilterText As String = ""
    Private NoShowCats As New Collection



#End Region

    ''' <summary>
    ''' The control starts with no character and with empty library and trait collections, so
    ''' handlers that check MyCharacter for Nothing do nothing until a character is assigned.
    ''' </summary>
    Public Sub New()

        InitializeComponent()

        MyCharacter = Nothing
        MyListItems = New GCA5Engine.SortedSystemTraitCollection
        MyTraits = New GCA5Engine.SortedTraitCollection
    End Sub

#Region "Drag and drop"
    ''' <summary>
    ''' Accepts a drag, with the Move effect, only when it carries one of the two formats. Unlike
    ''' DragOver, it keeps m_DropTargetIndex at -1 and takes m_DropTargetField from
    ''' lstCharList.Items, so the first DragOver always finds no previous row and repaints the whole
    ''' list.
    ''' </summary>
    Private Sub lstCharList_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstCharList.DragEnter
        Dim loc As Integer

        ' Cleared first, so a drag with a rejected format leaves no target behind.
        m_DropTargetField = Nothing

        If e.Data.GetDataPresent(m_DragDropFormat) OrElse e.Data.GetDataPresent("GCA5.SystemTrait") Then
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
            Exit Sub
        End If


        'calculate the loc we will drop on
        'highlight the area where we will drop

        'get the loc we will drop at
        loc = lstCharList.IndexFromPoint(lstCharList.PointToClient(New Point(e.X, e.Y)))


        Dim DropTargetActual As RefField = Nothing
        Dim NewTargetActual As RefField = Nothing
        Dim curTop As Integer = 0
        ' A row's Top minus the Top of the first visible row gives its y in client coordinates.
        ' For example, with TopIndex Top 160 and target Top 208, the rectangle starts at y 48. The
        ' Count check keeps an empty list from indexing Fields.
        If Fields.Count > 0 Then curTop = Fields(lstCharList.TopIndex).top

        If Not m_DropTargetIndex = -1 Then
            ' Fields is indexed with list row numbers here, so it must hold one entry per row of
            ' lstCharList in the same order.
            DropTargetActual = Fields(m_DropTargetIndex)
        End If
        If loc >= 0 Then
            NewTargetActual = Fields(loc)
        End If


        If loc >= 0 Then

            'different targets, link new target to where we are and remove where we were   
            If loc <> m_DropTargetIndex AndAlso m_DropTargetIndex >= 0 Then
                'remove highlight to the previous drop rectangle
                If Not DropTargetActual Is Nothing Then lstCharList.Invalidate(New Rectangle(0, DropTargetActual.Top - curTop, lstCharList.ClientSize.Width, DropTargetActual.Height))
                'highlight the next drop rect rectangle
                If Not NewTargetActual Is Nothing Then lstCharList.Invalidate(New Rectangle(0, NewTargetActual.Top - curTop, lstCharList.ClientSize.Width, NewTargetActual.Height))
            ElseIf m_DropTargetIndex < 0 Then 'first time we click on something
                ' No earlier target to clear, so the whole list is repainted.
                lstCharList.Invalidate()
            End If

            m_DropTargetIndex = -1
            m_DropTargetField = lstCharList.Items(loc)

        Else
            'clicked outside of the displayed lines
            If m_DropTargetIndex >= 0 Then
                'remove highlight to the previous drop rectangle
                lstCharList.Invalidate(New Rectangle(0, (m_DropTargetIndex - lstCharList.TopIndex) * LineHeight, lstCharList.ClientSize.Width, LineHeight))
            End If
            ' Reached when IndexFromPoint found no row, that is when the cursor is over the empty
            ' area below the last item.
            DragDropHighlightCharList()
            m_DropTargetIndex = -1
            m_DropTargetField = Nothing
        End If



    End Sub

    ''' <summary>
    ''' Repaints only the previously marked row when there was one, or else the whole list, then
    ''' clears both target fields so no highlight is left after the drag exits.
    ''' </summary>
    Private Sub lstCharList_DragLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstCharList.DragLeave
        'selection left, clear the highlight
        m_DropTargetField = Nothing

        If m_DropTargetIndex >= 0 Then
            'remove highlight to the previous drop rectangle
            Dim DropTargetActual As RefField = Fields(m_DropTargetIndex)
            Dim curTop As Integer = Fields(lstCharList.TopIndex).top
            lstCharList.Invalidate(New Rectangle(0, DropTargetActual.Top - curTop, lstCharList.ClientSize.Width, DropTargetActual.Height))
        Else
            lstCharList.Invalidate()
        End If
        m_DropTargetIndex = -1
        m_DropTargetField = Nothing

    End Sub

    ''' <summary>
    ''' Runs over and over while the cursor moves. Moving from row 3 to row 4 invalidates just rows
    ''' 3 and 4, while staying on row 3 matches neither branch and repaints nothing.
    ''' </summary>
    Private Sub lstCharList_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstCharList.DragOver
        Dim loc As Integer


        'make sure we allow the selection
        m_DropTargetField = Nothing

        If e.Data.GetDataPresent(m_DragDropFormat) OrElse e.Data.GetDataPresent("GCA5.SystemTrait") Then
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
            Exit Sub
        End If

        'calculate the loc we will drop on
        'highlight the area where we will drop

        'get the loc we will drop at
        loc = lstCharList.IndexFromPoint(lstCharList.PointToClient(New Point(e.X, e.Y)))

        Dim DropTargetActual As RefField = Nothing
        Dim NewTargetActual As RefField = Nothing
        Dim curTop As Integer = 0
        If Fields.Count > 0 Then curTop = Fields(lstCharList.TopIndex).top

        If Not m_DropTargetIndex = -1 Then
            DropTargetActual = Fields(m_DropTargetIndex)
        End If
        If loc >= 0 Then
            NewTargetActual = Fields(loc)
        End If

        If loc >= 0 Then

            'different targets, link new target to where we are and remove where we were   
            If loc <> m_DropTargetIndex AndAlso m_DropTargetIndex >= 0 Then
                'remove highlight to the previous drop rectangle
                If Not DropTargetActual Is Nothing Then lstCharList.Invalidate(New Rectangle(0, DropTargetActual.Top - curTop, lstCharList.ClientSize.Width, DropTargetActual.Height))
                'highlight the next drop rect rectangle
                If Not NewTargetActual Is Nothing Then lstCharList.Invalidate(New Rectangle(0, NewTargetActual.Top - curTop, lstCharList.ClientSize.Width, NewTargetActual.Height))
            ElseIf m_DropTargetIndex < 0 Then 'first time we click on something
                lstCharList.Invalidate()
            End If

            ' Kept so the next DragOver or DragLeave knows which row to repaint when the target
            ' moves or the drag exits.
            m_DropTargetIndex = loc
            m_DropTargetField = NewTargetActual

        Else
            'clicked outside of the displayed lines
            If m_DropTargetIndex >= 0 Then
                'remove highlight to the previous drop rectangle
                If Not DropTargetActual Is Nothing Then lstCharList.Invalidate(New Rectangle(0, DropTargetActual.Top - curTop, lstCharList.ClientSize.Width, DropTargetActual.Height))
            End If
            DragDropHighlightCharList()
            m_DropTargetIndex = -1
            m_DropTargetField = Nothing
        End If


    End Sub
#End Region

#Region "Character List"
    ''' <summary>
    ''' Clears every click and drag flag when the list's mouse capture changes, so a half-finished
    ''' click or drag does not carry over into later mouse events.
    ''' </summary>
    Private Sub lstCharList_MouseCaptureChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstCharList.MouseCaptureChanged

        Me.m_MouseDown = False
        Me.m_Dragging = False
        Me.m_DoNotDrag = False   'use this flag when starting a drag operation from 1 part of the lb, but not all of it. ex: dragging from the description field when the name is already filled out.

        Me.m_Clicking = False
        Me.m_DoubleClicking = False

    End Sub

    ''' <summary>
    ''' Any change in the character list's selection refreshes the info display through
    ''' ShowCharacterInfo.
    ''' </summary>
    Private Sub lstCharList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstCharList.SelectedIndexChanged

        ShowCharacterInfo()


    End Sub
    ''' <summary>
    ''' Location and row are recorded for any button, but only the left button arms m_MouseDown and
    ''' stores m_X and m_Y.
    ''' </summary>
    Private Sub lstCharList_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles lstCharList.MouseDown

        Me.PreserveSelected = False
        Me.MousePoint.DownLocation = e.Location
        Me.MousePoint.DownListIndex = lstCharList.IndexFromPoint(New Point(e.X, e.Y))

        If e.Button = Windows.Forms.MouseButtons.Left Then
            Me.m_MouseDown = True
            Me.m_X = e.X
            Me.m_Y = e.Y
            Me.m_DoNotDrag = False
        End If

    End Sub
    ''' <summary>
    ''' Mouse up first records where it happened. It then lets PhantomEditStart take the click; if
    ''' that returns True, no selection or edit event is raised.
    ''' </summary>
    Private Sub lstCharList_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles lstCharList.MouseUp

        ' Clearing m_MouseDown here means a finished drag never counts as a click below.
        If m_Dragging Then
            Me.m_MouseDown = False
            Me.m_Dragging = False
        End If

        Me.MousePoint.UpLocation = e.Location
        Me.MousePoint.UpListIndex = lstCharList.IndexFromPoint(New Point(e.X, e.Y))


        If PhantomEditStart() Then
            'starting an edit on the display
            Me.m_DoNotDrag = False
            Me.m_MouseDown = False
            Exit Sub
        End If

        ' Controls raise DoubleClick before the second MouseUp, so on a double click the first
        ' MouseUp raises only ItemsSelected. The second MouseUp finds m_DoubleClicking set and
        ' also raises EditButtonClick, then clears the flag.
        If Me.m_MouseDown AndAlso SelectedItems.Count > 0 Then
            'a click or double click
            'when double click, both triggers occur
            'single click comes before the double click
            RaiseEvent ItemsSelected(Me)
            If m_DoubleClicking Then
                PreserveSelected = True
                RaiseEvent EditButtonClick(sender, e)
                m_DoubleClicking = False
            End If
        End If

        Me.m_DoNotDrag = False
        Me.m_MouseDown = False


    End Sub

    Private Sub lstCharList_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstCharList.Resize

        ' Recomputes the column lefts, widths and row height for the new size, applies the height
        ' and redraws.
        ResetCharacterTraitsListSizes(MyCurrentListType, LineHeight, CharColLefts, CharColWidths, ellipsisWidth, lstCharList)
        lstCharList.ItemHeight = LineHeight
        lstCharList.Invalidate()
    End Sub


    Private Sub lstCharList_SizeChanged(sender As Object, e As System.EventArgs) Handles lstCharList.SizeChanged

        If MyCharacter Is Nothing Then Exit Sub

        ' With multi-line display, row heights depend on the list width, so the list is rebuilt.
        ' TopIndex is saved and restored so the view keeps the same first row.
        If UIConfig.AllowMultiLineTraitDisplay Then
            'resize each item's height to handle the previous and new name sizes
            Dim lastTopIndex As Integer = lstCharList.TopIndex
            UpdateCharList()
            lstCharList.TopIndex = lastTopIndex
        End If


    End Sub

#End Region


#Region "System List"
    Private Sub lstSysList_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles lstSysList.DrawItem

        ' Index is -1 when an empty list is drawn; with no character loaded nothing is drawn.
        If e.Index < 0 Then Exit Sub

        If Me.MyCharacter Is Nothing Then Exit Sub

        ' Every item in lstSysList is read as a SystemTrait.
        Dim syslistitem As GCA5Engine.SystemTrait = lstSysList.Items(e.Index)

        DrawLibraryListBoxItem(MyCurrentListType, syslistitem, SysColLefts, SysColWidths, ellipsisWidth, MySysColorProfile, sender, e, False)

    End Sub

    Private Sub lstSysList_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstSysList.DoubleClick
        ' A double click on a library item adds items the same way the Add button does.
        AddItems()
    End Sub

    Private Sub lstSysList_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstSysList.Resize
        ResetLibraryTraitsListSizes(MyCurrentListType, LineHeight, SysColLefts, SysColWidths, ellipsisWidth, lstSysList)
        ResetHeaderColumnInfo()
        lstSysList.ItemHeight = LineHeight
        lstSysList.Invalidate()
    End Sub

    Private Sub lstSysList_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles lstSysList.SelectedIndexChanged
        ShowLibraryInfo()
    End Sub
#End Region

#Region "button stuff"

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        AddItems()
    End Sub

    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click, mnurightclickDelete.Click
        ' The Remove button and the Delete menu item share this handler.
        RemoveItems()
    End Sub

    Private Sub btnMods_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles usrEditButtons.ModifiersButtonClick, mnurightclickModifiers.Click
        RaiseEvent ModifiersButtonClick(sender, e)
    End Sub

    Private Sub btnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles usrEditButtons.EditButtonClick, mnuRightClickEdit.Click
        ' Set before raising the event, as the double-click path in MouseUp does.
        PreserveSelected = True
        RaiseEvent EditButtonClick(sender, e)
    End Sub


    Private Sub lstCharList_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstCharList.DoubleClick
        ' Only marks the double click; lstCharList_MouseUp raises the edit event on the mouse up
        ' that follows.
        m_DoubleClicking = True
    End Sub


    Private Sub btnIncrement_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles usrEditButtons.IncrementButtonClick
        DoIncrement()
    End Sub

    Private Sub btnDecrement_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles usrEditButtons.DecrementButtonClick
        DoDecrement()
    End Sub


#End Region

#Region "header label1"
    Private Sub lblCharacterItems_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles lblCharacterItems.Paint
        ' The character header caption is "Character " followed by LongListName.
        DrawHeaderLabel(MyCharacter, MyCurrentListType, "Character " & LongListName, CharSortCol, CharColLefts, CharColWidths, CharSubHeads, LineHeight, ellipsisWidth, MyCharColorProfile, sender, e, False)
    End Sub

    Private Sub comboCats_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles comboCats.SelectedIndexChanged
        ' Ignores the selection changes that UpdateCatsCombo makes while Loading is set.
        If Loading Then Exit Sub
        CategoryChanged()
    End Sub


#End Region

#Region "library header"

    Private Sub lblLibraryItems_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles lblLibraryItems.Paint

        Dim sCaption As String = "Library " & LongListName

        If MyCharacter IsNot Nothing Then
            ' With a character, the library's ShortName is inserted, e.g. ShortName Basic and
            ' LongListName Skills give "Library (Basic) Skills".
            sCaption = "Library (" & MyCharacter.Library.ShortName & ") " & LongListName
        End If


        ' The library header is always drawn with sort column 0.
        DrawLibraryHeaderLabel(MyCurrentListType, sCaption, 0, SysHeaderColLefts, SysColWidths, SysSubHeads, LineHeight, ellipsisWidth, MySysColorProfile, sender, e, False)


    End Sub
#End Region


    ''' <summary>
    ''' disallows up/down arrows to change selected items
    ''' </summary>
    Private Sub lstCharList_PreviewKeyDown(sender As Object, e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles lstCharList.PreviewKeyDown
        ' Every key starts as not an input key; only Ctrl+V and Ctrl+C are marked as input keys,
        ' so they reach the list's own key handling.
        e.IsInputKey = False
        Select Case e.KeyCode
            Case Keys.V, Keys.C
                If e.Control Then
                    e.IsInputKey = True
                End If
        End Select
    End Sub


    'to pass the event along to the main menu shortcut code
    Private Sub mnuRightClickHighlightOn_Click(sender As Object, e As System.EventArgs) Handles mnuRightClickHighlightOn.Click
        ' Each right-click menu handler below raises one control event and leaves the work to the
        ' host.
        RaiseEvent HighlightOn(Me, New EventArgs)
    End Sub

    Private Sub mnuRightClickHighlightOff_Click(sender As Object, e As System.EventArgs) Handles mnuRightClickHighlightOff.Click
        RaiseEvent HighlightOff(Me, New EventArgs)
    End Sub

    Private Sub mnuRightClickGMSheetOn_Click(sender As Object, e As System.EventArgs) Handles mnuRightClickGMSheetOn.Click
        RaiseEvent GMSheetOn(Me, New EventArgs)
    End Sub

    Private Sub mnuRightClickGMSheetOff_Click(sender As Object, e As System.EventArgs) Handles mnuRightClickGMSheetOff.Click
        RaiseEvent GMSheetOff(Me, New EventArgs)
    End Sub

    Private Sub mnuRightClickBonusesOn_Click(sender As Object, e As System.EventArgs) Handles mnuRightClickBonusesOn.Click
        RaiseEvent ActivateTraits(Me, New EventArgs)
    End Sub

    Private Sub mnuRightClickBonusesOff_Click(sender As Object, e As System.EventArgs) Handles mnuRightClickBonusesOff.Click
        RaiseEvent DeActivateTraits(Me, New EventArgs)
    End Sub

    Private Sub mnuRightClickComponentEnable_Click(sender As Object, e As System.EventArgs) Handles mnuRightClickComponentEnable.Click
        RaiseEvent EnableComponents(Me, New EventArgs)
    End Sub

    Private Sub mnuRightClickComponentDisable_Click(sender As Object, e As System.EventArgs) Handles mnuRightClickComponentDisable.Click
        RaiseEvent DisableComponents(Me, New EventArgs)
    End Sub

    Private Sub mnuRightClickParentAddTo_Click(sender As Object, e As System.EventArgs) Handles mnuRightClickParentAddTo.Click
        RaiseEvent ParentAddTo(Me, New EventArgs)
    End Sub

    Private Sub mnuRightClickParentRemoveFrom_Click(sender As Object, e As System.EventArgs) Handles mnuRightClickParentRemoveFrom.Click
        RaiseEvent ParentRemoveFrom(Me, New EventArgs)
    End Sub

    Private Sub mnuRightClickParentAddFlag_Click(sender As Object, e As System.EventArgs) Handles mnuRightClickParentAddFlag.Click
        RaiseEvent ParentAddFlag(Me, New EventArgs)
    End Sub

    Private Sub mnuRightClickParentRemoveFlag_Click(sender As Object, e As System.EventArgs) Handles mnuRightClickParentRemoveFlag.Click
        RaiseEvent ParentRemoveFlag(Me, New EventArgs)
    End Sub

    Private Sub mnuRightClickPaste_Click(sender As Object, e As System.EventArgs) Handles mnuRightClickPaste.Click
        ' The copy and paste events pass only the control, with no EventArgs.
        RaiseEvent PasteItems(Me)
    End Sub

    Private Sub mnuRightClickCopyTraits_Click(sender As Object, e As System.EventArgs) Handles mnuRightClickCopyTraits.Click
        RaiseEvent CopyItems(Me)
    End Sub

    Private Sub mnuRightClickCopyMods_Click(sender As Object, e As System.EventArgs) Handles mnuRightClickCopyMods.Click
        RaiseEvent CopyMods(Me)
    End Sub


    Private Sub mnuRightClickNeedsCheckAll_Click(sender As Object, e As System.EventArgs) Handles mnuRightClickNeedsCheckAll.Click
        RaiseEvent NeedsCheckAll(Me, New EventArgs)
    End Sub

    Private Sub mnuRightClickNeedsCheckSelected_Click(sender As Object, e As System.EventArgs) Handles mnuRightClickNeedsCheckSelected.Click
        RaiseEvent NeedsCheckSelected(Me, New EventArgs)
    End Sub

    Private Sub mnuRightClickLoadoutAdd_Click(sender As Object, e As EventArgs) Handles mnuRightClickLoadoutAdd.Click
        RaiseEvent LoadoutAdd(Me, New EventArgs)
    End Sub

    Private Sub mnuRightClickLoadoutRemove_Click(sender As Object, e As EventArgs) Handles mnuRightClickLoadoutRemove.Click
        RaiseEvent LoadoutRemove(Me, New EventArgs)
    End Sub

    Private Sub mnuRightClickConvertTemplate_Click(sender As Object, e As EventArgs) Handles mnuRightClickConvertTemplate.Click
        RaiseEvent ConvertTemplate(Me, New EventArgs)
    End Sub


    Private Sub Option1ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Option1ToolStripMenuItem.Click
        ' The Option items set the character header's sort marker to down, up or none, then redraw
        ' through RefreshCharList.
        MyCharColorProfile.SortOrderMarker = BoxSettingsBasic.SortOrderMarkerType.Down
        RefreshCharList()
    End Sub

    Private Sub Option2ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Option2ToolStripMenuItem.Click
        MyCharColorProfile.SortOrderMarker = BoxSettingsBasic.SortOrderMarkerType.Up
        RefreshCharList()
    End Sub

    Private Sub Option3ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Option3ToolStripMenuItem.Click
        MyCharColorProfile.SortOrderMarker = BoxSettingsBasic.SortOrderMarkerType.None
        RefreshCharList()
    End Sub

    ''' <summary>
    ''' Returns Nothing, not an empty collection, when nothing is selected, so callers must check.
    ''' Adding to or removing from the returned collection leaves SelectedItems unchanged.
    ''' </summary>
    Public Function GetSelectedItems() As SortedTraitCollection
        Dim curItem As GCATrait
        Dim ret As SortedTraitCollection = Nothing

        If SelectedItems.Count > 0 Then
            ret = New SortedTraitCollection
            For Each curItem In SelectedItems
                ret.Add(curItem)
            Next
        End If

        Return ret
    End Function

    Public Sub ReBuildListItems()
        If MyCharacter Is Nothing Then Exit Sub

        ' Reloads the library items of the current type from the character's library and
        ' redisplays them; does nothing without a character.
        MyListItems = MyCharacter.Library.ItemsByType(MyCurrentListType)
        UpdateSysList(False)
    End Sub

    Public Sub ReBuildCharItems(Optional ByVal OverridePreserve As Boolean = False)
        ' Fields is reset before the character check, so with no character it ends up empty and
        ' the drag handlers skip their Fields lookups.
        Fields = New System.Collections.ArrayList

        If MyCharacter Is Nothing Then Exit Sub

        MyTraits = New SortedTraitCollection
        MyTraits = MyCharacter.ItemsByType(MyCurrentListType)
        ' CreateFields runs after MyTraits is loaded and before UpdateCharList, which displays the
        ' new traits.
        CreateFields()

        If OverridePreserve Then
            PreserveSelected = True
        Else
            PreserveSelected = False
        End If

        UpdateCharList()
        UpdateCatsCombo()
    End Sub

    Private Sub UpdateCatsCombo()
        Dim itemCount As Integer = 0
        Dim i, catCount As Integer
        Dim selIndex As Integer = 0

        If MyCharacter Is Nothing Then Exit Sub

        ' The combo is owner-drawn only when the character's Cats and CombinedCats differ in
        ' count; AdjustLayout runs in both cases.
        If MyCharacter.Cats.Count() <> MyCharacter.CombinedCats.Count() Then
            comboCats.DrawMode = DrawMode.OwnerDrawFixed
            comboCats.ItemHeight = LineHeight
            AdjustLayout()
        Else
            comboCats.DrawMode = DrawMode.Normal
            AdjustLayout()
        End If

        Dim cats As SortedCatCollection
        With comboCats
            .BeginUpdate()
            .Items.Clear()
            ' Index 0 is always "All categories", the optional custom filter takes index 1, and
            ' matching categories follow. With the filter on and the current category equal to the
            ' second matching one, selIndex is 3.
            .Items.Add("All categories")

            itemCount = 0
            selIndex = 0

            If UIConfig.UseCustomFilter(MyCurrentListType) Then
                itemCount = itemCount + 1
                .Items.Add(UIConfig.CustomFilter(MyCurrentListType))
                ' The custom filter is matched case-sensitively, while categories below are
                ' compared in lower case.
                If UIConfig.CurDisplayCat(MyCurrentListType) = UIConfig.CustomFilter(MyCurrentListType) Then
                    selIndex = itemCount
                End If
            End If

            MyCats = MyCharacter.CombinedCats
            cats = MyCats
            catCount = cats.Count()
            ' The category collection is indexed from 1 to its Count.
            For i = 1 To catCount
                If cats(i).ItemType = MyCurrentListType Then
                    itemCount = itemCount + 1
                    .Items.Add(cats(i).Name)
                    If LCase(UIConfig.CurDisplayCat(MyCurrentListType)) = LCase(cats(i).Name) Then
                        selIndex = itemCount
                    End If
                End If
            Next

            ' If a load is already under way, the combo falls back to "All categories"; otherwise
            ' Loading is set around the assignment so CategoryChanged does not run.
            If Loading Then
                .SelectedIndex = 0
            Else
                Loading = True
                .SelectedIndex = selIndex
                Loading = False
            End If
            .EndUpdate()
        End With
    End Sub

    Private Sub CategoryChanged()
        ' Stores the selected text as the current category for this list type, the same string
        ' UpdateCatsCombo later matches to restore the selection, then rebuilds.
        UIConfig.CurDisplayCat(MyCurrentListType) = CStr(comboCats.Items(comboCats.SelectedIndex))
        Rebuild()
    End Sub

    Private Function ValidTrait(ByVal curItem As GCATrait) As Boolean
        ' A trait with a non-empty "hide" tag is rejected unless hidden items are shown for this
        ' list type.
        If curItem.TagItem("hide") <> "" AndAlso Not UIConfig.ShowHidden(MyCurrentListType) Then
            Return False
        End If
        Return True
    End Function

End Class
