' Stand-in for the third-party ComponentOne FlexGrid control (C1.Win.C1FlexGrid), which is not available here.
' Written from GCA5's calls only: a small owner-drawn grid with rows, columns, styles, check cells, tree
' rows, merging, sorting, selection and a TextBox editor.
Imports System.ComponentModel
Imports System.Globalization
Imports System.Text.RegularExpressions

Namespace C1.Win.C1FlexGrid

    Public Enum TextAlignEnum
        LeftCenter
        CenterCenter
        RightCenter
    End Enum
    Public Enum ImageAlignEnum
        CenterCenter
        RightCenter
    End Enum
    Public Enum AllowSortingEnum
        None
        SingleColumn
    End Enum
    Public Enum AllowMergingEnum
        None
        Free
        FixedOnly
        [Default]
    End Enum
    Public Enum AllowDraggingEnum
        None
        Columns
    End Enum
    Public Enum AllowResizingEnum
        None
        Both
    End Enum
    Public Enum SelectionModeEnum
        [Default]
        ListBox
    End Enum
    Public Enum VisualStyle
        Custom
        System
        Office2010Silver
    End Enum
    Public Enum TreeStyleFlags
        SimpleLeaf
        CompleteLeaf
    End Enum
    Public Enum ScrollFlags
        None
        AlwaysVisible
    End Enum
    Public Enum CheckEnum
        None
        Checked
        Unchecked
    End Enum
    Public Enum SortFlags
        None
        Ascending
        Descending
    End Enum

    Namespace Util.BaseControls
        Public Enum BorderStyleEnum
            None
            FixedSingle
        End Enum
    End Namespace

    Public Structure CellRange
        Public r1, c1, r2, c2 As Integer
    End Structure

    Public Class RowColEventArgs
        Inherits EventArgs
        Public ReadOnly Property Row As Integer
        Public ReadOnly Property Col As Integer
        Public Property Cancel As Boolean
        Public Sub New(ByVal row As Integer, ByVal col As Integer)
            Me.Row = row : Me.Col = col
        End Sub
    End Class

    Public Class ValidateEditEventArgs
        Inherits RowColEventArgs
        Public Sub New(ByVal row As Integer, ByVal col As Integer)
            MyBase.New(row, col)
        End Sub
    End Class

    Public Class RangeEventArgs
        Inherits EventArgs
        Public ReadOnly Property OldRange As CellRange
        Public ReadOnly Property NewRange As CellRange
        Public Sub New(ByVal oldRange As CellRange, ByVal newRange As CellRange)
            Me.OldRange = oldRange : Me.NewRange = newRange
        End Sub
    End Class

    Public Class CellStyle
        Public ReadOnly Property Name As String
        Public Property BackColor As Color = Color.Empty
        Public Property ForeColor As Color = Color.Empty
        Public Property Font As Font
        Public Sub New(ByVal name As String)
            Me.Name = name
        End Sub
    End Class

    ''' <summary>Named styles; a name that is not there yet is made on first use.</summary>
    Public Class CellStyleCollection
        Private ReadOnly MyStyles As New Dictionary(Of String, CellStyle)(StringComparer.OrdinalIgnoreCase)
        Public Function Add(ByVal name As String) As CellStyle
            Dim s As New CellStyle(name)
            MyStyles(name) = s
            Return s
        End Function
        Default Public ReadOnly Property Item(ByVal name As String) As CellStyle
            Get
                If Not MyStyles.ContainsKey(name) Then Add(name)
                Return MyStyles(name)
            End Get
        End Property
    End Class

    Public Class GridTree
        Public Property Column As Integer = -1
        ''' <summary>
        ''' Style is never read in this stub. Nodes always get the same small plus/minus box and no
        ''' connecting lines, whatever the flags; in the ComponentOne grid these flags change how
        ''' the tree is drawn.
        ''' </summary>
        Public Property Style As TreeStyleFlags
    End Class

    Public MustInherit Class RowCol
        Friend Grid As C1FlexGrid
        Public Property UserData As Object
        Public Property Style As CellStyle
        Public Property AllowEditing As Boolean = True
        Public Property AllowMerging As Boolean
        Public Property TextAlignFixed As TextAlignEnum = CType(-1, TextAlignEnum)
    End Class

    Public Class Row
        Inherits RowCol
        Friend Cells As New Dictionary(Of Column, Cell)
        Friend Level As Integer
        Friend IsCollapsed As Boolean
        Public Property Height As Integer = -1
        Public Property IsNode As Boolean
        Public Property Selected As Boolean
        Public ReadOnly Property Node As Node
            Get
                Return New Node(Me)
            End Get
        End Property
        Public ReadOnly Property Index As Integer
            Get
                Return Grid.Rows.IndexOf(Me)
            End Get
        End Property
        Default Public Property Item(ByVal col As Integer) As Object
            Get
                Return Grid(Index, col)
            End Get
            Set(ByVal value As Object)
                Grid(Index, col) = value
            End Set
        End Property
        ''' <summary>The text in the row's first column.</summary>
        Public Property Caption As String
            Get
                Return CStr(Grid(Index, 0))
            End Get
            Set(ByVal value As String)
                Grid(Index, 0) = value
            End Set
        End Property
    End Class

    Public Class Column
        Inherits RowCol
        Public Property Name As String = ""
        Public Property Width As Integer = -1
        Public Property StarWidth As String
        Public Property DataType As Type
        Public Property TextAlign As TextAlignEnum = TextAlignEnum.LeftCenter
        Public Property ImageAlign As ImageAlignEnum
        Public ReadOnly Property SafeIndex As Integer
            Get
                Return Grid.Cols.IndexOf(Me)
            End Get
        End Property
        Default Public Property Item(ByVal row As Integer) As Object
            Get
                Return Grid(row, SafeIndex)
            End Get
            Set(ByVal value As Object)
                Grid(row, SafeIndex) = value
            End Set
        End Property
    End Class

    Friend Class Cell
        Public Value As Object
        Public Check As CheckEnum
        Public Style As CellStyle
    End Class

    Public Class Node
        Private ReadOnly MyRow As Row
        Friend Sub New(ByVal r As Row)
            MyRow = r
        End Sub
        Public Property Level As Integer
            Get
                Return MyRow.Level
            End Get
            Set(ByVal value As Integer)
                MyRow.Level = value
                MyRow.Grid.Invalidate()
            End Set
        End Property
        Public Property Collapsed As Boolean
            Get
                Return MyRow.IsCollapsed
            End Get
            Set(ByVal value As Boolean)
                If value = MyRow.IsCollapsed Then Exit Property
                MyRow.IsCollapsed = value
                MyRow.Grid.Invalidate()
                MyRow.Grid.RaiseAfterCollapse(MyRow.Index)
            End Set
        End Property
    End Class

    ''' <summary>Rows or columns of one grid: Count and Fixed grow or shrink the list.</summary>
    Public Class RowColCollection(Of T As {RowCol, New})
        Inherits List(Of T)
        Friend Grid As C1FlexGrid
        Private MyFixed As Integer
        Public Property DefaultSize As Integer
        Public Property Frozen As Integer
        Public Property Fixed As Integer
            Get
                Return MyFixed
            End Get
            Set(ByVal value As Integer)
                MyFixed = value
                If Count < value Then Count = value
                Grid.Invalidate()
            End Set
        End Property
        Public Shadows Property Count As Integer
            Get
                Return MyBase.Count
            End Get
            Set(ByVal value As Integer)
                While MyBase.Count > value
                    RemoveAt(MyBase.Count - 1)
                End While
                While MyBase.Count < value
                    Add()
                End While
                If MyFixed > value Then MyFixed = value
                Grid.Invalidate()
            End Set
        End Property
        Public Shadows Function Add() As T
            Dim rc As New T With {.Grid = Grid}
            MyBase.Add(rc)
            Grid.Invalidate()
            Return rc
        End Function
    End Class

    Public Class RowCollection
        Inherits RowColCollection(Of Row)
        Public ReadOnly Property Selected As List(Of Row)
            Get
                Return FindAll(Function(r) r.Selected)
            End Get
        End Property
    End Class

    Public Class ColumnCollection
        Inherits RowColCollection(Of Column)
        Default Public Overloads ReadOnly Property Item(ByVal name As String) As Column
            Get
                Return Find(Function(c) String.Equals(c.Name, name, StringComparison.OrdinalIgnoreCase))
            End Get
        End Property
    End Class

    Public Class C1FlexGrid
        Inherits Control
        Implements ISupportInitialize

        Public Event CellChecked(ByVal sender As Object, ByVal e As RowColEventArgs)
        Public Event SelChange(ByVal sender As Object, ByVal e As EventArgs)
        Public Event AfterSelChange(ByVal sender As Object, ByVal e As RangeEventArgs)
        Public Event AfterCollapse(ByVal sender As Object, ByVal e As RowColEventArgs)
        Public Event StartEdit(ByVal sender As Object, ByVal e As RowColEventArgs)
        Public Event SetupEditor(ByVal sender As Object, ByVal e As RowColEventArgs)
        Public Event ValidateEdit(ByVal sender As Object, ByVal e As ValidateEditEventArgs)
        Public Event AfterEdit(ByVal sender As Object, ByVal e As RowColEventArgs)

        Public ReadOnly Property Rows As New RowCollection With {.Grid = Me, .DefaultSize = 19}
        Public ReadOnly Property Cols As New ColumnCollection With {.Grid = Me, .DefaultSize = 64}
        Public ReadOnly Property Styles As New CellStyleCollection
        Public ReadOnly Property Tree As New GridTree
        ' Look and behaviour settings kept as the designers set them.
        Public Property AllowEditing As Boolean = True
        Public Property AllowMerging As AllowMergingEnum
        Public Property AllowMergingFixed As AllowMergingEnum
        Public Property AllowSorting As AllowSortingEnum = AllowSortingEnum.SingleColumn
        ''' <summary>
        ''' AllowDragging and AllowResizing are only stored in this stub. Columns cannot be dragged,
        ''' and rows and columns cannot be resized with the mouse; the ComponentOne grid allows both
        ''' when these are set.
        ''' </summary>
        Public Property AllowDragging As AllowDraggingEnum
        Public Property AllowResizing As AllowResizingEnum
        Public Property AutoClipboard As Boolean
        Public Property AutoResize As Boolean
        Public Property ExtendLastCol As Boolean
        Public Property SelectionMode As SelectionModeEnum
        Public Property ScrollOptions As ScrollFlags
        ''' <summary>
        ''' VisualStyle and StyleInfo are only stored here. Cells are drawn from the Styles
        ''' collection and system colours alone, and StyleInfo text is never parsed into styles as
        ''' the ComponentOne grid does.
        ''' </summary>
        Public Property VisualStyle As VisualStyle
        Public Property StyleInfo As String
        Public Property BorderStyle As Util.BaseControls.BorderStyleEnum = Util.BaseControls.BorderStyleEnum.FixedSingle
        Public Property Editor As Control

        Private MyRow As Integer = -1, MyCol As Integer = -1
        Private MySel As CellRange
        Private MyRedraw As Boolean = True
        Private SortCol As Integer = -1, SortDesc As Boolean
        Private EditRow, EditCol As Integer
        Private ReadOnly VBar As New VScrollBar With {.Visible = False}
        Private ReadOnly HBar As New HScrollBar With {.Visible = False}
        Private RowY(), RowH(), ColX(), ColW() As Integer
        Private FixH, FixW As Integer
        Private VShown, HShown As Boolean
        Private Const TreeIndent As Integer = 14

        Public Sub New()
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.Selectable, True)
            BackColor = SystemColors.Window
            Styles.Add("Normal")
            Styles.Add("Fixed").BackColor = SystemColors.Control
            Styles.Add("Highlight").BackColor = SystemColors.Highlight
            Styles("Highlight").ForeColor = SystemColors.HighlightText
            Rows.Count = 50 : Rows.Fixed = 1
            Cols.Count = 10 : Cols.Fixed = 1
            Controls.Add(VBar) : Controls.Add(HBar)
            AddHandler VBar.ValueChanged, AddressOf ScrollMoved
            AddHandler HBar.ValueChanged, AddressOf ScrollMoved
        End Sub

