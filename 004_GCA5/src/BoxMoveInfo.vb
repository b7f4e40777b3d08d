' Draws a character's encumbrance and movement table as a user control. It shows one row for each
' shown trait from a fixed list (Basic Lift, Super-Effort Basic Lift, the move traits, Dodge) and
' one column for each encumbrance level from None to X-Hvy, with a loadout picker and the current
' load beneath. AdjustLayout runs whenever the character, size or layout changes: it calls
' BuildGrid, which fills the nested Grid with measured cell texts, hides level columns that do not
' fit and pads the rest; then it places a RefField per row, positions and refills the combo box
' and sets the control height. Painting does no layout: CreateBackerImage redraws a whole bitmap
' from the shared Fields, ColLefts, ColWidths, LineHeight and picker fields, so AdjustLayout must
' have run first. The Refreshing flag keeps the combo box refill from being taken as a user's
' loadout choice, and UpdateYourDirtyItems compares recorded loadout and load values to decide
' whether a rebuild is due.
Imports System.Windows.Forms

Imports System.Drawing
Imports System.Drawing.Image
Imports GCA5Engine
Imports GCA5.Interfaces

Public Class BoxMoveInfo

#Region "Local Variables"

    ''' <summary>
    ''' Raised after the user picks a different entry in the loadout combo box and the character's
    ''' current loadout has been set from it.
    ''' </summary>
    Public Event LoadoutChanged(ByVal sender As Object)

    ''' <summary>
    ''' Row and column model used to size the table. Rows holds GridRow objects, and ColumnWidths
    ''' and ColumnLefts hold per-column pixel values, all as 1-based VB Collections, so column 1 is
    ''' the name column and columns 2 to 6 are the encumbrance levels as built by BuildGrid.
    ''' </summary>
    Private Class Grid
        Public Rows As New Collection
        Public ColumnWidths As New Collection
        Public ColumnLefts As New Collection
        Public GridWidth As Integer

        ''' <summary>
        ''' Recomputes ColumnWidths, ColumnLefts and GridWidth from the cells: each column gets the
        ''' widest visible cell across all rows, and lefts are running sums of the widths. Row 1
        ''' sets the column count, so every row is expected to have at least as many columns.
        ''' </summary>
        Public Sub SetWidths()
            'For each element in the collection, determine the width
            If Rows Is Nothing Then Exit Sub
            ' With no rows or no columns in the first row, the previous widths and GridWidth are
            ' left as they were.
            If Rows.Count = 0 Then Exit Sub
            If Rows(1).Columns Is Nothing Then Exit Sub
            If Rows(1).Columns.Count = 0 Then Exit Sub

            Dim CurCol As GridColumn
            Dim x As Integer
            Dim i As Integer
            Dim NumCols As Integer

            NumCols = Rows(1).Columns.Count

            ' Sized NumCols so the array can be indexed 1 to NumCols like the Collections; element
            ' 0 stays unused.
            Dim ColWidths(NumCols) As Integer

            Dim CurRow As GridRow
            For Each CurRow In Rows
                For i = 1 To NumCols
                    CurCol = CurRow.Columns(i)
                    ' A hidden column adds nothing, so its width stays 0 and it takes no
                    ' horizontal space in the lefts below.
                    If CurCol.Visible Then
                        If CurCol.Width > ColWidths(i) Then
                            ColWidths(i) = CurCol.Width
                        End If
                    End If
                Next
            Next

            ColumnWidths = New Collection
            ColumnLefts = New Collection

            x = 0
            Dim w As Integer = 0
            ' Example: widths 60, 30, 0 (hidden), 40 give lefts 0, 60, 90, 90 and GridWidth 130.
            For i = 1 To NumCols
                ColumnWidths.Add(ColWidths(i))
                ColumnLefts.Add(x)
                w += ColWidths(i)
                x = w
            Next

            GridWidth = w

        End Sub

        ''' <summary>
        ''' Widens columns so GridWidth reaches FitWidth, changing only the cells of row 1; because
        ''' SetWidths keeps the widest cell per column, the enlarged row 1 widths win when it is
        ''' rerun. Nothing happens when the grid is already wider than FitWidth.
        ''' </summary>
        Public Sub PadToFit(ByVal FitWidth As Integer, Optional ByVal AddOnlyToFirstColumn As Boolean = False)
            'Given a target width, add each column a little bit until the width is equal to the target width
            If FitWidth < GridWidth Then Exit Sub

            Dim AvailableWidth As Integer = FitWidth - GridWidth
            Dim NumCols As Integer

            If AddOnlyToFirstColumn Then
                ' All spare width goes to the name column; the new width is based on the column
                ' maximum, not on row 1's own cell.
                Rows(1).Columns(1).Width = ColumnWidths(1) + AvailableWidth
                SetWidths()
            Else
                NumCols = NumberOfVisibleColumns()

                ' The zero guard avoids dividing by zero. Example: 23 spare pixels over 5 visible
                ' columns gives 4 per column with a remainder of 3, so the first column grows by 7
                ' and the others by 4.
                If NumCols <= 0 Then Exit Sub

                'Get the amount to add to each column
                Dim WidthPerCol As Integer = AvailableWidth \ NumCols

                'Set the remainder free-space for the first column
                Dim FirstColPlus As Integer = AvailableWidth - (WidthPerCol * NumCols)

                Dim CurCol As GridColumn
                Dim i, NumTotalCols As Integer

                NumTotalCols = Rows(1).Columns.Count

                ' Starts at column 2 because column 1 is always widened below, visible or not, and
                ' also takes the remainder.
                For i = 2 To NumTotalCols
                    CurCol = Rows(1).Columns(i)
                    If CurCol.Visible Then
                        CurCol.Width = ColumnWidths(i) + WidthPerCol
                    End If
                Next

                CurCol = Rows(1).Columns(1)
                CurCol.Width = ColumnWidths(1) + WidthPerCol + FirstColPlus

                SetWidths()

            End If
        End Sub

        ''' <summary>
        ''' Marks column ColNum (1-based) hidden in every row that has it, then recomputes widths so
        ''' GridWidth drops by that column's width.
        ''' </summary>
        Public Sub HideColumn(ByVal ColNum As Integer)
            Dim CurCol As GridColumn
            Dim CurRow As GridRow

            For Each CurRow In Rows
                If ColNum <= CurRow.Columns.Count Then
                    CurCol = CurRow.Columns(ColNum)
                    CurCol.Visible = False
                End If
            Next

            SetWidths()

        End Sub

        ''' <summary>
        ''' Unlike HideColumn, widths are not recomputed here; SetWidths must be called before
        ''' GridWidth or the column positions reflect the change.
        ''' </summary>
        Public Sub ShowColumn(ByVal ColNum As Integer)
            Dim CurCol As GridColumn
            Dim CurRow As GridRow

            For Each CurRow In Rows
                If ColNum <= CurRow.Columns.Count Then
                    CurCol = CurRow.Columns(ColNum)
                    CurCol.Visible = True
                End If
            Next

        End Sub

        ''' <summary>
        ''' Reads visibility from row 1 only. The Boolean is returned as an Integer, so True becomes
        ''' -1 and False 0, which callers test as nonzero.
        ''' </summary>
        Public Function ColumnVisible(ByVal ColNum) As Integer
            Dim CurCol As GridColumn = CType(Rows(1).Columns(ColNum), GridColumn)
            Return CurCol.Visible
        End Function

        ''' <summary>
        ''' Counts the visible columns of row 1, which HideColumn and ShowColumn keep in step with
        ''' the other rows; returns 0 when there are no rows.
        ''' </summary>
        Public Function NumberOfVisibleColumns() As Integer
            If Rows Is Nothing Then Return 0
            If Rows.Count = 0 Then Return 0
            'Given a row, count the number of columns that are visible
            Dim count As Integer = 0
            Dim CurRow As GridRow = CType(Rows(1), GridRow)
            Dim col As GridColumn

            For Each col In CurRow.Columns
                If col.Visible Then count += 1
            Next

            Return count
        End Function

    End Class

    ''' <summary>
    ''' One table row: the trait it shows and its GridColumn cells in display order.
    ''' </summary>
    Private Class GridRow
        Public Property Trait As GCATrait
        Public Property Visible As Boolean = True
        Public Property Height As Integer = 0
        Public Property Columns As New Collection
    End Class

    ''' <summary>
    ''' One cell: Value is the text drawn and Width the measured pixel width that Grid.SetWidths
    ''' takes the maximum of.
    ''' </summary>
    Private Class GridColumn
        Public Property Visible As Boolean = True
        Public Property Value As String = ""
        Public Property Left As Integer = 0
        Public Property Width As Integer = 0
        Public Property Height As Integer = 0
    End Class

    ''' <summary>
    ''' Rebuilt by BuildGrid on each layout; CreateBackerImage reads its ColumnLefts and
    ''' ColumnWidths to place row text.
    ''' </summary>
    Dim MyGrid As New Grid

    Dim defStringFormat As StringFormat
    ''' <summary>
    ''' Control size at the last AdjustLayout. The Resize handler compares against these, and
    ''' maxWidth caps measured text and the grid width.
    ''' </summary>
    Dim maxWidth As Integer = 0
    Dim maxHeight As Integer = 0

    ''' <summary>
    ''' Taken from Padding when the instance fields are initialised and not updated afterwards,
    ''' while other spacing code reads Padding directly.
    ''' </summary>
    Dim MarginLeft As Integer = Me.Padding.Left
    Dim MarginTop As Integer = Me.Padding.Top
    Dim MarginRight As Integer = Me.Padding.Right
    Dim MarginBottom As Integer = Me.Padding.Bottom

    ''' <summary>
    ''' Height of one table line, at least 17 pixels. It stays 0 until AdjustLayout measures the
    ''' font, and CreateBackerImage treats 0 as not yet laid out.
    ''' </summary>
    Dim LineHeight As Integer = 0
    Dim minColWidth As Integer = 0

    ''' <summary>
    ''' Vertical position and height of the loadout combo box; the loadout label and load value are
    ''' painted on that same line.
    ''' </summary>
    Dim pickerTop As Integer = 0
    Dim pickerHeight As Integer = 0

    ''' <summary>
    ''' True while AdjustLayout refills the combo box, so the selection change this causes is not
    ''' passed on to the character.
    ''' </summary>
    Dim Refreshing As Boolean = False
    ''' <summary>
    ''' Loadout name recorded at the last layout; UpdateYourDirtyItems rebuilds when the character's
    ''' current loadout no longer matches it.
    ''' </summary>
    Dim MyCurActiveLoadout As String = ""
    Private MyLoadWeight As Double = 0   'Used to flag whether we need to repaint to get the currentl-loadout values changed

    ''' <summary>
    ''' Highest display column index: 5 after BuildGrid sets up Name plus five levels, or 0 when no
    ''' rows were built.
    ''' </summary>
    Private numCols As Integer = 0
    ''' <summary>
    ''' 0-based copies of the grid layout: index 0 is the name column and 1 to 5 the encumbrance
    ''' levels, so index i matches grid column i + 1.
    ''' </summary>
    Private ColLefts(0), ColWidths(0) As Integer
    ''' <summary>
    ''' Position of the rightmost visible column, where the current load value is drawn beside the
    ''' picker.
    ''' </summary>
    Private LoadoutValueWidth As Integer = 0
    Private LoadoutValueLeft As Integer = 0
    ''' <summary>
    ''' Horizontal placement of the combo box, worked out at the end of BuildGrid.
    ''' </summary>
    Private LoadoutPickerWidth As Integer = 0
    Private LoadoutPickerLeft As Integer = 0

    ''' <summary>
    ''' Width of the text "999 lbs" in the control font; no cell is sized narrower than this.
    ''' </summary>
    Private MinimumColWidth As Integer = 0

    ''' <summary>
    ''' Whole-control bitmap rebuilt on each paint and copied to the screen in one call.
    ''' </summary>
    Private BackerImage As Bitmap
    Private SubHeads(0) As String
    ''' <summary>
    ''' Set when there is no character or no rows; painting then shows only the title and a
    ''' no-traits message.
    ''' </summary>
    Private NoValidTraits As Boolean = False
    ''' <summary>
    ''' One RefField per grid row, in row order, holding its position, row data and shading flag.
    ''' AdjustLayout fills it, and painting and UpdateYourDirtyItems read it.
    ''' </summary>
    Private Fields As ArrayList
#End Region

    Public Property Title As String = "Encumbrance & Move"
    Public Property SubduedTitle As Boolean = False
    Public Property ShadeAltLines As Boolean = True

    Private MyColorProfile As New BoxSettingsTraits

    Private MyChar As GCACharacter = Nothing
    ''' <summary>
    ''' Setting the character picks up the colour profile for the current scheme and lays out again,
    ''' so the table is rebuilt for the new character.
    ''' </summary>
    Public Property Character() As GCACharacter
        Get
            Return MyChar
        End Get
        Set(ByVal Value As GCACharacter)
            MyChar = Value
            ' Colours come from the character trait scheme currently selected; RefreshColors
            ' repeats this lookup.
            MyColorProfile = EngineConfig.SystemBoxColors.CharacterTraitColors(TraitBoxScheme.CurrentScheme)
            AdjustLayout()
        End Set
    End Property

    Private Sub usrTraitBox_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AdjustLayout()
    End Sub

    ''' <summary>
    ''' Layout runs only when the size differs from the one recorded by the last AdjustLayout, which
    ''' also sets the height itself; repainting always happens.
    ''' </summary>
    Private Sub usrMoveInfoBox_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If Me.Width <> maxWidth OrElse Me.Height <> maxHeight Then
            AdjustLayout()
        End If
        Me.Invalidate()
    End Sub

    Private Sub usrMoveInfoBox_Layout(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles Me.Layout
        AdjustLayout()
    End Sub

    ''' <summary>
    ''' Applies the user's combo choice to the character. Entry 0 is the plain text caption for
    ''' unassigned items and is passed as the loadout name as it stands; every other entry is a
    ''' LoadOut object whose Name is passed.
    ''' </summary>
    Private Sub cmbLoadouts_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbLoadouts.SelectedIndexChanged
        If Refreshing Then Exit Sub
        If cmbLoadouts.SelectedIndex = 0 Then
            MyChar.SetCurrentLoadout(CStr(cmbLoadouts.Items(cmbLoadouts.SelectedIndex)))
        Else
            MyChar.SetCurrentLoadout(CType(cmbLoadouts.Items(cmbLoadouts.SelectedIndex), LoadOut).Name)
        End If
        Me.Invalidate()
        RaiseEvent LoadoutChanged(Me)
    End Sub

