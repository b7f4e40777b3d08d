' Shows a character's melee or ranged attacks in an owner-drawn list box. Each trait gets one
' entry, or, when it has several damage modes, a name entry plus one indented entry per mode.
' Rebuild runs the steps in a fixed order: SetSubheads picks the columns, CreateFields and
' AddField turn qualifying traits into DisplayFieldCompound entries, and ReconstructDisplay
' measures column widths, stacks the columns into rows that fit the width, lays out each entry and
' resizes the control. The list's measure and draw handlers then size and paint each entry from
' the cell positions stored on it, while the title label paints the shared caption row held in
' HeaderField. Host calls through IUnifiedViewBox set the character, options and startup mode, and
' UpdateYourDirtyItems decides whether a change needs a full rebuild or only a redisplay.
Imports GCA5Engine

Public Class BoxAttackModes_Plugin
    Implements GCA5.Interfaces.IUnifiedViewBox

    ''' <summary>
    ''' Gives the notes control the generic default string format. InitializeComponent must run
    ''' first, because the designer creates bblNotes there.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim sf As New StringFormat()
        sf = StringFormat.GenericDefault
        Me.bblNotes.StringFormat = sf

    End Sub

#Region " Private Stuff "

    Dim m_MouseDown As Boolean = False
    Dim m_X As Integer = 0
    Dim m_Y As Integer = 0
    Dim m_LastMouseMove_X As Integer = 0
    Dim m_LastMouseMove_Y As Integer = 0
    Dim m_Clicking As Boolean = False
    Dim m_ClickingOnObject As FieldObject
    Dim m_ClickingOnField As DisplayFieldCompound
    Dim m_ActiveField As DisplayFieldCompound
    Dim m_DoubleClicking As Boolean = False
    Dim m_ShowCharSubHeads As Boolean = True

    Private MyCostValue As Double


    ''' <summary>
    ''' A near-aligned, vertically centred, non-wrapping format. SetTagColumnWidths recreates it and
    ''' uses it for every sample-string measurement.
    ''' </summary>
    Private defStringFormat As StringFormat

    ''' <summary>
    ''' Client width of the list, set by ReconstructDisplay. GetStackStructure wraps columns against
    ''' it, and SetFieldSizes packs cells inside it from the right edge.
    ''' </summary>
    Private WorkspaceWidth As Integer = 0
    Private MarginLeft As Integer = Me.Padding.Left
    Private MarginTop As Integer = Me.Padding.Top
    Private MarginRight As Integer = Me.Padding.Right
    Private MarginBottom As Integer = Me.Padding.Bottom
    ''' <summary>
    ''' Height of one text line. SetTagColumnWidths recomputes it from a sample string and never
    ''' lets it fall below 16, so a 16-pixel icon always fits. It sizes the caption band, the
    ''' options button and the base height of list entries.
    ''' </summary>
    Private LineHeight As Integer = 16
    ''' <summary>
    ''' Width kept free for the '...' marker when cell text is cut short. It is passed unchanged to
    ''' both the header and the entry draw routines.
    ''' </summary>
    Private ellipsisWidth As Integer = 0
    Private minColWidth As Integer = 0
    ''' <summary>
    ''' X position of the cross icon that lblNothing_Paint draws, taken from the left margin when
    ''' the control is constructed.
    ''' </summary>
    Private IconColLeft As Integer = MarginLeft
    ''' <summary>
    ''' Width of one icon column. GetStackStructure counts three of them against every stacked row:
    ''' the leading icon cell and the two trailing flag-icon cells.
    ''' </summary>
    Private IconColWidth As Integer = 16
    Private ComponentDrawCol As Integer = 1

    Private numCols As Integer = 0
    ''' <summary>
    ''' Column captions for the current attack type. SetSubheads fills it with an empty first entry
    ''' and two empty trailing entries around the real columns.
    ''' </summary>
    Private CharSubHeads(0) As String
    ''' <summary>
    ''' Pixel width of each column, keyed by lowercase tag; the empty tag maps to 16 for icon cells.
    ''' Every tag looked up here must first be added by SetTagColumnWidths, or the Dictionary
    ''' indexer throws.
    ''' </summary>
    Private TagColumnWidths As New Dictionary(Of String, Integer)
    ''' <summary>
    ''' 1-based index of the cell that takes the leftover width in SetFieldSizes and carries the
    ''' trait's symbols. In a second or later stacked row, this is whichever column follows the icon
    ''' cell.
    ''' </summary>
    Private NameCol As Integer = 2
    Private NoValidTraits As Boolean = False

    ''' <summary>
    ''' DisplayFieldCompound entries in display order: one per trait, plus one per damage mode for
    ''' multi-mode traits. UpdateCharList copies them into lstBox in this same order.
    ''' </summary>
    Private Fields As New ArrayList
    ''' <summary>
    ''' Collects the footnote markers created while the Notes column is built. CreateFields replaces
    ''' it on every rebuild, so marker letters start over each time.
    ''' </summary>
    Private FootNotes As New FootnoteManager
    ''' <summary>
    ''' Collection keys of the traits currently shown, each stored under its own key so Contains
    ''' works. UpdateYourDirtyItems checks the character against it to find traits that appeared or
    ''' disappeared.
    ''' </summary>
    Private MyActiveTraitKeys As New Collection
    ''' <summary>
    ''' Set while an entry is painted in dirty colours, and cleared by ReconstructDisplay. This lets
    ''' the next update redraw once the dirty marks are no longer needed.
    ''' </summary>
    Private DrawnDirty As Boolean = False
    ''' <summary>
    ''' Number of qualifying damage modes each trait had at the last rebuild, keyed by collection
    ''' key. A different count later forces a rebuild, because the number of entries for that trait
    ''' changes.
    ''' </summary>
    Private KnownModeCounts As New Collection
    
    ''' <summary>
    ''' Copies of the character's Break, Malf and LC settings. They add optional columns in
    ''' SetSubheads, and UpdateYourDirtyItems rebuilds when they no longer match the settings.
    ''' </summary>
    Private ShowBreak As Boolean = False
    Private ShowMalf As Boolean = False
    Private ShowLC As Boolean = False
    Private ShowShieldBlockAsParry As Boolean = True

    ''' <summary>
    ''' Selected entries keyed by trait collection key, so several mode entries of one trait count
    ''' only once. It stays Nothing until Rebuild or the Character setter creates it.
    ''' </summary>
    Private SelectedItems As Collection = Nothing
    Private SelectedItemFieldIndex As Integer = 0
    Private SearchBuffer As String = ""

    Private MyChar As GCACharacter = Nothing
    ''' <summary>
    ''' Melee or ranged. It decides which damage-mode tag qualifies a trait (charreach or
    ''' charrangemax), which columns exist, and the title.
    ''' </summary>
    Private WeaponType As AttackType = AttackType.Melee
    Private MyColorProfile As New BoxSettingsTraits
    Private MyBorderWidth As Integer = 2
    ''' <summary>
    ''' Chooses between the weapon colour profile and the other-trait profile in RefreshColors.
    ''' </summary>
    Private MyUseEquipmentColors As Boolean = False
    Private MyOptions As SheetOptionsManager

    ''' <summary>
    ''' When set, the list uses variable-height owner drawing, and cell text wraps instead of being
    ''' cut short with '...'.
    ''' </summary>
    Private StackedMode As Boolean = True

    ''' <summary>
    ''' Text for the notes panel. When it is empty, AdjustLayout collapses the panel to zero height.
    ''' </summary>
    Private NotesText As String = ""
    Private NotesHeight As Integer = 0
    Private LeaveSymbolSpace As Boolean = False
    ''' <summary>
    ''' Mirrors the ShowSymbols option. AddField copies it onto each entry, and it decides whether
    ''' symbol widths are counted and drawn.
    ''' </summary>
    Private ShowSymbols As Boolean = True
    ''' <summary>
    ''' Largest total width of symbol images across all traits, gathered in AddField.
    ''' SetTagColumnWidths uses it to widen the Mode column.
    ''' </summary>
    Private MaxSymbolsWidth As Integer = 0
    ''' <summary>
    ''' Column captions painted in the title label's caption band. CreateHeaderField rebuilds it,
    ''' and SetFieldSizes places its cells exactly like the list's cells so captions sit over their
    ''' values.
    ''' </summary>
    Private HeaderField As New DisplayFieldCompound
    ''' <summary>
    ''' True when every column fits on one row, so HeaderField carries all the captions and
    ''' LayoutField removes each entry's own caption rows. False means each entry repeats its
    ''' captions above its values.
    ''' </summary>
    Private FullBoxHeader As Boolean = True
    ''' <summary>
    ''' Dotted guides drawn under value cells; GuideBoxes takes precedence over this in the draw
    ''' routine.
    ''' </summary>
    Private GuideLines As Boolean = True
    Private GuideBoxes As Boolean = False

#Region " Character Events "

    Public Event CharacterChanged(ByVal sender As Interfaces.IUnifiedViewBox) Implements Interfaces.IUnifiedViewBox.CharacterChanged
    Public Event ListChanged(ByVal TraitType As TraitTypes, ByVal sender As Interfaces.IUnifiedViewBox) Implements Interfaces.IUnifiedViewBox.ListChanged
    Public Event TraitsSelected(ByVal sender As Interfaces.IUnifiedViewBox) Implements Interfaces.IUnifiedViewBox.TraitsSelected
    ''' <summary>
    ''' Raised when the box asks to span a different number of columns.
    ''' </summary>
    Public Event SpanChange(ByVal columns As Integer, ByVal sender As Interfaces.IUnifiedViewBox) Implements Interfaces.IUnifiedViewBox.SpanChange
    Public Event ShowOptions(ByVal sender As Interfaces.IUnifiedViewBox) Implements Interfaces.IUnifiedViewBox.ShowOptions

#End Region

#End Region

    ''' <summary>
    ''' Draws an icon to show if a trait is locked, inactive, or a parent. May draw other icons in the future.
    ''' </summary>
    Private Sub DrawCharacterFlagIcons(ByVal curField As DisplayFieldCompound, ByVal e As System.Windows.Forms.DrawItemEventArgs)
        Dim ItemLeftEdge As Integer
        Dim ItemRightEdge As Integer
        Dim ItemTopEdge As Integer
        Dim TheItemWidth As Integer
        Dim TheItemHeight As Integer
        Dim IconWidth As Integer = 16
        Dim TheLeftEdge As Integer = 0
        Dim myImage As Bitmap = Nothing
        Dim ThePoint As Point
        Dim TagLookup As String = ""
        Dim IsFound As Boolean = False
        Dim curItem As GCATrait
        Dim MyPen As Pen
        Dim curY As Integer

        With e.Bounds
            ItemLeftEdge = .Left
            ItemTopEdge = .Top
            TheItemWidth = .Width
            TheItemHeight = .Height
        End With

        ' The entry's data is the GCATrait whose tags decide which icons appear.
        curItem = curField.Data

        curY = 0
        ' Centres a 16-pixel icon vertically in taller entries; a 24-pixel entry gets an offset of
        ' 4.
        If TheItemHeight > 16 Then
            curY = (TheItemHeight - 16) \ 2
        End If

        'Build an image attributes object to reset key color
        Dim Attribs As New Imaging.ImageAttributes
        ' White pixels in the icon bitmaps are drawn as transparent.
        Attribs.SetColorKey(Color.White, Color.White)
        Dim TheGraphic As Graphics = e.Graphics

        'draw component trace lines
        If curField.IsComponent > 0 Then
            MyPen = curField.LinePen
            Dim curPoint As Point
            Dim nextPoint As Point
            Dim vertPoint As Point
            Dim lastPoint As Point
            ' Tree connector for a mode entry. At depth 1 the horizontal stub runs from x 24 to x
            ' 32 at mid-height. The vertical runs from the top to mid-height for the last mode,
            ' forming an L, or to the bottom when more modes follow.
            curPoint = New Point(TheLeftEdge + 16 * curField.IsComponent + IconWidth \ 2, ItemTopEdge + TheItemHeight \ 2)
            nextPoint = New Point(TheLeftEdge + 16 * curField.IsComponent + IconWidth, curPoint.Y)
            vertPoint = New Point(curPoint.X, ItemTopEdge)
            If curField.IsLastComponent Then
                lastPoint = New Point(curPoint.X, curPoint.Y)
            Else
                lastPoint = New Point(curPoint.X, ItemTopEdge + TheItemHeight)
            End If
            TheGraphic.DrawLine(MyPen, curPoint, nextPoint)  'draws that funky '-' path
            TheGraphic.DrawLine(MyPen, vertPoint, lastPoint)  'draws that funky '|' path

            Dim i As Integer
            ' Full-height lines for enclosing levels are drawn only when bit i of
            ' OutsideComponentLinesToDraw is set, where i is the depth. AddField only ever sets
            ' IsComponent to 1, so this loop never runs for entries built here.
            For i = 1 To curField.IsComponent - 1
                If (curField.OutsideComponentLinesToDraw And 2 ^ i) Then
                    vertPoint = New Point(TheLeftEdge + 16 * i + IconWidth \ 2, ItemTopEdge)  'draws that funky '|' path that runs the length of a group
                    lastPoint = New Point(vertPoint.X, ItemTopEdge + TheItemHeight)
                    TheGraphic.DrawLine(MyPen, vertPoint, lastPoint)  'draws that funky '|' path that runs the length of a group
                End If
            Next
        End If

        ' Two 16-pixel icon slots at the right edge; for a 300-pixel entry the left slot starts at
        ' 268 and the right at 284. When the entry spans the list's client width, they match the
        ' two empty 16-pixel cells GetStackStructure appends to every row.
        Dim LeftCorner As Integer = TheItemWidth - IconWidth * 2
        ' The left slot shows one status icon, and the first matching tag wins, in this order:
        ' locked, inactive, keep, linked, linkedfrom.
        Dim RightCorner As Integer = TheItemWidth - IconWidth

        'now just draw that ting.
        If curItem.TagItem("locked") <> "" Then
            myImage = GetResourceImage("list_16_lock")
            ThePoint = New Point(LeftCorner, ItemTopEdge + curY)
            TheGraphic.DrawImage(myImage, New Rectangle(ThePoint.X, ThePoint.Y, myImage.Width, myImage.Height), 0, 0, myImage.Width, myImage.Height, GraphicsUnit.Pixel, Attribs)
        ElseIf curItem.TagItem("inactive") <> "" Then
            myImage = GetResourceImage("list_16_stop")
            ThePoint = New Point(LeftCorner, ItemTopEdge + curY)
            TheGraphic.DrawImage(myImage, New Rectangle(ThePoint.X, ThePoint.Y, myImage.Width, myImage.Height), 0, 0, myImage.Width, myImage.Height, GraphicsUnit.Pixel, Attribs)
        ElseIf curItem.TagItem("keep") <> "" Then
            myImage = GetResourceImage("list_16_link")
            ThePoint = New Point(LeftCorner, ItemTopEdge + curY)
            TheGraphic.DrawImage(myImage, New Rectangle(ThePoint.X, ThePoint.Y, myImage.Width, myImage.Height), 0, 0, myImage.Width, myImage.Height, GraphicsUnit.Pixel, Attribs)
        ElseIf curItem.TagItem("linked") <> "" Then
            ' A linked trait with no linkedname gets the broken-link icon instead of the plain
            ' link.
            If curItem.TagItem("linkedname") = "" Then
                myImage = GetResourceImage("list_16_link_break")
            Else
                myImage = GetResourceImage("list_16_link")
            End If
            ThePoint = New Point(LeftCorner, ItemTopEdge + curY)
            TheGraphic.DrawImage(myImage, New Rectangle(ThePoint.X, ThePoint.Y, myImage.Width, myImage.Height), 0, 0, myImage.Width, myImage.Height, GraphicsUnit.Pixel, Attribs)
        ElseIf curItem.TagItem("linkedfrom") <> "" Then
            ' For a trait others link to, any brokenlinks value switches to the broken-link icon.
            If curItem.TagItem("brokenlinks") = "" Then
                myImage = GetResourceImage("list_16_link")
            Else
                myImage = GetResourceImage("list_16_link_break")
            End If
            ThePoint = New Point(LeftCorner, ItemTopEdge + curY)
            TheGraphic.DrawImage(myImage, New Rectangle(ThePoint.X, ThePoint.Y, myImage.Width, myImage.Height), 0, 0, myImage.Width, myImage.Height, GraphicsUnit.Pixel, Attribs)
        End If

        ' The gms icon goes into the same left slot after the status icon, so it covers any status
        ' icon already drawn there.
        If curItem.TagItem("gms") <> "" Then
            myImage = GetResourceImage("alpha_16_watch")
            ThePoint = New Point(LeftCorner, ItemTopEdge + curY)
            TheGraphic.DrawImage(myImage, New Rectangle(ThePoint.X, ThePoint.Y, myImage.Width, myImage.Height), 0, 0, myImage.Width, myImage.Height, GraphicsUnit.Pixel, Attribs)
        End If

        ' Right slot: the open-parent icon when isparent is set; otherwise the closed-parent icon
        ' when the trait has children.
        If curItem.TagItem("isparent") <> "" Then
            myImage = GetResourceImage("alpha_16_parent_open")
            ThePoint = New Point(RightCorner, ItemTopEdge + curY)
            TheGraphic.DrawImage(myImage, New Rectangle(ThePoint.X, ThePoint.Y, myImage.Width, myImage.Height), 0, 0, myImage.Width, myImage.Height, GraphicsUnit.Pixel, Attribs)
        ElseIf curItem.Children.Count > 0 Then
            myImage = GetResourceImage("alpha_16_parent_closed")
            ThePoint = New Point(RightCorner, ItemTopEdge + curY)
            TheGraphic.DrawImage(myImage, New Rectangle(ThePoint.X, ThePoint.Y, myImage.Width, myImage.Height), 0, 0, myImage.Width, myImage.Height, GraphicsUnit.Pixel, Attribs)
        End If
        ' For a child trait, the parent's childprofile value picks an extra icon for values 1 and
        ' 2. Any other value, or a parent missing from the owner's items, draws nothing. Because
        ' it is drawn later, it covers a parent icon in the same slot.
        If curItem.ParentKey <> "" Then
            Dim curParent As GCATrait = curItem.Owner.Items(curItem.ParentKey)
            If Not curParent Is Nothing Then
                Dim ChildType As Integer = Val(curParent.TagItem("childprofile"))
                If ChildType = 1 Then
                    myImage = GetResourceImage("alpha_16_alts")
                    ThePoint = New Point(RightCorner, ItemTopEdge + curY)
                    TheGraphic.DrawImage(myImage, New Rectangle(ThePoint.X, ThePoint.Y, myImage.Width, myImage.Height), 0, 0, myImage.Width, myImage.Height, GraphicsUnit.Pixel, Attribs)
                ElseIf ChildType = 2 Then
                    myImage = GetResourceImage("alpha_16_shared_mods")
                    ThePoint = New Point(RightCorner, ItemTopEdge + curY)
                    TheGraphic.DrawImage(myImage, New Rectangle(ThePoint.X, ThePoint.Y, myImage.Width, myImage.Height), 0, 0, myImage.Width, myImage.Height, GraphicsUnit.Pixel, Attribs)
                End If
            End If
        End If

        ' The bundle icon is drawn last in the right slot, so it ends up on top of anything drawn
        ' there before.
        If curItem.TagItem("pkids") <> "" Then
            myImage = GetResourceImage("alpha_16_bundle")
            ThePoint = New Point(RightCorner, ItemTopEdge + curY)
            TheGraphic.DrawImage(myImage, New Rectangle(ThePoint.X, ThePoint.Y, myImage.Width, myImage.Height), 0, 0, myImage.Width, myImage.Height, GraphicsUnit.Pixel, Attribs)

        End If

    End Sub

    ''' <summary>
    ''' Paints the title and the caption band onto the label passed as sender, using e.Graphics,
    ''' whether called from the label's Paint event or from UpdateHeader. The title band is as tall
    ''' as the measured title, followed by one spare pixel and one LineHeight-tall line per
    ''' HeaderField row. AdjustLayout sizes pnlTop to that same total for the single caption row.
    ''' </summary>
    Private Sub DrawHeaderLabel(ByVal ItemType As AttackType, ByVal Title As String, ByVal LineHeight As Integer, ByVal ellipsisWidth As Integer, ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs, Optional ByVal HasOptionsButton As Boolean = False)
        Dim myImage As Bitmap = Nothing
        Dim curY As Integer
        Dim ItemLeftEdge As Integer = 0
        Dim ItemTopEdge As Integer = 0
        Dim TheItemWidth As Integer
        Dim TheItemHeight As Integer
        Dim IsSelected As Boolean
        Dim IsFound As Boolean = False
        Dim BoundingRectangle As RectangleF
        Dim curSize As SizeF
        Dim curX As Integer
        Dim BoundingTop As Integer
        Dim BoundingLeft As Integer
        Dim BoundingHeight As Integer
        Dim BoundingWidth As Integer
        Dim cHead As Integer
        Dim ThePoint As Point
        Dim TheSize As SizeF
        Dim sf As StringFormat
        Dim MyBrush As Brush
        Dim MyTitleBrush As Brush
        Dim MyPen As Pen
        Dim curHead As String
        Dim curField As DisplayFieldCompound
        Dim curRow As DisplayFieldCompound.RowData
        Dim curCell As DisplayFieldCompound.CellData

        Dim TheLabel As Label = sender
        ItemLeftEdge = 0
        curY = 0
        TheItemWidth = TheLabel.Width
        TheItemHeight = TheLabel.Height
        Dim TitleHeight As Integer = 0
        Dim IconWidth As Integer = 16
        Dim TextWidth As Integer = 16
        Dim OutlineWidth As Integer = 1
        Dim IsAlternate As Boolean = True
        Dim ColumnLeft As Integer = 0
        Dim ColumnWidth As Integer = 0
        Dim CellContents As String = ""

        Dim xBrush As Brush
        sf = New System.Drawing.StringFormat()
        Dim sf2 As StringFormat = New StringFormat()
        Dim myImage2 As Bitmap = Nothing

        sf.Alignment = StringAlignment.Near
        sf.LineAlignment = StringAlignment.Center
        sf.FormatFlags = StringFormatFlags.NoWrap

        sf2.Alignment = StringAlignment.Near
        sf2.LineAlignment = StringAlignment.Center
        sf2.FormatFlags = StringFormatFlags.NoWrap

        Dim TheGraphic As Graphics = e.Graphics
        ' Title colours fall back to the header colours when the profile leaves them empty or
        ' transparent. SetBorder applies the same rule to the options button's background.
        If ColorProfile.TitleBackColor = Color.Empty OrElse ColorProfile.TitleBackColor = Color.Transparent Then
            TheGraphic.Clear(ColorProfile.HeaderBackColor)
        Else
            TheGraphic.Clear(ColorProfile.TitleBackColor)
        End If

        curY = ItemTopEdge

        If ColorProfile.TitleForeColor = Color.Empty OrElse ColorProfile.TitleForeColor = Color.Transparent Then
            MyTitleBrush = New SolidBrush(ColorProfile.HeaderForeColor)
        Else
            MyTitleBrush = New SolidBrush(ColorProfile.TitleForeColor)
        End If

        If ColorProfile.TitleBackColor = Color.Empty OrElse ColorProfile.TitleBackColor = Color.Transparent Then
            xBrush = New SolidBrush(ColorProfile.HeaderBackColor)
        Else
            xBrush = New SolidBrush(ColorProfile.TitleBackColor)
        End If

        MyPen = New Pen(ColorProfile.TitleBorderColor)
        Dim MyFont As Font
        If Me.SubduedTitle = True Then
            MyFont = Me.Font
        Else
            ' The normal title font is bold and one point larger. AdjustLayout measures with the
            ' same choice, so the two places must change together.
            MyFont = New Font(Me.Font.FontFamily, Me.Font.Size + 1.0!, FontStyle.Bold)
        End If
        Dim Headsize As SizeF = TheGraphic.MeasureString(Title, MyFont)
        TitleHeight = Headsize.Height

        ThePoint = New Point(ItemLeftEdge, curY)
        TheSize = New SizeF(TheItemWidth, TitleHeight)
        BoundingRectangle = New RectangleF(ThePoint, TheSize)
        TheGraphic.FillRectangle(xBrush, BoundingRectangle)
        ' The border is inset by the pen width so its right and bottom edges stay inside the band.
        TheGraphic.DrawRectangle(MyPen, ItemLeftEdge, curY, TheSize.Width - MyPen.Width, TheSize.Height - MyPen.Width)

        ThePoint = New Point(ItemLeftEdge, curY)
        ' Title text stops two icon widths (32 pixels) short of the right edge.
        TheSize = New SizeF(TheItemWidth - IconWidth - IconWidth, TitleHeight)
        BoundingRectangle = New RectangleF(ThePoint, TheSize)
        TheGraphic.DrawString(Title, MyFont, MyTitleBrush, BoundingRectangle, sf)
        ' The extra pixel separates the title band from the caption band.
        curY += TitleHeight + 1
        ' The title is drawn; now the subheader line.
        If ColorProfile.SubTitleBackColor = Color.Empty OrElse ColorProfile.SubTitleBackColor = Color.Transparent Then
            xBrush = New SolidBrush(ColorProfile.HeaderBackColor)
        Else
            xBrush = New SolidBrush(ColorProfile.SubTitleBackColor)
        End If

        MyPen = New Pen(ColorProfile.SubTitleBorderColor)

        ThePoint = New Point(ItemLeftEdge, curY)
        TheSize = New SizeF(TheItemWidth, LineHeight)
        BoundingRectangle = New RectangleF(ThePoint, TheSize)
        TheGraphic.FillRectangle(xBrush, BoundingRectangle)
        TheGraphic.DrawRectangle(MyPen, ItemLeftEdge, curY, TheSize.Width - MyPen.Width, TheSize.Height)

        Dim curCellTop As Integer = curY
        Dim curCellHeight As Integer = LineHeight

        Dim cRow As Integer

        For cRow = 1 To HeaderField.RowCount()
            curRow = HeaderField.Row(cRow)
            For cHead = 1 To curRow.CellCount()
                ' Determine Current Header
                curCell = curRow.Cell(cHead)
                curHead = curCell.Tag.ToLower
                ' Name and mode captions are left-aligned; every other caption is right-aligned so
                ' it sits over its right-aligned values.
                Select Case curHead
                    Case "name", "mode"
                        sf.Alignment = StringAlignment.Near
                    Case Else
                        sf.Alignment = StringAlignment.Far
                End Select


                ' Center Text In Cell And Print Cell Contents
                CellContents = curCell.Value
                ColumnWidth = curCell.Width
                ColumnLeft = curCell.Left
                ThePoint = New Point(ColumnLeft, curCellTop)
                TheSize = New SizeF(ColumnWidth, curCellHeight)
                curSize = TheGraphic.MeasureString(CellContents, CType(sender.Font, System.Drawing.Font))

                ' Text too wide for its cell is re-measured within the cell width minus
                ' ellipsisWidth, and '...' is drawn right after the fitted part. Example: a
                ' 50-pixel cell, 70 pixels of text and a 12-pixel ellipsis fit the text into 38
                ' pixels, and the marker starts where that text ends. A fitted width is forced to
                ' 1 when the space left is under 1.
                If curSize.Width > ColumnWidth Then
                    curSize = TheGraphic.MeasureString(CellContents, CType(sender.Font, System.Drawing.Font), ColumnWidth - ellipsisWidth, sf)
                    If ColumnWidth - ellipsisWidth < 1 Then
                        curSize.Width = 1
                    End If
                    TheSize = New SizeF(curSize.Width, curCellHeight)
                    TheGraphic.DrawString("...", CType(sender.Font, System.Drawing.Font), MyTitleBrush, New RectangleF(New Point(ColumnLeft + TheSize.Width, curCellTop), New SizeF(ellipsisWidth, curCellHeight)), sf2)
                End If

                BoundingRectangle = New RectangleF(ThePoint, TheSize)
                ' Rows flagged as header rows use a bold font two points smaller.
                ' CreateHeaderField never flags its row, so the box captions use the label's own
                ' font.
                If curRow.IsHeader Then
                    MyFont = CType(sender.font, System.Drawing.Font)
                    MyFont = New Font(MyFont.FontFamily, MyFont.Size - 2, FontStyle.Bold)
                    TheGraphic.DrawString(CellContents, MyFont, MyTitleBrush, BoundingRectangle, sf)
                Else
                    TheGraphic.DrawString(CellContents, CType(sender.Font, System.Drawing.Font), MyTitleBrush, BoundingRectangle, sf)
                End If
            Next
            ' Set Data Variables For Next Cell
            curCellTop += curCellHeight
        Next cRow

    End Sub

    ''' <summary>
    ''' Sizes the whole control to its content: the title panel, then the list or the empty-state
    ''' label, then the notes panel. It runs after UpdateCharList, because the list height is summed
    ''' from the entry heights known by then.
    ''' </summary>
    Private Sub AdjustLayout()
        Dim counter As Integer
        Dim ontop As Integer = 0
        Dim totalHeight As Integer = 0
        Dim cur As Integer = 0

        ' Nothing can be coloured or sized before a colour profile exists.
        If ColorProfile Is Nothing Then Exit Sub

        SetBorder()

        Dim curField As DisplayFieldCompound
        Dim curstuff As Integer = 0
        Dim mysurface As Graphics = lblCharacterItems.CreateGraphics
        Dim MyFont As Font
        If Me.SubduedTitle = True Then
            MyFont = Me.Font
        Else
            MyFont = New Font(Me.Font.FontFamily, Me.Font.Size + 1.0!, FontStyle.Bold)
        End If
        ' Measures the title with the same font DrawHeaderLabel uses, so pnlTop equals title + 1 +
        ' one caption line + 1; a 19-pixel title and 16-pixel lines give 37.
        curstuff = mysurface.MeasureString(Me.Title, MyFont).Height
        mysurface.Dispose()
        ' Only the bold font created above is disposed; the control's own font must stay alive.
        If MyFont IsNot Me.Font Then MyFont.Dispose()
        pnlTop.Height = curstuff + 1 + LineHeight + 1

        UpdateHeader()

        ' Thickness of the list box's frame: the part of its bounds outside the client area.
        ontop = lstBox.Bounds.Height - lstBox.ClientSize.Height
       
        If Fields.Count > 0 Then
            lstBox.TopIndex = 0
            lstBox.Show()
            ' Resets the z-order. WinForms docks controls starting from the back of the z-order,
            ' so pnlNotes, sent back last, is placed first, then pnlTop, then the list.
            lstBox.SendToBack()
            pnlTop.SendToBack()
            pnlNotes.SendToBack()
            lblNothing.Hide()
        End If

        If Fields.Count > 0 Then
            ' Fixed-height estimate: the frame plus one LineHeight per entry.
            totalHeight = ontop + LineHeight * Fields.Count

            lstBox.TopIndex = 0

            ' With variable heights, the estimate is replaced by the frame plus each entry's
            ' measured height. A 2-pixel frame with entries of 47, 16 and 16 gives 81, and the
            ' list is made that tall so every entry is visible at once.
            If StackedMode OrElse UIConfig.AllowMultiLineTraitDisplay Then
                totalHeight = lstBox.Bounds.Height - lstBox.ClientSize.Height
                Dim TempFieldH As DisplayFieldCompound
                For counter = 0 To Fields.Count - 1
                    TempFieldH = Fields(counter)
                    totalHeight += TempFieldH.Height
                Next

                lstBox.TopIndex = 0
                lstBox.Height = totalHeight
            End If

            ' Adds the list's offset inside the surface panel and that panel's bottom padding,
            ' which forms the border.
            totalHeight = totalHeight + lstBox.Top
            totalHeight = totalHeight + pnlSurface.Padding.Bottom


        Else
            ' With no entries, the list is hidden and one line of height is kept for the 'No
            ' traits to display.' label, which fills the space.
            totalHeight = ontop + LineHeight
            lstBox.Hide()

            totalHeight = totalHeight + lstBox.Top
            totalHeight = totalHeight + pnlSurface.Padding.Bottom

            lblNothing.Dock = DockStyle.Fill
            lblNothing.Text = "No traits to display."
            lblNothing.Show()
        End If

        NotesHeight = 0
        ' The notes panel height is the header label's bottom, plus the notes text height, plus
        ' the panel's padding; it is zero when there is no notes text.
        If NotesText <> "" Then
            NotesHeight = lblNotesHeader.Top + lblNotesHeader.Height + bblNotes.Height
            NotesHeight += pnlNotes.Padding.Top
            NotesHeight += pnlNotes.Padding.Bottom
        End If

        pnlNotes.Height = NotesHeight

        totalHeight = totalHeight + NotesHeight


        ' Only the height changes; the width stays with the host. A new height raises SizeChanged,
        ' which re-enters ReconstructDisplay.
        Me.ClientSize = New Size(Me.ClientSize.Width, totalHeight)

    End Sub

    ''' <summary>
    ''' Decides whether a trait gets an entry. Hidden traits are dropped unless hidden items of that
    ''' type are being shown. A trait qualifies when at least one damage mode carries charreach for
    ''' a melee box, or charrangemax for a ranged box, so a trait with both tags qualifies for
    ''' either kind of box.
    ''' </summary>
    Private Function ValidTrait(ByVal curItem As GCATrait) As Boolean
        If curItem.TagItem("hide") <> "" Then
            If UIConfig.ShowHidden(curItem.ItemType) = False Then Return False
        End If

        Select Case WeaponType
            Case AttackType.Melee
                If curItem.DamageModeTagItemCount("charreach") > 0 Then Return True
            Case Else
                If curItem.DamageModeTagItemCount("charrangemax") > 0 Then Return True
        End Select

        Return False

    End Function

    ''' <summary>
    ''' Rebuilds Fields from scratch, in the character's item order. It first resets the symbol
    ''' width, footnotes, shown keys and mode counts, so nothing from an earlier character or
    ''' rebuild carries over.
    ''' </summary>
    Private Sub CreateFields()
        If MyChar Is Nothing Then Exit Sub

        Dim curItem As GCATrait
        Dim counter As Integer
        Dim TagLine As String = ""

        counter = 0
        MaxSymbolsWidth = 0
        Fields = New ArrayList
        FootNotes = New FootnoteManager
        FootNotes.FootnoteStyle = FootnoteMarkerStyle.Alpha
        MyActiveTraitKeys.Clear()
        KnownModeCounts.Clear()

        ' Show All Attacks
        For counter = 1 To MyChar.Items.Count
            ' Items is indexed from 1.
            curItem = MyChar.Items.Item(counter)
            If ValidTrait(curItem) Then
                    ' Checking Contains first stops Collection.Add from throwing on a key it
                    ' already holds.
                    If Not MyActiveTraitKeys.Contains(curItem.CollectionKey) Then MyActiveTraitKeys.Add(curItem.CollectionKey, curItem.CollectionKey)
                    AddField(curItem)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Fills one entry's rows from the current stack structure and then sizes its cells. Mode 0
    ''' marks the name entry AddField creates for a multi-mode trait; every other entry shows one
    ''' damage mode. TagColumnWidths and FullBoxHeader must already be set by SetTagColumnWidths.
    ''' </summary>
    Private Sub LayoutField(ByVal curField As DisplayFieldCompound)
        Dim curMode As Integer = curField.Mode

        Dim curItem As GCATrait = curField.Data
        Dim FieldValue As String
        Dim curRow As DisplayFieldCompound.RowData
        Dim curCellRow As DisplayFieldCompound.RowData
        Dim range As String
        Dim CellStructure As Collection
        CellStructure = GetStackStructure()
        curField.ClearRows()

        ' A name entry has four cells (icon, name, two icon slots). It also gets an 'Attack'
        ' caption row when the box header only reads 'Attacks'.
        If curField.Mode = 0 Then  'This is the parent row
            If FullBoxHeader = False Then 'we didn't pre-create a full header up above
                curField.NewRow()
                curField.AddValue("")
                curField.AddValue("Attack", "Mode")
                curField.AddValue("")
                curField.AddValue("")
                curField.Row().IsHeader = True
                SetFieldSizes(curField)
            End If

            curField.NewRow()
            curField.AddValue("")
            curField.AddValue(curItem.DisplayName, "Mode")
            curField.AddValue("")
            curField.AddValue("")
            SetFieldSizes(curField)
            Exit Sub
        End If

        curCellRow = Nothing

        ' For each stacked row of columns, a caption row and a value row are filled together token
        ' by token, so cell i in both rows belongs to the same column.
        For counter As Integer = 1 To CellStructure.Count
            curField.NewRow()
            curCellRow = curField.Row
            curCellRow.IsHeader = True
            curField.NewRow()
            curRow = curField.Row
            For Each cToken In CellStructure(counter)
                Select Case cToken
                    ' Empty tokens are the leading icon cell and the two trailing icon-slot cells.
                    Case ""
                        curCellRow.AddValue("")
                        curRow.AddValue("")
                    Case "mode"
                        ' A single-mode trait has no separate name entry, so its mode column shows
                        ' the trait's name under an 'Attack' caption.
                        If curField.SingleMode Then
                            curCellRow.AddValue("Attack", "Mode")
                            curField.AddValue(curItem.DisplayName, "Mode")
                        Else
                            curCellRow.AddValue("Mode", "Mode")
                            curRow.AddValue(curItem.DamageModeName(curMode), "Mode")
                        End If
                    Case "damage"
                        curCellRow.AddValue("Damage", "Damage")
                        FieldValue = curItem.Modes.Mode(curMode).DamageDisplayText
                        curRow.AddValue(FieldValue, "Damage")
                    Case "reach"
                        curCellRow.AddValue("Reach", "Reach")
                        curRow.AddValue(curItem.DamageModeTagItem(curMode, "charreach"), "Reach")
                    Case "level"
                        ' Melee shows skill with parry in brackets, e.g. 14 (10). With the shield
                        ' option on, a trait carrying chardb shows its block score in the brackets
                        ' instead, e.g. 14 (9). Ranged shows the skill alone.
                        If WeaponType = AttackType.Melee Then
                            curCellRow.AddValue("Lvl (Pry)", "Level")
                            FieldValue = curItem.DamageModeTagItem(curMode, "charskillscore") & " (" & curItem.DamageModeTagItem(curMode, "charparryscore") & ")"
                            If ShowShieldBlockAsParry = True Then
                                If curItem.TagItem("chardb") <> "" Then
                                    FieldValue = curItem.DamageModeTagItem(curMode, "charskillscore") & " (" & curItem.DamageModeTagItem(curMode, "charblockscore") & ")"
                                End If
                            End If
                        Else
                            curCellRow.AddValue("Level", "Level")
                            FieldValue = curItem.DamageModeTagItem(curMode, "charskillscore")
                        End If
                        curRow.AddValue(FieldValue, "Level")
                    Case "st"
                        curCellRow.AddValue("ST", "ST")
                        curRow.AddValue(curItem.DamageModeTagItem(curMode, "charminst"), "ST")
                    Case "notes"
                        curCellRow.AddValue("Notes", "Notes")
                        FieldValue = CreateItemNotes(curItem.Modes.Mode(curMode), FootNotes)
                        curRow.AddValue(FieldValue, "Notes")
                    Case "break"
                        curCellRow.AddValue("Break", "Break")
                        curRow.AddValue(curItem.DamageModeTagItem(curMode, "charbreak"), "Break")
                    Case "acc"
                        curCellRow.AddValue("Acc", "Acc")
                        curRow.AddValue(curItem.DamageModeTagItem(curMode, "characc"), "Acc")
                    Case "range"
                        curCellRow.AddValue("Range", "Range")
                        ' Range reads 'half / max', e.g. '100 / 1500', or just the maximum when
                        ' there is no half-damage value.
                        range = curItem.DamageModeTagItem(curMode, "charrangehalfdam")
                        If range = "" Then
                            range = curItem.DamageModeTagItem(curMode, "charrangemax")
                        Else
                            range = range & " / " & curItem.DamageModeTagItem(curMode, "charrangemax")
                        End If
                        curRow.AddValue(range, "Range")
                    Case "rof"
                        curCellRow.AddValue("RoF", "RoF")
                        curRow.AddValue(curItem.DamageModeTagItem(curMode, "charrof"), "RoF")
                    Case "shots"
                        curCellRow.AddValue("Shots", "Shots")
                        curRow.AddValue(curItem.DamageModeTagItem(curMode, "charshots"), "Shots")
                    Case "bulk"
                        curCellRow.AddValue("Bulk", "Bulk")
                        curRow.AddValue(curItem.DamageModeTagItem(curMode, "charbulk"), "Bulk")
                    Case "rcl"
                        curCellRow.AddValue("Rcl", "Rcl")
                        curRow.AddValue(curItem.DamageModeTagItem(curMode, "charrcl"), "Rcl")
                    Case "lc"
                        curCellRow.AddValue("LC", "LC")
                        curRow.AddValue(curItem.DamageModeTagItem(curMode, "lc"), "LC")
                    Case "malf"
                        curCellRow.AddValue("Malf", "Malf")
                        curRow.AddValue(curItem.DamageModeTagItem(curMode, "charmalf"), "Malf")
                End Select
            Next

            ' With a full box header the captions are already in the title label, so this entry's
            ' caption row is removed and only the value row remains.
            If FullBoxHeader Then curField.DeleteRow(curCellRow)
        Next
        ' Sizing waits until every row exists, because SetFieldSizes walks all of them.
        SetFieldSizes(curField)
    End Sub

    ''' <summary>
    ''' Adds the entries for one qualifying trait. With a single qualifying mode, it adds one entry
    ''' in SingleMode. With several, the first entry becomes the name entry (its Mode is never set
    ''' here) and each mode gets an indented component entry pointing back to it. Three qualifying
    ''' modes give four entries, and the last is flagged IsLastComponent for the tree lines.
    ''' </summary>
    Private Sub AddField(ByVal curItem As GCATrait)
        Dim curField As DisplayFieldCompound
        Dim subItems As Integer
        Dim curMode As Integer

        ' curMode starts at the first mode carrying the qualifying tag. DamageModeTagItemAt is
        ' asked again from curMode + 1 to reach the next one, and a result of 0 ends the walk.
        Select Case WeaponType
            Case AttackType.Melee
                subItems = curItem.DamageModeTagItemCount("charreach")
                curMode = curItem.DamageModeTagItemAt("charreach", 0)
            Case Else
                subItems = curItem.DamageModeTagItemCount("charrangemax")
                curMode = curItem.DamageModeTagItemAt("charrangemax", 0)
        End Select
        ' Stored so UpdateYourDirtyItems can tell when the number of qualifying modes changes.
        KnownModeCounts.Add(subItems, curItem.CollectionKey)

        curField = New DisplayFieldCompound
        curField.Data = curItem
        Fields.Add(curField)
        curField.TotalSymbolsWidth = 0
        curField.ShowSymbols = ShowSymbols
        ' Adds up the widths of the symbol images the character has for this trait. A null image
        ' is skipped, and an exception while reading an image stops the sum. The largest sum over
        ' all traits later widens the Mode column.
        If ShowSymbols = True Then
            Dim myImage As Bitmap = Nothing
            Dim msSym2 As FlagSymbol

            If curItem.SymbolNames.Count > 0 Then
                If MyChar.ShowCharacterTraitSymbols Then
                    For counter2 As Integer = curItem.SymbolNames.Count To 1 Step -1
                        If MyChar.Symbols.Contains(curItem.SymbolNames(counter2)) Then

                            msSym2 = CType(MyChar.Symbols(curItem.SymbolNames(counter2)), FlagSymbol)
                            If msSym2.Image Is Nothing Then Continue For
                            Try
                                myImage = msSym2.Image
                            Catch e As Exception
                                Exit For
                            End Try

                            curField.TotalSymbolsWidth = curField.TotalSymbolsWidth + myImage.Width

                        End If
                    Next counter2

                    If curField.TotalSymbolsWidth > MaxSymbolsWidth Then
                        MaxSymbolsWidth = curField.TotalSymbolsWidth
                    End If
                End If
            End If
        End If

        Dim MasterComponent As DisplayFieldCompound
        ' Exactly one qualifying mode means no name entry: the first entry is also the only mode
        ' entry.
        If subItems = 1 Then
            MasterComponent = Nothing
            curField.SingleMode = True
        Else
            MasterComponent = curField
        End If

        ' Each pass sets the current entry's mode and looks up the next one. Component entries
        ' never show symbols; only the name entry or single entry does.
        Do
            If subItems > 1 Then
                curField = New DisplayFieldCompound
                curField.Data = curItem
                Fields.Add(curField)
                curField.IsComponent = 1
                curField.ComponentParent = MasterComponent
                curField.ShowSymbols = False
            End If
            curField.Mode = curMode
            Select Case WeaponType
                Case AttackType.Melee
                    curMode = curItem.DamageModeTagItemAt("charreach", curMode + 1)
                Case Else
                    curMode = curItem.DamageModeTagItemAt("charrangemax", curMode + 1)
            End Select
            If curMode = 0 Then
                curField.IsLastComponent = True
            End If
        Loop Until curMode <= 0
    End Sub

    ''' <summary>
    ''' Organizes the subheading columns into as many stacked rows as are needed to fit the workspace width.
    ''' Each inner collection holds the column tags of one row.
    ''' </summary>
    Private Function GetStackStructure() As Collection
        Dim TempCollection As Collection
        Dim CollectionOfCollections As New Collection

        'Add the first collection, and put our Icon column width place-holder in it.
        TempCollection = New Collection
        CollectionOfCollections.Add(TempCollection)
        TempCollection.Add("")

        Dim TagColumnWidth As Integer
        Dim cTag As String = ""
        ' Each row starts at 48 pixels: the leading icon cell and the two trailing icon-slot
        ' cells, 16 each.
        TagColumnWidth = IconColWidth * 3
        ' Indices 1 to UBound - 2 skip the empty entries SetSubheads places at both ends. 'Level
        ' (Parry)' and 'Lvl' both become the 'level' tag.
        For counter As Integer = 1 To UBound(CharSubHeads) - 2
            cTag = CharSubHeads(counter).ToLower
            If cTag = "level (parry)" Then cTag = "level"
            If cTag = "lvl" Then cTag = "level"
            ' If we're adding a column, and that pushes us past our total width, start a new column.
            If (TagColumnWidth + TagColumnWidths(cTag)) > WorkspaceWidth Then
                TempCollection.Add("")    'add a throw-away.
                TempCollection.Add("")    'add a throw-away.
                TempCollection = New Collection
                CollectionOfCollections.Add(TempCollection)
                TempCollection.Add("")    'add a throw-away.
                TagColumnWidth = IconColWidth * 3
            End If
            TempCollection.Add(cTag)
            TagColumnWidth += TagColumnWidths(cTag)
        Next
        ' Closes the last row with its two icon-slot cells.
        TempCollection.Add("")
        TempCollection.Add("")
        Return CollectionOfCollections
    End Function
    ''' <summary>
    ''' Gives each cell of each row a Left and Width inside WorkspaceWidth. Cell 1 is the 16-pixel
    ''' icon cell at 0; cells after the name column are packed leftwards from the right edge by tag
    ''' width; the name column takes what remains. At 400 pixels with two 16-pixel slots, reach 50
    ''' and damage 70: the slots sit at 384 and 368, reach at 318, damage at 248, and the name at 16
    ''' with width 232.
    ''' </summary>
    Private Sub SetFieldSizes(ByVal curField As DisplayFieldCompound)
        Dim curCell As DisplayFieldCompound.CellData
        Dim curItem As GCATrait = curField.Data
        Dim curRemainingSpace As Integer
        Dim curRemainingIndent As Integer
        Dim curRow As DisplayFieldCompound.RowData
        Dim curRowIndex As Integer
        Dim curSizeIndex As Integer

        For curRowIndex = 1 To curField.RowCount()
            curRemainingSpace = WorkspaceWidth
            curRemainingIndent = WorkspaceWidth
            curRow = curField.Row(curRowIndex)
            curCell = curRow.Cell(1)
            curCell.Width = 16
            curCell.Left = 0

            curRemainingSpace -= curCell.Width
            For curSizeIndex = curRow.CellCount To 2 Step -1
                If curSizeIndex <> NameCol Then
                    curCell = curRow.Cell(curSizeIndex)
                    curCell.Width = TagColumnWidths(curCell.Tag)
                    curRemainingIndent -= curCell.Width
                    curCell.Left = curRemainingIndent
                    curRemainingSpace -= curCell.Width
                End If
            Next
            ' A negative remainder is clamped to 0 so the name cell never gets a negative width.
            If curRemainingSpace < 0 Then curRemainingSpace = 0
            curCell = curRow.Cell(NameCol)
            curCell.Width = curRemainingSpace
            curCell.Left = curRow.Cell(1).Width + curRow.Cell(1).Left
            ' Mode entries are indented 16 pixels per depth to clear the tree lines; at depth 1
            ' the name cell starts at 32 and is 16 pixels narrower.
            If curField.IsComponent > 0 Then
                curCell.Left += 16 * curField.IsComponent
                curCell.Width -= 16 * curField.IsComponent
            End If
        Next


    End Sub

    ''' <summary>
    ''' Re-measures and re-lays out the existing entries without rebuilding them from the character:
    ''' column widths first, then each entry's cells, then the list contents, then the control's
    ''' size. SetTagColumnWidths must come before LayoutField, because cell widths and FullBoxHeader
    ''' come from it.
    ''' </summary>
    Private Sub ReconstructDisplay()
        ' Cleared here, and set again by the draw routine if a dirty entry gets painted.
        DrawnDirty = False

        lstBox.ItemHeight = LineHeight
        WorkspaceWidth = lstBox.ClientSize.Width

        ' While the list is hidden because there are no traits, or has no window yet, measurement is
        ' done on the title label instead: under Mono a list window made before its panel's (as
        ' CreateGraphics does) stays outside the box if the list is hidden when the panel shows.
        If lstBox.Visible = False OrElse Not lstBox.IsHandleCreated Then
            SetTagColumnWidths(lblCharacterItems)
        Else
            SetTagColumnWidths(lstBox)
        End If

        If MyChar Is Nothing Then
            AdjustLayout()
            Exit Sub
        End If

        Dim curField As DisplayFieldCompound
        For Each curField In Fields
            LayoutField(curField)
        Next

        UpdateCharList()
        AdjustLayout()
    End Sub

    ''' <summary>
    ''' Empties the entries and refills them from the character. With no character, it instead
    ''' clears notes and footnotes, repaints the header and resizes.
    ''' </summary>
    Private Sub RebuildItems()
        Fields.Clear()

        If MyChar Is Nothing Then
            FootNotes = New FootnoteManager
            NotesText = ""
            bblNotes.Text = NotesText
            UpdateHeader()
            AdjustLayout()
            Exit Sub
        End If
        CreateFields()

    End Sub

    ''' <summary>
    ''' Copies Fields into lstBox between BeginUpdate and EndUpdate, and records each entry's Top
    ''' and Bottom as a running total of heights.
    ''' </summary>
    Private Sub UpdateCharList()
        Dim myTop As Integer = 0
        Dim counter As Integer
        Dim structureChanged As Boolean = False
        Dim curField As DisplayFieldCompound
        Dim totalHeight As Integer = 0

        myTop = 0
        structureChanged = True

        lstBox.BeginUpdate()
        lstBox.Items.Clear()

        For counter = 0 To Fields.Count - 1
            curField = Fields(counter)
            curField.Top = myTop
            ' Each entry starts at LineHeight. MeasureCharacterListBoxField also writes Height,
            ' and Bottom and the running top are read after Add, so they use the height the entry
            ' has at that point.
            curField.Height = LineHeight
            lstBox.Items.Add(curField)
            curField.Bottom = curField.Top + curField.Height
            myTop = myTop + curField.Height
            ' A trait flagged IsAdding is selected and its flag cleared, so it appears selected
            ' only on the first rebuild after it was added. Selecting raises SelectedIndexChanged,
            ' which runs ShowCharacterInfo.
            If CType(Fields(counter).data, GCATrait).IsAdding Then
                lstBox.SetSelected(counter, True)
                CType(Fields(counter).data, GCATrait).IsAdding = False
            End If
        Next

        lstBox.EndUpdate()
    End Sub

    ''' <summary>
    ''' Measures sample strings in the current font on sender (the list or the title label) to get
    ''' LineHeight and a width for every column tag. It then rebuilds the box header, which depends
    ''' on those widths.
    ''' </summary>
    Private Sub SetTagColumnWidths(ByVal sender As Object)
        Dim LargestTripple As Integer = 16
        Dim LargestDouble As Integer = 0
        Dim LargestHundred As Integer = 0
        Dim LargestThree As Integer = 0
        Dim Largest16 As Integer = 0
        Dim Largest24 As Integer = 0
        Dim LargestNotes As Integer = 0

        Dim mysurface As Graphics = sender.CreateGraphics()
        defStringFormat = New StringFormat()
        defStringFormat.Alignment = StringAlignment.Near
        defStringFormat.LineAlignment = StringAlignment.Center
        defStringFormat.FormatFlags = StringFormatFlags.NoWrap
        Dim maxWidth As Integer = sender.width
        Dim textSize As SizeF

        textSize = mysurface.MeasureString("TjpQ pts", Me.Font, maxWidth, defStringFormat)
        ' maxHeight holds this sample's width and sizes the Reach, Level, Acc and Shots columns.
        ' The sample's height becomes LineHeight, never below 16.
        Dim maxHeight As Integer = Int(textSize.Width)

        LineHeight = textSize.Height
        If LineHeight < 16 Then LineHeight = 16

        textSize = mysurface.MeasureString("99.99", Me.Font, maxWidth, defStringFormat)
        Dim LargestQuad As Integer = Int(textSize.Width)

        ' LargestQuad, the width of a five-character number, sizes the narrow columns; Break gets
        ' twice that.
        LargestDouble = LargestQuad * 2

        textSize = mysurface.MeasureString("999", Me.Font, maxWidth, defStringFormat)
        LargestThree = Int(textSize.Width)
        textSize = mysurface.MeasureString("999 / 9999 (99)", Me.Font, maxWidth, defStringFormat)
        Dim LargestBig As Integer = Int(textSize.Width)
        textSize = mysurface.MeasureString("9999 / 9999", Me.Font, maxWidth, defStringFormat)
        LargestHundred = Int(textSize.Width)
        textSize = mysurface.MeasureString("[1,2,3]", Me.Font, maxWidth, defStringFormat)
        LargestNotes = Int(textSize.Width)
        mysurface.Dispose()

        ' The Mode column starts at the widest sample. With symbols on, it is widened so at least
        ' maxHeight remains for text after MaxSymbolsWidth, capped at the measuring control's
        ' width. Example: 90 wide, 48 of symbols, maxHeight 50: 90 - 48 = 42 is under 50, so the
        ' column becomes 98.
        Dim LargestHeader As Integer = LargestBig
        If ShowSymbols Then
            If LargestHeader - MaxSymbolsWidth < maxHeight Then LargestHeader = MaxSymbolsWidth + maxHeight
            If LargestHeader > maxWidth Then LargestHeader = maxWidth
        End If

        ' Every tag SetSubheads can produce must be listed here in lowercase, plus the empty tag
        ' for icon cells, because GetStackStructure and SetFieldSizes index the Dictionary
        ' directly.
        TagColumnWidths.Clear()
        TagColumnWidths.Add("", 16)
        TagColumnWidths.Add("Mode".ToLower, LargestHeader)
        TagColumnWidths.Add("Damage".ToLower, LargestHundred)
        TagColumnWidths.Add("Reach".ToLower, maxHeight)
        TagColumnWidths.Add("Level".ToLower, maxHeight)
        TagColumnWidths.Add("ST".ToLower, LargestQuad)
        TagColumnWidths.Add("Notes".ToLower, LargestNotes)
        TagColumnWidths.Add("Acc".ToLower, maxHeight)
        TagColumnWidths.Add("Range".ToLower, LargestHundred)
        TagColumnWidths.Add("RoF".ToLower, LargestQuad)
        TagColumnWidths.Add("Shots".ToLower, maxHeight)
        TagColumnWidths.Add("Bulk".ToLower, LargestQuad)
        TagColumnWidths.Add("Rcl".ToLower, LargestQuad)
        TagColumnWidths.Add("LC".ToLower, LargestQuad)
        TagColumnWidths.Add("Break".ToLower, LargestDouble)
        TagColumnWidths.Add("Malf".ToLower, LargestQuad)

        CreateHeaderField()
    End Sub

    ''' <summary>
    ''' Builds the caption row painted in the title label. If the columns need more than one stacked
    ''' row, the header just reads 'Attacks' and FullBoxHeader is cleared, so each entry carries its
    ''' own captions. Otherwise it holds one caption per column in the same token order LayoutField
    ''' uses, so SetFieldSizes places each caption exactly over its values.
    ''' </summary>
    Private Sub CreateHeaderField()
        Dim cellstructure As Collection
        Dim counter1 As Integer
        Dim counter As Integer
        cellstructure = GetStackStructure()
        HeaderField.ClearRows()
        HeaderField.NewRow()

        If cellstructure.Count > 1 Then
            FullBoxHeader = False
            HeaderField.AddValue("")
            HeaderField.AddValue("Attacks", "Mode")
            HeaderField.AddValue("")
            HeaderField.AddValue("")
        Else
            FullBoxHeader = True
            For counter1 = 1 To cellstructure.Count
                For Each cToken In cellstructure(counter1)
                    Select Case cToken
                        Case ""
                            HeaderField.AddValue("")
                        Case "mode"
                            HeaderField.AddValue("Mode", "Mode")
                        Case "damage"
                            HeaderField.AddValue("Damage", "Damage")
                        Case "reach"
                            HeaderField.AddValue("Reach", "Reach")
                        Case "level"
                            If WeaponType = AttackType.Melee Then
                                HeaderField.AddValue("Lvl (Pry)", "Level")
                            Else
                                HeaderField.AddValue("Lvl", "Level")
                            End If
                        Case "st"
                            HeaderField.AddValue("ST", "ST")
                        Case "notes"
                            HeaderField.AddValue("Notes", "Notes")
                        Case "acc"
                            HeaderField.AddValue("Acc", "Acc")
                        Case "range"
                            HeaderField.AddValue("Range", "Range")
                        Case "rof"
                            HeaderField.AddValue("RoF", "RoF")
                        Case "shots"
                            HeaderField.AddValue("Shots", "Shots")
                        Case "bulk"
                            HeaderField.AddValue("Bulk", "Bulk")
                        Case "rcl"
                            HeaderField.AddValue("Rcl", "Rcl")
                        Case "lc"
                            HeaderField.AddValue("LC", "LC")
                        Case "break"
                            HeaderField.AddValue("Break", "Break")
                        Case "malf"
                            HeaderField.AddValue("Malf", "Malf")
                    End Select
                Next
            Next
        End If

        SetFieldSizes(HeaderField)
    End Sub

    ''' <summary>
    ''' Fills CharSubHeads with the column captions for the attack type, sized exactly to the
    ''' entries written: a leading empty entry, the columns, Notes and two trailing empty entries.
    ''' Melee has 9 entries (10 with Break); ranged has 14, plus one each for LC and Malf.
    ''' GetStackStructure reads only indices 1 to UBound - 2, so the framing empties must stay.
    ''' </summary>
    Private Sub SetSubheads(ByVal WeaponType As AttackType)
        Dim Counter As Integer = 0
        Dim curstuff As Integer = 0
        Select Case WeaponType
            Case AttackType.Melee    'melee
                Counter = 8
                If ShowBreak Then Counter += 1
                ReDim CharSubHeads(Counter)
                curstuff = 0

                CharSubHeads(curstuff) = "" : curstuff += 1

                CharSubHeads(curstuff) = "Mode" : curstuff += 1

                CharSubHeads(curstuff) = "Damage" : curstuff += 1
                CharSubHeads(curstuff) = "Reach" : curstuff += 1
                CharSubHeads(curstuff) = "Level (Parry)" : curstuff += 1
                ' No increment here: the optional Break entry and Notes each advance the index
                ' before writing.
                CharSubHeads(curstuff) = "ST"

                If ShowBreak Then
                    curstuff += 1
                    CharSubHeads(curstuff) = "Break"
                End If

                curstuff += 1 : CharSubHeads(curstuff) = "Notes"
                curstuff += 1 : CharSubHeads(curstuff) = ""
                curstuff += 1 : CharSubHeads(curstuff) = ""
            Case Else    ' ranged
                Counter = 13
                If ShowLC Then Counter += 1
                If ShowMalf Then Counter += 1
                ReDim CharSubHeads(Counter)
                curstuff = 0
                CharSubHeads(curstuff) = "" : curstuff += 1
                CharSubHeads(curstuff) = "Mode" : curstuff += 1
                CharSubHeads(curstuff) = "Damage" : curstuff += 1
                CharSubHeads(curstuff) = "Acc" : curstuff += 1
                CharSubHeads(curstuff) = "Range" : curstuff += 1
                CharSubHeads(curstuff) = "RoF" : curstuff += 1
                CharSubHeads(curstuff) = "Shots" : curstuff += 1
                CharSubHeads(curstuff) = "Lvl" : curstuff += 1
                CharSubHeads(curstuff) = "ST" : curstuff += 1
                CharSubHeads(curstuff) = "Bulk" : curstuff += 1
                CharSubHeads(curstuff) = "Rcl"

                If ShowLC Then
                    curstuff += 1 : CharSubHeads(curstuff) = "LC"
                End If
                If ShowMalf Then
                    curstuff += 1 : CharSubHeads(curstuff) = "Malf"
                End If

                curstuff += 1 : CharSubHeads(curstuff) = "Notes"
                curstuff += 1 : CharSubHeads(curstuff) = ""
                curstuff += 1 : CharSubHeads(curstuff) = ""
        End Select
    End Sub

    ''' <summary>
    ''' Repaints the header right away through a Graphics from CreateGraphics instead of waiting for
    ''' a Paint event, and disposes that Graphics immediately afterwards.
    ''' </summary>
    Private Sub UpdateHeader()
        If ColorProfile Is Nothing Then Exit Sub
        btnOptions.Image = GetResourceImage("list_16a_gear")
        Dim grapix As Graphics = lblCharacterItems.CreateGraphics
        Dim rect As Rectangle = New Rectangle(lblCharacterItems.Location, lblCharacterItems.Size)
        Dim pewpew As PaintEventArgs = New PaintEventArgs(grapix, rect)
        DrawHeaderLabel(WeaponType, Title, LineHeight, ellipsisWidth, lblCharacterItems, pewpew, True)
        grapix.Dispose()
    End Sub

    ''' <summary>
    ''' Works out an entry's height from its cells' wrapped text. Each row is at least 16 pixels and
    ''' as tall as its tallest non-empty cell measured within that cell's width; the row heights are
    ''' then summed. Cell and row heights are stored on the entry for the draw routine.
    ''' </summary>
    Private Function MeasureCharacterListBoxField(ByVal ItemType As AttackType, ByVal curField As DisplayFieldCompound, ByVal sender As Object, ByVal e As System.Windows.Forms.MeasureItemEventArgs) As Integer
        Dim MyHeight As Integer = 0
        Dim TagPosition As Integer = 0
        Dim TagWidth As Integer = 0
        Dim TagValue As String = ""
        Dim IsParent As Boolean = False
        Dim IsChild As Boolean = False
        Dim IsFound As Boolean
        Dim IsParentBroken As Boolean = False
        Dim IsChildBroken As Boolean = False
        Dim ParentItem As GCATrait
        Dim TempHeight As Integer
        Dim BoundingSize As SizeF
        Dim curRow As Integer
        Dim curCell As Integer
        Dim curRowD As DisplayFieldCompound.RowData
        Dim CurCellD As DisplayFieldCompound.CellData
        Dim series As DisplayFieldCompound.CellData
        Dim Results As String
        Dim SerialDamageMode As Integer
        Dim DamageModeCounter As Integer
        Dim XtraCounter As Integer
        Dim curItem As GCATrait
        Dim sf As StringFormat = New StringFormat()
        Dim sf2 As StringFormat = New StringFormat()
        Dim TheGraphic As Graphics

        curItem = curField.Data

        sf.Alignment = StringAlignment.Near
        sf.LineAlignment = StringAlignment.Center
        sf.FormatFlags = StringFormatFlags.NoWrap

        sf2.Alignment = StringAlignment.Near
        sf2.LineAlignment = StringAlignment.Center
        sf2.FormatFlags = StringFormatFlags.NoWrap

        TheGraphic = e.Graphics

        ' Perform Layout Procedure; Determine Item Height
        MyHeight = 0

        For curRow = 1 To curField.RowCount
            curRowD = curField.Row(curRow)
            TempHeight = 16
            For curCell = 1 To curRowD.CellCount
                curRowD = curField.Row(curRow)
                CurCellD = curRowD.Cell(curCell)

                Select Case CurCellD.Tag.ToLower
                    Case "#name", "#mode"
                        sf.Alignment = StringAlignment.Near
                    Case Else
                        sf.Alignment = StringAlignment.Far
                End Select

                ' Get Current String Information
                Results = CurCellD.Value
                TagWidth = CurCellD.Width

                ' Calculate String Height
                If Not Results = "" Then

                    ' Leave room for the symbols the trait shows
                    If curField.ShowSymbols AndAlso curCell = NameCol Then
                        Dim myImage As Bitmap = Nothing
                        ' The name cell loses the total width of the trait's symbols, the same
                        ' amount the draw routine sets aside for them, so measured wrapping
                        ' matches drawn wrapping.
                        If curItem.SymbolNames.Count > 0 Then
                            With curItem.Owner
                                If .ShowCharacterTraitSymbols Then
                                    Dim curSymbolColX As Integer = TagWidth
                                    For XtraCounter = curItem.SymbolNames.Count To 1 Step -1

                                        If .Symbols.Contains(curItem.SymbolNames(XtraCounter)) Then
                                            Dim msSym3 As FlagSymbol
                                            msSym3 = .Symbols(curItem.SymbolNames(XtraCounter))
                                            If msSym3.Image Is Nothing Then Continue For
                                            Try
                                                myImage = msSym3.Image
                                            Catch e1 As Exception
                                                Exit For
                                            End Try
                                            curSymbolColX -= myImage.Width
                                        End If
                                    Next
                                    TagWidth = curSymbolColX
                                End If
                            End With
                        End If
                    End If

                    ' Measured with wrapping at the cell width, so a long name or notes value
                    ' makes its row taller.
                    BoundingSize = TheGraphic.MeasureString(Results, CType(sender.Font, System.Drawing.Font), TagWidth)
                    If BoundingSize.Height > TempHeight Then TempHeight = BoundingSize.Height
                    CurCellD.Height = BoundingSize.Height
                End If
            Next
            curRowD.Height = TempHeight
            MyHeight += TempHeight
        Next

        ' One pixel is added to entries taller than one line: rows of 16 and 30 give 46, stored as
        ' 47, while a single 16-pixel row stays 16.
        If MyHeight > 16 Then MyHeight += 1

        ' List box item heights can't go above 255 pixels.
        If MyHeight > 255 Then MyHeight = 255

        curField.Height = MyHeight
        MeasureCharacterListBoxField = MyHeight
    End Function

    ''' <summary>
    ''' Paints one entry: background and border from the colour profile, then each row's cells in
    ''' order with guides, symbols and either truncation or wrapping, then tree lines and flag icons
    ''' on top, then the focus rectangle.
    ''' </summary>
    Private Sub DrawCharacterListBoxField(ByVal curField As DisplayFieldCompound, ByVal ellipsisWidth As Integer, ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs, Optional ByVal UseWrapping As Boolean = False)
        Dim ItemLeftEdge As Integer
        Dim ItemTopEdge As Integer
        Dim TheItemWidth As Integer
        Dim TheItemHeight As Integer
        Dim IsSelected As Boolean
        Dim CellStart As Integer = 0
        Dim CellWidth As Integer = 0
        Dim CellHeight As Integer
        Dim CellContents As String = ""
        Dim ThePoint As Point
        Dim TheSize As SizeF
        Dim myImage As Bitmap = Nothing
        Dim TagValue As String = ""
        Dim sf As StringFormat = New StringFormat()
        Dim sf2 As StringFormat = New StringFormat()
        Dim TheGraphic As Graphics
        Dim curItem As GCATrait = curField.Data
        Dim cCell As Integer
        Dim IsHidden As Boolean
        Dim HiddenTranparency As Integer = UIConfig.HiddenItemTransparencyLevel
        Dim EntryIsParent As Boolean
        Dim MyBrush As Brush
        Dim MyFB As Brush
        Dim IconWidth As Integer = 16
        Dim TextWidth As Integer = 16
        Dim MyPen As Pen
        Dim BoundingRectangle As RectangleF
        Dim curSize As SizeF
        Dim curY As Integer
        Dim curX As Integer
        Dim BoundingTop As Integer
        Dim BoundingLeft As Integer
        Dim BoundingHeight As Integer
        Dim BoundingWidth As Integer
        Dim curRow As Integer
        Dim CellContents2 As String
        Dim BGColor As Color
        Dim SelectionBG As Brush
        Dim MySelectionBG As Brush = Brushes.Transparent

        With e.Bounds
            ItemLeftEdge = .Left
            ItemTopEdge = .Top
            TheItemWidth = .Width
            TheItemHeight = .Height
        End With

        CellWidth = 0
        TheGraphic = e.Graphics

        ' Hidden traits, and inactive traits when the owning character greys those out, get their
        ' text drawn at the configured transparency.
        IsHidden = False
        If curItem.TagItem("hide") = "yes" Then
            IsHidden = True
        End If
        If curItem.TagItem("inactive") <> "" Then
            If RootOwnerChar(curItem).GrayOutInactiveItems Then
                IsHidden = True
            End If
        End If

        EntryIsParent = False
        ' Traits with bonus list items use the bonus text colour.
        If curItem.BonusListItemsCount > 0 Then
            EntryIsParent = True
        End If

        sf.Alignment = StringAlignment.Near
        sf.LineAlignment = StringAlignment.Center

        ' Only the non-wrapping path sets NoWrap, so with wrapping on, text breaks across lines
        ' inside its cell.
        If UseWrapping Then
        Else
            sf.FormatFlags = StringFormatFlags.NoWrap
        End If

        sf2.Alignment = StringAlignment.Near
        sf2.LineAlignment = StringAlignment.Center
        sf2.FormatFlags = StringFormatFlags.NoWrap

        TheGraphic = e.Graphics
        e.DrawBackground()
        ' BGColor holds the text colour, which also colours the guides; MyBrush fills the entry's
        ' background.
        BGColor = MyColorProfile.TraitForeColor
        If EntryIsParent Then
            BGColor = MyColorProfile.BonusTraitForeColor
        End If

        MyBrush = New SolidBrush(MyColorProfile.TraitBackColor)
        MyPen = New Pen(MyColorProfile.TraitBorderColor)

        ' Colour priority: selection wins outright. Otherwise a highlight tag applies first, then
        ' alternate-row shading, and dirty colours override both when dirty marking is on.
        If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then

            BGColor = MyColorProfile.SelectedTraitForeColor
            MyBrush = New SolidBrush(MyColorProfile.SelectedTraitBackColor)
            MyPen = New Pen(MyColorProfile.SelectedTraitBorderColor)
        Else
            If curItem.TagItem("highlight") <> "" Then

                BGColor = MyColorProfile.HightlightedTraitForeColor
                If EntryIsParent Then
                    BGColor = MyColorProfile.BonusHightlightedTraitForeColor
                End If

                Dim ccToBeDrawn As Color
                ' 'yes' means yellow; any other value goes to GetColor. Either way, alpha 100 lets
                ' the background show through.
                Select Case curItem.TagItem("highlight").ToLower
                    Case "yes"
                        ccToBeDrawn = Color.FromName("yellow")
                        ccToBeDrawn = Color.FromArgb(100, ccToBeDrawn)
                    Case Else
                        ccToBeDrawn = GetColor(curItem.TagItem("highlight"))
                        ccToBeDrawn = Color.FromArgb(100, ccToBeDrawn)
                End Select
                MyBrush = New SolidBrush(ccToBeDrawn)
                MyPen = New Pen(Brushes.Transparent)

            ElseIf ShadeAltLines AndAlso (e.Index / 2) <> (e.Index \ 2) Then
                ' Odd indexes are shaded: for index 3, 3 / 2 = 1.5 differs from 3 \ 2 = 1.
                BGColor = MyColorProfile.AltTraitForeColor
                If EntryIsParent Then
                    BGColor = MyColorProfile.BonusTraitForeColor
                End If
                MyBrush = New SolidBrush(MyColorProfile.AltTraitBackColor)
                MyPen = New Pen(MyColorProfile.AltTraitBorderColor)
            End If


            If EngineConfig.ShowMeDirty AndAlso curItem.Dirty Then
                BGColor = MyColorProfile.DirtyTraitForeColor
                MyBrush = New SolidBrush(MyColorProfile.DirtyTraitBackColor)
                MyPen = New Pen(MyColorProfile.DirtyTraitBorderColor)
                ' Remembered so the next update redisplays and clears the dirty colours.
                DrawnDirty = True
            End If
        End If



        ThePoint = New Point(0, ItemTopEdge)
        TheSize = New SizeF(TheItemWidth, TheItemHeight)
        Dim BoundingRect As New RectangleF(ThePoint, TheSize)
        TheGraphic.FillRectangle(MyBrush, BoundingRect)
        ' The border is inset by the pen width so it stays inside the entry.
        TheGraphic.DrawRectangle(MyPen, ThePoint.X, ThePoint.Y, TheSize.Width - MyPen.Width, TheSize.Height - MyPen.Width)

        If IsHidden Then
            MyFB = New SolidBrush(Color.FromArgb(HiddenTranparency, BGColor))
        Else
            MyFB = New SolidBrush(BGColor)
        End If

        curY = ItemTopEdge
        For curRow = 1 To curField.RowCount()
            Dim currentCellRow As DisplayFieldCompound.CellData
            Dim cellRow As DisplayFieldCompound.RowData
            cellRow = curField.Row(curRow)
            CellHeight = cellRow.Height
            ' Rows use the height stored by the measure routine, never less than 16.
            If CellHeight < 16 Then CellHeight = 16
            For cCell = 1 To cellRow.CellCount()
                currentCellRow = cellRow.Cell(cCell)
              
                ' Name and mode cells are left-aligned; all other columns are right-aligned.
                Select Case currentCellRow.Tag.ToLower
                    Case "name", "mode"
                        sf.Alignment = StringAlignment.Near
                    Case Else
                        sf.Alignment = StringAlignment.Far
                End Select


                ' Center Text In Cell And Print Cell Contents
                CellContents = currentCellRow.Value
                CellWidth = currentCellRow.Width
                CellStart = currentCellRow.Left
                ' Dotted guides in the text colour go only on value cells with a tag; a box around
                ' the cell takes precedence over a line along its bottom edge.
                If GuideLines OrElse GuideBoxes Then
                    If Not cellRow.IsHeader AndAlso Not currentCellRow.Tag = "" Then
                        MyPen = New Pen(BGColor)
                        MyPen.DashStyle = Drawing2D.DashStyle.Dot
                        ThePoint = New Point(CellStart, curY + CellHeight)
                        TheSize = New SizeF(CellWidth, CellHeight)
                        If GuideBoxes Then
                            TheGraphic.DrawRectangle(MyPen, CellStart, curY, CellWidth, CellHeight)
                        ElseIf GuideLines Then
                            TheGraphic.DrawLine(MyPen, ThePoint.X, ThePoint.Y, ThePoint.X + CellWidth, ThePoint.Y)
                        End If
                    End If

                End If
                ' Symbols go only in the mode cell of value rows, right-aligned in the cell and
                ' centred vertically. The cell's text width then shrinks by their total width so
                ' the text stops before them.
                If Not cellRow.IsHeader AndAlso cCell = NameCol AndAlso currentCellRow.Tag = "Mode".ToLower Then

                    If curField.ShowSymbols Then
                        If curItem.SymbolNames.Count > 0 Then
                            With curItem.Owner
                                If .ShowCharacterTraitSymbols Then
                                    Dim curSymbolColX As Integer = CellWidth
                                    Dim Attribs As New Imaging.ImageAttributes
                                    Attribs.SetColorKey(Color.White, Color.White)
                                    Dim curYY As Integer = 0
                                    If CellHeight > 16 Then curYY = (CellHeight - 16) \ 2
                                    For counter As Integer = curItem.SymbolNames.Count To 1 Step -1

                                        If .Symbols.Contains(curItem.SymbolNames(counter)) Then
                                            Dim msSym3 As FlagSymbol

                                            msSym3 = .Symbols(curItem.SymbolNames(counter))
                                            If msSym3.Image Is Nothing Then Continue For
                                            Try
                                                myImage = msSym3.Image
                                            Catch e1 As Exception
                                                Exit For
                                            End Try
                                            curSymbolColX -= myImage.Width

                                            ThePoint = New Point(CellStart + curSymbolColX, curY + curYY)
                                            TheGraphic.DrawImage(myImage, New Rectangle(ThePoint.X, ThePoint.Y, myImage.Width, myImage.Height), 0, 0, myImage.Width, myImage.Height, GraphicsUnit.Pixel, Attribs)
                                        End If

                                    Next
                                    CellWidth = curSymbolColX
                                End If
                            End With
                        End If
                    End If
                End If
                ThePoint = New Point(CellStart, curY)
                TheSize = New SizeF(CellWidth, CellHeight)
                ' With wrapping, text is drawn into the whole cell and wraps inside it; otherwise
                ' it is cut short with '...' the same way as in the header.
                If UseWrapping Then
                Else
                    curSize = TheGraphic.MeasureString(CellContents, CType(sender.Font, System.Drawing.Font))
                    If curSize.Width > CellWidth Then
                        curSize = TheGraphic.MeasureString(CellContents, CType(sender.Font, System.Drawing.Font), CellWidth - ellipsisWidth, sf)
                        If CellWidth - ellipsisWidth < 1 Then
                            curSize.Width = 1
                        End If
                        TheSize = New SizeF(curSize.Width, CellHeight)
                        TheGraphic.DrawString("...", CType(sender.Font, System.Drawing.Font), MyFB, New RectangleF(New Point(CellStart + TheSize.Width, curY), New SizeF(ellipsisWidth, CellHeight)), sf2)
                    End If
                End If

                BoundingRect = New RectangleF(ThePoint, TheSize)
                ' Caption rows use a bold font two points smaller, created and disposed for each
                ' cell.
                If cellRow.IsHeader Then
                    Dim MyFont As Font = sender.font
                    MyFont = New Font(MyFont.FontFamily, MyFont.Size - 2, FontStyle.Bold)
                    TheGraphic.DrawString(CellContents, MyFont, MyFB, BoundingRect, sf)
                    MyFont.Dispose()
                Else
                    TheGraphic.DrawString(CellContents, CType(sender.Font, System.Drawing.Font), MyFB, BoundingRect, sf)
                End If
            Next
            ' Set Data Variables For Next Cell

            curY += CellHeight
        Next curRow

        ' Tree lines and flag icons are drawn last, so they sit above the cell text.
        DrawCharacterFlagIcons(curField, e)

        e.DrawFocusRectangle()


    End Sub

    ''' <summary>
    ''' Turns the list selection into SelectedItems with one entry per trait: selecting two mode
    ''' entries of the same trait keeps only the first. Traits with an IDKey of 0 are left out, and
    ''' TraitsSelected is raised only when something remains.
    ''' </summary>
    Public Sub ShowCharacterInfo()
        Dim curField As DisplayFieldCompound

        SelectedItems = New Collection
        ' Each selected list item is a DisplayFieldCompound, which leads back to its trait through
        ' Data.
        For Each curField In Me.lstBox.SelectedItems
            If curField.Data.IDKey = 0 Then Continue For
            If Not SelectedItems.Contains(curField.Data.CollectionKey) Then SelectedItems.Add(curField, curField.data.CollectionKey)
        Next
        If SelectedItems.Count > 0 Then RaiseEvent TraitsSelected(Me)

    End Sub

    ''' <summary>
    ''' The surface panel's background shows through its padding and so becomes the border colour.
    ''' The options button sits at the top right of pnlTop, using the same title background rule as
    ''' DrawHeaderLabel.
    ''' </summary>
    Public Sub SetBorder()
        pnlSurface.BackColor = ColorProfile.BorderColor
        ' The button is one line tall; AdjustLayout calls this after LineHeight has been
        ' re-measured, so it follows font changes.
        btnOptions.Size = New Size(16, LineHeight)
        btnOptions.Location = New Point(pnlTop.Width - 16, lblCharacterItems.Top)

        If ColorProfile.TitleBackColor = Color.Empty OrElse ColorProfile.TitleBackColor = Color.Transparent Then
            btnOptions.BackColor = ColorProfile.HeaderBackColor
        Else
            btnOptions.BackColor = ColorProfile.TitleBackColor
        End If

    End Sub

    ''' <summary>
    ''' Decides the least work needed after the character changed. A change in the Break, Malf or LC
    ''' setting stores the new value and rebuilds, one setting per call. A shown trait that stopped
    ''' qualifying or changed its qualifying mode count, or an unshown trait that now qualifies,
    ''' forces a full Rebuild. Otherwise dirty traits, or dirty colours left from the last paint,
    ''' lead only to a ReconstructDisplay.
    ''' </summary>
    Public Sub UpdateYourDirtyItems()
        Dim curItem As GCATrait
        Dim currentDirt As Boolean = False

        If Not MyChar Is Nothing Then
            ' The new value is stored before Rebuild because SetSubheads reads these fields.
            If ShowBreak <> MyChar.Settings.ShowBreak Then
                ShowBreak = MyChar.Settings.ShowBreak
                Rebuild()
                Exit Sub
            End If
            If ShowMalf <> MyChar.Settings.ShowMalf Then
                ShowMalf = MyChar.Settings.ShowMalf
                Rebuild()
                Exit Sub
            End If
            If ShowLC <> MyChar.Settings.ShowLC Then
                ShowLC = MyChar.Settings.ShowLC
                Rebuild()
                Exit Sub
            End If
        End If

        If MyChar Is Nothing Then Exit Sub
        ' Each branch that finds a difference rebuilds and stops scanning.
        For Each curItem In MyChar.Items
            If MyActiveTraitKeys.Contains(curItem.CollectionKey) Then
                If ValidTrait(curItem) Then
                    Dim compareCount As Integer
                    Select Case WeaponType
                        Case AttackType.Melee
                            compareCount = curItem.DamageModeTagItemCount("charreach")
                        Case Else
                            compareCount = curItem.DamageModeTagItemCount("charrangemax")
                    End Select
                    ' A shown trait with no recorded mode count is treated as changed.
                    If KnownModeCounts.Contains(curItem.CollectionKey) Then
                        If compareCount <> KnownModeCounts(curItem.CollectionKey) Then
                            Rebuild()
                            Exit For
                        End If
                    Else
                        Rebuild()
                        Exit For
                    End If
                    If curItem.Dirty Then currentDirt = True
                Else
                    Rebuild()
                    Exit For
                End If
            Else
                If ValidTrait(curItem) Then
                    Rebuild()
                    Exit For
                End If
            End If
        Next

        ' Redisplays when a shown trait is dirty, or when the last paint used dirty colours that
        ' now need clearing.
        If currentDirt Then
            ReconstructDisplay()
        Else
            If DrawnDirty Then ReconstructDisplay()
        End If

    End Sub

#Region " IUnifiedViewBox Functions "

    Public Function PluginName() As String Implements Interfaces.IUnifiedViewBox.PluginName
        Return "Attack Modes Box"
    End Function

    Public Function PluginDescription() As String Implements Interfaces.IUnifiedViewBox.PluginDescription
        Return "Provides information about available attacks."
    End Function

    Public Function PluginVersion() As String Implements Interfaces.IUnifiedViewBox.PluginVersion
        Return "1.0"
    End Function

    Public Property InstanceKey As String Implements Interfaces.IUnifiedViewBox.InstanceKey

    ''' <summary>
    ''' Setting the character resets the selection, copies the Break, Malf and LC settings (all off
    ''' when there is no character) and rebuilds everything.
    ''' </summary>
    Public Property Character() As GCACharacter Implements Interfaces.IUnifiedViewBox.Character
        Get
            Return MyChar
        End Get
        Set(ByVal value As GCACharacter)
            MyChar = value
            SelectedItems = New Collection
            If MyChar Is Nothing Then
                ShowBreak = False
                ShowMalf = False
                ShowLC = False
            Else
                ShowBreak = MyChar.Settings.ShowBreak
                ShowMalf = MyChar.Settings.ShowMalf
                ShowLC = MyChar.Settings.ShowLC
            End If
            Me.Rebuild()
        End Set
    End Property
    ''' <summary>
    ''' Always reports Active; assignments are ignored.
    ''' </summary>
    Public Property TraitType() As TraitTypes Implements Interfaces.IUnifiedViewBox.TraitType
        Get
            Return TraitTypes.Active
        End Get
        Set(ByVal value As TraitTypes)
        End Set
    End Property

    ''' <summary>
    ''' The width becomes the surface panel's padding, which SetBorder colours as the border.
    ''' </summary>
    Public Property BorderWidth() As Integer Implements Interfaces.IUnifiedViewBox.BorderWidth
        Get
            Return MyBorderWidth
        End Get
        Set(ByVal value As Integer)
            MyBorderWidth = value
            pnlSurface.Padding = New Padding(MyBorderWidth)
        End Set
    End Property

    ''' <summary>
    ''' A span of 2 means double width; any other value means single width. Setting the span here
    ''' raises no SpanChange.
    ''' </summary>
    Public Property ColumnSpan() As Integer Implements Interfaces.IUnifiedViewBox.ColumnSpan
        Get
            If Me.DoubleWidth Then Return 2
            Return 1

        End Get
        Set(ByVal value As Integer)
            If value = 2 Then
                DoubleWidth = True
            Else
                DoubleWidth = False
            End If
        End Set
    End Property

    Public Sub UpgradeOptions(ByVal Options As SheetOptionsManager) Implements Interfaces.IUnifiedViewBox.UpgradeOptions
        'I don't need this, but the method is required of the interface.
    End Sub

    ''' <summary>
    ''' Registers this box's options. SetOptions reads options by these same names, so the two must
    ''' stay in step. ShowShieldBlockParry is added only for a melee box, and SetOptions reads it
    ''' only for one, so WeaponType must be settled before both calls.
    ''' </summary>
    Public Sub CreateOptions(ByVal Options As SheetOptionsManager) Implements Interfaces.IUnifiedViewBox.CreateOptions
        Dim SO_BoxDescription As SheetOption
        Dim SO_MiscHeaderDescription As SheetOption
        Dim SOD_MainDisplay As SheetOptionDisplayFormat
        Dim SOD_SwitcherDisplay As SheetOptionDisplayFormat
        Dim WasSuccessful As Boolean

        SOD_MainDisplay = New SheetOptionDisplayFormat
        With SOD_MainDisplay
            .BackColor = Color.Gold
            .ForeColor = Color.Black
            .BoxDescriptionForeColor = Color.Black
            .BoxDescriptionBackColor = Color.LightGoldenrodYellow
        End With
        SOD_SwitcherDisplay = New SheetOptionDisplayFormat
        With SOD_SwitcherDisplay
            .ForeColor = Color.White
            .BackColor = Color.Gray
            .BoxDescriptionForeColor = Color.Black
            .BoxDescriptionBackColor = Color.LightGray
        End With

        SO_BoxDescription = New SheetOption
        With SO_BoxDescription
            .Name = "Box_Description"
            .Type = OptionType.StaticText
            .Value = PluginName() & " " & PluginVersion()
            .UserPrompt = PluginDescription()
            .DisplayFormat = SOD_MainDisplay
        End With
        WasSuccessful = Options.AddOption(SO_BoxDescription)

        'Misc header
        SO_MiscHeaderDescription = New SheetOption
        With SO_MiscHeaderDescription
            .Name = "Box_Misc"
            .Type = OptionType.StaticText
            .Value = "Miscellaneous Options"
            .DisplayFormat = SOD_SwitcherDisplay
        End With
        WasSuccessful = Options.AddOption(SO_MiscHeaderDescription)

        'Misc
        Dim SO_EquipmentColor As New SheetOption
        With SO_EquipmentColor
            .Name = "EquipmentColor"
            .Type = OptionType.Boolean
            .UserPrompt = "Would you prefer to use the Equipment colors for this box?"
            .DefaultValue = False
        End With
        WasSuccessful = Options.AddOption(SO_EquipmentColor)

        Dim SO_ShadeAlts As New SheetOption
        With SO_ShadeAlts
            .Name = "ShadeAlts"
            .Type = OptionType.Boolean
            .UserPrompt = "Would you like to shade alternate rows?"
            .DefaultValue = True
        End With
        WasSuccessful = Options.AddOption(SO_ShadeAlts)

        Dim SO_Guidelines As New SheetOption
        With SO_Guidelines
            .Name = "Guidelines"
            .Type = OptionType.Boolean
            .UserPrompt = "Would you like to have dotted lines drawn between rows?"
            .DefaultValue = True
        End With
        WasSuccessful = Options.AddOption(SO_Guidelines)


        Dim SO_GuideBoxes As New SheetOption
        With SO_GuideBoxes
            .Name = "GuideBoxes"
            .Type = OptionType.Boolean
            .UserPrompt = "Would you like to have dotted lines around each data cell? (If yes, this supersedes the lines option above.)"
            .DefaultValue = False
        End With
        WasSuccessful = Options.AddOption(SO_GuideBoxes)

        'Symbols Toggle
        Dim SO_ShowSymbols As New SheetOption
        With SO_ShowSymbols
            .Name = "ShowSymbols"
            .Type = OptionType.Boolean
            .UserPrompt = "Would you like to show the symbol icons when the item has them?"
            .DefaultValue = False
        End With
        WasSuccessful = Options.AddOption(SO_ShowSymbols)

        If Me.WeaponType = AttackType.Melee Then
            Dim SO_ShowShieldBlockAsParry As New SheetOption
            With SO_ShowShieldBlockAsParry
                .Name = "ShowShieldBlockParry"
                .Type = OptionType.Boolean
                .UserPrompt = "When printing the 'Lvl (Pry)' column, show the block score for a shield in the 'Pry' slot? (Shields usually show 'No' instead of a level, since they do not parry.)"
                .DefaultValue = True
            End With
            WasSuccessful = Options.AddOption(SO_ShowShieldBlockAsParry)
        End If

    End Sub

    ''' <summary>
    ''' Applies option values. A new EquipmentColor value swaps the colour profile at once; shading
    ''' and guide settings are only stored for the next paint. A change in ShowSymbols or the shield
    ''' option triggers a rebuild, because it changes column widths or cell text.
    ''' </summary>
    Public Sub SetOptions(ByVal Options As SheetOptionsManager) Implements Interfaces.IUnifiedViewBox.SetOptions
        Dim Rebuilt As Boolean = False

        MyOptions = Options
        ' An unchanged value falls through the empty branch.
        If MyOptions.SheetOption("EquipmentColor").Value = MyUseEquipmentColors Then
        Else
            MyUseEquipmentColors = CType(MyOptions.SheetOption("EquipmentColor").Value, Boolean)
            RefreshColors()
        End If


        ShadeAltLines = CType(MyOptions.SheetOption("ShadeAlts").Value, Boolean)
        GuideLines = CType(MyOptions.SheetOption("Guidelines").Value, Boolean)
        GuideBoxes = CType(MyOptions.SheetOption("GuideBoxes").Value, Boolean)

        If ShowSymbols <> MyOptions.SheetOption("ShowSymbols").Value Then
            ShowSymbols = CType(MyOptions.SheetOption("ShowSymbols").Value, Boolean)
            Rebuilt = True
        End If

        If Me.WeaponType = AttackType.Melee Then
            If Me.ShowShieldBlockAsParry <> MyOptions.SheetOption("ShowShieldBlockParry").Value Then
                Me.ShowShieldBlockAsParry = CType(MyOptions.SheetOption("ShowShieldBlockParry").Value, Boolean)
                Rebuilt = True
            End If
        End If


        ' One Rebuild covers both kinds of change.
        If Rebuilt Then Rebuild()

    End Sub

    ''' <summary>
    ''' Does nothing when nothing is selected; SelectedItems must already have been created.
    ''' </summary>
    Public Sub ClearSelection() Implements Interfaces.IUnifiedViewBox.ClearSelection
        If Not SelectedItems.Count > 0 Then Exit Sub
        lstBox.ClearSelected()
        SelectedItems.Clear()
        lstBox.Invalidate()
    End Sub

    ''' <summary>
    ''' Returns Nothing, not an empty collection, when nothing is selected.
    ''' </summary>
    Public Function GetSelectedTraits() As SortedTraitCollection Implements Interfaces.IUnifiedViewBox.GetSelectedTraits
        Dim SelectedTraits As SortedTraitCollection = Nothing
        Dim curField As DisplayFieldCompound
        If SelectedItems.Count > 0 Then
            SelectedTraits = New SortedTraitCollection
            For Each curField In SelectedItems
                SelectedTraits.Add(curField.Data)
            Next
        End If
        Return SelectedTraits
    End Function

    ''' <summary>
    ''' Startup modes are the AttackType values as text; StartupMode and StartupModeValue accept
    ''' those strings back.
    ''' </summary>
    Public Function StartupModes() As String() Implements Interfaces.IUnifiedViewBox.StartupModes
        Dim thing(1) As String
        thing(0) = AttackType.Melee & ""
        thing(1) = AttackType.Ranged & ""
        Return thing
    End Function

    ''' <summary>
    ''' Only the melee string selects melee; any other value selects ranged. Going through ItemType
    ''' also sets the title.
    ''' </summary>
    Public Sub StartupMode(ByVal value As String) Implements Interfaces.IUnifiedViewBox.StartupMode
        Select Case value
            Case AttackType.Melee & ""
                ItemType = AttackType.Melee
            Case Else
                ItemType = AttackType.Ranged
        End Select

    End Sub

    ''' <summary>
    ''' The string is converted to AttackType implicitly, so it must be numeric text like the values
    ''' StartupModes returns.
    ''' </summary>
    Public Function StartupModeValue(ByVal value As String) As String Implements Interfaces.IUnifiedViewBox.StartupModeValue
        Dim SelectedMode As AttackType = value
        Select Case SelectedMode
            Case AttackType.Melee
                Return "Melee Attacks"
            Case Else
                Return "Ranged Attacks"
        End Select

    End Function

    Public Sub RebuildDisplay() Implements Interfaces.IUnifiedViewBox.RebuildDisplay
        Me.Rebuild()
    End Sub

    ''' <summary>
    ''' Refreshing and dirty updates share one check for whether a rebuild is needed.
    ''' </summary>
    Public Sub RefreshDisplay() Implements Interfaces.IUnifiedViewBox.RefreshDisplay
        UpdateYourDirtyItems()
    End Sub

    Public Sub UpdateDirtyItems() Implements Interfaces.IUnifiedViewBox.UpdateDirtyItems
        UpdateYourDirtyItems()
    End Sub

    Public Sub UpdateChangedLists() Implements Interfaces.IUnifiedViewBox.UpdateChangedLists
        Me.Rebuild()
    End Sub

    ''' <summary>
    ''' Equipment colours come from the weapon trait profile; otherwise the shared profile for other
    ''' traits is used.
    ''' </summary>
    Public Sub RefreshColors() Implements Interfaces.IUnifiedViewBox.RefreshColors
        If MyUseEquipmentColors Then
            MyColorProfile = EngineConfig.SystemBoxColors.CharacterTraitColors(CType(TraitTypes.Weapon, Integer))
        Else
            MyColorProfile = EngineConfig.SystemBoxColors.CharacterOtherTraitColors
        End If

        SetBorder()
        Me.Invalidate(True)
    End Sub

    Private _Title As String = "Melee Attacks"
    Public Property Title() As String
        Get
            Return _Title
        End Get
        Set(ByVal value As String)
            _Title = value
        End Set
    End Property

    Private _ShadeAltLines As Boolean = True
    ''' <summary>
    ''' Read by the draw routine for every entry; a change shows on the next paint.
    ''' </summary>
    Public Property ShadeAltLines() As Boolean
        Get
            Return _ShadeAltLines
        End Get
        Set(ByVal value As Boolean)
            _ShadeAltLines = value
        End Set
    End Property

    Private _SubduedTitle As Boolean = False
    ''' <summary>
    ''' When set, the title uses the control's own font instead of a larger bold one, both when
    ''' drawing and when sizing pnlTop.
    ''' </summary>
    Public Property SubduedTitle() As Boolean
        Get
            Return _SubduedTitle
        End Get
        Set(ByVal value As Boolean)
            _SubduedTitle = value
        End Set
    End Property

    ''' <summary>
    ''' Any value other than Ranged selects melee. Setting it resets the colour profile to the
    ''' other-trait colours whatever EquipmentColor says, and it does not rebuild, so Rebuild must
    ''' follow for the columns to change.
    ''' </summary>
    Public Property ItemType() As Integer
        Get
            Return WeaponType
        End Get
        Set(ByVal value As Integer)
            Select Case value
                Case AttackType.Ranged
                    WeaponType = AttackType.Ranged
                    Me.Title = "Ranged Attacks"
                Case Else
                    WeaponType = AttackType.Melee
                    Me.Title = "Melee Attacks"
            End Select

            MyColorProfile = EngineConfig.SystemBoxColors.CharacterOtherTraitColors
            SetBorder()
        End Set
    End Property

    ''' <summary>
    ''' Starts at double width; ColumnSpan reports 2 while it is set.
    ''' </summary>
    Private _DoubleWidth As Boolean = True
    Public Property DoubleWidth() As Boolean
        Get
            Return _DoubleWidth
        End Get
        Set(ByVal value As Boolean)
            _DoubleWidth = value
        End Set
    End Property

    Public ReadOnly Property ColorProfile() As BoxSettingsTraits
        Get
            Return MyColorProfile
        End Get
    End Property

    Public Property ShowGearMenu() As Boolean
        Get
            Return btnOptions.Visible
        End Get
        Set(ByVal value As Boolean)
            btnOptions.Visible = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Flips the width and tells the host the new column count through SpanChange.
    ''' </summary>
    Private Sub DoubleWidthToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DoubleWidthToolStripMenuItem.Click
        If DoubleWidth Then
            DoubleWidth = False
            RaiseEvent SpanChange(1, Me)
        Else
            DoubleWidth = True
            RaiseEvent SpanChange(2, Me)
        End If
    End Sub

    ''' <summary>
    ''' A tick image marks the double-width item while it is on.
    ''' </summary>
    Private Sub ContextMenuStrip1_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip1.Opening
        If DoubleWidth Then
            DoubleWidthToolStripMenuItem.Image = GetResourceImage("alpha_24_tick")
        Else
            DoubleWidthToolStripMenuItem.Image = Nothing
        End If
    End Sub

    Private Sub OptionsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptionsToolStripMenuItem.Click
        RaiseEvent ShowOptions(Me)
    End Sub

    ''' <summary>
    ''' A new size re-measures and re-lays out everything, because column stacking depends on the
    ''' width.
    ''' </summary>
    Private Sub BoxAttackModes_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        ReconstructDisplay()
    End Sub

    ''' <summary>
    ''' A font change alters every measured width and the line height.
    ''' </summary>
    Private Sub lstBox_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstBox.FontChanged
        ReconstructDisplay()
    End Sub

    ''' <summary>
    ''' Editing starts only when a selection exists.
    ''' </summary>
    Private Sub lstBox_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstBox.DoubleClick
        If SelectedItems.Count > 0 Then
            Dim curField As DisplayFieldCompound = SelectedItems(1)


            Plugin_EditTraits()
        End If

    End Sub

    Private Sub lstBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles lstBox.KeyPress
        ' Enter edits the selection; marking the key handled stops the list from processing it
        ' further.
        If e.KeyChar = Chr(13) Then
            e.Handled = True
            Plugin_EditTraits()
        End If
    End Sub

    ''' <summary>
    ''' Gives each entry its measured height and stores the resulting size on the entry. An index
    ''' outside the list, or no character, leaves the default height.
    ''' </summary>
    Private Sub lstBox_MeasureItem(ByVal sender As Object, ByVal e As System.Windows.Forms.MeasureItemEventArgs) Handles lstBox.MeasureItem
        ' Only Do This If Item Index Is Valid

        If e.Index < 0 Then Exit Sub
        If e.Index >= lstBox.Items.Count Then Exit Sub
        If MyChar Is Nothing Then Exit Sub


        ' Create Objects
        Dim objField As DisplayFieldCompound
        objField = CType(lstBox.Items(e.Index), DisplayFieldCompound)

        ' Measure The Item
        e.ItemHeight = MeasureCharacterListBoxField(WeaponType, objField, sender, e)
        objField.Size = New Size(e.ItemWidth, e.ItemHeight)

    End Sub

    Private Sub lstBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstBox.SelectedIndexChanged
        ShowCharacterInfo()
    End Sub

    Private Sub lstBox_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstBox.SizeChanged

    End Sub

    Private Sub lstBox_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles lstBox.DrawItem
        If e.Index < 0 Then Exit Sub
        If MyChar Is Nothing Then Exit Sub

        Dim channelRow As DisplayFieldCompound

        channelRow = CType(lstBox.Items(e.Index), DisplayFieldCompound)
        ' Text wraps whenever the list is in variable-height mode, the same condition Rebuild uses
        ' to pick DrawMode.
        DrawCharacterListBoxField(channelRow, ellipsisWidth, sender, e, StackedMode Or UIConfig.AllowMultiLineTraitDisplay)

    End Sub

    ''' <summary>
    ''' Paints the empty-state label: the text shifted right by one icon column, and a disabled
    ''' cross icon at IconColLeft, centred vertically.
    ''' </summary>
    Private Sub lblNothing_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles lblNothing.Paint
        Dim sf As New StringFormat()
        Dim myImage As Bitmap = Nothing
        Dim ItemLeftEdge, ItemTopEdge, TheItemWidth, TheItemHeight As Integer
        Dim ThePoint As Point
        Dim theSize As Size
        Dim myBrush As Brush
        Dim TheGraphic As Graphics
        Dim IconWidth As Integer
        Dim XLoc As Integer
        Dim BoundingRect As RectangleF
        Dim StringWidth As Integer
        Dim LabelText As String
        With lblNothing.ClientRectangle
            ItemLeftEdge = .X
            ItemTopEdge = .Y
            TheItemWidth = .Width
            TheItemHeight = .Height
        End With

        LabelText = lblNothing.Text

        sf.Alignment = StringAlignment.Near
        sf.LineAlignment = StringAlignment.Center
        sf.FormatFlags = StringFormatFlags.NoWrap

        ' A default profile is created when none exists, so the label can still paint.
        If MyColorProfile Is Nothing Then MyColorProfile = New BoxSettingsTraits

        ' Fill Background
        TheGraphic = e.Graphics
        TheGraphic.Clear(ColorProfile.BackColor)    'default label shows.

        myBrush = New SolidBrush(ColorProfile.ForeColor)

        ThePoint = New Point(ItemLeftEdge + IconColWidth, ItemTopEdge)
        theSize = New Size(TheItemWidth - IconColWidth, TheItemHeight)
        BoundingRect = New RectangleF(ThePoint, theSize)
        TheGraphic.DrawString(LabelText, sender.font, myBrush, BoundingRect, sf)

        Dim PointY As Integer
        PointY = 0
        If TheItemHeight > 16 Then PointY = (TheItemHeight - 16) \ 2

        ThePoint = New Point(IconColLeft, ItemTopEdge + PointY)

        'Build an image attributes object to reset key color
        Dim Attribs As New Imaging.ImageAttributes
        Attribs.SetColorKey(Color.White, Color.White)

        myImage = GetResourceImage("alpha_16_cross_disabled")
        TheGraphic.DrawImage(myImage, New Rectangle(ThePoint.X, ThePoint.Y, myImage.Width, myImage.Height), 0, 0, myImage.Width, myImage.Height, GraphicsUnit.Pixel, Attribs)

    End Sub

    Private Sub lblCharacterItems_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles lblCharacterItems.Paint
        'Draws the title and the subheader.
        DrawHeaderLabel(WeaponType, Title, LineHeight, ellipsisWidth, lblCharacterItems, e, True)
    End Sub

    Private Sub btnOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOptions.Click
        ' Opens the options menu directly below the gear button.
        Dim ThePoint As Point = PointToScreen(btnOptions.Location)
        ContextMenuStrip1.Show(ThePoint.X, ThePoint.Y + btnOptions.Height)

    End Sub

    ''' <summary>
    ''' Full rebuild, in the order each step depends on. DrawMode is set first, then a fresh
    ''' selection, then SetSubheads (its columns feed GetStackStructure). RebuildItems follows (its
    ''' entries and MaxSymbolsWidth feed SetTagColumnWidths), and ReconstructDisplay finishes with
    ''' widths, layout and size.
    ''' </summary>
    Public Sub Rebuild()
        If StackedMode OrElse UIConfig.AllowMultiLineTraitDisplay Then
            lstBox.DrawMode = DrawMode.OwnerDrawVariable
        Else
            lstBox.DrawMode = DrawMode.OwnerDrawFixed
        End If
        SelectedItems = New Collection
        SetSubheads(WeaponType)
        RebuildItems()
        ReconstructDisplay()
        Me.Invalidate()
    End Sub
End Class