#Region "Data"
        Private Function CellOf(ByVal row As Integer, ByVal col As Integer, ByVal create As Boolean) As Cell
            Dim r = Rows(row), c = Cols(col), cl As Cell = Nothing
            If Not r.Cells.TryGetValue(c, cl) AndAlso create Then
                cl = New Cell
                r.Cells(c) = cl
            End If
            Return cl
        End Function

        Default Public Property Item(ByVal row As Integer, ByVal col As Integer) As Object
            Get
                Return GetData(row, col)
            End Get
            Set(ByVal value As Object)
                SetData(row, col, value)
            End Set
        End Property

        Public Function GetData(ByVal row As Integer, ByVal col As Integer) As Object
            Dim cl = CellOf(row, col, False)
            Return If(cl Is Nothing, Nothing, cl.Value)
        End Function

        ''' <summary>Stores a value; in a data row it is converted to the column's DataType where it can be.</summary>
        Public Function SetData(ByVal row As Integer, ByVal col As Integer, ByVal value As Object) As Boolean
            Dim t = Cols(col).DataType
            If t IsNot Nothing AndAlso value IsNot Nothing AndAlso row >= Rows.Fixed AndAlso Not t.IsInstanceOfType(value) Then
                Try
                    value = Convert.ChangeType(value, t, CultureInfo.CurrentCulture)
                Catch ex As Exception
                    If Not TypeOf value Is String Then value = value.ToString
                End Try
            End If
            CellOf(row, col, True).Value = value
            Invalidate()
            Return True
        End Function

        Public Sub SetCellCheck(ByVal row As Integer, ByVal col As Integer, ByVal check As CheckEnum)
            CellOf(row, col, True).Check = check
            Invalidate()
        End Sub

        Public Function GetCellCheck(ByVal row As Integer, ByVal col As Integer) As CheckEnum
            Dim cl = CellOf(row, col, False)
            Return If(cl Is Nothing, CheckEnum.None, cl.Check)
        End Function

        Public Sub SetCellStyle(ByVal row As Integer, ByVal col As Integer, ByVal style As CellStyle)
            CellOf(row, col, True).Style = style
            Invalidate()
        End Sub

        Public Sub SetCellStyle(ByVal row As Integer, ByVal col As Integer, ByVal styleName As String)
            SetCellStyle(row, col, Styles(styleName))
        End Sub

        ''' <summary>Empties every cell (values, checks and cell styles); rows and columns stay.</summary>
        Public Sub Clear()
            FinishEditing()
            For Each r In Rows
                r.Cells.Clear()
            Next
            Invalidate()
        End Sub

        Private Function CellText(ByVal row As Integer, ByVal col As Integer) As String
            Dim v = GetData(row, col)
            Return If(v Is Nothing, "", Convert.ToString(v, CultureInfo.CurrentCulture))
        End Function

        ''' <summary>Designer column layout: "count,fixed,...,Columns:i{Key:Value;Style:"Key:Value;";}" entries split by tabs.</summary>
        Public Property ColumnInfo As String
            Get
                ' The getter gives only the counts and the default row size, with nothing after
                ' "Columns:". Reading it back and setting it therefore loses the column names,
                ' captions and widths, while the ComponentOne grid writes an entry for each
                ' column.
                Return String.Format("{0},{1},0,0,0,{2},Columns:", Cols.Count, Cols.Fixed, Rows.DefaultSize)
            End Get
            Set(ByVal value As String)
                If String.IsNullOrEmpty(value) Then Exit Property
                Dim head = value.Split({"Columns:"}, 2, StringSplitOptions.None)
                Dim nums = head(0).Split(","c)
                Cols.Count = CInt(Val(nums(0)))
                If nums.Length > 1 Then Cols.Fixed = CInt(Val(nums(1)))
                If head.Length < 2 Then Exit Property
                For Each spec In head(1).Split(ChrW(9))
                    Dim m = Regex.Match(spec, "^(\d+)\{(.*)\}$")
                    If Not m.Success OrElse CInt(m.Groups(1).Value) >= Cols.Count Then Continue For
                    Dim c = Cols(CInt(m.Groups(1).Value))
                    For Each kv As Match In Regex.Matches(m.Groups(2).Value.Replace("""", ""), "(\w+):([^;]*);")
                        Dim v = kv.Groups(2).Value
                        Select Case kv.Groups(1).Value
                            Case "Name" : c.Name = v
                            Case "Caption" : Me(0, c.SafeIndex) = v
                            Case "Width" : c.Width = CInt(Val(v))
                            Case "AllowEditing" : c.AllowEditing = CBool(v)
                            Case "DataType" : c.DataType = Type.GetType(v)
                            Case "TextAlign" : c.TextAlign = CType([Enum].Parse(GetType(TextAlignEnum), v), TextAlignEnum)
                        End Select
                    Next
                Next
            End Set
        End Property
#End Region

#Region "Layout and drawing"
        Public Property Redraw As Boolean
            Get
                Return MyRedraw
            End Get
            Set(ByVal value As Boolean)
                MyRedraw = value
                If value Then Invalidate()
            End Set
        End Property

        Public Sub BeginUpdate()
            Redraw = False
        End Sub

        Public Sub EndUpdate()
            Redraw = True
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            Redraw = False
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            Redraw = True
        End Sub

        Protected Overrides Sub OnFontChanged(ByVal e As EventArgs)
            MyBase.OnFontChanged(e)
            Invalidate()
        End Sub

        Private Function RowHeight(ByVal r As Row) As Integer
            Return If(r.Height >= 0, r.Height, Math.Max(Rows.DefaultSize, Font.Height + 4))
        End Function

        ''' <summary>Works out where every row and column lies, hiding rows under collapsed nodes, and sets the scroll bars.</summary>
        Private Sub Measure()
            Dim nr = Rows.Count, nc = Cols.Count, collapseLevel = -1, nodeLevel = -1
            ReDim RowY(nr), RowH(nr), ColX(nc), ColW(nc)
            Dim scrollH = 0, frozenCols = Math.Min(nc, Cols.Fixed + Cols.Frozen)
            FixH = 0
            For i = 0 To nr - 1
                Dim r = Rows(i), shown = True
                If i >= Rows.Fixed Then
                    If r.IsNode Then
                        If collapseLevel >= 0 AndAlso r.Level > collapseLevel Then
                            shown = False
                        Else
                            collapseLevel = If(r.IsCollapsed, r.Level, -1)
                        End If
                        nodeLevel = r.Level
                    Else
                        r.Level = nodeLevel + 1
                        If collapseLevel >= 0 Then shown = False
                    End If
                End If
                RowH(i) = If(shown, RowHeight(r), 0)
                If i < Rows.Fixed Then FixH += RowH(i) Else scrollH += RowH(i)
            Next
            VShown = FixH + scrollH > ClientSize.Height OrElse ScrollOptions = ScrollFlags.AlwaysVisible
            VBar.Visible = VShown
            Dim areaW = ClientSize.Width - If(VShown, VBar.Width, 0)
            ' Fixed widths first; star columns and the extended last column share what is left.
            Dim used = 0, stars = 0, lastShown = -1
            For j = 0 To nc - 1
                lastShown = j
                If Cols(j).StarWidth <> "" Then
                    stars += 1
                Else
                    ColW(j) = If(Cols(j).Width >= 0, Cols(j).Width, Cols.DefaultSize)
                    used += ColW(j)
                End If
            Next
            For j = 0 To nc - 1
                ' Every star column gets the same share, and the number in front of the star is
                ' never read, so "2*" gets no more room than "*". The ComponentOne grid instead
                ' divides the remaining width by those weights.
                If Cols(j).StarWidth <> "" Then ColW(j) = Math.Max(20, (areaW - used) \ stars)
            Next
            If ExtendLastCol AndAlso lastShown >= 0 AndAlso stars = 0 AndAlso used < areaW Then ColW(lastShown) += areaW - used
            FixW = 0
            Dim scrollW = 0
            For j = 0 To nc - 1
                If j < frozenCols Then FixW += ColW(j) Else scrollW += ColW(j)
            Next
            HShown = FixW + scrollW > areaW
            HBar.Visible = HShown
            Dim areaH = ClientSize.Height - If(HShown, HBar.Height, 0)
            SetBar(VBar, VShown, scrollH, areaH - FixH)
            SetBar(HBar, HShown, scrollW, areaW - FixW)
            VBar.SetBounds(ClientSize.Width - VBar.Width, 0, VBar.Width, areaH)
            HBar.SetBounds(0, ClientSize.Height - HBar.Height, areaW, HBar.Height)
            Dim y = 0
            For i = 0 To nr - 1
                If i = Rows.Fixed Then y = FixH - If(VShown, VBar.Value, 0)
                RowY(i) = y : y += RowH(i)
            Next
            Dim x = 0
            For j = 0 To nc - 1
                If j = frozenCols Then x = FixW - If(HShown, HBar.Value, 0)
                ColX(j) = x : x += ColW(j)
            Next
        End Sub

        Private Shared Sub SetBar(ByVal bar As ScrollBar, ByVal shown As Boolean, ByVal total As Integer, ByVal page As Integer)
            page = Math.Max(1, page)
            Dim top = If(shown, Math.Max(0, total - page), 0)
            If bar.Value > top Then bar.Value = top
            bar.Maximum = Math.Max(0, total - 1)
            bar.LargeChange = page
            bar.SmallChange = 19
        End Sub

        Private Shared Sub ScrollBy(ByVal bar As ScrollBar, ByVal delta As Integer)
            bar.Value = Math.Max(0, Math.Min(bar.Maximum - bar.LargeChange + 1, bar.Value + delta))
        End Sub

        Private Sub ScrollMoved(ByVal sender As Object, ByVal e As EventArgs)
            FinishEditing()
            Invalidate()
        End Sub

        Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
            MyBase.OnMouseWheel(e)
            If VShown Then ScrollBy(VBar, -Math.Sign(e.Delta) * 3 * Rows.DefaultSize)
        End Sub

        Private Function CellRect(ByVal row As Integer, ByVal col As Integer) As Rectangle
            Return New Rectangle(ColX(col), RowY(row), ColW(col), RowH(row))
        End Function

        ''' <summary>
        ''' Merging here only joins equal cells side by side within one row, and a column's
        ''' AllowMerging is never read. The ComponentOne grid also merges equal cells down the
        ''' columns that allow it.
        ''' </summary>
        Private Function MergesRow(ByVal r As Integer) As Boolean
            If Not Rows(r).AllowMerging Then Return False
            If r < Rows.Fixed Then Return AllowMergingFixed <> AllowMergingEnum.None OrElse AllowMerging <> AllowMergingEnum.None
            Return AllowMerging = AllowMergingEnum.Free OrElse AllowMerging = AllowMergingEnum.Default
        End Function

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            If Not MyRedraw Then Exit Sub
            Measure()
            Dim g = e.Graphics
            g.Clear(BackColor)
            Dim frozenCols = Math.Min(Cols.Count, Cols.Fixed + Cols.Frozen)
            Dim areaW = ClientSize.Width - If(VShown, VBar.Width, 0), areaH = ClientSize.Height - If(HShown, HBar.Height, 0)
            ' Scrolling cells first, then frozen columns, fixed rows and the corner on top of them.
            For pass = 0 To 3
                Dim fr = pass >= 2, fc = (pass And 1) = 1
                g.SetClip(New Rectangle(If(fc, 0, FixW), If(fr, 0, FixH), If(fc, FixW, areaW - FixW), If(fr, FixH, areaH - FixH)))
                For i = If(fr, 0, Rows.Fixed) To If(fr, Rows.Fixed, Rows.Count) - 1
                    If RowH(i) = 0 OrElse RowY(i) > areaH OrElse RowY(i) + RowH(i) < 0 Then Continue For
                    Dim j = If(fc, 0, frozenCols), last = If(fc, frozenCols, Cols.Count) - 1
                    While j <= last
                        Dim span = j, txt = CellText(i, j)
                        If MergesRow(i) AndAlso txt <> "" Then
                            While span < last AndAlso CellText(i, span + 1) = txt
                                span += 1
                            End While
                        End If
                        Dim rc = CellRect(i, j)
                        rc.Width = ColX(span) + ColW(span) - rc.X
                        If rc.Width > 0 AndAlso rc.Right >= 0 AndAlso rc.X <= areaW Then DrawCell(g, i, j, rc, txt)
                        j = span + 1
                    End While
                Next
            Next
            g.ResetClip()
            If BorderStyle <> Util.BaseControls.BorderStyleEnum.None Then ControlPaint.DrawBorder(g, ClientRectangle, SystemColors.ControlDark, ButtonBorderStyle.Solid)
        End Sub

        Private Sub DrawCell(ByVal g As Graphics, ByVal row As Integer, ByVal col As Integer, ByVal rc As Rectangle, ByVal txt As String)
            Dim isFixed = row < Rows.Fixed OrElse col < Cols.Fixed
            Dim cl = CellOf(row, col, False), r = Rows(row), c = Cols(col)
            Dim back = SystemColors.Window, fore = SystemColors.WindowText, fnt = Font
            For Each s In {If(isFixed, Styles("Fixed"), Styles("Normal")), c.Style, r.Style, If(cl Is Nothing, Nothing, cl.Style)}
                If s Is Nothing Then Continue For
                If Not s.BackColor.IsEmpty Then back = s.BackColor
                If Not s.ForeColor.IsEmpty Then fore = s.ForeColor
                If s.Font IsNot Nothing Then fnt = s.Font
            Next
            Dim sel = Not isFixed AndAlso If(SelectionMode = SelectionModeEnum.ListBox, r.Selected, row = MyRow AndAlso col = MyCol)
            If sel Then back = Styles("Highlight").BackColor : fore = Styles("Highlight").ForeColor
            Using b As New SolidBrush(back)
                g.FillRectangle(b, rc)
            End Using
            Using p As New Pen(If(isFixed, SystemColors.ControlDark, SystemColors.ControlLight))
                g.DrawLine(p, rc.Right - 1, rc.Top, rc.Right - 1, rc.Bottom - 1)
                g.DrawLine(p, rc.Left, rc.Bottom - 1, rc.Right - 1, rc.Bottom - 1)
            End Using
            rc.Inflate(-2, 0)
            If col = Tree.Column AndAlso row >= Rows.Fixed Then
                Dim indent = r.Level * TreeIndent
                If r.IsNode Then
                    Dim box As New Rectangle(rc.X + indent + 1, rc.Y + (rc.Height - 9) \ 2, 9, 9)
                    g.DrawRectangle(SystemPens.ControlDark, box)
                    g.DrawLine(SystemPens.ControlText, box.X + 2, box.Y + 4, box.X + 6, box.Y + 4)
                    If r.IsCollapsed Then g.DrawLine(SystemPens.ControlText, box.X + 4, box.Y + 2, box.X + 4, box.Y + 6)
                End If
                rc.X += indent + TreeIndent : rc.Width -= indent + TreeIndent
            End If
            If cl IsNot Nothing AndAlso cl.Check <> CheckEnum.None Then
                Dim cx = If(c.ImageAlign = ImageAlignEnum.RightCenter, rc.Right - 14, rc.X + (rc.Width - 13) \ 2)
                ControlPaint.DrawCheckBox(g, New Rectangle(cx, rc.Y + (rc.Height - 13) \ 2, 13, 13), If(cl.Check = CheckEnum.Checked, ButtonState.Checked, ButtonState.Normal) Or ButtonState.Flat)
                If c.ImageAlign = ImageAlignEnum.RightCenter Then rc.Width -= 16 Else txt = ""
            End If
            Dim align = If(row < Rows.Fixed AndAlso CInt(c.TextAlignFixed) >= 0, c.TextAlignFixed, c.TextAlign)
            If row < Rows.Fixed AndAlso CInt(r.TextAlignFixed) >= 0 Then align = r.TextAlignFixed
            Dim flags = TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis Or TextFormatFlags.NoPrefix Or
                If(align = TextAlignEnum.RightCenter, TextFormatFlags.Right, If(align = TextAlignEnum.CenterCenter, TextFormatFlags.HorizontalCenter, TextFormatFlags.Left))
            If rc.Height > fnt.Height * 1.5 Then flags = flags Or TextFormatFlags.WordBreak
            TextRenderer.DrawText(g, txt, fnt, rc, fore, flags)
        End Sub

        Private Function MeasureCell(ByVal row As Integer, ByVal col As Integer, ByVal width As Integer) As Size
            Dim cl = CellOf(row, col, False)
            Dim fnt = If(cl IsNot Nothing AndAlso cl.Style IsNot Nothing AndAlso cl.Style.Font IsNot Nothing, cl.Style.Font, Font)
            Dim extra = If(col = Tree.Column, (Rows(row).Level + 1) * TreeIndent, 0) + If(cl IsNot Nothing AndAlso cl.Check <> CheckEnum.None, 16, 0)
            Dim sz = TextRenderer.MeasureText(CellText(row, col), fnt, New Size(width, 0), If(width > 0, TextFormatFlags.WordBreak, TextFormatFlags.SingleLine) Or TextFormatFlags.NoPrefix)
            Return New Size(sz.Width + extra + 6, sz.Height + 4)
        End Function

        Public Sub AutoSizeCol(ByVal col As Integer)
            Dim w = 20
            For i = 0 To Rows.Count - 1
                If Not MergesRow(i) Then w = Math.Max(w, MeasureCell(i, col, 0).Width)
            Next
            Cols(col).Width = w
            Invalidate()
        End Sub

        Public Sub AutoSizeCols()
            For j = 0 To Cols.Count - 1
                AutoSizeCol(j)
            Next
        End Sub

        ''' <summary>Sets each row high enough for its wrapped text in the columns' current widths.</summary>
        Public Sub AutoSizeRows()
            Measure()
            For i = 0 To Rows.Count - 1
                Dim h = Rows.DefaultSize
                For j = 0 To Cols.Count - 1
                    If ColW(j) > 0 Then h = Math.Max(h, MeasureCell(i, j, If(ColW(j) >= 40, ColW(j) - 4, 0)).Height)
                Next
                Rows(i).Height = h
            Next
            Invalidate()
        End Sub
