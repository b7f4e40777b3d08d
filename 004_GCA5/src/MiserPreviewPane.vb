' Extends a C1 preview pane so that regions of a generated character sheet can be clicked and
' edited in place. Each region is a RenderObject whose UserData is a GCA5Engine.SheetActionField.
' Mouse handlers hit-test the page fragments to find such a region: a single click selects its
' trait, and a double click builds EditObjectField entries and creates real WinForms controls laid
' over the page at the region's on-screen bounds. RedrawEditObjects repositions and rescales those
' controls after scrolling or regeneration, and EndEditObjects copies edited text back into the
' traits or character before removing and disposing the controls. Permanent buttons are kept in a
' separate collection rebuilt by ActivatePermanentObjects, while Suspended, RefreshingObjects and
' DeletingObjects stop redraw or teardown from running during a rebuild or re-entering itself.
Imports C1.C1Preview
Imports C1.Win.C1Preview

Public Class MiserPreviewPane
    Inherits C1.Win.C1Preview.C1PreviewPane

    ''' <summary>
    ''' Raised after every double click, including one that starts editing rather than zooming.
    ''' </summary>
    Public Event ZoomChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    ''' <summary>
    ''' Raised through ShowCharacterInfo after a single click selects a trait; listeners can read
    ''' the selection through GetSelectedItems.
    ''' </summary>
    Public Event ItemsSelected(ByVal sender As Object)

    ''' <summary>
    ''' One editable region: the RenderObject it overlays, its action field, the control created for
    ''' it, and child entries built from the field's ExtraActionFields. OriginalTextValue holds the
    ''' text the control started with, so GatherTextFromControl writes back only values that
    ''' changed.
    ''' </summary>
    Private Class EditObjectField
        Public Property EditControl() As Control
        Public Property RenderObject() As C1.C1Preview.RenderObject
        Public Property ActionField() As GCA5Engine.SheetActionField
        Public Property Children() As List(Of EditObjectField) = New List(Of EditObjectField)
        Public Property OriginalTextValue() As String = ""
    End Class

    Public Event EditingStarted(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event EditingEnded(ByVal sender As Object, ByVal e As System.EventArgs)
    ''' <summary>
    ''' Character that owns the field being edited, set in ActivateEditObjects and used by
    ''' EndEditObjects to signal a change; stays Nothing until the first edit starts.
    ''' </summary>
    Private MyChar As GCA5Engine.GCACharacter = Nothing
    ''' <summary>
    ''' Set while RedrawEditObjects or RedrawPermanentObjects runs, so that a nested redraw call
    ''' returns at once.
    ''' </summary>
    Private RefreshingObjects As Boolean = False
    ''' <summary>
    ''' Set during EndEditObjects. Removing a focused text box can raise its Leave handler, which
    ''' calls EndEditObjects again; this flag makes such a nested call return.
    ''' </summary>
    Private DeletingObjects As Boolean = False
    ''' <summary>
    ''' Traits whose score, level or tag text was written back during the current EndEditObjects, so
    ''' each is recalculated once afterwards.
    ''' </summary>
    Private UpdatedTraits As New List(Of GCA5Engine.GCATrait)
    ''' <summary>
    ''' Bit flags of TextFrom values recording whether written-back text belonged to the character,
    ''' a trait or both; for example 1 + 2 = 3 for both.
    ''' </summary>
    Private HadTextControls As TextFrom = 0
    ''' <summary>
    ''' The action-field render object last found under the cursor by OnMouseMove; clicks act only
    ''' when the clicked object is this same object.
    ''' </summary>
    Private _roUnderMouse As C1.C1Preview.RenderObject
    Private _roUnderMouseRect As Rectangle
    Private _hilitePen As New Pen(New SolidBrush(Color.FromArgb(128, Color.Red)), 4)
    ''' <summary>
    ''' While True, RedrawEditObjects and RedrawPermanentObjects do nothing; set by SuspendUpdates
    ''' and during ActivatePermanentObjects.
    ''' </summary>
    Private Suspended As Boolean = False
    ''' <summary>
    ''' Traits chosen by the last single click or trait button action; GetSelectedItems hands out a
    ''' copy.
    ''' </summary>
    Private SelectedItems As New GCA5Engine.SortedTraitCollection

    ''' <summary>
    ''' Repositions the overlay controls whenever the pane scrolls, because they are real child
    ''' controls and do not move with the rendered page.
    ''' </summary>
    Protected Overrides Sub OnPropertyChanged(ByVal propertyName As String)
        MyBase.OnPropertyChanged(PropertyName)
        If MyEditObjects Is Nothing Then Exit Sub 'we get a JIT error, so just wait
        ' Nothing to reposition when neither active nor permanent controls exist.
        If MyEditObjects.Count = 0 AndAlso MyPermanentObjects.Count = 0 Then Exit Sub

        Select Case PropertyName
            Case "PreviewScrollPosition"
                RedrawEditObjects()
        End Select
    End Sub

    Protected Overrides Sub OnLeave(ByVal e As System.EventArgs)
        MyBase.OnLeave(e)
    End Sub

    Protected Overrides Sub OnEnter(ByVal e As System.EventArgs)
        MyBase.OnEnter(e)
    End Sub

    Protected Overrides Sub OnLayout(ByVal levent As System.Windows.Forms.LayoutEventArgs)
        MyBase.OnLayout(levent)
        If Suspended Then Exit Sub
    End Sub

    ''' <summary>
    ''' Single click selects the trait under the cursor and, for the right button, opens the trait
    ''' popup menu at the click. Any open editors are closed first on every path, which writes back
    ''' their text.
    ''' </summary>
    Protected Overrides Sub OnMouseClick(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseClick(e)

        Dim ptCurs As New Point(e.X, e.Y)
        Dim dLoc As PointF
        Dim iPageIdx As Integer

        ' ClientToDocument gives a page index below zero when the point is outside every page.
        Me.ClientToDocument(ptCurs, iPageIdx, dLoc)
        If iPageIdx >= 0 Then 'only if we're inbounds
            Dim RO As C1.C1Preview.RenderObject
            RO = FindRenderObject(Me.Document, iPageIdx, dLoc, Me.DpiX, Me.DpiY)
            ' Requires the hit object to be the one tracked by OnMouseMove and to carry a
            ' SheetActionField.
            If RO Is _roUnderMouse AndAlso _roUnderMouse IsNot Nothing AndAlso TypeOf _roUnderMouse.UserData Is GCA5Engine.SheetActionField Then
                EndEditObjects()
                If TypeOf _roUnderMouse.UserData.ActionObject Is GCA5Engine.GCATrait Then
                    Dim curItem As GCA5Engine.GCATrait = _roUnderMouse.UserData.ActionObject

                    ' The selection is replaced, not extended, so this path always leaves exactly
                    ' one selected trait.
                    SelectedItems.Clear()
                    SelectedItems.Add(curItem)
                    ShowCharacterInfo()

                    If e.Button = MouseButtons.Right Then
                        FrmMain.popupTraitBoxes.Show(Me.PointToScreen(e.Location))
                    End If
                    ' Returning here skips the final EndEditObjects, which already ran above.
                    Exit Sub
                End If
            End If
        End If
        ' Reached when the click missed a page, missed an action field, or hit a field whose
        ' action object is not a trait.
        EndEditObjects()
    End Sub

    ''' <summary>
    ''' A right double click zooms out. A left double click on an action field starts in-place
    ''' editing of it, and anywhere else it zooms in.
    ''' </summary>
    Protected Overrides Sub OnMouseDoubleClick(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)

        If e.Button = Windows.Forms.MouseButtons.Right Then
            Me.DoZoomOut()
        Else
            Dim RO As Object = Nothing

            Dim ptCurs As New Point(e.X, e.Y)
            Dim dLoc As PointF
            Dim iPageIdx As Integer

            Me.ClientToDocument(ptCurs, iPageIdx, dLoc)
            If iPageIdx >= 0 Then 'only if we're inbounds
                Dim C1RO As C1.C1Preview.RenderObject
                C1RO = FindRenderObject(Me.Document, iPageIdx, dLoc, Me.DpiX, Me.DpiY)
                If C1RO Is _roUnderMouse AndAlso _roUnderMouse IsNot Nothing AndAlso TypeOf _roUnderMouse.UserData Is GCA5Engine.SheetActionField Then
                    RO = _roUnderMouse.UserData.ActionObject
                    ' ActivateEditObjects reads ActiveRenderObject, so it has to be set before
                    ' that call below.
                    ActiveRenderObject = _roUnderMouse
                End If
            End If

            If RO IsNot Nothing Then
                ' iPageIdx is the page that was clicked; related fields are only searched on that
                ' page.
                ActivateEditObjects(iPageIdx)
            Else
                Me.DoZoomIn()
            End If
        End If
        RaiseEvent ZoomChanged(Me, New System.EventArgs)
    End Sub

    ''' <summary>
    ''' Tracks the action field under the cursor, repaints when it changes and shows a hand cursor
    ''' over action fields.
    ''' </summary>
    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)

        Dim dLoc As PointF
        Dim iPageIdx As Integer
        Dim ptCurs As New Point(e.X, e.Y)

        Me.ClientToDocument(ptCurs, iPageIdx, dLoc)
        If iPageIdx >= 0 Then 'only if we're inbounds
            Dim RO As C1.C1Preview.RenderObject
            RO = FindRenderObject(Me.Document, iPageIdx, dLoc, Me.DpiX, Me.DpiY)
            ' Repaints only when the hit object changes, not on every move.
            If RO IsNot _roUnderMouse Then
                _roUnderMouse = RO
                Me.Invalidate()
            End If
            'if there is a RenderObject under the cursor - change cursor icon
            If RO IsNot Nothing Then
                Me.Cursor = Cursors.Hand
            Else
                Me.Cursor = PreviewCursors.HandHover
            End If
        End If
    End Sub

    ''' <summary>
    ''' Repaints the area last stored as the highlight rectangle.
    ''' </summary>
    Private Sub ClearCurrentROHighlight()
        Me.Invalidate(_roUnderMouseRect)
    End Sub

    ''' <summary>
    ''' Page-level entry point: casts the document and searches the top-level fragments of that
    ''' page.
    ''' </summary>
    Private Function FindRenderObject(ByVal document As Object, _
                                ByVal pageIdx As Integer, _
                                ByVal pt As PointF, _
                                ByVal dpix As Double, _
                                ByVal dpiy As Double) As C1.C1Preview.RenderObject

        Dim dc As C1PrintDocument = CType(document, C1PrintDocument)
        If dc IsNot Nothing Then
            Return FindRenderObject(dc.Pages(pageIdx).Fragments, pt, dpix, dpiy)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Hit test over a fragment collection. Each fragment's bounds are converted from render units
    ''' into document units at the pane's resolution and tested against the point, and the first
    ''' match in collection order wins. Inside a matching fragment, a child carrying a
    ''' SheetActionField takes priority over the fragment itself. A fragment without an action field
    ''' is skipped even if it contains the point.
    ''' </summary>
    Private Function FindRenderObject(ByVal frags As RenderFragmentCollection, _
                                ByVal pt As PointF, _
                                ByVal dpix As Single, _
                                ByVal dpiy As Single) As C1.C1Preview.RenderObject

        For Each rf As C1.C1Preview.RenderFragment In frags
            Dim rbnd As RectangleD = rf.Document.FromRU(rf.Bounds, UnitTypeEnum.Document, dpix, dpiy)
            Dim ptrf As RectangleF = New RectangleF(CSng(rbnd.X), CSng(rbnd.Y), _
                                                    CSng(rbnd.Width), CSng(rbnd.Height))

            If ptrf.Contains(pt) Then
                'FOUND Object under mouse: first check any children or fallback to this object?

                If rf.RenderObject.Children.Count > 0 Then
                    ' Child fragment bounds are relative to their parent, so the point is shifted
                    ' into the parent's space; for example, a point at (300, 120) inside a parent
                    ' at (250, 100) is searched as (50, 20).
                    pt.X -= rbnd.Left
                    pt.Y -= rbnd.Top

                    Dim childRO As C1.C1Preview.RenderObject = FindRenderObject(rf.Children, pt, dpix, dpiy)
                    If childRO IsNot Nothing AndAlso childRO.UserData IsNot Nothing AndAlso TypeOf childRO.UserData Is GCA5Engine.SheetActionField Then
                        Return childRO
                    End If
                End If

                'No child objects - so is this an editable object?
                If (rf.RenderObject.UserData IsNot Nothing) AndAlso TypeOf rf.RenderObject.UserData Is GCA5Engine.SheetActionField Then
                    Return rf.RenderObject
                End If
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Same hit test as the mouse handlers, starting from a screen point instead of a client point.
    ''' </summary>
    Private Function FindRoUnderScreenPoint(ByVal screenPt As Point) As C1.C1Preview.RenderObject
        Dim doc As C1PrintDocument = TryCast(Me.Document, C1PrintDocument)
        If doc Is Nothing Then Return Nothing
        Dim pt As Point = Me.PointToClient(screenPt)

        Dim loc As PointF
        Dim pageIdx As Integer
        Me.ClientToDocument(pt, pageIdx, loc)
        If pageIdx >= 0 Then
            Return FindRenderObject(doc, pageIdx, loc, Me.DpiX, Me.DpiY)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Regenerates the document while keeping the scroll position, then moves the overlay controls
    ''' to the new layout. The layout section is disposed only after the scroll position is
    ''' restored.
    ''' </summary>
    Private Sub RegenerateDocument(ByVal doc As C1.C1Preview.C1PrintDocument)
        Dim layoutSugarBox As New C1.Win.C1Preview.C1PreviewPane.LayoutSection(Me, C1.Win.C1Preview.HistorySavedActionsEnum.None)
        Dim scrollPos As PointF = Me.PreviewScrollPosition
        doc.Generate()
        Me.PreviewScrollPosition = scrollPos
        layoutSugarBox.Dispose()
        RedrawEditObjects()
    End Sub

    ''' <summary>
    ''' Page-level entry point for gathering every action field on one page that belongs to the same
    ''' trait or character as the clicked one.
    ''' </summary>
    Private Sub BuildRelatedRenderObjects(ByVal document As Object, ByVal PageIdx As Integer, ByVal CurrentRenderObject As C1.C1Preview.RenderObject)
        Dim dc As C1PrintDocument = CType(document, C1PrintDocument)
        If dc IsNot Nothing Then
            BuildRelatedRenderObjects(dc.Pages(PageIdx).Fragments, CurrentRenderObject)
        End If
    End Sub

    ''' <summary>
    ''' Fields are matched by the CollectionKey of their action objects, so every field for the same
    ''' trait on the page joins the edit set. Permanent buttons are excluded, and BuildOKToAddObject
    ''' drops any RunID already present. Child fragments are searched whether or not the parent
    ''' matched.
    ''' </summary>
    Private Sub BuildRelatedRenderObjects(ByVal frags As C1.C1Preview.RenderFragmentCollection, ByVal CurrentRenderObject As C1.C1Preview.RenderObject)
        ' Loop through each object, looking for ones related to this one (same trait)
        Dim ThisObj As Object = CurrentRenderObject.UserData.ActionObject

        ' Only traits and characters are compared by CollectionKey; any other action object gets
        ' no related fields.
        If TypeOf ThisObj Is GCA5Engine.GCATrait OrElse TypeOf ThisObj Is GCA5Engine.GCACharacter Then
            For Each rf As C1.C1Preview.RenderFragment In frags
                'Find the ActionField object
                If rf.RenderObject.UserData IsNot Nothing AndAlso TypeOf rf.RenderObject.UserData Is GCA5Engine.SheetActionField Then
                    Dim CurrentObj = rf.RenderObject.UserData.ActionObject
                    'Check for GCATrait or GCACharacter type based on parent field's class
                    If TypeOf CurrentObj Is GCA5Engine.GCATrait OrElse TypeOf CurrentObj Is GCA5Engine.GCACharacter Then
                        ' Are they equal based on the CollectionKey object?
                        If CurrentObj.CollectionKey = ThisObj.CollectionKey Then
                            'Yes?  Then check for valid ActionField objects and add them to the general group.
                            Dim saf As GCA5Engine.SheetActionField = rf.RenderObject.UserData
                            'Make sure it's editable - not every field is an editable field
                            Select Case saf.ActionType
                                Case Is = GCA5Engine.SheetAction.PermanentButtonTest
                                    'Permanent objects are handled separately
                                    Continue For
                                Case Else
                                    ' RunID identifies an action field, so a field is never added
                                    ' twice, nor alongside a permanent button with the same RunID.
                                    If BuildOKToAddObject(saf.RunID) Then
                                        Dim eo As New EditObjectField
                                        eo.RenderObject = rf.RenderObject
                                        eo.ActionField = saf
                                        MyEditObjects.Add(eo)
                                    End If
                            End Select

                        End If
                    End If
                End If

                'Also add those objects that are children to the ActionField
                If rf.RenderObject.Children.Count > 0 Then
                    BuildRelatedRenderObjects(rf.Children, CurrentRenderObject)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns False when the RunID already belongs to a permanent object or to the current edit
    ''' set, and True otherwise; with both collections empty, any RunID is accepted.
    ''' </summary>
    Private Function BuildOKToAddObject(ByVal RunID As Long) As Boolean
        'check for PermanentObject
        For Each eo As EditObjectField In MyPermanentObjects
            If eo.ActionField.RunID = RunID Then
                Return False
            End If
        Next

        'Check for already added object
        For Each eo As EditObjectField In MyEditObjects
            If eo.ActionField.RunID = RunID Then
                Return False
            End If
        Next

        'else
        Return True
    End Function

    ''' <summary>
    ''' Closes in-place editing. It copies control text into the data, removes and disposes every
    ''' edit control, tells the engine about changes and raises EditingEnded. Called from clicks,
    ''' the Enter key, leaving score or level boxes, the delete button and EndEditing.
    ''' </summary>
    Private Sub EndEditObjects()
        If DeletingObjects Then Exit Sub
        DeletingObjects = True

        ' Both trackers are reset before ClearActiveEditObjects, which refills them from the
        ' controls about to be removed.
        UpdatedTraits.Clear()
        HadTextControls = 0

        ClearActiveEditObjects()
        ' Cleared so that a later activation needs a new double click to choose its object.
        ActiveRenderObject = Nothing

        'End result of adding/updating a textbox
        If HadTextControls <> 0 Then
            ' Need to check if we can calibrate, re-calc, and resort the Traits on this sheet
            Dim hadUpdates As Boolean = False
            ' Each changed trait is recalculated. If none reports Dirty afterwards, the character
            ' is told it was updated instead.
            If UpdatedTraits.Count > 0 Then
                For Each curItem As GCA5Engine.GCATrait In UpdatedTraits
                    curItem.Calculate()
                    If curItem.Dirty Then hadUpdates = True
                Next
                If Not hadUpdates Then
                    If MyChar IsNot Nothing Then
                        hadUpdates = True
                        MyChar.Updated()
                    End If
                End If
            End If
            ' Still False when no traits were listed, for instance when only character fields
            ' changed.
            If Not hadUpdates Then
                MyChar.Updated()
            End If
        End If
        DeletingObjects = False
        ' Raised on every completed call, even when nothing was open or changed.
        RaiseEvent EditingEnded(Me, New System.EventArgs)
    End Sub

    ''' <summary>
    ''' Works in two passes: every control's text is read while all controls still exist, and only
    ''' then are the controls removed. Removing first would lose the edited values.
    ''' </summary>
    Private Sub ClearActiveEditObjects()
        'Pass 1 - get the text from the controls
        For Each eo As EditObjectField In MyEditObjects
            GatherTextFromControls(eo)
        Next

        'Pass 2 - full clear of the controls - including children
        For Each eo As EditObjectField In MyEditObjects
            RemoveEditControl(eo)
        Next

        'Clear the collection
        MyEditObjects.Clear()
    End Sub

    ''' <summary>
    ''' Removes children before the parent, then hides, detaches and disposes the control. The font
    ''' is disposed only when the control owns it, not when it shares the parent's font or the
    ''' default font.
    ''' </summary>
    Private Sub RemoveEditControl(ByVal eo As EditObjectField)
        'remove child objects first
        If eo.Children.Count > 0 Then
            For Each childEO As EditObjectField In eo.Children
                RemoveEditControl(childEO)
            Next
        End If

        'Remove and dispose of the EditControl
        If eo.EditControl Is Nothing Then Exit Sub

        Dim c As Control = eo.EditControl
        c.Visible = False 'added to attempt to flicker as little as possible
        c.Enabled = False
        ' A control that was never added to a parent is disposed directly, with no font of its own
        ' to release.
        If c.Parent Is Nothing Then
            eo.EditControl = Nothing
            DisposeEditControl(c, eo.ActionField, Nothing)
            Exit Sub
        End If
        Dim ownFont As Font = Nothing
        ' A font that is the parent's or the default one is shared and has to outlive this
        ' control.
        If c.Font IsNot c.Parent.Font AndAlso c.Font IsNot Control.DefaultFont Then ownFont = c.Font
        If c.Parent.Controls.Contains(c) Then
            c.Parent.Controls.Remove(c)
        End If
        eo.EditControl = Nothing
        DisposeEditControl(c, eo.ActionField, ownFont)
    End Sub

    ''' <summary>
    ''' Disposes the control, then any button image the control created itself. Images taken from
    ''' the action field are left alone because the field keeps using them, while bitmaps built from
    ''' resources in AddControl are disposed here.
    ''' </summary>
    Private Sub DisposeEditControl(ByVal c As Control, ByVal saf As GCA5Engine.SheetActionField, ByVal ownFont As Font)
        Dim img As Image = Nothing
        Dim b As ButtonBase = TryCast(c, ButtonBase)
        If b IsNot Nothing AndAlso b.Image IsNot Nothing AndAlso (saf Is Nothing OrElse b.Image IsNot saf.Image) Then img = b.Image
        c.Dispose()
        If img IsNot Nothing Then img.Dispose()
        If ownFont IsNot Nothing Then ownFont.Dispose()
    End Sub
    ''' <summary>
    ''' Depth-first: reads the entry's own control, then each child tree.
    ''' </summary>
    Private Sub GatherTextFromControls(ByVal eo As EditObjectField)
        GatherTextFromControl(eo)
        If eo.Children.Count > 0 Then
            For Each childEO As EditObjectField In eo.Children
                GatherTextFromControls(childEO)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Writes the control's value back to the action object when it differs from OriginalTextValue,
    ''' and records which kind of object changed. Labels, buttons and panels fall into Case Else and
    ''' write nothing.
    ''' </summary>
    Private Sub GatherTextFromControl(ByVal eo As EditObjectField)
        ' Need to enable the save the text at some point (if necessary) 
        Dim saf As GCA5Engine.SheetActionField = eo.ActionField
        Dim needsupdate As Boolean = False
        Dim c As Control = eo.EditControl

        'determine how to get the resulting text
        Select Case saf.ActionType
            Case Is = GCA5Engine.SheetAction.TagItemTextBox
                needsupdate = False
                If c.Text <> eo.OriginalTextValue Then
                    saf.ActionObject.tagitem(saf.ActionTag) = c.Text
                    needsupdate = True
                End If
            Case Is = GCA5Engine.SheetAction.TagItemRichTextBox
                ' Only TagItemRichTextBox entries get a RichTextBox in AddControl, so this cast
                ' holds for them.
                Dim rtb As RichTextBox = c
                needsupdate = False
                If rtb.Rtf <> eo.OriginalTextValue Then
                    saf.ActionObject.tagitem(saf.ActionTag) = rtb.Rtf
                    needsupdate = True
                End If
            Case Is = GCA5Engine.SheetAction.ScoreTextBox
                If c.Text <> eo.OriginalTextValue Then
                    Dim strOut As String = ""
                    Dim scoreOut As Double = 0
                    strOut = c.Text
                    ' Non-numeric input leaves the score at 0, and CInt rounds numeric input; for
                    ' example "12.6" gives 13 and "abc" gives 0.
                    If IsNumeric(strOut) Then
                        scoreOut = CInt(strOut)
                    End If
                    ' Character scores are compared but not written back.
                    If TypeOf saf.ActionObject Is GCA5Engine.GCACharacter Then
                        'do nothing with Character object (at least for now)
                    ElseIf TypeOf saf.ActionObject Is GCA5Engine.GCATrait Then
                        If UpdatedTraits.Contains(saf.ActionObject) = False Then
                            UpdatedTraits.Add(saf.ActionObject)
                        End If
                        saf.ActionObject.SetScoreTo(scoreOut)
                        needsupdate = True
                    End If
                End If
            Case Is = GCA5Engine.SheetAction.LevelTextBox
                If c.Text <> eo.OriginalTextValue Then
                    Dim strOut As String = ""
                    Dim levelOut As Double = 0
                    strOut = c.Text
                    ' CDbl keeps fractions, so "2.5" gives 2.5, while non-numeric text gives 0.
                    ' Levels are written through SetScoreTo as well.
                    If IsNumeric(strOut) Then
                        levelOut = CDbl(strOut)
                    End If
                    If TypeOf saf.ActionObject Is GCA5Engine.GCACharacter Then
                        'do nothing with Character object (at least for now)
                    ElseIf TypeOf saf.ActionObject Is GCA5Engine.GCATrait Then
                        If UpdatedTraits.Contains(saf.ActionObject) = False Then
                            UpdatedTraits.Add(saf.ActionObject)
                        End If
                        saf.ActionObject.SetScoreTo(levelOut)
                        needsupdate = True
                    End If
                End If
            Case Else
                'nothing to do
        End Select

        ' Each kind is added to HadTextControls once. The And test skips the addition when the bit
        ' is already set, so repeated trait edits keep the value at 2 rather than growing to 4.
        If needsupdate Then
            If TypeOf saf.ActionObject Is GCA5Engine.GCACharacter Then
                If HadTextControls And TextFrom.Character Then
                    'nothing to do
                Else
                    HadTextControls += TextFrom.Character
                End If
            ElseIf TypeOf saf.ActionObject Is GCA5Engine.GCATrait Then
                ' Tag text edits on traits are added to the list here; score and level edits were
                ' already added above.
                If UpdatedTraits.Contains(saf.ActionObject) = False Then
                    UpdatedTraits.Add(saf.ActionObject)
                End If
                If HadTextControls And TextFrom.Trait Then
                    'nothing to do
                Else
                    HadTextControls += TextFrom.Trait
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Bit values combined in HadTextControls.
    ''' </summary>
    Private Enum TextFrom
        None = 0
        Character = 1
        Trait = 2
    End Enum


