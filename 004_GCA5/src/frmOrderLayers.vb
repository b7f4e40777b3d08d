' Shows a character's layer entries in an owner-drawn list box and lets the user reorder them and
' set whether each counts as a layer and whether it is rigid or flexible. Setting Character or
' Layers stores the value and then calls RebuildForm (sizes and checkbox state) and CreateListbox
' (fills the list). Nothing is filled until both are set. Drag-and-drop and the move buttons both
' rewrite MyLayers so its key order matches the new order. OK and Cancel only set Canceled and
' hide the form, so the caller reads Canceled, Layers and UserOrderedLayers afterward.
Option Explicit On
Option Infer Off

Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Imaging
Imports GCA5Engine

Public Class frmOrderLayers
    ''' <summary>
    ''' Holds the list position and row index of the last mouse press and release; MouseMove
    ''' compares the pointer's row with DownListIndex to decide whether a drag may start.
    ''' </summary>
    Private Class MouseTrack
        Public DownLocation As Point = New Point()
        Public DownListIndex As Int32 = 0
        Public UpLocation As Point = New Point()
        Public UpListIndex As Int32 = 0
    End Class

    ''' <summary>
    ''' m_MouseDown is true only from a left-button press until release or drop. m_DoNotDrag is set
    ''' once the pointer leaves the pressed row, which blocks a drag for the rest of that press.
    ''' </summary>
    Private m_MouseDown As Boolean = False
    Private m_X As Integer = 0
    Private m_Y As Integer = 0
    Private m_Clicking As Boolean = False
    Private m_DoubleClicking As Boolean = False
    Private m_Dragging As Boolean = False
    Private m_DoNotDrag As Boolean = False
    ''' <summary>
    ''' Empty until CreateListbox sets it. BeginDragging packs its data under this name, so
    ''' DragEnter and DragOver accept only drags that come from this list.
    ''' </summary>
    Private m_DragDropFormat As String = ""
    Private m_JustEntered As Boolean = False
    ''' <summary>
    ''' -1 means no row is marked. Any other value is the row whose top edge DrawItem paints as a
    ''' black drop bar.
    ''' </summary>
    Private m_DropTargetIndex As Integer = -1
    Private MousePoint As MouseTrack = New MouseTrack()

    Private MyCharacter As GCACharacter
    Private MyLayers As Collection
    Private MyUserOrderedLayers As Boolean

    ''' <summary>
    ''' Layout values are filled in by SetListSizes. The left 24 pixels of each row hold the icon,
    ''' and RowHeight is the caption line plus one text line.
    ''' </summary>
    Private IconColLeft As Integer = 0
    Private IconColWidth As Integer = 24
    Private RowHeight As Integer
    Private LineHeight As Integer
    Private ellipsisWidth As Integer
    Private CaptionHeight As Integer = 0
    Private CaptionFont As Font
    ''' <summary>
    ''' DrawItem loops up to UBound of these arrays. SetListSizes redims them to two columns,
    ''' indices 0 and 1.
    ''' </summary>
    Private ColLefts(2) As Integer
    Private ColWidths(2) As Integer

    ''' <summary>
    ''' Starts True, and only btnOK sets it False, so a close by any other path reads as canceled.
    ''' </summary>
    Public Property Canceled As Boolean = True

    ''' <summary>
    ''' The setter refills the list from the new collection. The getter returns whatever MyLayers
    ''' holds now, and the move buttons swap in a new Collection, so callers must read it after the
    ''' form is hidden.
    ''' </summary>
    Public Property Layers() As Collection
        Get
            Return MyLayers
        End Get
        Set(ByVal value As Collection)
            MyLayers = value
            RebuildForm()
            CreateListbox()
        End Set
    End Property

    Public Property Character() As GCACharacter
        Get
            Return MyCharacter
        End Get
        Set(ByVal value As GCACharacter)
            MyCharacter = value
            RebuildForm()
            CreateListbox()
        End Set
    End Property

    ''' <summary>
    ''' The setter only syncs the checkbox and the manage group and does not refill the list.
    ''' RebuildForm changes the checkbox, which fires CheckedChanged and writes the same value back
    ''' through ChangeUserOrderedLayers.
    ''' </summary>
    Public Property UserOrderedLayers() As Boolean
        Get
            Return MyUserOrderedLayers
        End Get
        Set(ByVal value As Boolean)
            MyUserOrderedLayers = value
            RebuildForm()
        End Set
    End Property

    ''' <summary>
    ''' In tablet mode the form takes the main window's bounds. Otherwise saved bounds are restored
    ''' only when both saved dimensions are positive, i.e. they were stored on an earlier close.
    ''' </summary>
    Private Sub frmOrderLayers_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If frmMain.DisplayConfig.InTabletMode = True Then
            Me.WindowState = FormWindowState.Normal

            Me.Location = frmMain.Location
            Me.Size = frmMain.Size
        Else
            If frmMain.WindowsConfig.LayersSize.Width > 0 Then
                If frmMain.WindowsConfig.LayersSize.Height > 0 Then
                    Me.Location = frmMain.WindowsConfig.LayersLocation
                    Me.Size = frmMain.WindowsConfig.LayersSize
                End If
            End If

            Me.WindowState = frmMain.WindowsConfig.LayersState
        End If
    End Sub

    ''' <summary>
    ''' The window state is always saved. Location and size are saved only in Normal state, so
    ''' maximized or minimized bounds never overwrite the restorable ones.
    ''' </summary>
    Private Sub frmOrderLayers_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If frmMain.DisplayConfig.InTabletMode = True Then
        Else
            frmMain.WindowsConfig.LayersState = Me.WindowState
            If Me.WindowState = FormWindowState.Normal Then
                frmMain.WindowsConfig.LayersLocation = Me.Location
                frmMain.WindowsConfig.LayersSize = Me.Size
            End If
        End If
    End Sub

    ''' <summary>
    ''' Any change to the checkbox, checking or unchecking, hides the explainer and sets the config
    ''' flag that RebuildForm reads.
    ''' </summary>
    Private Sub chkExplainer_CheckedChanged(sender As Object, e As EventArgs) Handles chkExplainer.CheckedChanged
        blockExplainer.Hide()
        UIConfig.HideLayersExplainer = True
    End Sub

    ''' <summary>
    ''' Hide rather than Close, so the caller can still read Canceled and Layers from this instance.
    ''' </summary>
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Canceled = False
        Me.Hide()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Canceled = True
        Me.Hide()
    End Sub

    ''' <summary>
    ''' The dragged entry is removed from MyLayers and re-added with the target's key as the Before
    ''' argument, so it lands directly above the drop row. Example: A,B,C,D with A dropped on C
    ''' gives B,A,C,D. Dropping onto itself or outside any row changes nothing.
    ''' </summary>
    Private Sub lstBox_DragDrop(ByVal sender As Object, ByVal e As DragEventArgs) Handles lstBox.DragDrop
        Dim Item As LayerItem
        Dim targetIndex As Integer
        Dim replacedOne As Boolean
        Dim DropIndex As Integer
        Dim DropItem As LayerItem

        ' Remove any drop target line.
        If (m_DropTargetIndex >= 0) Then
            ' The drop bar is erased first, so it does not stay on screen whether or not the drop
            ' is accepted.
            lstBox.Invalidate(lstBox.GetItemRectangle(m_DropTargetIndex))
        End If
        m_DropTargetIndex = -1

        If e.Data.GetDataPresent(m_DragDropFormat) Then
            targetIndex = 0
            replacedOne = False

            ' The data holds the LayerItem itself, so after a rebuild the same object can be found
            ' in the list and selected again.
            Item = CType(e.Data.GetData(m_DragDropFormat), LayerItem)
            DropIndex = lstBox.IndexFromPoint(lstBox.PointToClient(New Point(e.X, e.Y)))
            If (DropIndex >= 0) Then
                DropItem = CType(lstBox.Items(DropIndex), LayerItem)
                If DropItem.Item.CollectionKey <> Item.Item.CollectionKey Then
                    MyLayers.Remove(Item.Item.CollectionKey)
                    MyLayers.Add(Item, Item.Item.CollectionKey, DropItem.Item.CollectionKey)
                    replacedOne = True
                End If

            End If

            m_MouseDown = False
            m_Dragging = False

            If replacedOne = True Then
                ' The list is rebuilt from the reordered collection and the moved entry is
                ' selected again. That selection also refreshes the info pane and toolbar through
                ' SelectedIndexChanged.
                CreateListbox()
                lstBox.SelectedItem = Item
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only the list's own format is allowed to move. Both the old and new target rows are
    ''' invalidated, so the old bar is erased and the new one drawn.
    ''' </summary>
    Private Sub lstBox_DragEnter(ByVal sender As Object, ByVal e As DragEventArgs) Handles lstBox.DragEnter
        If (e.Data.GetDataPresent(m_DragDropFormat)) Then
            e.Effect = (DragDropEffects.Move)
        Else
            e.Effect = (DragDropEffects.None)
            Exit Sub
        End If

        Dim DropIndex As Integer = lstBox.IndexFromPoint(lstBox.PointToClient(New Point(e.X, e.Y)))
        ' Over empty space below the last row, IndexFromPoint gives -1 and the last target row
        ' stays marked.
        If (DropIndex >= 0) Then
            If (DropIndex <> m_DropTargetIndex) Then
                If (m_DropTargetIndex >= 0) Then lstBox.Invalidate(lstBox.GetItemRectangle(m_DropTargetIndex))
                lstBox.Invalidate(lstBox.GetItemRectangle(DropIndex))
            End If
            m_DropTargetIndex = DropIndex
        End If
    End Sub

    ''' <summary>
    ''' Leaving the list clears the bar, so DrawItem stops painting it.
    ''' </summary>
    Private Sub lstBox_DragLeave(ByVal sender As Object, ByVal e As EventArgs) Handles lstBox.DragLeave
        If (m_DropTargetIndex >= 0) Then
            lstBox.Invalidate(lstBox.GetItemRectangle(m_DropTargetIndex))
        End If
        m_DropTargetIndex = -1
    End Sub

    ''' <summary>
    ''' Same logic as DragEnter, run on every move while a drag is over the list.
    ''' </summary>
    Private Sub lstBox_DragOver(ByVal sender As Object, ByVal e As DragEventArgs) Handles lstBox.DragOver
        If (e.Data.GetDataPresent(m_DragDropFormat)) Then
            e.Effect = (DragDropEffects.Move)
        Else
            e.Effect = (DragDropEffects.None)
            Exit Sub
        End If
        Dim DropIndex As Integer = lstBox.IndexFromPoint(lstBox.PointToClient(New Point(e.X, e.Y)))
        If (DropIndex >= 0) Then
            If (DropIndex <> m_DropTargetIndex) Then
                If (m_DropTargetIndex >= 0) Then lstBox.Invalidate(lstBox.GetItemRectangle(m_DropTargetIndex))
                lstBox.Invalidate(lstBox.GetItemRectangle(DropIndex))
            End If
            m_DropTargetIndex = DropIndex
        End If
    End Sub

    ''' <summary>
    ''' Location and row are recorded for any button, but only the left button can start a drag.
    ''' </summary>
    Private Sub lstBox_MouseDown(sender As Object, e As MouseEventArgs) Handles lstBox.MouseDown
        MousePoint.DownLocation = e.Location
        MousePoint.DownListIndex = lstBox.IndexFromPoint(New Point(e.X, e.Y))
        If (e.Button = Windows.Forms.MouseButtons.Left) Then
            m_MouseDown = True
            m_X = e.X
            m_Y = e.Y
            m_DoNotDrag = False
        End If
    End Sub

    ''' <summary>
    ''' A drag starts only when horizontal travel from the press point exceeds the system drag width
    ''' while the pointer is still on the pressed row. Example: pressed at x=50 with a DragSize
    ''' width of 4, moving to x=56 (distance 6) starts it. Moving onto another row first sets
    ''' m_DoNotDrag, and no drag starts until release.
    ''' </summary>
    Private Sub lstBox_MouseMove(sender As Object, e As MouseEventArgs) Handles lstBox.MouseMove
        Dim Index As Int32 = 0
        Index = lstBox.IndexFromPoint(New Point(e.X, e.Y))
        If (Index < 0) Then Exit Sub
        If (Index > lstBox.Items.Count - 1) Then Exit Sub
        If (m_MouseDown = True) AndAlso (m_Dragging = False) AndAlso (m_Clicking = False) AndAlso (m_DoNotDrag = False) Then
            If (Index = MousePoint.DownListIndex) Then
                Dim dX As Integer = MousePoint.DownLocation.X - e.X
                If (Math.Abs(dX) > SystemInformation.DragSize.Width) Then
                    BeginDragging()
                    ' BeginDragging blocks inside DoDragDrop until the drop ends, so returning
                    ' here skips the reset below.
                    Exit Sub
                End If
            Else
                m_DoNotDrag = True
            End If
        End If

        ' Any move that did not start a drag leaves m_Dragging false.
        m_Dragging = False
    End Sub

    ''' <summary>
    ''' Clears all drag flags so the next press starts fresh.
    ''' </summary>
    Private Sub lstBox_MouseUp(sender As Object, e As MouseEventArgs) Handles lstBox.MouseUp
        If m_Dragging = True Then
            m_MouseDown = False
            m_Dragging = False
        End If
        MousePoint.UpLocation = e.Location
        MousePoint.UpListIndex = lstBox.IndexFromPoint(New Point(e.X, e.Y))
        m_DoNotDrag = False
        m_MouseDown = False
    End Sub

    ''' <summary>
    ''' Column widths depend on the client width, so they are measured again and every row is
    ''' repainted.
    ''' </summary>
    Private Sub lstBox_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles lstBox.Resize
        SetListSizes()
        lstBox.Invalidate()
    End Sub

    Private Sub lstBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstBox.SelectedIndexChanged
        ShowCharacterInfo()
    End Sub

    ''' <summary>
    ''' Draws each row in three parts: the underlined DisplayName on the top line after the icon
    ''' column, a second line with the DR text on the left and the coverage text right-aligned, and
    ''' a 24-pixel layer icon at the far left.
    ''' </summary>
    Private Sub lstBox_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles lstBox.DrawItem
        Dim l As Integer = e.Bounds.Left
        Dim t As Integer = e.Bounds.Top
        Dim w As Integer = e.Bounds.Width
        Dim h As Integer = e.Bounds.Height

        Dim r As Integer = 0
        Dim CaptionLeft As Integer = 0
        Dim CaptionWidth As Integer = 0
        Dim Caption As String = ""
        Dim CaptionFormat As StringAlignment = 0

        Dim rf As RectangleF
        Dim point As Point
        Dim size As SizeF
        Dim textsize As SizeF
        Dim Measure As SizeF
        Dim BrushColor As Brush
        Dim BackBrush As Brush
        Dim BackPen As Pen
        Dim LeftFormat As New StringFormat()
        Dim RightFormat As New StringFormat()
        Dim g As Graphics

        Dim LayerItem As GCA5Engine.LayerItem
        Dim curItem As GCATrait
        Dim curIcon As Bitmap = Nothing

        '
        ' A quick check to make sure we are supposed to be here such that we don't get
        '   a random index out of bound exception due to an unforseen circumstance (dope).
        '

        ' Validations
        If e.Index = -1 Then
            Exit Sub
        End If
        If e.Index > (lstBox.Items.Count - 1) Then
            Exit Sub
        End If

        Dim maxCol As Integer = UBound(ColLefts)

        LayerItem = CType(lstBox.Items(e.Index), LayerItem)
        curItem = LayerItem.Item
        curIcon = Nothing

        LeftFormat.Alignment = StringAlignment.Near
        LeftFormat.LineAlignment = StringAlignment.Center
        LeftFormat.FormatFlags = StringFormatFlags.NoWrap

        RightFormat.Alignment = StringAlignment.Near
        RightFormat.LineAlignment = StringAlignment.Center
        RightFormat.FormatFlags = StringFormatFlags.NoWrap

        g = e.Graphics
        e.DrawBackground()

        ' The background spans the full width from x=0. Selected rows use highlight colours, and
        ' unselected odd rows get a light stripe.
        point = New Point(0, t)
        size = New SizeF(w, h)
        If ((e.State And DrawItemState.Selected) = DrawItemState.Selected) Then
            BrushColor = SystemBrushes.HighlightText
            BackBrush = SystemBrushes.Highlight
            BackPen = SystemPens.Highlight
            g.FillRectangle(BackBrush, New RectangleF(point, size))
            g.DrawRectangle(BackPen, point.X, point.Y, size.Width - BackPen.Width, size.Height - BackPen.Width)
        Else
            BrushColor = SystemBrushes.ControlText
            If Not lstBox.Enabled Then
                BrushColor = SystemBrushes.GrayText
            End If
            ' Float division and integer division differ only for odd indices, e.g. 3/2 = 1.5 but
            ' 3\2 = 1.
            If ((e.Index / 2) <> (e.Index \ 2)) Then
                BackBrush = SystemBrushes.ControlLight
                BackPen = SystemPens.ControlLight
                g.FillRectangle(BackBrush, New RectangleF(point, size))
                g.DrawRectangle(BackPen, point.X, point.Y, size.Width - BackPen.Width, size.Height - BackPen.Width)
            End If
        End If

        ' The bar sits on the top edge of the target row, which matches DragDrop inserting the
        ' entry before that row.
        If (m_DropTargetIndex = e.Index) Then
            point = New Point(l, t)
            size = New SizeF(w, 2)
            BackBrush = Brushes.Black
            g.FillRectangle(BackBrush, New RectangleF(point, size))
        End If

        '
        ' Caption
        '

        LeftFormat.Alignment = StringAlignment.Near

        Caption = curItem.DisplayName
        CaptionLeft = l + IconColWidth
        CaptionWidth = w - IconColWidth
        point = New Point(CaptionLeft, t)
        size = New SizeF(CaptionWidth, CaptionHeight)

        ' When the caption is too wide, it is measured again in the width minus ellipsisWidth, and
        ' "..." is drawn right after the fitted text. Example: 200 available and ellipsis 12
        ' leaves 188 for text, with the dots placed at CaptionLeft plus the fitted width.
        textsize = g.MeasureString(Caption, CaptionFont)
        If textsize.Width > CaptionWidth Then
            textsize = g.MeasureString(Caption, CaptionFont, CaptionWidth - ellipsisWidth, LeftFormat)
            size = New SizeF(textsize.Width, CaptionHeight)
            g.DrawString("...", sender.font, BrushColor, New RectangleF(New Point(CInt(CaptionLeft + size.Width), t), New SizeF(ellipsisWidth, CaptionHeight)), RightFormat)
        End If

        rf = New RectangleF(point, size)
        g.DrawString(Caption, CaptionFont, BrushColor, rf, LeftFormat)

        '
        ' Columns text
        '

        ' Layers Right
        Dim colsLayerRight(maxCol) As String
        ' Column 0 uses the chardr tag, else the dr tag, else the Score for armor traits, then
        ' adds a fortify note. Example: chardr "3" and charfortify "2" give "DR: 3 (Fort: 2)".
        If curItem.TagItem("chardr") <> "" Then
            colsLayerRight(0) = "DR: " + curItem.TagItem("chardr")
        ElseIf curItem.TagItem("dr") <> "" Then
            colsLayerRight(0) = "DR: " + curItem.TagItem("dr")
        Else
            If curItem.ItemType = TraitTypes.Armor Then
                colsLayerRight(0) = "DR: " + curItem.Score.ToString
            End If
        End If
        Dim s As String = ""
        If curItem.TagItem("charfortify") <> "" Then
            s = "Fort: " & curItem.TagItem("charfortify")
        End If
        If s <> "" Then
            colsLayerRight(0) &= " (" & s & ")"
        End If

        ' Layers Left
        If curItem.TagItem("locationcoverage") <> "" Then
            colsLayerRight(1) = curItem.TagItem("locationcoverage")
        ElseIf curItem.TagItem("location") <> "" Then
            colsLayerRight(1) = curItem.TagItem("location")
        Else
            If curItem.ItemType = TraitTypes.Armor Then
                colsLayerRight(1) = "overall DR bonus"
            End If
        End If

        ' Column text goes on the line below the caption. Column 1 is right-aligned and the others
        ' left-aligned.
        Dim top As Integer = t + CaptionHeight
        For c As Integer = 0 To maxCol

            If c = 1 Then
                LeftFormat.Alignment = StringAlignment.Far
            Else
                LeftFormat.Alignment = StringAlignment.Near
            End If

            Caption = colsLayerRight(c)
            CaptionLeft = ColLefts(c)
            CaptionWidth = ColWidths(c)
            point = New Point(CaptionLeft, top)
            size = New SizeF(CaptionWidth, LineHeight)

            ' The column text is cut short the same way as the caption, but measured with the
            ' list's own font.
            textsize = g.MeasureString(Caption, sender.Font)
            If textsize.Width > CaptionWidth Then
                textsize = g.MeasureString(Caption, sender.Font, CaptionWidth - ellipsisWidth, LeftFormat)
                size = New SizeF(textsize.Width, LineHeight)
                g.DrawString("...", sender.Font, BrushColor, New RectangleF(New Point(CInt(CaptionLeft + size.Width), top), New SizeF(ellipsisWidth, LineHeight)), RightFormat)
            End If

            rf = New RectangleF(point, size)
            g.DrawString(Caption, sender.Font, BrushColor, rf, LeftFormat)
        Next

        '
        ' Icons (ideally we'd draw a picture, but we don't have that architecture here
        '

        Dim IconOffset As Integer = 0
        ' The 24-pixel icon is centred vertically in taller rows, e.g. a 40-pixel row gives an
        ' offset of 8.
        If h > 24 Then
            IconOffset = (h - 24) \ 2
        End If
        point = New Point(0, t + IconOffset)
        Dim attrs As New ImageAttributes()
        ' Magenta pixels are keyed out, so the icon background shows the row colour.
        attrs.SetColorKey(Color.Magenta, Color.Magenta)

        ' Only entries counted as layers get an icon, flexible or rigid, and it is disposed right
        ' after drawing.
        If LayerItem.CountAsLayer = True Then
            If LayerItem.IsFlexible = True Then
                curIcon = My.Resources.alpha_24_layer_flexible
                g.DrawImage(curIcon, New Rectangle(point.X, point.Y, curIcon.Width, curIcon.Height), 0, 0, curIcon.Width, curIcon.Height, GraphicsUnit.Pixel, attrs)
            Else
                curIcon = My.Resources.alpha_24_layer_rigid
                g.DrawImage(curIcon, New Rectangle(point.X, point.Y, curIcon.Width, curIcon.Height), 0, 0, curIcon.Width, curIcon.Height, GraphicsUnit.Pixel, attrs)
            End If
            curIcon.Dispose()

        End If

        e.DrawFocusRectangle()

    End Sub

    Private Sub toolbitLayer_Click(sender As Object, e As EventArgs) Handles toolbitLayer.Click
        ChangeCountAsLayer()
    End Sub

    Private Sub toolbitRigid_Click(sender As Object, e As EventArgs) Handles toolbitRigid.Click
        ChangeIsRigid()
    End Sub

    Private Sub toolbitFlexible_Click(sender As Object, e As EventArgs) Handles toolbitFlexible.Click
        ChangeIsFlexible()
    End Sub

    Private Sub chkUserOrderedLayers_CheckedChanged(sender As Object, e As EventArgs) Handles chkUserOrderedLayers.CheckedChanged
        ChangeUserOrderedLayers()
    End Sub

    ''' <summary>
    ''' The scan runs top-down. A selected entry moves up only when the row above is not also
    ''' selected, so a selected block moves as one unit and a block already at the top stays put.
    ''' Example: A,B,C with B and C selected gives B,C,A. Removing an item drops its selection, so
    ''' it is selected again after insertion.
    ''' </summary>
    Private Sub btnMoveUp_Click(sender As Object, e As EventArgs) Handles btnMoveUp.Click
        Dim i As Integer
        For i = 0 To lstBox.Items.Count - 1
            If lstBox.SelectedItems.Contains(lstBox.Items(i)) AndAlso i <> 0 Then
                Dim newIndex As Integer = i - 1
                If lstBox.SelectedItems.Contains(lstBox.Items(newIndex)) = False Then
                    Dim layer As LayerItem = CType(lstBox.Items(i), LayerItem)
                    lstBox.Items.Remove(layer)
                    lstBox.Items.Insert(newIndex, layer)
                    lstBox.SelectedItems.Add(layer)
                End If
            End If
        Next

        ' MyLayers is rebuilt in list order, keyed by CollectionKey, so the Layers getter and
        ' later drops see the new order. A repeated key would make Add throw.
        MyLayers = New Collection
        Dim item As LayerItem
        For i = 0 To lstBox.Items.Count - 1
            item = CType(lstBox.Items(i), LayerItem)
            MyLayers.Add(item, item.Item.CollectionKey)
        Next

    End Sub

    ''' <summary>
    ''' Mirrors btnMoveUp, scanning bottom-up so a selected block moves down as one unit and a block
    ''' at the end stays put.
    ''' </summary>
    Private Sub btnMoveDown_Click(sender As Object, e As EventArgs) Handles btnMoveDown.Click
        Dim i As Integer
        For i = lstBox.Items.Count - 1 To 0 Step -1
            If lstBox.SelectedItems.Contains(lstBox.Items(i)) AndAlso i <> lstBox.Items.Count - 1 Then
                Dim newIndex As Integer = i + 1
                If lstBox.SelectedItems.Contains(lstBox.Items(newIndex)) = False Then
                    Dim layer As LayerItem = CType(lstBox.Items(i), LayerItem)
                    lstBox.Items.Remove(layer)
                    lstBox.Items.Insert(newIndex, layer)
                    lstBox.SelectedItems.Add(layer)
                End If
            End If
        Next

        MyLayers = New Collection
        Dim item As LayerItem
        For i = 0 To lstBox.Items.Count - 1
            item = CType(lstBox.Items(i), LayerItem)
            MyLayers.Add(item, item.Item.CollectionKey)
        Next
    End Sub

    ''' <summary>
    ''' Does nothing until a character is set. The manage group is usable only when user ordering is
    ''' on. ItemHeight must be set after SetListSizes, since that is where RowHeight is computed.
    ''' </summary>
    Private Sub RebuildForm()
        If MyCharacter Is Nothing Then Exit Sub
        If UIConfig.HideLayersExplainer = True Then
            blockExplainer.Hide()
        End If

        If Me.MyUserOrderedLayers = True Then
            chkUserOrderedLayers.Checked = True
            grpManage.Enabled = True
        Else
            chkUserOrderedLayers.Checked = False
            grpManage.Enabled = False
        End If
        SetListSizes()
        lstBox.ItemHeight = RowHeight
    End Sub

    ''' <summary>
    ''' Needs both character and layers. An empty collection shows one disabled placeholder entry, a
    ''' LayerItem wrapping a new skill-type trait, so the list is not blank and cannot be selected
    ''' or dragged.
    ''' </summary>
    Private Sub CreateListbox()
        If MyCharacter Is Nothing Then Exit Sub
        If MyLayers Is Nothing Then Exit Sub

        m_DragDropFormat = "GCA5.OrderedLayer"
        lstBox.SuspendLayout()
        lstBox.Items.Clear()

        Dim item As LayerItem
        If MyLayers.Count > 0 Then
            For Each item In MyLayers
                lstBox.Items.Add(item)
            Next
            lstBox.Enabled = True
        Else
            item = New LayerItem
            Dim itemTrait As GCATrait = New GCATrait
            itemTrait.ItemType = TraitTypes.Skill
            itemTrait.Owner = Me.MyCharacter
            itemTrait.Name = "No applicable traits."
            item.Item = itemTrait
            lstBox.Items.Add(item)
            lstBox.Enabled = False
        End If

        lstBox.ResumeLayout()
    End Sub

    ''' <summary>
    ''' Measures sample strings to size the caption line, the ellipsis, the text line and column 0.
    ''' Int plus 1 rounds a measure up, e.g. 13.6 becomes 14.
    ''' </summary>
    Private Sub SetListSizes()
        Dim maxColWidth2 As Integer
        Dim maxColWidth As Integer
        Dim textsize As SizeF
        Dim gr As Graphics
        Dim totalWidth As Integer
        Dim totalPoints As Integer

        totalPoints = 0

        gr = lstBox.CreateGraphics

        ' Width
        totalWidth = lstBox.ClientSize.Width
        ' The caption font is rebuilt on every resize, so the previous one is disposed first.
        If CaptionFont IsNot Nothing Then CaptionFont.Dispose()
        CaptionFont = New Font(Me.Font.Name, Me.Font.Size, FontStyle.Underline)
        textsize = gr.MeasureString("This is some text", CaptionFont, totalWidth, StringFormat.GenericDefault)
        CaptionHeight = CInt(Int(textsize.Height) + 1)

        textsize = gr.MeasureString("...", lstBox.Font)
        ellipsisWidth = CInt(Int(textsize.Width) + 1)

        ' Row Height
        ' Has to use second column text.
        textsize = gr.MeasureString("DB: 5; DR: 25/15 + 7", lstBox.Font, totalWidth, StringFormat.GenericDefault)
        maxColWidth = CInt(textsize.Width)
        LineHeight = CInt(Int(textsize.Height) + 1)
        RowHeight = CaptionHeight + LineHeight

        ' Column Widths
        textsize = gr.MeasureString("-99 pts", lstBox.Font, totalWidth, StringFormat.GenericDefault)
        maxColWidth2 = CInt(textsize.Width)

        ' When there is room, column 0 is widened by 10%. Example: column 0 at 140, the pts sample
        ' at 50 and a width of 400 (more than 358) give 154.
        If totalWidth > ((maxColWidth * 2.2) + maxColWidth2) Then
            maxColWidth2 = CInt(maxColWidth2 * 1.1)
            maxColWidth = CInt(maxColWidth * 1.1)
        End If

        totalPoints = 1
        ReDim ColLefts(totalPoints)
        ReDim ColWidths(totalPoints)

        ColLefts(0) = IconColWidth
        ColWidths(0) = maxColWidth

        ' Column 1 takes what is left. With the example above it starts at 24 + 154 = 178 and is
        ' 222 wide.
        ColLefts(1) = ColLefts(0) + ColWidths(0)
        ColWidths(1) = totalWidth - ColLefts(1)

        gr.Dispose()
    End Sub

    ''' <summary>
    ''' Sends the traits of all selected entries to the main info pane, only if there are any. The
    ''' toolbar is set for each selected entry in turn, so it ends up showing the last one.
    ''' </summary>
    Public Sub ShowCharacterInfo()
        Dim col As Collection = New Collection
        Dim HaveItems As Boolean = False

        For Each L As LayerItem In lstBox.SelectedItems
            col.Add(L.Item)
            HaveItems = True

            UpdateToolbars(L)
        Next

        If HaveItems = True Then
            frmMain.InfoPrint(col)
        End If
    End Sub

    ''' <summary>
    ''' The toolbar is usable only for innate entries. Rigid and flexible can be chosen only when
    ''' the entry counts as a layer, and then exactly one of them is checked.
    ''' </summary>
    Private Sub UpdateToolbars(curLayerItem As LayerItem)

        If curLayerItem.IsInnate Then
            toolbar.Enabled = True
        Else
            toolbar.Enabled = False
        End If

        If curLayerItem.CountAsLayer Then
            toolbitLayer.Checked = True

            toolbitRigid.Enabled = True
            toolbitFlexible.Enabled = True

            If curLayerItem.IsFlexible Then
                toolbitRigid.Checked = False
                toolbitFlexible.Checked = True
            Else
                toolbitRigid.Checked = True
                toolbitFlexible.Checked = False
            End If
        Else
            toolbitLayer.Checked = False

            toolbitRigid.Enabled = False
            toolbitFlexible.Enabled = False

            toolbitRigid.Checked = False
            toolbitFlexible.Checked = False
        End If

    End Sub

    ''' <summary>
    ''' Acts only on SelectedItem, the first selected entry. The list is repainted so the icon shows
    ''' the change.
    ''' </summary>
    Private Sub ChangeCountAsLayer()
        Dim L As LayerItem = CType(lstBox.SelectedItem, LayerItem)
        If L.CountAsLayer Then
            L.CountAsLayer = False
        Else
            L.CountAsLayer = True
        End If
        UpdateToolbars(L)
        lstBox.Invalidate()
    End Sub

    Private Sub ChangeIsRigid()
        Dim L As LayerItem = CType(lstBox.SelectedItem, LayerItem)
        L.IsFlexible = False
        UpdateToolbars(L)
        lstBox.Invalidate()
    End Sub

    Private Sub ChangeIsFlexible()
        Dim L As LayerItem = CType(lstBox.SelectedItem, LayerItem)
        L.IsFlexible = True
        UpdateToolbars(L)
        lstBox.Invalidate()
    End Sub

    ''' <summary>
    ''' Copies the checkbox into the field and allows reordering controls only while user ordering
    ''' is on.
    ''' </summary>
    Private Sub ChangeUserOrderedLayers()
        If chkUserOrderedLayers.Checked Then
            MyUserOrderedLayers = True
            grpManage.Enabled = True
        Else
            MyUserOrderedLayers = False
            grpManage.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Wraps the selected entry in a DataObject under the list's format. DoDragDrop blocks until
    ''' the drop or cancel, after which the list is repainted.
    ''' </summary>
    Private Sub BeginDragging()
        Dim LayerItem As LayerItem
        LayerItem = CType(lstBox.SelectedItem, LayerItem)

        m_Dragging = True
        m_DoNotDrag = False
        lstBox.DoDragDrop(New DataObject(m_DragDropFormat, LayerItem), DragDropEffects.Move)
        lstBox.Invalidate()

    End Sub

End Class