#End Region

#Region "Selection, sorting and input"
        Public Property Row As Integer
            Get
                Return MyRow
            End Get
            Set(ByVal value As Integer)
                [Select](value, MyCol)
            End Set
        End Property

        Public Property Col As Integer
            Get
                Return MyCol
            End Get
            Set(ByVal value As Integer)
                [Select](MyRow, value)
            End Set
        End Property

        Public Overloads Sub [Select](ByVal row As Integer, ByVal col As Integer)
            [Select](row, col, row, col)
        End Sub

        Public Overloads Sub [Select](ByVal row1 As Integer, ByVal col1 As Integer, ByVal row2 As Integer, ByVal col2 As Integer)
            Dim old = MySel
            MyRow = row1 : MyCol = col1
            MySel = New CellRange With {.r1 = Math.Min(row1, row2), .c1 = Math.Min(col1, col2), .r2 = Math.Max(row1, row2), .c2 = Math.Max(col1, col2)}
            If SelectionMode = SelectionModeEnum.ListBox Then
                For i = 0 To Rows.Count - 1
                    Rows(i).Selected = i >= MySel.r1 AndAlso i <= MySel.r2 AndAlso i >= Rows.Fixed
                Next
            End If
            If row1 >= 0 AndAlso row1 < Rows.Count AndAlso col1 >= 0 AndAlso col1 < Cols.Count Then ShowCell(row1, col1)
            Invalidate()
            If Not old.Equals(MySel) Then
                RaiseEvent SelChange(Me, EventArgs.Empty)
                RaiseEvent AfterSelChange(Me, New RangeEventArgs(old, MySel))
            End If
        End Sub

        Public Sub ShowCell(ByVal row As Integer, ByVal col As Integer)
            Measure()
            If row >= Rows.Fixed AndAlso VShown Then
                Dim top = RowY(row) - FixH, bottom = top + RowH(row) - VBar.LargeChange
                If top < 0 Then ScrollBy(VBar, top) Else If bottom > 0 Then ScrollBy(VBar, bottom)
            End If
            If col >= Cols.Fixed + Cols.Frozen AndAlso HShown Then
                Dim left = ColX(col) - FixW, right = left + ColW(col) - HBar.LargeChange
                If left < 0 Then ScrollBy(HBar, left) Else If right > 0 Then ScrollBy(HBar, right)
            End If
        End Sub

        ''' <summary>Sorts the data rows by one column; tree grids keep their order.</summary>
        Public Sub Sort(ByVal order As SortFlags, ByVal col As Integer)
            If order = SortFlags.None OrElse col < 0 OrElse col >= Cols.Count OrElse Rows.Count <= Rows.Fixed Then Exit Sub
            SortCol = col : SortDesc = order = SortFlags.Descending
            Dim data = Rows.GetRange(Rows.Fixed, Rows.Count - Rows.Fixed)
            Dim c = Cols(col)
            Dim keyed = data.Select(Function(r, i) New With {.Row = r, .Pos = i, .Key = If(r.Cells.ContainsKey(c), r.Cells(c).Value, Nothing)}).ToList
            keyed.Sort(Function(a, b)
                           Dim n As Integer
                           If a.Key Is Nothing OrElse b.Key Is Nothing Then
                               ' Empty cells go last either way.
                               n = If(a.Key Is Nothing, 1, 0) - If(b.Key Is Nothing, 1, 0)
                               Return If(n <> 0, n, a.Pos.CompareTo(b.Pos))
                           ElseIf TypeOf a.Key Is IComparable AndAlso a.Key.GetType Is b.Key.GetType Then
                               n = CType(a.Key, IComparable).CompareTo(b.Key)
                           Else
                               n = String.Compare(a.Key.ToString, b.Key.ToString, StringComparison.CurrentCultureIgnoreCase)
                           End If
                           If SortDesc Then n = -n
                           Return If(n <> 0, n, a.Pos.CompareTo(b.Pos))
                       End Function)
            Rows.RemoveRange(Rows.Fixed, data.Count)
            Rows.AddRange(keyed.Select(Function(k) k.Row))
            Invalidate()
        End Sub

        ''' <summary>The sort in force as "column+" or "column-" (empty when unsorted); setting it sorts again.</summary>
        Public Property SortDefinition As String
            Get
                Return If(SortCol < 0, "", SortCol & If(SortDesc, "-", "+"))
            End Get
            Set(ByVal value As String)
                If String.IsNullOrEmpty(value) Then SortCol = -1 : Exit Property
                Sort(If(value.EndsWith("-"), SortFlags.Descending, SortFlags.Ascending), CInt(Val(value)))
            End Set
        End Property

        Private Function HitTest(ByVal pt As Point, ByRef row As Integer, ByRef col As Integer) As Boolean
            Measure()
            row = -1 : col = -1
            For i = 0 To Rows.Count - 1
                If RowH(i) > 0 AndAlso pt.Y >= RowY(i) AndAlso pt.Y < RowY(i) + RowH(i) AndAlso (i < Rows.Fixed OrElse pt.Y >= FixH) Then row = i
            Next
            For j = 0 To Cols.Count - 1
                If ColW(j) > 0 AndAlso pt.X >= ColX(j) AndAlso pt.X < ColX(j) + ColW(j) AndAlso (j < Cols.Fixed + Cols.Frozen OrElse pt.X >= FixW) Then col = j
            Next
            Return row >= 0 AndAlso col >= 0
        End Function

        Private Function CanEdit(ByVal row As Integer, ByVal col As Integer) As Boolean
            Return AllowEditing AndAlso row >= Rows.Fixed AndAlso col >= Cols.Fixed AndAlso row < Rows.Count AndAlso col < Cols.Count AndAlso Rows(row).AllowEditing AndAlso Cols(col).AllowEditing
        End Function

        Private Sub ToggleCheck(ByVal row As Integer, ByVal col As Integer)
            If Not CanEdit(row, col) Then Exit Sub
            Dim chk = GetCellCheck(row, col)
            If chk = CheckEnum.None Then Exit Sub
            SetCellCheck(row, col, If(chk = CheckEnum.Checked, CheckEnum.Unchecked, CheckEnum.Checked))
            RaiseEvent CellChecked(Me, New RowColEventArgs(row, col))
        End Sub

        Friend Sub RaiseAfterCollapse(ByVal row As Integer)
            RaiseEvent AfterCollapse(Me, New RowColEventArgs(row, Tree.Column))
        End Sub

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            Focus()
            Dim r, c As Integer
            If e.Button <> MouseButtons.Left OrElse Not HitTest(e.Location, r, c) Then Exit Sub
            FinishEditing()
            If r < Rows.Fixed Then
                If r = Rows.Fixed - 1 AndAlso AllowSorting <> AllowSortingEnum.None AndAlso Tree.Column < 0 Then
                    Sort(If(SortCol = c AndAlso Not SortDesc, SortFlags.Descending, SortFlags.Ascending), c)
                End If
                Exit Sub
            End If
            If c = Tree.Column AndAlso Rows(r).IsNode AndAlso e.X < ColX(c) + (Rows(r).Level + 1) * TreeIndent Then
                Rows(r).Node.Collapsed = Not Rows(r).IsCollapsed
                Exit Sub
            End If
            If SelectionMode = SelectionModeEnum.ListBox AndAlso (ModifierKeys And Keys.Control) = Keys.Control Then
                Rows(r).Selected = Not Rows(r).Selected
                MyRow = r : MyCol = c
                Invalidate()
                RaiseEvent SelChange(Me, EventArgs.Empty)
            ElseIf (ModifierKeys And Keys.Shift) = Keys.Shift AndAlso MyRow >= Rows.Fixed Then
                Dim anchor = MyRow
                [Select](anchor, MyCol, r, c)
            Else
                [Select](r, c)
            End If
            ToggleCheck(r, c)
        End Sub

        Protected Overrides Sub OnDoubleClick(ByVal e As EventArgs)
            MyBase.OnDoubleClick(e)
            StartEditing(MyRow, MyCol)
        End Sub

        Protected Overrides Function IsInputKey(ByVal keyData As Keys) As Boolean
            Select Case keyData And Keys.KeyCode
                Case Keys.Up, Keys.Down, Keys.Left, Keys.Right, Keys.Home, Keys.End, Keys.PageUp, Keys.PageDown, Keys.Enter
                    Return True
            End Select
            Return MyBase.IsInputKey(keyData)
        End Function

        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.Handled OrElse Rows.Count = 0 OrElse Cols.Count = 0 Then Exit Sub
            Dim r = Math.Max(MyRow, Rows.Fixed), c = Math.Max(MyCol, Cols.Fixed)
            Select Case e.KeyCode
                Case Keys.Up : r -= 1
                Case Keys.Down : r += 1
                Case Keys.Left : c -= 1
                Case Keys.Right : c += 1
                Case Keys.PageUp : r -= 10
                Case Keys.PageDown : r += 10
                Case Keys.Home : r = Rows.Fixed
                Case Keys.End : r = Rows.Count - 1
                Case Keys.F2, Keys.Enter
                    StartEditing(MyRow, MyCol) : e.Handled = True : Exit Sub
                Case Keys.Space
                    ToggleCheck(MyRow, MyCol) : e.Handled = True : Exit Sub
                Case Keys.C, Keys.Insert
                    If e.Control AndAlso AutoClipboard AndAlso MyRow >= 0 Then
                        Dim lines As New List(Of String)
                        For i = MySel.r1 To MySel.r2
                            Dim ri = i
                            lines.Add(String.Join(vbTab, Enumerable.Range(MySel.c1, MySel.c2 - MySel.c1 + 1).Select(Function(j) CellText(ri, j))))
                        Next
                        Clipboard.SetText(String.Join(vbCrLf, lines))
                    End If
                    Exit Sub
                Case Keys.V
                    If e.Control AndAlso AutoClipboard AndAlso CanEdit(MyRow, MyCol) AndAlso Clipboard.ContainsText Then
                        SetData(MyRow, MyCol, Clipboard.GetText)
                        RaiseEvent AfterEdit(Me, New RowColEventArgs(MyRow, MyCol))
                    End If
                    Exit Sub
                Case Else
                    Exit Sub
            End Select
            e.Handled = True
            Measure()
            While r > Rows.Fixed AndAlso r < Rows.Count - 1 AndAlso RowH(r) = 0
                r += If(e.KeyCode = Keys.Up, -1, 1)
            End While
            [Select](Math.Max(Rows.Fixed, Math.Min(Rows.Count - 1, r)), Math.Max(Cols.Fixed, Math.Min(Cols.Count - 1, c)))
        End Sub

        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            MyBase.OnKeyPress(e)
            If e.Handled OrElse Char.IsControl(e.KeyChar) OrElse e.KeyChar = " "c Then Exit Sub
            If StartEditing(MyRow, MyCol) AndAlso TypeOf Editor Is TextBoxBase Then
                Editor.Text = e.KeyChar
                CType(Editor, TextBoxBase).SelectionStart = 1
                e.Handled = True
            End If
        End Sub