#Region "RO Fragment Methods"

    ''' <summary>
    ''' Entries of the current in-place edit, rebuilt by ActivateEditObjects and emptied by
    ''' EndEditObjects.
    ''' </summary>
    Private MyEditObjects As New List(Of EditObjectField)
    ''' <summary>
    ''' Render object that was double-clicked; ActivateEditObjects starts from it.
    ''' </summary>
    Private ActiveRenderObject As C1.C1Preview.RenderObject
    ''' <summary>
    ''' Permanent button entries found across all pages. They are kept apart from MyEditObjects so
    ''' that EndEditObjects leaves them in place.
    ''' </summary>
    Private MyPermanentObjects As New Microsoft.VisualBasic.Collection
    ''' <summary>
    ''' Places a control over the client rectangle of its render object according to the field's
    ''' Dock and EdgeAlign. Inside alignment keeps the control within the rectangle, and other
    ''' values put it just outside the docked edge. Controls inside a tagged panel are skipped
    ''' because the panel's docking lays them out.
    ''' </summary>
    Private Sub ArrangeControl(ByVal c As Control, ByVal rectf As RectangleF)
        If c Is Nothing Then Exit Sub
        If c.Tag Is Nothing Then Exit Sub
        Dim saf As GCA5Engine.SheetActionField = c.Tag
        'Check for child controls - don't arrange these as formally
        If TypeOf c.Parent Is Panel AndAlso c.Parent.Tag IsNot Nothing Then Exit Sub

        Select Case saf.Dock
            Case Is = GCA5Engine.PanelDockStyle.Fill
                ' Labels get equal minimum and maximum sizes so that AutoSize cannot resize them
                ' away from the region.
                c.Size = rectf.Size.ToSize
                If TypeOf c Is Label Then
                    c.MinimumSize = New Size(rectf.Size.ToSize)
                    c.MaximumSize = New Size(rectf.Size.ToSize)
                End If
                c.Location = New Point(rectf.X, rectf.Y)
            Case Is = GCA5Engine.PanelDockStyle.Top
                c.Width = rectf.Width
                If TypeOf c Is Label Then
                    c.MinimumSize = New Size(rectf.Width, 0)
                    c.MaximumSize = New Size(rectf.Width, 0)
                End If
                If saf.EdgeAlign = GCA5Engine.EdgeAlign.Inside Then
                    c.Location = New Point(rectf.X, rectf.Y)
                Else
                    ' Outside alignment sits above the region; for example, a 26-pixel-high
                    ' control for a region starting at Y 100 goes to Y 74.
                    c.Location = New Point(rectf.X, rectf.Y - c.Height)
                End If
            Case Is = GCA5Engine.PanelDockStyle.Bottom
                c.Width = rectf.Width
                If TypeOf c Is Label Then
                    c.MinimumSize = New Size(rectf.Width, 0)
                    c.MaximumSize = New Size(rectf.Width, 0)
                End If
                If saf.EdgeAlign = GCA5Engine.EdgeAlign.Inside Then
                    c.Location = New Point(rectf.X, rectf.Bottom - c.Height)
                Else
                    c.Location = New Point(rectf.X, rectf.Bottom)
                End If
            Case Is = GCA5Engine.PanelDockStyle.Left
                Dim diffYPos As Integer = 0
                ' MinimumSize can stop the height from shrinking, and then the control is centred
                ' vertically on the region. For example, a 26-pixel button beside a 20-pixel row
                ' gets diffYPos 3 and, with outside alignment, starts 3 pixels above the row.
                c.Height = rectf.Height
                If rectf.Height > c.Height Then
                    c.Height = rectf.Height
                Else
                    diffYPos = (c.Height - rectf.Height) / 2
                End If
                If saf.EdgeAlign = GCA5Engine.EdgeAlign.Inside Then
                    c.Location = New Point(rectf.X, rectf.Y)
                Else
                    c.Location = New Point(rectf.X - c.Width, rectf.Y - diffYPos)
                End If
            Case Is = GCA5Engine.PanelDockStyle.Right
                Dim diffYPos As Integer = 0
                c.Height = rectf.Height
                If rectf.Height > c.Height Then
                    c.Height = rectf.Height
                Else
                    diffYPos = (c.Height - rectf.Height) / 2
                End If
                If saf.EdgeAlign = GCA5Engine.EdgeAlign.Inside Then
                    ' Inside right alignment puts the control's right edge on the region's right
                    ' edge.
                    c.Location = New Point(rectf.Right - c.Width, rectf.Y)
                Else
                    c.Location = New Point(rectf.Right, rectf.Y - diffYPos)
                End If
            ' Undocked fields keep their own size and sit at the region's top-left corner.
            Case Else
                c.Location = New Point(rectf.X, rectf.Y)
        End Select
    End Sub

    ''' <summary>
    ''' Re-fits one control and its children to the current page view: the font is scaled with zoom,
    ''' the position comes from the region's client bounds, label text is refreshed, and the control
    ''' is then shown. Controls are created hidden and become visible only here.
    ''' </summary>
    Private Sub RedrawThisEditObject(ByVal eo As EditObjectField)
        Dim c As Control
        Dim RO As C1.C1Preview.RenderObject = eo.RenderObject
        Dim rectf As RectangleF
        Dim saf As GCA5Engine.SheetActionField = eo.ActionField
        c = eo.EditControl

        rectf = GetRenderObjectBounds(RO)
        If c IsNot Nothing Then
            Dim oldFont As Font = c.Font
            ' 8.25 points at zoom 1; at ZoomFactor 2, for example, the font is 16.5 points.
            c.Font = New Font(c.Font.Name, 8.25 * Me.ZoomFactor)
            ' The replaced font is disposed only when it was neither the default font nor shared
            ' with the parent.
            If oldFont IsNot Control.DefaultFont AndAlso (c.Parent Is Nothing OrElse oldFont IsNot c.Parent.Font) Then oldFont.Dispose()
            ArrangeControl(c, rectf)
            If TypeOf c Is Label Then
                ' An empty Text on the field means the label shows the action object's tag item
                ' named by ActionTag; a failed lookup shows "Error".
                If saf.Text = "" Then
                    ' Default in the actionfield tagitem field 
                    Try
                        c.Text = saf.ActionObject.tagitem(saf.ActionTag)
                    Catch ex As Exception
                        c.Text = "Error"
                    End Try
                Else
                    c.Text = saf.Text
                End If
            End If

            If eo.Children.Count > 0 Then
                For Each ceo As EditObjectField In eo.Children
                    RedrawThisEditObject(ceo)
                Next
            End If

            c.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Repositions the permanent controls first, then the current edit controls. Skipped while
    ''' suspended, and a call made during a redraw returns at once.
    ''' </summary>
    Private Sub RedrawEditObjects()
        If Suspended Then Exit Sub
        If RefreshingObjects Then Exit Sub
        RefreshingObjects = True

        If MyPermanentObjects IsNot Nothing Then
            For Each eo As EditObjectField In MyPermanentObjects
                RedrawThisEditObject(eo)
            Next
        End If

        If MyEditObjects IsNot Nothing Then
            For Each eo As EditObjectField In MyEditObjects
                RedrawThisEditObject(eo)
            Next
        End If
        RefreshingObjects = False
    End Sub


    ''' <summary>
    ''' Starts in-place editing for ActiveRenderObject, which the double-click handler sets. It
    ''' finds the owning character, closes any earlier edit, collects the fields to edit, creates
    ''' their controls, positions them and focuses the one that was clicked.
    ''' </summary>
    Private Sub ActivateEditObjects(ByVal pageIdx As Integer)
        'Need to have a supplementary method or setting that we call 
        'when starting the editing of a RenderObject
        Dim curRO As C1.C1Preview.RenderObject
        Dim RunID As Long = 0

        curRO = Me.ActiveRenderObject
        Dim curAct As GCA5Engine.SheetActionField = curRO.UserData
        RunID = curAct.RunID

        ' MyChar is assigned before EndEditObjects runs below, and that call uses it.
        If TypeOf curAct.ActionObject Is GCA5Engine.GCACharacter Then
            MyChar = curAct.ActionObject
        ElseIf TypeOf curAct.ActionObject Is GCA5Engine.GCATrait Then
            MyChar = GCA5Engine.modHelperFunctions.RootOwnerChar(curAct.ActionObject)
        End If

        BuildTestObjects(curRO, curAct)

        'end any current edits
        EndEditObjects()

        ' FamilyGroup edits every field of the same trait or character on the clicked page at
        ' once; otherwise only the clicked field is edited.
        If curAct.FamilyGroup Then
            BuildRelatedRenderObjects(Me.Document, pageIdx, curRO)
        Else
            Dim eo As New EditObjectField
            eo.RenderObject = curRO
            eo.ActionField = curAct
            MyEditObjects.Add(eo)
        End If

        ' Create the Edit Controls in the collection
        For Each eo As EditObjectField In MyEditObjects
            CreateEditObjectsTree(eo, Me)
        Next

        ' Redraw the screen - just like we would if we scrolled
        If MyEditObjects.Count > 0 Then
            RedrawEditObjects()
            For Each eo As EditObjectField In MyEditObjects
                ' Focus goes to the control of the clicked field, matched by RunID.
                If eo.ActionField.RunID = RunID Then
                    eo.EditControl.Focus()
                End If
            Next
            RaiseEvent EditingStarted(Me, New System.EventArgs)
        End If

    End Sub

    Private Sub BuildTestObjects(ByVal curRO As C1.C1Preview.RenderObject, ByVal saf As GCA5Engine.SheetActionField)
    End Sub

    ''' <summary>
    ''' Creates the control for an entry, adds it to CurrentParent and recurses for the field's
    ''' ExtraActionFields. A SplitPanel becomes the parent of its children, which are then docked by
    ''' their own Dock values and stacked by ZOrder. For other fields, the children become siblings
    ''' in the same parent.
    ''' </summary>
    Private Sub CreateEditObjectsTree(ByVal eo As EditObjectField, ByVal CurrentParent As Control)
        Dim c As Control
        Dim curRO As C1.C1Preview.RenderObject = eo.RenderObject
        Dim saf As GCA5Engine.SheetActionField = eo.ActionField

        Select Case saf.ActionType
            Case Is = GCA5Engine.SheetAction.SplitPanel
                c = AddControl(saf, eo)
                If c IsNot Nothing Then
                    eo.EditControl = c
                    CurrentParent.Controls.Add(c)
                    c.Tag = saf
                    c.Cursor = Cursors.Arrow
                    If saf.Name <> "" Then
                        c.Name = saf.Name
                    End If
                    If saf.ExtraActionFields.Count > 0 Then
                        For Each caf As GCA5Engine.SheetActionField In saf.ExtraActionFields
                            Dim ceo As New EditObjectField
                            ceo.RenderObject = curRO
                            ceo.ActionField = caf
                            eo.Children.Add(ceo)
                            CreateEditObjectsTree(ceo, c)
                        Next
                    End If

                    'Fixing Z-Order for these control
                    'Need to fix Docking too (because it could overlap objects)
                    Dim BringFrontList As New List(Of Control)
                    For Each cc As Control In c.Controls
                        ' Every child here was created by CreateEditObjectsTree, which sets Tag to
                        ' its SheetActionField, so the DirectCast holds.
                        Dim ccSaf As GCA5Engine.SheetActionField = DirectCast(cc.Tag, GCA5Engine.SheetActionField)
                        cc.Dock = ccSaf.Dock
                        If ccSaf.ZOrder > 0 Then
                            BringFrontList.Add(cc)
                        End If
                    Next

                    'Sort Z-Order List - large to small
                    Dim SortedFrontList As New List(Of Control)
                    ' One pass of adjacent swaps carries the largest ZOrder to the end of the
                    ' list; for example, ZOrders 3, 1, 2 become 1, 2, 3.
                    For i As Integer = 0 To BringFrontList.Count - 2
                        Dim ccc As Control
                        If BringFrontList.Item(i).Tag.Zorder > BringFrontList.Item(i + 1).Tag.Zorder Then
                            ccc = BringFrontList.Item(i)
                            BringFrontList.Item(i) = BringFrontList.Item(i + 1)
                            BringFrontList.Item(i + 1) = ccc
                        End If
                    Next

                    ' Time to fix Z-Order
                    For Each cc As Control In BringFrontList
                        cc.BringToFront()
                    Next

                End If
            Case Else
                c = AddControl(saf, eo)
                If c IsNot Nothing Then
                    eo.EditControl = c
                    CurrentParent.Controls.Add(c)
                    c.Tag = saf
                    c.Cursor = Cursors.Arrow
                    If saf.Name <> "" Then
                        c.Name = saf.Name
                    End If
                    If saf.ExtraActionFields.Count > 0 Then
                        For Each caf As GCA5Engine.SheetActionField In saf.ExtraActionFields
                            Dim ceo As New EditObjectField
                            ceo.RenderObject = curRO
                            ceo.ActionField = caf
                            eo.Children.Add(ceo)
                            CreateEditObjectsTree(ceo, CurrentParent)
                        Next
                    End If
                End If
        End Select


    End Sub

    ''' <summary>
    ''' Builds the hidden control for an action type: buttons for trait commands, text boxes for
    ''' tag, score and level fields, a panel for SplitPanel, and labels otherwise. Each branch
    ''' returns a new control carrying its field in Tag and with Visible False, for
    ''' RedrawThisEditObject to show later.
    ''' </summary>
    Private Function AddControl(ByVal saf As GCA5Engine.SheetActionField, ByVal eo As EditObjectField) As Control
        Select Case saf.ActionType
            Case Is = GCA5Engine.SheetAction.DecrementTrait
                Dim c As New Button
                ' A fixed 26x26 button; MinimumSize keeps ArrangeControl from shrinking it.
                c.Size = New Size(26, 26)
                c.MinimumSize = c.Size
                c.UseVisualStyleBackColor = True
                c.Tag = saf
                tooltipper.SetToolTip(c, "Decrement")
                c.Visible = False
                c.Enabled = True
                c.Text = ""
                If saf.Image Is Nothing Then
                    ' A new Bitmap copy from resources belongs to this button and is disposed with
                    ' it in DisposeEditControl; an image supplied by the field is shared.
                    c.Image = New Bitmap(My.Resources.alpha_16_minus)
                Else
                    c.Image = saf.Image
                End If
                AddHandler c.Click, AddressOf ButtonClickHandler
                AddHandler c.MouseMove, AddressOf EditObject_MouseMove
                Return c
            Case Is = GCA5Engine.SheetAction.IncreaseTrait
                Dim c As New Button
                c.Size = New Size(26, 26)
                c.MinimumSize = c.Size
                c.UseVisualStyleBackColor = True
                c.Tag = saf
                tooltipper.SetToolTip(c, "Increment")
                c.Visible = False
                c.Enabled = True
                c.Text = ""
                If saf.Image Is Nothing Then
                    c.Image = New Bitmap(My.Resources.alpha_16_plus)
                Else
                    c.Image = saf.Image
                End If
                AddHandler c.Click, AddressOf ButtonClickHandler
                AddHandler c.MouseMove, AddressOf EditObject_MouseMove
                Return c
            Case Is = GCA5Engine.SheetAction.EditTrait
                Dim c As New Button
                c.Size = New Size(26, 26)
                c.MinimumSize = c.Size
                c.UseVisualStyleBackColor = True
                c.Tag = saf
                tooltipper.SetToolTip(c, "Edit")
                c.Visible = False
                c.Enabled = True
                If saf.Image Is Nothing Then
                    c.Image = New Bitmap(My.Resources.alpha_16_edit)
                Else
                    c.Image = saf.Image
                End If
                AddHandler c.Click, AddressOf ButtonClickHandler
                AddHandler c.MouseMove, AddressOf EditObject_MouseMove
                Return c
            Case Is = GCA5Engine.SheetAction.DeleteTrait
                Dim c As New Button
                c.Size = New Size(26, 26)
                c.MinimumSize = c.Size
                c.UseVisualStyleBackColor = True
                c.Tag = saf
                tooltipper.SetToolTip(c, "Delete")
                c.Visible = False
                c.Enabled = True
                ' Stats traits get a disabled delete button.
                If TypeOf saf.ActionObject Is GCA5Engine.GCATrait AndAlso CType(saf.ActionObject, GCA5Engine.GCATrait).ItemType = GCA5Engine.TraitTypes.Stats Then
                    ' Don't allow delete on attributes
                    c.Enabled = False
                End If
                If saf.Image Is Nothing Then
                    c.Image = New Bitmap(My.Resources.alpha_16_delete)
                Else
                    c.Image = saf.Image
                End If
                AddHandler c.Click, AddressOf ButtonClickHandler
                AddHandler c.MouseMove, AddressOf EditObject_MouseMove
                Return c
            Case Is = GCA5Engine.SheetAction.ShowModsTrait
                Dim c As New Button
                c.Size = New Size(26, 26)
                c.MinimumSize = c.Size
                c.UseVisualStyleBackColor = True
                c.Tag = saf
                tooltipper.SetToolTip(c, "Modifiers")
                c.Visible = False
                c.Enabled = True
                If saf.Image Is Nothing Then
                    c.Image = New Bitmap(My.Resources.alpha_16_tools)
                Else
                    c.Image = saf.Image
                End If
                AddHandler c.Click, AddressOf ButtonClickHandler
                AddHandler c.MouseMove, AddressOf EditObject_MouseMove
                Return c
            Case Is = GCA5Engine.SheetAction.ExpandCollapseTrait
                Dim c As New Button
                c.Size = New Size(26, 26)
                c.MinimumSize = c.Size
                c.UseVisualStyleBackColor = True
                c.Tag = saf
                tooltipper.SetToolTip(c, "Expand/Collapse")
                c.Visible = False
                c.Enabled = True
                If saf.Image Is Nothing Then
                    c.Image = New Bitmap(My.Resources.alpha_16_parent_open)
                Else
                    c.Image = saf.Image
                End If
                AddHandler c.Click, AddressOf ButtonClickHandler
                AddHandler c.MouseMove, AddressOf EditObject_MouseMove
                Return c
            Case Is = GCA5Engine.SheetAction.TagItemTextBox
                Dim c As New TextBox
                ' Multiline tag text box; Enter still ends the edit through TextBoxKeyPress.
                ' OriginalTextValue is read from the same tag item, so unchanged text is not
                ' written back.
                c.Size = New Size(50, 25)
                c.Multiline = True
                c.BackColor = saf.BackColor
                c.ForeColor = saf.ForeColor
                c.Tag = saf
                c.Visible = False
                c.Enabled = True
                c.Text = saf.ActionObject.tagitem(saf.ActionTag)
                eo.OriginalTextValue = saf.ActionObject.tagitem(saf.ActionTag)
                AddHandler c.MouseMove, AddressOf EditObject_MouseMove
                AddHandler c.Enter, AddressOf EditObject_Enter
                AddHandler c.KeyPress, AddressOf TextBoxKeyPress
                Return c

            Case Is = GCA5Engine.SheetAction.TagItemRichTextBox
                Dim c As New RichTextBox
                c.Size = New Size(50, 25)
                c.Multiline = True
                c.BackColor = saf.BackColor
                c.ForeColor = saf.ForeColor
                c.Tag = saf
                c.Visible = False
                c.Enabled = True
                ' Setting Rtf to text that is not valid RTF throws, so plain tag text falls back
                ' to the Text property.
                Try
                    c.Rtf = saf.ActionObject.tagitem(saf.ActionTag)
                    eo.OriginalTextValue = saf.ActionObject.tagitem(saf.ActionTag)
                Catch ex As Exception
                    c.Text = saf.ActionObject.tagitem(saf.ActionTag)
                    eo.OriginalTextValue = saf.ActionObject.tagitem(saf.ActionTag)
                End Try
                AddHandler c.MouseMove, AddressOf EditObject_MouseMove
                AddHandler c.Enter, AddressOf EditObject_Enter
                AddHandler c.KeyPress, AddressOf TextBoxKeyPress
                Return c
            ' Score and level boxes also end editing when they lose focus, through TextBoxLeave;
            ' tag text boxes do not.
            Case Is = GCA5Engine.SheetAction.ScoreTextBox
                Dim c As New TextBox
                c.Size = New Size(50, 25)
                c.Multiline = False
                c.BackColor = saf.BackColor
                c.ForeColor = saf.ForeColor
                c.Tag = saf
                c.Visible = False
                c.Enabled = True
                c.Text = saf.ActionObject.tagitem(saf.ActionTag)
                eo.OriginalTextValue = saf.ActionObject.tagitem(saf.ActionTag)
                AddHandler c.MouseMove, AddressOf EditObject_MouseMove
                AddHandler c.Enter, AddressOf EditObject_Enter
                AddHandler c.Leave, AddressOf TextBoxLeave
                AddHandler c.KeyPress, AddressOf TextBoxKeyPress
                Return c

            Case Is = GCA5Engine.SheetAction.LevelTextBox
                Dim c As New TextBox
                c.Size = New Size(50, 25)
                c.Multiline = False
                c.BackColor = saf.BackColor
                c.ForeColor = saf.ForeColor
                c.Tag = saf
                c.Visible = False
                c.Enabled = True
                c.Text = saf.ActionObject.tagitem(saf.ActionTag)
                eo.OriginalTextValue = saf.ActionObject.tagitem(saf.ActionTag)
                AddHandler c.MouseMove, AddressOf EditObject_MouseMove
                AddHandler c.Enter, AddressOf EditObject_Enter
                AddHandler c.Leave, AddressOf TextBoxLeave
                AddHandler c.KeyPress, AddressOf TextBoxKeyPress
                Return c

            ' A label that sizes itself to its text and stays empty until RedrawThisEditObject
            ' fills it.
            Case Is = GCA5Engine.SheetAction.ExperienceLevel
                Dim c As New Label
                c.AutoSize = True
                c.AutoEllipsis = True
                c.Size = New Size(50, 25)
                c.BackColor = saf.BackColor
                c.ForeColor = saf.ForeColor
                c.Tag = saf
                c.Visible = False
                c.Enabled = True
                AddHandler c.MouseMove, AddressOf EditObject_MouseMove
                Return c

            ' Container for ExtraActionFields; its 30-pixel minimum height survives
            ' ArrangeControl.
            Case Is = GCA5Engine.SheetAction.SplitPanel
                Dim c As New Panel
                c.Size = New Size(50, 30)
                c.MinimumSize = New Size(0, 30)
                c.BackColor = saf.BackColor
                c.ForeColor = saf.ForeColor
                c.Tag = saf
                c.Visible = False
                c.Enabled = True
                AddHandler c.MouseMove, AddressOf EditObject_MouseMove
                Return c

                ' Experimental ActionField testing
            Case Is = GCA5Engine.SheetAction.ButtonTest
                Dim c As New Button
                c.Size = New Size(26, 26)
                c.MinimumSize = c.Size
                c.UseVisualStyleBackColor = True
                c.Tag = saf
                c.Visible = False
                c.Enabled = True
                ' Text or Image values that cannot be applied are reported through Notify instead
                ' of stopping control creation.
                Try 'get Text property if we can do it
                    c.Text = saf.Text
                    If saf.Image IsNot Nothing Then c.Image = saf.Image
                Catch ex As Exception
                    GCA5Engine.modUIAssistance.Notify("Setting the Text or Image property of SheetAction.Button '" & _
                                                      saf.Name & "' caused an exception.", GCA5Engine.Priority.Medium)
                End Try
                AddHandler c.Click, AddressOf ButtonClickHandler
                AddHandler c.MouseMove, AddressOf EditObject_MouseMove
                c.BringToFront()
                Return c
            ' Permanent buttons use PermanentButtonClickHandler, which acts on the ActionTag
            ' instead of on the action type.
            Case Is = GCA5Engine.SheetAction.PermanentButtonTest
                Dim c As New Button
                c.Size = New Size(26, 26)
                c.MinimumSize = c.Size
                c.UseVisualStyleBackColor = True
                c.Tag = saf
                c.Visible = False
                c.Enabled = True
                Try 'get Text property if we can do it
                    c.Text = saf.Text
                    If saf.Image IsNot Nothing Then c.Image = saf.Image
                Catch ex As Exception
                    GCA5Engine.modUIAssistance.Notify("Setting the Text or Image property of SheetAction.PermanentButton '" & _
                                                      saf.Name & "' caused an exception.", GCA5Engine.Priority.Medium)
                End Try
                AddHandler c.Click, AddressOf PermanentButtonClickHandler
                AddHandler c.MouseMove, AddressOf EditObject_MouseMove
                Return c

            ' Any other action type is shown as a fixed-size label with the tag item text, or
            ' "Error" when the lookup throws.
            Case Else
                Dim c As New Label
                c.AutoSize = False
                c.Size = New Size(50, 25)
                c.BackColor = saf.BackColor
                c.ForeColor = saf.ForeColor
                c.Tag = saf
                c.Visible = False
                c.Enabled = True
                Try
                    c.Text = saf.ActionObject.tagitem(saf.ActionTag)
                Catch ex As Exception
                    c.Text = "Error"
                End Try
                AddHandler c.MouseMove, AddressOf EditObject_MouseMove
                Return c
        End Select
    End Function

    ''' <summary>
    ''' Only the last fragment's bounds are kept, so an object split over pages places its control
    ''' by its final fragment. An object with no fragments returns an empty rectangle.
    ''' </summary>
    Private Function GetRenderObjectBounds(ByVal curRO As C1.C1Preview.RenderObject) As RectangleF
        Dim rf As Object
        Dim rbnd As RectangleF = Nothing

        For Each rf In curRO.Fragments
            rbnd = GetFragmentBounds(curRO, rf)
        Next
        Return rbnd
    End Function

    ''' <summary>
    ''' Converts a fragment's page bounds to document units, then to client coordinates of the pane
    ''' at the current scroll and zoom.
    ''' </summary>
    Private Function GetFragmentBounds(ByVal curRO As C1.C1Preview.RenderObject, ByVal rf As C1.C1Preview.RenderFragment) As RectangleF
        Dim rbnd As C1.C1Preview.RectangleD = rf.BoundsOnPage
        Dim rbndPx As C1.C1Preview.RectangleD = (curRO.Document.FromRU(rbnd, C1.C1Preview.UnitTypeEnum.Document, DpiX, DpiY))
        Return DocumentToClient(rf.PageIndex, rbndPx.ToRectangleF())
    End Function

    Private Sub TextBoxLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        ' This is what we call when we hit the Enter key as well!
        EndEditObjects()
    End Sub

    ''' <summary>
    ''' Enter (character 13) ends editing. Marking the key handled stops it reaching the box, so a
    ''' multiline box gets no new line.
    ''' </summary>
    Private Sub TextBoxKeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' Handle what happens when we hit enter
        If e.KeyChar = Microsoft.VisualBasic.ChrW(13) Then
            EndEditObjects()
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Handles permanent buttons. An ActionTag in brackets names a trait list to open, optionally
    ''' followed by a display category after a "|". "[callback]" does nothing here.
    ''' </summary>
    Private Sub PermanentButtonClickHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        ' What we do when we hit the button?
        Dim btn As Button = CType(sender, Button)
        If TypeOf btn.Tag Is GCA5Engine.SheetActionField Then
            Dim saf As GCA5Engine.SheetActionField = btn.Tag
            Dim ao As Object = saf.ActionObject
            Dim atag As String = saf.ActionTag
            If GCA5Engine.modTools.InBrackets(atag) Then
                'Pre-defined actions...
                Select Case atag.ToLower
                    Case Is = "[callback]"
                        'We do nothing here, this is just a placeholder for the EventHandler
                    Case Else
                        ' Not defined, so we can check for the show list format
                        GCA5Engine.modTools.RemoveBrackets(atag)
                        Dim usecat As String = ""
                        ' Example: for "name|cat", curPos is 5, usecat becomes "cat" and atag
                        ' becomes "name".
                        Dim curPos As Integer = InStr(atag, "|")
                        If curPos > 0 Then
                            usecat = Mid(atag, curPos + 1)
                            atag = atag.Substring(0, curPos - 1)
                        End If
                        Dim showitem As Integer = GCA5Engine.modHelperFunctions.GetListToUseFromName(atag)
                        ' Only list numbers 1 to 12 open a dialog; any other result is ignored.
                        If showitem > 0 AndAlso showitem <= 12 Then
                            Dim CurChar As GCA5Engine.GCACharacter = Nothing
                            If TypeOf ao Is GCA5Engine.GCATrait Then
                                Dim curItem As GCA5Engine.GCATrait = ao
                                CurChar = curItem.Owner
                            ElseIf TypeOf ao Is GCA5Engine.GCACharacter Then
                                CurChar = ao
                            End If
                            ' The category is changed only around the dialog call and restored
                            ' afterwards, even when no character was found.
                            Dim oldDispCat As String = modFuncs.UIConfig.CurDisplayCat(showitem)
                            If usecat <> "" Then
                                modFuncs.UIConfig.CurDisplayCat(showitem) = usecat
                            End If

                            If CurChar IsNot Nothing Then FrmMain.ShowTraitsDialog(CurChar, showitem)
                            modFuncs.UIConfig.CurDisplayCat(showitem) = oldDispCat
                        End If
                End Select
            End If
        End If
    End Sub
    ''' <summary>
    ''' Runs the trait command chosen by the button's action type; action objects that are not
    ''' traits are ignored.
    ''' </summary>
    Private Sub ButtonClickHandler(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim btn As Button = CType(sender, Button)
        If TypeOf btn.Tag Is GCA5Engine.SheetActionField Then
            Dim saf As GCA5Engine.SheetActionField = btn.Tag
            Select Case saf.ActionType
                Case Is = GCA5Engine.SheetAction.DecrementTrait
                    If TypeOf saf.ActionObject Is GCA5Engine.GCATrait Then
                        Dim curItem As GCA5Engine.GCATrait = saf.ActionObject
                        DoDecrement(curItem)
                    End If
                Case Is = GCA5Engine.SheetAction.IncreaseTrait
                    If TypeOf saf.ActionObject Is GCA5Engine.GCATrait Then
                        Dim curItem As GCA5Engine.GCATrait = saf.ActionObject
                        DoIncrement(curItem)
                    End If
                Case Is = GCA5Engine.SheetAction.EditTrait
                    If TypeOf saf.ActionObject Is GCA5Engine.GCATrait Then
                        Dim curItem As GCA5Engine.GCATrait = saf.ActionObject
                        DoEdit(curItem)
                    End If
                Case Is = GCA5Engine.SheetAction.DeleteTrait
                    If TypeOf saf.ActionObject Is GCA5Engine.GCATrait Then
                        Dim curItem As GCA5Engine.GCATrait = saf.ActionObject
                        DoDelete(curItem)
                    End If
                    'End any text boxes that are open
                    EndEditObjects()
                Case Is = GCA5Engine.SheetAction.ShowModsTrait
                    If TypeOf saf.ActionObject Is GCA5Engine.GCATrait Then
                        Dim curItem As GCA5Engine.GCATrait = saf.ActionObject
                        DoMods(curItem)
                    End If
                Case Is = GCA5Engine.SheetAction.ExpandCollapseTrait
                    If TypeOf saf.ActionObject Is GCA5Engine.GCATrait Then
                        Dim curItem As GCA5Engine.GCATrait = saf.ActionObject
                        DoExpandCollapse(curItem)
                    End If
            End Select
        End If
    End Sub

    ''' <summary>
    ''' The change runs inside the engine's working display with WaitOnEvents raised, and the main
    ''' display is refreshed once at the end.
    ''' </summary>
    Private Sub DoIncrement(ByVal curItem As GCA5Engine.GCATrait)
        GCA5Engine.modConstants.EngineConfig.WorkingStart("btnIncrement", 1, "Incrementing...")
        FrmMain.WaitOnEvents = True
        curItem.Increment()
        GCA5Engine.modConstants.EngineConfig.WorkingNextStep()
        GCA5Engine.modConstants.EngineConfig.WorkingEnd()
        FrmMain.WaitOnEvents = False
        FrmMain.RefreshCharDisplay()
    End Sub

    ''' <summary>
    ''' Same sequence as DoIncrement, calling Decrement.
    ''' </summary>
    Private Sub DoDecrement(ByVal curItem As GCA5Engine.GCATrait)
        GCA5Engine.modConstants.EngineConfig.WorkingStart("btnDecrement", 1, "Decrementing...")
        FrmMain.WaitOnEvents = True
        curItem.Decrement()
        GCA5Engine.modConstants.EngineConfig.WorkingNextStep()
        GCA5Engine.modConstants.EngineConfig.WorkingEnd()
        FrmMain.WaitOnEvents = False
        FrmMain.RefreshCharDisplay()
    End Sub

    ''' <summary>
    ''' SelectedItems is replaced by a new one-item collection, so GetSelectedItems afterwards
    ''' returns only this trait; DoDelete and DoMods do the same.
    ''' </summary>
    Private Sub DoEdit(ByVal curItem As GCA5Engine.GCATrait)
        SelectedItems = New GCA5Engine.SortedTraitCollection
        SelectedItems.Add(curItem)
        FrmMain.EditItems(SelectedItems)
    End Sub

    Private Sub DoDelete(ByVal curItem As GCA5Engine.GCATrait)
        SelectedItems = New GCA5Engine.SortedTraitCollection
        SelectedItems.Add(curItem)
        FrmMain.DeleteItems(SelectedItems)
    End Sub

    Private Sub DoMods(ByVal curItem As GCA5Engine.GCATrait)
        SelectedItems = New GCA5Engine.SortedTraitCollection
        SelectedItems.Add(curItem)
        FrmMain.EditMods(SelectedItems)
    End Sub

    ''' <summary>
    ''' curItem is not passed on; the main form's ExpandCollapse is called with no arguments.
    ''' </summary>
    Private Sub DoExpandCollapse(ByVal curItem As GCA5Engine.GCATrait)
        FrmMain.ExpandCollapse()
    End Sub

    Private Sub EditObject_Enter(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub EditObject_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
    End Sub

    Private Sub EditObject_Validated(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub EditObject_Leave(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub EditObject_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

    End Sub

    ''' <summary>
    ''' Scans every page of the document for permanent button fields and adds an entry for each to
    ''' MyPermanentObjects.
    ''' </summary>
    Private Sub FindPermanentActionObjects()
        If Not Document Is Nothing Then
            For i = 0 To Document.Pages.Count - 1
                FindPermanentActionObjects(Document.Pages(i).Fragments)
            Next

        End If
    End Sub

    ''' <summary>
    ''' Child fragments are searched before the fragment itself, so nested permanent buttons are
    ''' added before their container.
    ''' </summary>
    Private Sub FindPermanentActionObjects(ByVal frags As C1.C1Preview.RenderFragmentCollection)
        Dim rf As C1.C1Preview.RenderFragment
        Dim saf As GCA5Engine.SheetActionField

        For Each rf In frags
            If rf.RenderObject.Children.Count > 0 Then
                FindPermanentActionObjects(rf.Children)
            End If
            If Not rf.RenderObject.UserData Is Nothing Then
                If TypeOf rf.RenderObject.UserData Is GCA5Engine.SheetActionField Then
                    saf = CType(rf.RenderObject.UserData, GCA5Engine.SheetActionField)
                    If saf.ActionType = GCA5Engine.SheetAction.PermanentButtonTest Then
                        Dim eo As New EditObjectField
                        eo.RenderObject = rf.RenderObject
                        eo.ActionField = saf
                        eo.EditControl = AddControl(saf, eo)
                        MyPermanentObjects.Add(eo)
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Uses the same guards as RedrawEditObjects but repositions only the permanent controls.
    ''' </summary>
    Private Sub RedrawPermanentObjects()
        If Suspended Then Exit Sub
        If RefreshingObjects Then Exit Sub
        RefreshingObjects = True

        If MyPermanentObjects IsNot Nothing Then
            For Each eo As EditObjectField In MyPermanentObjects
                RedrawThisEditObject(eo)
            Next
        End If
        RefreshingObjects = False
    End Sub

    ''' <summary>
    ''' Rebuilds the permanent buttons for the current document: removes the old ones, scans all
    ''' pages, creates controls as children of the pane and positions them. Suspended stays True
    ''' during removal and scanning, so no redraw runs on a half-built collection.
    ''' </summary>
    Public Overloads Sub ActivatePermanentObjects()
        If Document Is Nothing Then Exit Sub
        Suspended = True
        EndPermanentObjects()
        FindPermanentActionObjects()
        Suspended = False
        'for each - create the controls for the permanent objects
        If MyPermanentObjects IsNot Nothing Then
            Dim i As Integer = 0
            For Each eo As EditObjectField In MyPermanentObjects
                CreateEditObjectsTree(eo, Me)
            Next
            RedrawPermanentObjects()
        End If
    End Sub

    ''' <summary>
    ''' Removes and disposes the permanent controls and starts a new empty collection; with no
    ''' document, it leaves everything as is.
    ''' </summary>
    Private Sub EndPermanentObjects()
        If Document Is Nothing Then Exit Sub
        If MyPermanentObjects Is Nothing Then Exit Sub

        For Each eo As EditObjectField In MyPermanentObjects
            If eo.EditControl IsNot Nothing Then
                RemoveEditControl(eo)
            End If
        Next
        MyPermanentObjects = New Microsoft.VisualBasic.Collection
    End Sub

    Public Sub ShowCharacterInfo()
        RaiseEvent ItemsSelected(Me)
    End Sub

    ''' <summary>
    ''' Returns a copy, so callers cannot change the pane's selection. It returns Nothing, not an
    ''' empty collection, when nothing is selected.
    ''' </summary>
    Public Function GetSelectedItems() As GCA5Engine.SortedTraitCollection
        Dim curItem As GCA5Engine.GCATrait
        Dim curChoice As GCA5Engine.SortedTraitCollection = Nothing
        If SelectedItems.Count > 0 Then
            curChoice = New GCA5Engine.SortedTraitCollection
            For Each curItem In SelectedItems
                curChoice.Add(curItem)
            Next
        End If
        Return curChoice
    End Function

    Public Overloads Sub RefreshEditObjects()
        RedrawEditObjects()
    End Sub

    ''' <summary>
    ''' Public way to close in-place editing, writing back any changed text.
    ''' </summary>
    Public Sub EndEditing()
        EndEditObjects()
    End Sub

    ''' <summary>
    ''' Pairs with ResumeUpdates; while suspended, scrolling does not reposition the overlay
    ''' controls.
    ''' </summary>
    Public Sub SuspendUpdates()
        Suspended = True
    End Sub

    ''' <summary>
    ''' Repaints and repositions the overlay controls to catch up on changes made while suspended.
    ''' </summary>
    Public Sub ResumeUpdates()
        Suspended = False
        Me.Invalidate()
        RefreshEditObjects()
    End Sub


#End Region

End Class
