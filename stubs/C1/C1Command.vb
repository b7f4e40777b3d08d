' Stand-in for the third-party ComponentOne docking tab control (C1.Win.C1Command), which is not available here.
' Written from GCA5's calls only: a tab strip drawn above (or below) its pages, showing the selected page,
' with a cancellable SelectedIndexChanging, a close box and a list of all tabs.
Imports System.ComponentModel

Namespace C1.Win.C1Command

    Public Enum VisualStyle
        Custom
        Office2007Blue
        Office2007Black
        VS2005
        VS2010
    End Enum
    Public Enum TabStyleEnum
        VisualStyle
        Office2010
        PowerPoint
    End Enum
    Public Enum TabSizeModeEnum
        [Default]
        FillToEnd
    End Enum
    Public Enum CloseBoxPositionEnum
        [Default]
        ActivePage
    End Enum

    Public Class SelectedIndexChangingEventArgs
        Inherits CancelEventArgs
        Public ReadOnly Property NewIndex As Integer
        Public Sub New(ByVal newIndex As Integer)
            Me.NewIndex = newIndex
        End Sub
    End Class

    Public Class TabPageCancelEventArgs
        Inherits CancelEventArgs
        Public ReadOnly Property TabPage As C1DockingTabPage
        Public Sub New(ByVal page As C1DockingTabPage)
            TabPage = page
        End Sub
    End Class

    Public Class C1DockingTabPage
        Inherits Panel
        Private MyImageIndex As Integer = -1
        Private MyTabVisible As Boolean = True

        Public Sub New()
            Visible = False
        End Sub

        <Browsable(True)>
        Public Overrides Property Text As String
            Get
                Return MyBase.Text
            End Get
            Set(ByVal value As String)
                MyBase.Text = value
                If Parent IsNot Nothing Then Parent.Invalidate()
            End Set
        End Property

        Public Property ImageIndex As Integer
            Get
                Return MyImageIndex
            End Get
            Set(ByVal value As Integer)
                MyImageIndex = value
                If Parent IsNot Nothing Then Parent.Invalidate()
            End Set
        End Property

        Public Property TabVisible As Boolean
            Get
                Return MyTabVisible
            End Get
            Set(ByVal value As Boolean)
                MyTabVisible = value
                If Parent IsNot Nothing Then Parent.PerformLayout() : Parent.Invalidate()
            End Set
        End Property
    End Class

    ''' <summary>The pages of a C1DockingTab in tab order; they are the tab control's child controls.</summary>
    Public Class C1DockingTabPageCollection
        Implements IEnumerable
        Private ReadOnly Owner As C1DockingTab
        Friend ReadOnly List As New List(Of C1DockingTabPage)
        Friend Sub New(ByVal owner As C1DockingTab)
            Me.Owner = owner
        End Sub
        Default Public ReadOnly Property Item(ByVal index As Integer) As C1DockingTabPage
            Get
                Return List(index)
            End Get
        End Property
        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property
        ''' <summary>A page added here waits until it is selected (pages the designer adds go through Controls.Add).</summary>
        Public Sub Add(ByVal page As C1DockingTabPage)
            List.Add(page)
            page.Visible = False
            Owner.Controls.Add(page)
        End Sub
        Public Function IndexOf(ByVal page As C1DockingTabPage) As Integer
            Return List.IndexOf(page)
        End Function
        Public Sub RemoveAt(ByVal index As Integer)
            Owner.Controls.Remove(List(index))
        End Sub
        Public Sub Clear()
            For Each p In List.ToArray
                Owner.Controls.Remove(p)
            Next
        End Sub
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List.ToArray.GetEnumerator
        End Function
    End Class

    Public Class C1DockingTab
        Inherits Control
        Implements ISupportInitialize

        Public Event SelectedIndexChanging(ByVal sender As Object, ByVal e As SelectedIndexChangingEventArgs)
        Public Event SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        Public Event TabPageClosing(ByVal sender As Object, ByVal e As TabPageCancelEventArgs)

        Public ReadOnly Property TabPages As C1DockingTabPageCollection
        ' Look settings kept as the designers set them.
        Public Property VisualStyle As VisualStyle
        Public Property VisualStyleBase As VisualStyle
        ''' <summary>
        ''' TabStyle, together with VisualStyle and VisualStyleBase, is only stored in this stub.
        ''' Every tab is drawn in the same flat system colours, while the ComponentOne control draws
        ''' its tabs in the chosen style.
        ''' </summary>
        Public Property TabStyle As TabStyleEnum
        Public Property TabSizeMode As TabSizeModeEnum
        Public Property CloseBox As CloseBoxPositionEnum
        Public Property TabsSpacing As Integer
        ''' <summary>
        ''' HotTrack is only stored here, so no tab is highlighted under the mouse as it is in the
        ''' ComponentOne control.
        ''' </summary>
        Public Property HotTrack As Boolean
        ''' <summary>
        ''' MultiLine is stored but never read. A tab that overflows the strip is left out of it and
        ''' reached only through the tab list (see MeasureTabs), rather than being wrapped onto a
        ''' further row as the ComponentOne control does when MultiLine is set.
        ''' </summary>
        Public Property MultiLine As Boolean
        ''' <summary>
        ''' ShowToolTips is only stored here; no tooltip is ever shown for a tab.
        ''' </summary>
        Public Property ShowToolTips As Boolean
        Public Property TabsCanFocus As Boolean = True
        Public Property Animate As Boolean
        Public Property KeepClosedPages As Boolean
        Public Property BorderStyle As BorderStyle = BorderStyle.FixedSingle
        Public Property ShowTabList As Boolean
        Public Property CanCloseTabs As Boolean
        Public Property ImageList As ImageList

        Private MyIndex As Integer = -1
        Private MyAlignment As TabAlignment = TabAlignment.Top
        Private MyShowTabs As Boolean = True
        Private ReadOnly TabRects As New Dictionary(Of C1DockingTabPage, Rectangle)
        Private CloseRect, ListRect As Rectangle

        Public Sub New()
            TabPages = New C1DockingTabPageCollection(Me)
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            SuspendLayout()
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            ResumeLayout()
        End Sub

        Public Property Alignment As TabAlignment
            Get
                Return MyAlignment
            End Get
            Set(ByVal value As TabAlignment)
                MyAlignment = value
                PerformLayout() : Invalidate()
            End Set
        End Property

        Public Property ShowTabs As Boolean
            Get
                Return MyShowTabs
            End Get
            Set(ByVal value As Boolean)
                MyShowTabs = value
                PerformLayout() : Invalidate()
            End Set
        End Property

        Public ReadOnly Property TabCount As Integer
            Get
                Return TabPages.Count
            End Get
        End Property

        ''' <summary>Changing the page raises SelectedIndexChanging (which may cancel) and then SelectedIndexChanged.</summary>
        Public Property SelectedIndex As Integer
            Get
                Return MyIndex
            End Get
            Set(ByVal value As Integer)
                If value < -1 OrElse value >= TabPages.Count OrElse value = MyIndex Then Exit Property
                Dim e As New SelectedIndexChangingEventArgs(value)
                RaiseEvent SelectedIndexChanging(Me, e)
                If e.Cancel Then Exit Property
                ShowPage(value)
                RaiseEvent SelectedIndexChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property SelectedTab As C1DockingTabPage
            Get
                Return If(MyIndex < 0, Nothing, TabPages(MyIndex))
            End Get
            Set(ByVal value As C1DockingTabPage)
                SelectedIndex = TabPages.IndexOf(value)
            End Set
        End Property

        Private Sub ShowPage(ByVal index As Integer)
            MyIndex = index
            For i = 0 To TabPages.Count - 1
                TabPages(i).Visible = i = index
            Next
            PerformLayout()
            Invalidate()
        End Sub

        Protected Overrides Sub OnControlAdded(ByVal e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            Dim p = TryCast(e.Control, C1DockingTabPage)
            If p Is Nothing OrElse TabPages.List.Contains(p) Then Exit Sub
            ' A designer page: the first one shows at once.
            TabPages.List.Add(p)
            If MyIndex < 0 Then ShowPage(TabPages.Count - 1) Else p.Visible = False
        End Sub

        Protected Overrides Sub OnControlRemoved(ByVal e As ControlEventArgs)
            MyBase.OnControlRemoved(e)
            Dim p = TryCast(e.Control, C1DockingTabPage)
            Dim i = If(p Is Nothing, -1, TabPages.IndexOf(p))
            If i < 0 Then Exit Sub
            TabPages.List.RemoveAt(i)
            If i = MyIndex Then MyIndex = -1 Else If i < MyIndex Then MyIndex -= 1
            Invalidate()
        End Sub

        Private ReadOnly Property StripHeight As Integer
            Get
                Dim h = Font.Height + 8
                If ImageList IsNot Nothing Then h = Math.Max(h, ImageList.ImageSize.Height + 6)
                Return If(MyShowTabs, h, 0)
            End Get
        End Property

        Private ReadOnly Property PageArea As Rectangle
            Get
                Dim r = ClientRectangle
                r.Height -= StripHeight
                ' Only Bottom moves the strip. Left and Right are laid out and drawn as Top in
                ' this stub, while the ComponentOne control puts the tabs along that side.
                If MyAlignment <> TabAlignment.Bottom Then r.Y += StripHeight
                If BorderStyle <> BorderStyle.None Then r.Inflate(-1, -1)
                Return r
            End Get
        End Property

        Protected Overrides Sub OnLayout(ByVal levent As LayoutEventArgs)
            MyBase.OnLayout(levent)
            Dim area = PageArea
            For Each p In TabPages.List
                p.Bounds = area
            Next
        End Sub

        ''' <summary>Lays the visible tabs out along the strip; tabs that do not fit are reached through the tab list.</summary>
        Private Sub MeasureTabs(ByVal g As Graphics)
            TabRects.Clear()
            Dim stripY = If(MyAlignment = TabAlignment.Bottom, ClientSize.Height - StripHeight, 0)
            ListRect = If(ShowTabList, New Rectangle(ClientSize.Width - 18, stripY, 18, StripHeight), Rectangle.Empty)
            CloseRect = Rectangle.Empty
            Dim x = 2, limit = ClientSize.Width - ListRect.Width
            For i = 0 To TabPages.Count - 1
                Dim p = TabPages(i)
                If Not p.TabVisible Then Continue For
                Dim w = TextRenderer.MeasureText(g, p.Text, If(i = MyIndex, New Font(Font, FontStyle.Bold), Font)).Width + 12
                If ImageList IsNot Nothing AndAlso p.ImageIndex >= 0 Then w += ImageList.ImageSize.Width + 2
                If CanCloseTabs AndAlso i = MyIndex Then w += 16
                If x + w > limit AndAlso x > 2 AndAlso i <> MyIndex Then Continue For
                TabRects(p) = New Rectangle(x, stripY, w, StripHeight)
                If CanCloseTabs AndAlso i = MyIndex Then CloseRect = New Rectangle(x + w - 16, stripY + (StripHeight - 12) \ 2, 12, 12)
                x += w + Math.Max(1, TabsSpacing \ 2)
            Next
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim g = e.Graphics
            If BorderStyle <> BorderStyle.None Then ControlPaint.DrawBorder(g, PageArea, SystemColors.ControlDark, ButtonBorderStyle.Solid)
            If Not MyShowTabs Then Exit Sub
            MeasureTabs(g)
            For Each kv In TabRects
                Dim p = kv.Key, r = kv.Value, sel = TabPages.IndexOf(p) = MyIndex
                g.FillRectangle(If(sel, SystemBrushes.Window, SystemBrushes.Control), r)
                g.DrawRectangle(SystemPens.ControlDark, r.X, r.Y, r.Width - 1, r.Height - 1)
                Dim tx = r.X + 6
                If ImageList IsNot Nothing AndAlso p.ImageIndex >= 0 AndAlso p.ImageIndex < ImageList.Images.Count Then
                    ImageList.Draw(g, tx, r.Y + (r.Height - ImageList.ImageSize.Height) \ 2, p.ImageIndex)
                    tx += ImageList.ImageSize.Width + 2
                End If
                ' The caption takes the text colour of the tab's own fill, not the ForeColor inherited from the parent (white on white).
                Dim fore = If(Not Enabled, SystemColors.GrayText, If(sel, SystemColors.WindowText, SystemColors.ControlText))
                Using f As New Font(Font, If(sel, FontStyle.Bold, FontStyle.Regular))
                    TextRenderer.DrawText(g, p.Text, f, New Rectangle(tx, r.Y, r.Right - tx, r.Height), fore, TextFormatFlags.VerticalCenter Or TextFormatFlags.Left Or TextFormatFlags.NoPrefix)
                End Using
            Next
            If Not CloseRect.IsEmpty Then
                g.DrawLine(SystemPens.ControlText, CloseRect.Left + 2, CloseRect.Top + 2, CloseRect.Right - 2, CloseRect.Bottom - 2)
                g.DrawLine(SystemPens.ControlText, CloseRect.Left + 2, CloseRect.Bottom - 2, CloseRect.Right - 2, CloseRect.Top + 2)
            End If
            If Not ListRect.IsEmpty Then
                Dim cx = ListRect.X + ListRect.Width \ 2, cy = ListRect.Y + ListRect.Height \ 2
                g.FillPolygon(SystemBrushes.ControlText, {New Point(cx - 4, cy - 2), New Point(cx + 4, cy - 2), New Point(cx, cy + 2)})
            End If
        End Sub

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            If e.Button <> MouseButtons.Left Then Exit Sub
            If CloseRect.Contains(e.Location) AndAlso MyIndex >= 0 Then
                Dim args As New TabPageCancelEventArgs(TabPages(MyIndex))
                RaiseEvent TabPageClosing(Me, args)
                If Not args.Cancel Then TabPages.RemoveAt(MyIndex)
            ElseIf ListRect.Contains(e.Location) Then
                Dim menu As New ContextMenuStrip
                For i = 0 To TabPages.Count - 1
                    Dim index = i
                    If TabPages(i).TabVisible Then menu.Items.Add(TabPages(i).Text, Nothing, Sub() SelectedIndex = index)
                Next
                menu.Show(Me, New Point(ListRect.Left, ListRect.Bottom))
            Else
                Dim hit = TabRects.FirstOrDefault(Function(kv) kv.Value.Contains(e.Location)).Key
                If hit IsNot Nothing Then SelectedIndex = TabPages.IndexOf(hit)
            End If
        End Sub
    End Class

End Namespace