#End Region

#Region "Editing"
        ''' <summary>Opens an editor over the cell: StartEdit may cancel or hand in its own Editor, SetupEditor follows.</summary>
        Public Function StartEditing(ByVal row As Integer, ByVal col As Integer) As Boolean
            FinishEditing()
            If Not CanEdit(row, col) OrElse GetCellCheck(row, col) <> CheckEnum.None Then Return False
            If row <> MyRow OrElse col <> MyCol Then [Select](row, col)
            Dim args As New RowColEventArgs(row, col)
            Editor = Nothing
            RaiseEvent StartEdit(Me, args)
            If args.Cancel Then Editor = Nothing : Return False
            If Editor Is Nothing Then Editor = New TextBox With {.BorderStyle = Windows.Forms.BorderStyle.None}
            EditRow = row : EditCol = col
            ShowCell(row, col)
            Measure()
            Editor.Font = Font
            Editor.Text = CellText(row, col)
            Editor.Bounds = CellRect(row, col)
            RaiseEvent SetupEditor(Me, args)
            AddHandler Editor.KeyDown, AddressOf EditorKeyDown
            AddHandler Editor.Leave, AddressOf EditorLeave
            Controls.Add(Editor)
            Editor.BringToFront()
            Editor.Focus()
            Return True
        End Function

        Private Sub EditorKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
            If e.KeyCode = Keys.Escape Then
                CloseEditor() : e.SuppressKeyPress = True
            ElseIf e.KeyCode = Keys.Enter AndAlso Not e.Shift Then
                FinishEditing() : e.SuppressKeyPress = True
            End If
        End Sub

        Private Sub EditorLeave(ByVal sender As Object, ByVal e As EventArgs)
            FinishEditing()
        End Sub

        ''' <summary>Ends an open edit: ValidateEdit may keep the editor open; otherwise the text is stored and AfterEdit raised.</summary>
        Public Sub FinishEditing()
            If Editor Is Nothing OrElse Not Controls.Contains(Editor) Then Exit Sub
            Dim v As New ValidateEditEventArgs(EditRow, EditCol)
            RaiseEvent ValidateEdit(Me, v)
            If v.Cancel Then Exit Sub
            SetData(EditRow, EditCol, Editor.Text)
            CloseEditor()
            RaiseEvent AfterEdit(Me, New RowColEventArgs(EditRow, EditCol))
        End Sub

        Private Sub CloseEditor()
            Dim ed = Editor
            If ed Is Nothing Then Exit Sub
            Editor = Nothing
            RemoveHandler ed.KeyDown, AddressOf EditorKeyDown
            RemoveHandler ed.Leave, AddressOf EditorLeave
            Controls.Remove(ed)
            ed.Dispose()
            Focus()
        End Sub
#End Region

    End Class

End Namespace