#Region "Drawing Routines"
    ''' <summary>
    ''' Owner-draws each combo entry as the loadout name, a comma, the weight formatted with
    ''' WeightFormat, and "kg" or "lb" depending on whether the character is metric.
    ''' </summary>
    Private Sub cmbLoadouts_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles cmbLoadouts.DrawItem
        Dim x As Integer = e.Bounds.Left
        Dim y As Integer = e.Bounds.Top
        Dim w As Integer = e.Bounds.Width
        Dim h As Integer = e.Bounds.Height

        Dim myLoadout As LoadOut
        Dim brush As Brush
        Dim g As Graphics
        Dim rect As RectangleF
        Dim origin As Point
        Dim sz As SizeF
        Dim myChoice As String

        Dim strFormat As New StringFormat()
        strFormat.Alignment = StringAlignment.Near
        strFormat.LineAlignment = StringAlignment.Center
        strFormat.FormatFlags = StringFormatFlags.NoWrap

        ' A negative index means there is no item to draw.
        If e.Index < 0 Then Exit Sub

        g = e.Graphics
        e.DrawBackground()

        origin = New Point(0, y)
        sz = New SizeF(w, h)

        If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
            brush = Drawing.SystemBrushes.HighlightText
        Else
            brush = New SolidBrush(e.ForeColor)
        End If

        ' Entry 0 holds only a caption string, so the character is asked for a LoadOut that stands
        ' for its unassigned items, to get a name and weight to show.
        If e.Index = 0 Then
            myLoadout = MyChar.LoadOuts.UnassignedItemsAsLoadout(MyChar)
        Else
            myLoadout = CType(cmbLoadouts.Items(e.Index), LoadOut)
        End If

        origin = New Point(x, y)
        sz = New SizeF(w, h)


        myChoice = myLoadout.Name & ", " & Format(myLoadout.Weight, WeightFormat)
        If MyChar.IsMetric Then
            myChoice &= " kg"
        Else
            myChoice &= " lb"
        End If

        rect = New RectangleF(CType(origin, PointF), sz)
        g.DrawString(myChoice, Font, brush, rect, strFormat)

        e.DrawFocusRectangle()
    End Sub

    ''' <summary>
    ''' Each paint rebuilds the full bitmap through CreateBackerImage and copies it to the control.
    ''' </summary>
    Private Sub usrMoveInfoBox_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Dim g As Graphics = e.Graphics

        CreateBackerImage()

        g.DrawImage(BackerImage, 0, 0)

        g.Dispose()

    End Sub
#End Region

    ''' <summary>
    ''' Measures the line height and minimum column width, rebuilds the grid, places one RefField
    ''' per row, positions and refills the loadout combo box and sets the control height. BuildGrid
    ''' relies on maxWidth and MinimumColWidth being set first, and painting relies on the Fields,
    ''' pickerTop and pickerHeight values set here.
    ''' </summary>
    Private Sub AdjustLayout()
        'Checks size
        'Sets appropriate sub-sizes to include
        Dim y As Integer = 0

        Dim fld As RefField
        Dim j As Integer
        Dim i As Integer = 0

        Dim myItem As GCATrait
        Dim IsAlt As Boolean = False
        Dim g As Graphics
        Dim HasHead As Boolean = False
        Dim MyFontSize As SizeF
        Dim SortingList As SortedStringCollection
        Dim CurIndex As Integer
        Dim Location As Point
        Dim Size As SizeF

        Dim MyRowData As GridRow

        Fields = New ArrayList

        Me.SuspendLayout()

        g = Me.CreateGraphics

        defStringFormat = New StringFormat
        defStringFormat.Alignment = StringAlignment.Near
        defStringFormat.LineAlignment = StringAlignment.Far
        defStringFormat.FormatFlags = StringFormatFlags.NoWrap

        maxWidth = Me.Width
        maxHeight = Me.Height

        ' The sample text fixes both LineHeight and MinimumColWidth, so every cell is at least as
        ' wide as a three-digit weight.
        MyFontSize = g.MeasureString("999 lbs", Font, maxWidth, defStringFormat)

        LineHeight = CInt(MyFontSize.Height)
        If LineHeight < 17 Then LineHeight = 17
        minColWidth = CInt(Int(MyFontSize.Width))
        MinimumColWidth = minColWidth

        ' Without a character, the control shrinks to two lines (the title and the no-traits
        ' message) and the picker is hidden.
        If MyChar Is Nothing Then
            Me.SuspendLayout()
            NoValidTraits = True
            Me.Size = New Size(Me.Width, (LineHeight + Padding.Bottom + Padding.Top) * 2 + 1)
            maxHeight = Me.Height
            cmbLoadouts.Visible = False
            Me.ResumeLayout()
            g.Dispose()
            Exit Sub
        End If

        BuildGrid()

        ' Rows start below the title line and the column header line; the title block carries one
        ' extra pixel.
        y = MarginTop

        'Account for Loadout Box
        y += LineHeight + Padding.Bottom + Padding.Top + 1

        'Account for column headers
        y += LineHeight + Padding.Bottom + Padding.Top

        For Each MyRowData In MyGrid.Rows
            myItem = MyRowData.Trait
            Location = New Point(0, y)
            Size = New SizeF(maxWidth, LineHeight)

            fld = New RefField
            fld.Point = Location
            fld.Size = New Size(maxWidth, LineHeight)
            fld.Data = MyRowData
            ' Shading does not alternate here: IsAlt stays False, and only the Basic Lift, Dodge
            ' and Super-Effort Basic Lift rows are marked Alt below.
            fld.Alt = IsAlt
            Fields.Add(fld)

            i += 1

            y += LineHeight + Padding.Bottom + Padding.Top

            'Check colors for Alt color
            If myItem.LCaseName = "basic lift" OrElse myItem.LCaseName = "dodge" Then fld.Alt = True
            If myItem.LCaseName = "Super-Effort Basic Lift".ToLower Then fld.Alt = True

        Next

        ' i becomes the number of lines above the picker: the rows plus the title and header
        ' lines, or just those two when there are no rows.
        If i > 0 Then
            NoValidTraits = False
            i += 2
        Else
            NoValidTraits = True
            i = 2
        End If
        cmbLoadouts.Visible = False
        pickerHeight = cmbLoadouts.Height
        ' Example: LineHeight 17 with zero padding and 3 rows gives i = 5 and pickerTop 86.
        pickerTop = (LineHeight + Padding.Bottom + Padding.Top) * i + 1

        'Set Loadout Box Layout stuff
        If numCols > 0 Then
            ' With level columns, the picker sits between the name column and the load value
            ' column set in BuildGrid; otherwise it spans the control inside its own margins.
            cmbLoadouts.Location = New Point(LoadoutPickerLeft, pickerTop)
            cmbLoadouts.Width = LoadoutPickerWidth
        Else
            cmbLoadouts.Location = New Point(cmbLoadouts.Margin.Left, pickerTop)
            cmbLoadouts.Width = maxWidth - cmbLoadouts.Left - cmbLoadouts.Margin.Right
        End If

        CurIndex = 0

        'Grab a list of loadouts sorted by name;
        SortingList = New SortedStringCollection

        ' Names serve as both key and value, so the sorted list orders the loadout names and is
        ' then used to fetch each LoadOut by name.
        For j = 1 To MyChar.LoadOuts.Count
            SortingList.Add(MyChar.LoadOuts(j).Name, MyChar.LoadOuts(j).Name)
        Next

        MyCurActiveLoadout = MyChar.CurrentLoadout

        Refreshing = True

        cmbLoadouts.BeginUpdate()
        cmbLoadouts.Items.Clear()

        ' Entry 0 is always the unassigned-items caption, so loadout entries start at index 1 in
        ' sorted order and CurIndex maps to them directly.
        cmbLoadouts.Items.Add(AllUnassignedItemsText)

        For j = 1 To MyChar.LoadOuts.Count
            cmbLoadouts.Items.Add(MyChar.LoadOuts(SortingList(j)))
            ' The match ignores case; if no loadout matches the current one, entry 0 stays
            ' selected.
            If SortingList(j).ToLower = MyCurActiveLoadout.ToLower Then CurIndex = j
        Next
        cmbLoadouts.SelectedIndex = CurIndex
        cmbLoadouts.EndUpdate()
        cmbLoadouts.Visible = True

        ' With no loadouts the only entry is the caption, so the picker is disabled.
        If MyChar.LoadOuts.Count = 0 Then
            cmbLoadouts.Enabled = False
        Else
            cmbLoadouts.Enabled = True
        End If

        Refreshing = False

        'Set Size of UserControl (with the picker's bottom margin, as its AutoSize host sizes it)
        Me.Height = pickerTop + pickerHeight + cmbLoadouts.Margin.Bottom
        ' Recorded so later Resize events with the same size do not lay out again.
        maxHeight = Me.Height

        g.Dispose()

        Me.ResumeLayout()

    End Sub

    ''' <summary>
    ''' A trait is left out when its hide or inactive tag holds any text.
    ''' </summary>
    Private Function ValidTrait(ByVal curItem As GCATrait) As Boolean
        If curItem.TagItem("hide") <> "" Then Return False
        If curItem.TagItem("inactive") <> "" Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Paints the whole control into BackerImage. It draws the title band, then either a no-traits
    ''' message or the column headers, each row with its shading and possibly truncated cells, the
    ''' loadout label and current load, and finally a frame round the column of the character's
    ''' encumbrance level.
    ''' </summary>
    Private Sub CreateBackerImage()
        Dim g As Graphics
        Dim MyBrush As Brush
        Dim i As Integer = 0
        Dim mySpell As GCATrait
        Dim myPen As Pen
        Dim CurRow As GridRow
        Dim MyTextBrush As Brush
        Dim y As Integer = 0
        Dim strFormat As New StringFormat
        Dim tmpstrformat As New StringFormat
        Dim IsAlt As Boolean = False
        Dim TruncMark As String = ""
        Dim gm As Graphics
        Dim HasHead As Boolean = False
        Dim NumLines As Integer = 0
        Dim ScalingScore(0) As String
        Dim TruncMarkSize As Integer = 0
        Dim tempcol As GridColumn
        Dim tempsubhead As String = ""
        Dim tempcoloffset As Integer = 0
        Dim tempcolwidth As Integer = 0
        Dim IsMetric As Boolean
        Dim j As Integer = 0
        Dim BoxFont As Font
        Dim MyFontSize As SizeF

        ' LineHeight 0 means AdjustLayout has not run; it runs now, and this call returns without
        ' drawing a new image.
        If LineHeight = 0 Then
            AdjustLayout()
            Exit Sub
        End If

        strFormat.Alignment = StringAlignment.Near
        strFormat.LineAlignment = StringAlignment.Center
        strFormat.FormatFlags = StringFormatFlags.NoWrap

        tmpstrformat.Alignment = StringAlignment.Near
        tmpstrformat.LineAlignment = StringAlignment.Center
        tmpstrformat.FormatFlags = StringFormatFlags.NoWrap

        g = Me.CreateGraphics
        ' A new bitmap the size of the control is made each time, so a size change needs no
        ' separate handling here.
        BackerImage = New Bitmap(Me.Width, Me.Height, g)
        gm = Graphics.FromImage(BackerImage)

        ' First, set the background to the color specified for the component
        gm.Clear(MyColorProfile.BackColor)
        g.Dispose()

        'Test header box
        y = MarginTop

        Dim myPoint As New Point(MarginLeft, y)
        Dim mySize As New SizeF(maxWidth - MarginLeft - MarginRight, LineHeight)
        Dim myRect As New RectangleF(myPoint, mySize)

        MyBrush = New SolidBrush(MyColorProfile.HeaderBackColor)
        myPen = New Pen(MyColorProfile.HeaderBorderColor)

        gm.FillRectangle(MyBrush, myRect)
        gm.DrawRectangle(myPen, MarginLeft, y, mySize.Width - myPen.Width, mySize.Height - myPen.Width)

        ' Title colours fall back to the header colours when not set, so a profile without title
        ' colours still draws a visible band.
        If MyColorProfile.TitleBackColor = Color.Empty OrElse MyColorProfile.TitleBackColor = Color.Transparent Then
            MyBrush = New SolidBrush(MyColorProfile.HeaderBackColor)
        Else
            MyBrush = New SolidBrush(MyColorProfile.TitleBackColor)
        End If

        If MyColorProfile.TitleBorderColor = Color.Empty Then
            myPen = New Pen(MyColorProfile.HeaderBorderColor)
        Else
            myPen = New Pen(MyColorProfile.TitleBorderColor)
        End If

        gm.FillRectangle(MyBrush, myRect)
        gm.DrawRectangle(myPen, MarginLeft, y, mySize.Width - myPen.Width, mySize.Height - myPen.Width)

        'Draw the text on the top line
        myPoint = New Point(MarginLeft, y)
        mySize = New SizeF(maxWidth - MarginLeft - MarginRight, LineHeight)
        myRect = New RectangleF(myPoint, mySize)
        MyBrush = New SolidBrush(MyColorProfile.TitleForeColor)
        ' Unless subdued, the title uses a bold font one point larger than the control font.
        If SubduedTitle Then
            BoxFont = Font
        Else
            BoxFont = New Font(Font.FontFamily, Font.Size + 1, FontStyle.Bold)
        End If

        gm.DrawString(Title, BoxFont, MyBrush, myRect, strFormat)

        y = y + LineHeight + Padding.Bottom + Padding.Top

        If MyChar Is Nothing OrElse NoValidTraits Then
            Dim tmpBitmap As New Bitmap(My.Resources.list_16_stop_disabled)
            ' Centres the 16-pixel icon on taller lines: LineHeight 21 gives an offset of (21 -
            ' 16) \ 2 + 1 = 3.
            If LineHeight > 16 Then
                myPoint = New Point(MarginLeft, y + (LineHeight - 16) \ 2 + 1)
            Else
                myPoint = New Point(MarginLeft, y + 1)
            End If

            gm.DrawImage(tmpBitmap, myPoint)

            myPoint = New Point(MarginLeft + tmpBitmap.Width, y)
            mySize = New SizeF(Me.Width - tmpBitmap.Width, LineHeight)
            myRect = New RectangleF(myPoint, mySize)

            strFormat.Alignment = StringAlignment.Near
            gm.DrawString("No traits to display.", Me.Font, Brushes.Black, myRect, strFormat)

            Exit Sub
        End If

        myPoint = New Point(MarginLeft, y)
        mySize = New SizeF(maxWidth - MarginLeft - MarginRight, LineHeight)
        myRect = New RectangleF(myPoint, mySize)
        MyBrush = New SolidBrush(MyColorProfile.HeaderBackColor)
        myPen = New Pen(MyColorProfile.HeaderBorderColor)

        gm.FillRectangle(MyBrush, myRect)
        gm.DrawRectangle(myPen, MarginLeft, y, mySize.Width - myPen.Width, mySize.Height - myPen.Width)

        'Draw the column headers
        MyBrush = New SolidBrush(MyColorProfile.SubTitleBackColor)
        myPen = New Pen(MyColorProfile.SubTitleBorderColor)

        gm.FillRectangle(MyBrush, myRect)
        gm.DrawRectangle(myPen, MarginLeft, y, mySize.Width - myPen.Width, mySize.Height)

        ' Header captions: Name is left-aligned and the level captions are right-aligned to match
        ' the numbers beneath. A caption wider than its column is replaced entirely by "...".
        For i = 0 To numCols
            Select Case i
                Case 0
                    strFormat.Alignment = StringAlignment.Near
                Case Else
                    strFormat.Alignment = StringAlignment.Far
            End Select

            tempcoloffset = ColLefts(i)
            tempcolwidth = ColWidths(i)
            tempsubhead = SubHeads(i)

            myPoint = New Point(tempcoloffset, y)
            mySize = New SizeF(tempcolwidth, LineHeight)

            MyFontSize = gm.MeasureString(tempsubhead, Font)
            If MyFontSize.Width > tempcolwidth Then
                tempsubhead = "..."
            End If

            myRect = New RectangleF(myPoint, mySize)
            MyBrush = New SolidBrush(MyColorProfile.SubTitleForeColor)
            gm.DrawString(tempsubhead, Font, MyBrush, myRect, strFormat)

        Next

        y = y + LineHeight + Padding.Bottom + Padding.Top

        'Get the current canvas settings
        IsMetric = MyChar.IsMetric()
        Dim StrMaxWeight As String = "lb"
        Dim StrMaxWeightYd As String = "yd"
        If IsMetric Then
            StrMaxWeight = "kg"
            StrMaxWeightYd = "m"
        End If

        ReDim ScalingScore(numCols)

        'Get the width of the truncation mark
        MyFontSize = gm.MeasureString("...", Font)
        ' Width reserved for the truncation mark, rounded down plus one pixel.
        TruncMarkSize = CInt(Int(MyFontSize.Width) + 1)

        'Draw each row
        For j = 0 To Fields.Count - 1
            ' Each row is drawn at the Top of its RefField from AdjustLayout, so rows here follow
            ' the order of Fields and MyGrid.Rows.
            CurRow = Fields(j).Data
            mySpell = CurRow.Trait
            y = Fields(j).Top
            IsAlt = Fields(j).Alt

            If IsAlt And ShadeAltLines Then
                MyTextBrush = New SolidBrush(MyColorProfile.AltTraitForeColor)
            Else
                MyTextBrush = New SolidBrush(MyColorProfile.TraitForeColor)
            End If

            ' Text colour precedence: a trait with bonus list items is drawn blue over the normal
            ' or Alt colour, and the dirty colour set below overrides both when dirty display is
            ' on.
            If mySpell.BonusListItemsCount() > 0 Then
                MyTextBrush = Brushes.Blue
            End If

            myPoint = New Point(0, y)
            mySize = New SizeF(maxWidth, LineHeight)

            If IsAlt And ShadeAltLines Then
                MyBrush = New SolidBrush(MyColorProfile.AltTraitBackColor)
                myPen = New Pen(MyColorProfile.AltTraitBorderColor)
                gm.FillRectangle(MyBrush, New RectangleF(myPoint, mySize))
                gm.DrawRectangle(myPen, myPoint.X, myPoint.Y, mySize.Width - myPen.Width, mySize.Height - myPen.Width)
            End If

            If EngineConfig.ShowMeDirty AndAlso mySpell.Dirty Then
                MyTextBrush = New SolidBrush(MyColorProfile.DirtyTraitForeColor)
                MyBrush = New SolidBrush(MyColorProfile.DirtyTraitBackColor)
                myPen = New Pen(MyColorProfile.DirtyTraitBorderColor)
                gm.FillRectangle(MyBrush, New RectangleF(myPoint, mySize))
                gm.DrawRectangle(myPen, myPoint.X, myPoint.Y, mySize.Width - myPen.Width, mySize.Height - myPen.Width)
            End If

            ' Loops over the row's own cells using the 1-based grid positions; hidden cells are
            ' skipped.
            For i = 1 To CurRow.Columns.Count
                tempcol = CurRow.Columns(i)
                If tempcol.Visible Then
                    Select Case i
                        Case 1
                            strFormat.Alignment = StringAlignment.Near
                        Case Else
                            strFormat.Alignment = StringAlignment.Far
                    End Select

                    tempsubhead = tempcol.Value
                    tempcoloffset = CInt(MyGrid.ColumnLefts(i))
                    tempcolwidth = CInt(MyGrid.ColumnWidths(i))

                    myPoint = New Point(tempcoloffset, y)
                    mySize = New SizeF(tempcolwidth, LineHeight)

                    MyFontSize = gm.MeasureString(tempsubhead, Font, tempcolwidth, strFormat)
                    ' When the text does not fit, it is remeasured in the width left after the
                    ' "..." mark, the mark is drawn just after that width, and the row's RefField
                    ' is flagged IsTruncated.
                    If MyFontSize.Width > tempcolwidth Then
                        MyFontSize = gm.MeasureString(tempsubhead, Font, tempcolwidth - TruncMarkSize, strFormat)
                        mySize = New SizeF(MyFontSize.Width, LineHeight)
                        gm.DrawString("...", Font, MyTextBrush, New RectangleF(New Point(CInt(tempcoloffset + mySize.Width), y), New SizeF(TruncMarkSize, LineHeight)), tmpstrformat)
                        Fields(j).IsTruncated = True
                    End If

                    myRect = New RectangleF(myPoint, mySize)
                    gm.DrawString(tempsubhead, Font, MyTextBrush, myRect, strFormat)
                End If
            Next
        Next

        'Draw the loadout label
        MyTextBrush = New SolidBrush(MyColorProfile.TraitForeColor)
        strFormat.Alignment = StringAlignment.Near
        tempsubhead = "Loadout"
        ' "(+ Unassigned)" is added only when the character includes unassigned items and a named
        ' loadout is current.
        If MyChar.IncludeUnassignedItemsInCurrentLoadout AndAlso MyChar.CurrentLoadout <> "" Then
            tempsubhead &= " (+ Unassigned)"
        End If

        tempcoloffset = ColLefts(0)
        tempcolwidth = ColWidths(0)
        y = pickerTop

        myPoint = New Point(tempcoloffset, y)
        mySize = New SizeF(tempcolwidth, pickerHeight)

        MyFontSize = gm.MeasureString(tempsubhead, Font)
        If MyFontSize.Width > tempcolwidth Then
            MyFontSize = gm.MeasureString(tempsubhead, Font, tempcolwidth - TruncMarkSize, strFormat)
            mySize = New SizeF(MyFontSize.Width, LineHeight)
            gm.DrawString("...", Font, MyTextBrush, New RectangleF(New Point(CInt(tempcoloffset + mySize.Width), y), New SizeF(TruncMarkSize, LineHeight)), tmpstrformat)
        End If

        myRect = New RectangleF(myPoint, mySize)
        gm.DrawString(tempsubhead, Font, MyTextBrush, myRect, strFormat)

        'Draw the current load weight
        If MyChar Is Nothing Then
        ElseIf numCols > 0 Then
            strFormat.Alignment = StringAlignment.Far
            ' Encumbrance levels above 4 draw the load in red.
            If MyChar.EncumbranceLevel > 4 Then
                MyTextBrush = Brushes.Red
            End If

            tempsubhead = Format(MyChar.CurrentLoad, WeightFormat)
            tempcoloffset = LoadoutValueLeft
            tempcolwidth = LoadoutValueWidth
            ' Recorded so UpdateYourDirtyItems can tell when the load has changed since this
            ' paint.
            MyLoadWeight = MyChar.CurrentLoad
            y = pickerTop

            myPoint = New Point(tempcoloffset, y)
            mySize = New SizeF(tempcolwidth, pickerHeight)

            MyFontSize = gm.MeasureString(tempsubhead, Font)
            If MyFontSize.Width > tempcolwidth Then
                MyFontSize = gm.MeasureString(tempsubhead, Font, tempcolwidth - TruncMarkSize, strFormat)
                mySize = New SizeF(MyFontSize.Width, pickerHeight)
                gm.DrawString("...", Font, MyTextBrush, New RectangleF(New Point(CInt(tempcoloffset + mySize.Width), y), New SizeF(TruncMarkSize, pickerHeight)), tmpstrformat)
            End If

            myRect = New RectangleF(myPoint, mySize)
            gm.DrawString(tempsubhead, Font, MyTextBrush, myRect, strFormat)
        End If

        'Highlight the column of the current encumbrance level
        y = MarginTop + LineHeight + Padding.Bottom + Padding.Top
        y = y + Padding.Bottom + Padding.Top

        myPen = New Pen(MyColorProfile.SelectedTraitBorderColor, 2)
        ' Level 0 maps to index 1 (None) and level 4 to index 5 (X-Hvy); higher levels draw no
        ' frame. The frame runs from just below the title band down to just above the picker.
        i = MyChar.EncumbranceLevel + 1
        If i <= 5 Then
            tempcoloffset = ColLefts(i)
            tempcolwidth = ColWidths(i)
            myPoint = New Point(tempcoloffset, y)
            mySize = New SizeF(tempcolwidth, maxHeight - y - pickerHeight - 1)
            myRect = New RectangleF(myPoint, mySize)
            gm.DrawRectangle(myPen, tempcoloffset + 1, y, mySize.Width, mySize.Height)
        End If

        gm.Dispose()

    End Sub

    ''' <summary>
    ''' Draws a freshly built image straight onto the control outside a paint event, and shows any
    ''' exception in a message box instead of letting it propagate.
    ''' </summary>
    Private Sub UpdateBackerImage()
        Dim g As Graphics = Me.CreateGraphics

        Try
            CreateBackerImage()
            g.DrawImage(BackerImage, 0, 0)
        Catch ex As Exception
            MsgBox("BoxMoveInfo: " & Err.Number & ": " & ex.Message & vbCrLf & "Stack Trace: " & vbCrLf & ex.StackTrace, MsgBoxStyle.OkOnly)
        End Try
        g.Dispose()
    End Sub

    ''' <summary>
    ''' Builds MyGrid for the character. It looks up each trait in the fixed list, skips hidden or
    ''' inactive ones, computes a name cell and five level cells, and measures every cell. When the
    ''' grid is wider than the control, it hides level columns other than the current encumbrance
    ''' level, pads the rest to the full width, then copies the widths into ColLefts and ColWidths
    ''' and places the loadout picker.
    ''' </summary>
    Private Sub BuildGrid()
        If MyChar Is Nothing Then Exit Sub

        Dim CanvasHobby As Boolean
        Dim i, j As Integer
        Dim TempScore As Double
        Dim mySpell As GCATrait
        Dim ThisScale As String
        Dim StrMaxWeightYd As String
        Dim gm As Graphics
        Dim CtlID As Integer
        Dim MyFontSize As SizeF
        Dim ItemsToDisplay As Collection
        Dim MyRowData As GridRow

        'Get the current canvas settings
        Dim IsMetric As Boolean = MyChar.IsMetric()
        Dim StrMaxWeight As String = "lb"
        StrMaxWeightYd = "yd"
        If IsMetric Then
            StrMaxWeight = "kg"
            StrMaxWeightYd = "m"
        End If

        ThisScale = ""
        TempScore = 0

        'Next get a list of pre-determined move subtraits to display
        ItemsToDisplay = New Collection
        With ItemsToDisplay
            .Add("Basic Lift")
            .Add("Super-Effort Basic Lift")
            .Add("Air Move")
            .Add("Brachiation Move")
            .Add("Ground Move")
            .Add("Jump Move")
            .Add("Space Move")
            .Add("TK Move")
            .Add("Tunneling Move")
            .Add("Water Move")
            .Add("Dodge")
        End With

        ' Fixed layout: display index 0 is the name column and 1 to 5 are the five encumbrance
        ' levels.
        numCols = 5
        ReDim ColLefts(numCols)
        ReDim ColWidths(numCols)
        ReDim SubHeads(numCols)
        SubHeads(0) = "Name"
        SubHeads(1) = "None"
        SubHeads(2) = "Light"
        SubHeads(3) = "Med"
        SubHeads(4) = "Hvy"
        SubHeads(5) = "X-Hvy"

        CanvasHobby = False

        gm = Me.CreateGraphics

        defStringFormat = New StringFormat
        defStringFormat.Alignment = StringAlignment.Near
        defStringFormat.LineAlignment = StringAlignment.Center
        defStringFormat.FormatFlags = StringFormatFlags.NoWrap

        ' Recomputed with centred line alignment but the same sample text as AdjustLayout, so the
        ' height matches.
        MyFontSize = gm.MeasureString("999 lbs", Font, maxWidth, defStringFormat)
        LineHeight = CInt(MyFontSize.Height)
        If LineHeight < 17 Then LineHeight = 17

        MyGrid.Rows = New Collection

        'Add each of these items if they are on the character
        Dim ColLabels(numCols) As String
        Dim CurCol(numCols) As GridColumn
        Dim BaseScore As Double = 0
        Dim EnhancedScore As Double = 0
        Dim EnhancedLabels(numCols) As String

        If MyChar.Items.Count > 0 Then
            For Each ItemToCheck As String In ItemsToDisplay
                ' Looks each name up on the character; a result of 0 or less means the trait is
                ' not there, and it gets no row.
                CtlID = MyChar.ItemPositionByNameAndExt(ItemToCheck, 1, 0)
                If CtlID > 0 Then
                    mySpell = MyChar.Items(CtlID)

                    If ValidTrait(mySpell) Then

                        MyRowData = New GridRow
                        MyRowData.Trait = mySpell
                        MyGrid.Rows.Add(MyRowData)

                        ThisScale = StrMaxWeight

                        ColLabels(0) = mySpell.Name

                        ' Move traits take the basescore tag as the base and the score as the
                        ' enhanced value, each scaled by 1, 0.8, 0.6, 0.4 and 0.2 and truncated.
                        ' Example: base 10 gives 10, 8, 6, 4, 2, and base 7 gives 7, 5, 4, 2, 1.
                        If ItemToCheck.ToLower.EndsWith("move") Then
                            BaseScore = CDbl(mySpell.TagItem("basescore"))
                            EnhancedScore = mySpell.Score

                            ColLabels(1) = Int(BaseScore)
                            ColLabels(2) = Int(BaseScore * 0.8)
                            ColLabels(3) = Int(BaseScore * 0.6)
                            ColLabels(4) = Int(BaseScore * 0.4)
                            ColLabels(5) = Int(BaseScore * 0.2)

                            EnhancedLabels(1) = Int(EnhancedScore)
                            EnhancedLabels(2) = Int(EnhancedScore * 0.8)
                            EnhancedLabels(3) = Int(EnhancedScore * 0.6)
                            EnhancedLabels(4) = Int(EnhancedScore * 0.4)
                            EnhancedLabels(5) = Int(EnhancedScore * 0.2)
                        Else
                            ' Other traits use the score itself, unrounded, in the first column
                            ' and carry no enhanced value, so no enhanced text is appended for
                            ' them.
                            BaseScore = mySpell.Score
                            EnhancedScore = 0

                            ColLabels(1) = BaseScore
                            ColLabels(2) = Int(BaseScore * 0.8)
                            ColLabels(3) = Int(BaseScore * 0.6)
                            ColLabels(4) = Int(BaseScore * 0.4)
                            ColLabels(5) = Int(BaseScore * 0.2)
                        End If

                        'Check for minimum carries
                        If Val(ColLabels(2)) < 1 Then
                            ' A level cell below 1 is raised to 1 whenever the base is at least 1,
                            ' and the enhanced cell is set to the same. Example: base 3 gives 3,
                            ' 2, 1, 1, 1, because 3 × 0.2 = 0.6 truncates to 0 and is raised.
                            If BaseScore >= 1 Then ColLabels(2) = 1 : EnhancedLabels(2) = 1 Else : ColLabels(2) = 0 : EnhancedLabels(2) = 0
                        End If
                        If Val(ColLabels(3)) < 1 Then
                            If BaseScore >= 1 Then ColLabels(3) = 1 : EnhancedLabels(3) = 1 Else : ColLabels(3) = 0 : EnhancedLabels(3) = 0
                        End If
                        If Val(ColLabels(4)) < 1 Then
                            If BaseScore >= 1 Then ColLabels(4) = 1 : EnhancedLabels(4) = 1 Else : ColLabels(4) = 0 : EnhancedLabels(4) = 0
                        End If
                        If Val(ColLabels(5)) < 1 Then
                            If BaseScore >= 1 Then ColLabels(5) = 1 : EnhancedLabels(5) = 1 Else : ColLabels(5) = 0 : EnhancedLabels(5) = 0
                        End If

                        ' Basic Lift rows replace every cell: the level columns show Basic Lift
                        ' times 1, 2, 3, 6 and 10, so a Basic Lift of 20 gives 20, 40, 60, 120 and
                        ' 200 before ToStringMegaValue formats them.
                        If ItemToCheck.ToLower = "basic lift" Then
                            ColLabels(0) = "Carry (" & StrMaxWeight & ")"
                            ColLabels(1) = ToStringMegaValue(mySpell.Score)
                            ColLabels(2) = ToStringMegaValue(mySpell.Score * 2)
                            ColLabels(3) = ToStringMegaValue(mySpell.Score * 3)
                            ColLabels(4) = ToStringMegaValue(mySpell.Score * 6)
                            ColLabels(5) = ToStringMegaValue(mySpell.Score * 10)
                        ElseIf ItemToCheck.ToLower = "Super-Effort Basic Lift".ToLower Then
                            ThisScale = StrMaxWeight
                            TempScore = mySpell.Score
                            GetScaledValues(mySpell.Score, StrMaxWeight, TempScore, ThisScale)

                            ColLabels(0) = "Super-Effort Carry (" & ThisScale & ")"
                            ColLabels(1) = ToStringMegaValue(TempScore)
                            ColLabels(2) = ToStringMegaValue(TempScore * 2)
                            ColLabels(3) = ToStringMegaValue(TempScore * 3)
                            ColLabels(4) = ToStringMegaValue(TempScore * 6)
                            ColLabels(5) = ToStringMegaValue(TempScore * 10)

                        ElseIf ItemToCheck.ToLower = "dodge" Then
                            ' Dodge drops by one per level, so Dodge 8 reads 8, 7, 6, 5, 4; the
                            ' first cell keeps the score from the branch above.
                            ColLabels(2) = mySpell.Score - 1
                            ColLabels(3) = mySpell.Score - 2
                            ColLabels(4) = mySpell.Score - 3
                            ColLabels(5) = mySpell.Score - 4

                        Else
                            'All other move traits - so, metric or hexes
                            ColLabels(0) &= " (" & StrMaxWeightYd & ")"
                        End If

                        For i = 0 To numCols

                            CurCol(i) = New GridColumn
                            CurCol(i).Value = ColLabels(i)

                            If UIConfig.ShowEnhancedMoveInMoveBox Then
                                ' When the setting is on, a level cell whose enhanced value
                                ' differs from the base shows both as "base / enhanced"; the name
                                ' column is never changed.
                                If (i > 0) AndAlso (EnhancedScore <> 0) AndAlso (EnhancedLabels(i) <> ColLabels(i)) Then
                                    CurCol(i).Value = ColLabels(i) & " / " & ToStringMegaValue(Val(EnhancedLabels(i)))
                                End If
                            End If

                            ' Cell width is the larger of its text and its column caption, at
                            ' least MinimumColWidth, plus one pixel.
                            MyFontSize = gm.MeasureString(CurCol(i).Value, Font, maxWidth, defStringFormat)
                            CurCol(i).Width = CInt(MyFontSize.Width)

                            'Compare against header value for hidden columns
                            MyFontSize = gm.MeasureString(SubHeads(i), Font, maxWidth, defStringFormat)
                            If CurCol(i).Width < MyFontSize.Width Then CurCol(i).Width = CInt(MyFontSize.Width)

                            'Ensure width doesn't fall below the minimum column width
                            If CurCol(i).Width < MinimumColWidth Then CurCol(i).Width = MinimumColWidth

                            CurCol(i).Width = CurCol(i).Width + 1
                            MyRowData.Columns.Add(CurCol(i))
                        Next

                    End If 'Valid Spell
                End If 'CtlID >0
            Next
        End If

        gm.Dispose()

        ' With no rows there are no columns to size; numCols 0 gives the picker the full width in
        ' AdjustLayout.
        If MyGrid.Rows.Count = 0 Then numCols = 0 : Exit Sub

        'Check column widths and set all together
        MyGrid.SetWidths()

        'Check grid overrun
        If MyGrid.GridWidth > maxWidth Then
            'Start hiding columns depending on encumbrance level
            Select Case MyChar.EncumbranceLevel + 2
                ' The selector is the grid column of the current level: level 0 is column 2
                ' (None), up to level 3 at column 5 (Hvy), and higher levels fall to Case Else,
                ' which keeps column 6 (X-Hvy). Each case hides the other level columns one at a
                ' time and stops once the grid fits, so the name column and the current level's
                ' column are never hidden. Example: level 1 hides X-Hvy, Hvy, Med and then None,
                ' keeping Light.
                Case 2
                    MyGrid.HideColumn(6)
                    If MyGrid.GridWidth <= maxWidth Then Exit Select
                    MyGrid.HideColumn(5)
                    If MyGrid.GridWidth <= maxWidth Then Exit Select
                    MyGrid.HideColumn(4)
                    If MyGrid.GridWidth <= maxWidth Then Exit Select
                    MyGrid.HideColumn(3)
                    If MyGrid.GridWidth <= maxWidth Then Exit Select

                Case 3
                    MyGrid.HideColumn(6)
                    If MyGrid.GridWidth <= maxWidth Then Exit Select
                    MyGrid.HideColumn(5)
                    If MyGrid.GridWidth <= maxWidth Then Exit Select
                    MyGrid.HideColumn(4)
                    If MyGrid.GridWidth <= maxWidth Then Exit Select
                    MyGrid.HideColumn(2)
                    If MyGrid.GridWidth <= maxWidth Then Exit Select

                Case 4
                    MyGrid.HideColumn(6)
                    If MyGrid.GridWidth <= maxWidth Then Exit Select
                    MyGrid.HideColumn(5)
                    If MyGrid.GridWidth <= maxWidth Then Exit Select
                    MyGrid.HideColumn(3)
                    If MyGrid.GridWidth <= maxWidth Then Exit Select
                    MyGrid.HideColumn(2)
                    If MyGrid.GridWidth <= maxWidth Then Exit Select

                Case 5
                    MyGrid.HideColumn(2)
                    If MyGrid.GridWidth <= maxWidth Then Exit Select
                    MyGrid.HideColumn(3)
                    If MyGrid.GridWidth <= maxWidth Then Exit Select
                    MyGrid.HideColumn(4)
                    If MyGrid.GridWidth <= maxWidth Then Exit Select
                    MyGrid.HideColumn(6)
                    If MyGrid.GridWidth <= maxWidth Then Exit Select

                Case Else
                    MyGrid.HideColumn(2)
                    If MyGrid.GridWidth <= maxWidth Then Exit Select
                    MyGrid.HideColumn(3)
                    If MyGrid.GridWidth <= maxWidth Then Exit Select
                    MyGrid.HideColumn(4)
                    If MyGrid.GridWidth <= maxWidth Then Exit Select
                    MyGrid.HideColumn(5)
                    If MyGrid.GridWidth <= maxWidth Then Exit Select
            End Select
        End If

        ' Spreads any spare width over the visible columns so the table fills the control; a grid
        ' still too wide after hiding is left as it is.
        MyGrid.PadToFit(maxWidth)

        'Use mygrid for widths
        Dim tmpleft As Integer = 0

        'Copy data from grid to local vars
        For i = 1 To MyGrid.ColumnWidths.Count
            ' Grid column i becomes display index i - 1. Lefts are summed again here, so a hidden
            ' column's zero width leaves it at the same left as the next column.
            j = i - 1
            ColWidths(j) = MyGrid.ColumnWidths(i)
            ColLefts(j) = tmpleft
            ' Every visible column overwrites these, so after the loop they describe the rightmost
            ' visible column.
            If MyGrid.ColumnVisible(i) Then
                LoadoutValueWidth = MyGrid.ColumnWidths(i)
                LoadoutValueLeft = MyGrid.ColumnLefts(i)
            End If
            tmpleft = tmpleft + ColWidths(j)
        Next

        'Redefine Loadout picker width
        LoadoutPickerLeft = MyGrid.ColumnWidths(1)
        ' The picker starts at the end of the name column and runs to the load value column.
        ' Example: a name width of 80 with the load value at left 200 gives a picker 120 wide
        ' starting at 80.
        LoadoutPickerWidth = LoadoutValueLeft - LoadoutPickerLeft

        ' If that leaves less room than the name column, the picker starts at 0 and fills
        ' everything left of the load value column.
        If LoadoutPickerWidth < MyGrid.ColumnWidths(1) Then
            LoadoutPickerWidth = maxWidth - LoadoutValueWidth
            LoadoutPickerLeft = 0
        End If

    End Sub

    ''' <summary>
    ''' Lays out and repaints again only when a shown trait is dirty or touched, the character's
    ''' current loadout differs from the one recorded at layout, or its load differs from the one
    ''' recorded at the last paint. Fields must already have been filled by AdjustLayout.
    ''' </summary>
    Public Sub UpdateYourDirtyItems()
        Dim mySpell As GCATrait
        Dim i As Integer = 0
        Dim NeedsRebuild As Boolean = False
        Dim CurRow As GridRow

        'Look through fields - if "traits" are dirty, update that field only

        For i = 0 To Fields.Count - 1
            CurRow = Fields(i).Data
            mySpell = CurRow.Trait
            ' One changed trait is enough, so the scan stops at the first.
            If mySpell.Dirty Or mySpell.Touched Then NeedsRebuild = True : Exit For
        Next

        If MyCurActiveLoadout <> MyChar.CurrentLoadout Then
            NeedsRebuild = True
        End If

        If MyLoadWeight <> MyChar.CurrentLoad Then
            NeedsRebuild = True
        End If

        If Not NeedsRebuild Then Exit Sub
        AdjustLayout()
        Me.Invalidate()

    End Sub

    ''' <summary>
    ''' Unconditional version of UpdateYourDirtyItems.
    ''' </summary>
    Public Sub Rebuild()
        AdjustLayout()
        Me.Invalidate()
    End Sub

    Public Sub RefreshColors()
        'Reset color profiles based on style informaiotn in EngineConfig.SystemBoxColors
        MyColorProfile = EngineConfig.SystemBoxColors.CharacterTraitColors(TraitBoxScheme.CurrentScheme)
        ' Invalidating with True repaints the child combo box as well.
        Me.Invalidate(True)
    End Sub

End Class
