' Owner-draw and measure-item helpers for Windows Forms list boxes that show character data taken
' from a RefField's Data object. DrawCharacterModifierListBoxField paints one modifier row in
' several steps. It chooses a background by state, draws the tier, name and value columns, and
' cuts any text that is too wide with an ellipsis. When the modifier has mods, it also draws a
' tools icon and redraws the tier over it. The two Measure functions fill each column's text, then
' measure each column at the width left after indent, component and symbol reductions. They return
' the tallest wrapped height, never below 16 and never above 255. ColLefts and ColWidths use the
' same indexes as the column values, and their upper bound sets the column count.
Imports System.Drawing.Drawing2D
Imports GCA5.modGlobals
Imports GCA5Engine
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography

Partial Public Module modFuncs
    ''' <summary>
    ''' Paints one modifier row during a DrawItem event. ColLefts and ColWidths give each column's x
    ''' position and width, indexed from 0. Their upper bound must be at least 2, because tier, name
    ''' and value are written to slots 0 to 2. ellipsisWidth is the room kept for the "..." marker
    ''' when text is cut. sender must expose a Font property, which is read late-bound.
    ''' </summary>
    Public Sub DrawCharacterModifierListBoxField(ByVal curField As GCA5Engine.RefField, _
                                                 ByVal ColLefts() As Integer, _
                                                 ByVal ColWidths() As Integer, _
                                                 ByVal ellipsisWidth As Integer, _
                                                 ByVal ColorProfile As GCA5Engine.BoxSettingsTraits, _
                                                 ByVal sender As Object, _
                                                 ByVal e As System.Windows.Forms.DrawItemEventArgs)

        Dim drawX As Integer = e.Bounds.Left
        Dim drawY As Integer = e.Bounds.Top
        Dim drawW As Integer = e.Bounds.Width
        Dim drawH As Integer = e.Bounds.Height

        Dim DisplayX As Integer = 0
        Dim DisplayWidth As Integer = 0
        Dim DisplayText As String = ""

        Dim sfHorz As StringFormat = New StringFormat
        Dim sfWrap As StringFormat = New StringFormat
        ' This is the upper bound, not the length: ColLefts(0 To 3) gives 3, and four columns are
        ' drawn.
        Dim ColumnCount As Integer = UBound(ColLefts)
        Dim ModsBit As Bitmap = Nothing

        Dim g As Graphics
        Dim ItemPTW As SizeF

        Dim curMod As GCAModifier
        ' Data must hold a GCAModifier; the assignment converts it and fails for any other type.
        curMod = curField.Data

        sfHorz.Alignment = StringAlignment.Near
        sfHorz.LineAlignment = StringAlignment.Center
        sfHorz.FormatFlags = StringFormatFlags.NoWrap

        sfWrap.Alignment = StringAlignment.Near
        sfWrap.LineAlignment = StringAlignment.Center
        sfWrap.FormatFlags = StringFormatFlags.NoWrap

        g = e.Graphics
        e.DrawBackground()

        Dim traitForeBrush As Brush = New SolidBrush(ColorProfile.TraitForeColor)
        Dim traitBackBrush As Brush = New SolidBrush(ColorProfile.TraitBackColor)
        Dim traitBorderPen As Pen = New Pen(ColorProfile.TraitBorderColor)

        ' The row box starts at x 0 rather than e.Bounds.Left, so fills and borders span from the
        ' control's left edge.
        Dim BoxLocation As Point = New Point(0, drawY)
        Dim BoxSize As SizeF = New SizeF(drawW, drawH)

        ' The background is chosen in priority order: selection first, then a highlight tag, then
        ' alternate colors for odd rows, and otherwise the normal trait colors.
        If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
            'highlight selected trait
            traitForeBrush.Dispose() : traitBackBrush.Dispose() : traitBorderPen.Dispose()
            traitForeBrush = New SolidBrush(ColorProfile.SelectedTraitForeColor)
            traitBackBrush = New SolidBrush(ColorProfile.SelectedTraitBackColor)
            traitBorderPen = New Pen(ColorProfile.SelectedTraitBorderColor)

            g.FillRectangle(traitBackBrush, New RectangleF(BoxLocation, BoxSize))
            ' Width and height are shrunk by the pen width so the right and bottom edges fall
            ' inside the item bounds, where they are neither clipped nor painted over by the next
            ' row.
            g.DrawRectangle(traitBorderPen, BoxLocation.X, BoxLocation.Y, BoxSize.Width - traitBorderPen.Width, BoxSize.Height - traitBorderPen.Width)
        Else
            ' A highlight tag names a color, and "yes" means yellow. Only the back brush and pen
            ' are replaced, so text keeps the normal trait fore color, and this branch draws no
            ' border.
            If curMod.TagItem("highlight") <> "" Then
                Dim highlightColor As Color
                traitBackBrush.Dispose() : traitBorderPen.Dispose()
                Select Case curMod.TagItem("highlight").ToLower
                    Case "yes"
                        highlightColor = Color.FromName("yellow")
                        ' An alpha of 100 out of 255 makes the highlight translucent over the
                        ' background already painted.
                        highlightColor = Color.FromArgb(100, highlightColor)
                        traitBackBrush = New SolidBrush(highlightColor)
                        traitBorderPen = New Pen(traitBackBrush)
                    Case Else
                        highlightColor = Color.FromName(curMod.TagItem("highlight"))
                        highlightColor = Color.FromArgb(100, highlightColor)
                        traitBackBrush = New SolidBrush(highlightColor)
                        traitBorderPen = New Pen(traitBackBrush)
                End Select

                g.FillRectangle(traitBackBrush, New RectangleF(BoxLocation, BoxSize))
            Else
                ' Compares floating and integer division to find odd indexes. For index 3, 3 / 2
                ' is 1.5 while 3 \ 2 is 1, so the row gets the alternate colors. For index 4 both
                ' give 2.
                If e.Index / 2 <> e.Index \ 2 Then
                    traitForeBrush.Dispose() : traitBackBrush.Dispose() : traitBorderPen.Dispose()
                    traitForeBrush = New SolidBrush(ColorProfile.AltTraitForeColor)
                    traitBackBrush = New SolidBrush(ColorProfile.AltTraitBackColor)
                    traitBorderPen = New Pen(ColorProfile.AltTraitBorderColor)
                End If
                g.FillRectangle(traitBackBrush, New RectangleF(BoxLocation, BoxSize))
                g.DrawRectangle(traitBorderPen, BoxLocation.X, BoxLocation.Y, BoxSize.Width - traitBorderPen.Width, BoxSize.Height - traitBorderPen.Width)
            End If
        End If

        ' Slots above 2 stay Nothing, so any extra columns draw no text.
        Dim ColValues(ColumnCount) As String
        ColValues(0) = curMod.TagItem("tier")
        ' An empty tier also skips the tier overlay that is drawn on the mods icon further down.
        If ColValues(0) = "0" Then ColValues(0) = ""
        ColValues(1) = curMod.DisplayName
        ColValues(2) = curMod.TagItem("value")

        For x As Integer = 0 To ColumnCount
            ' The tier and name columns are left-aligned; the value column and any later columns
            ' are right-aligned.
            Select Case x
                Case 0, 1
                    sfHorz.Alignment = StringAlignment.Near
                Case Else
                    sfHorz.Alignment = StringAlignment.Far
            End Select

            DisplayText = ColValues(x)
            DisplayX = ColLefts(x)
            DisplayWidth = ColWidths(x)
            BoxLocation = New Point(DisplayX, drawY)
            BoxSize = New SizeF(DisplayWidth, drawH)

            ItemPTW = g.MeasureString(DisplayText, sender.Font)
            ' When the text is wider than its column, it is measured again within the column width
            ' minus the ellipsis room. The text box shrinks to that measured width, and "..." is
            ' drawn just to its right. For a 100-pixel column, a 12-pixel ellipsis and 130-pixel
            ' text, the text is held to at most 88 pixels and the dots start near DisplayX + 88.
            If ItemPTW.Width > DisplayWidth Then
                ItemPTW = g.MeasureString(DisplayText, sender.Font, DisplayWidth - ellipsisWidth, sfHorz)
                BoxSize = New SizeF(ItemPTW.Width, drawH)

                Dim ellipsisRect As New RectangleF(New Point(DisplayX + BoxSize.Width, drawY), New SizeF(ellipsisWidth, drawH))
                g.DrawString("...", sender.Font, traitForeBrush, ellipsisRect, sfWrap)
            End If

            Dim strRect As New RectangleF(BoxLocation, BoxSize)
            ' NoWrap keeps the text on one line, and anything beyond strRect is clipped by
            ' DrawString.
            g.DrawString(DisplayText, sender.Font, traitForeBrush, strRect, sfHorz)
        Next

        ' A non-empty mods tag marks the row with the 16-pixel tools icon at the left edge.
        If curMod.TagItem("mods") <> "" Then
            Dim ImgY As Integer = 0
            ' Centers the icon vertically. For a 20-pixel row ImgY is 2, and rows of 16 pixels or
            ' less keep the icon at the top.
            If drawH > 16 Then ImgY = (drawH - 16) \ 2
            BoxLocation = New Point(0, drawY + ImgY)

            Dim iX As New Imaging.ImageAttributes
            ' Fuchsia pixels in the icon are drawn as transparent.
            iX.SetColorKey(Color.Fuchsia, Color.Fuchsia)
            Using srcImg As Image = My.Resources.toolbit_16_tools
                ' The resource image is released by the Using block and the bitmap copy is
                ' released after drawing, so each redraw leaves no image objects behind.
                ModsBit = New Bitmap(srcImg)
            End Using

            g.DrawImage(ModsBit, New Rectangle(BoxLocation.X, BoxLocation.Y, ModsBit.Width, ModsBit.Height), 0, 0, ModsBit.Width, ModsBit.Height, GraphicsUnit.Pixel, iX)
            ModsBit.Dispose() : iX.Dispose()

            ' The icon covers the left side of the tier column, so a non-empty tier is redrawn on
            ' top of it. It sits over a backing box sized to the text and centered vertically:
            ' with a 20-pixel row and 14-pixel text, the box starts 3 pixels below the row top.
            If ColValues(0) <> "" Then
                DisplayText = ColValues(0)
                DisplayX = ColLefts(0)
                DisplayWidth = ColWidths(0)
                ItemPTW = g.MeasureString(DisplayText, sender.Font)
                DisplayWidth = ItemPTW.Width

                BoxLocation = New Point(DisplayX, drawY + (drawH - ItemPTW.Height) \ 2)
                BoxSize = New SizeF(DisplayWidth, ItemPTW.Height)

                ' An alpha of 150 out of 255 lets the icon show faintly through the tier's backing
                ' box.
                Dim modMarkerBrushAlpha As Integer = 150

                ' The backing color follows the same priority as the row background (selected,
                ' highlight, odd row, normal), so the box blends into its row.
                Dim faintMarker As Color = Color.FromArgb(modMarkerBrushAlpha, ColorProfile.TraitBackColor)
                traitBackBrush.Dispose()
                traitBackBrush = New SolidBrush(faintMarker)

                If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
                    faintMarker = Color.FromArgb(modMarkerBrushAlpha, ColorProfile.SelectedTraitBackColor)
                    traitBackBrush.Dispose()
                    traitBackBrush = New SolidBrush(faintMarker)
                Else
                    If curMod.TagItem("highlight") <> "" Then
                        Dim highlightColor As Color
                        traitBackBrush.Dispose()
                        Select Case curMod.TagItem("highlight").ToLower
                            Case "yes"
                                highlightColor = Color.FromName("yellow")
                                highlightColor = Color.FromArgb(modMarkerBrushAlpha, highlightColor)
                                traitBackBrush = New SolidBrush(highlightColor)
                            Case Else
                                highlightColor = Color.FromName(curMod.TagItem("highlight"))
                                highlightColor = Color.FromArgb(modMarkerBrushAlpha, highlightColor)
                                traitBackBrush = New SolidBrush(highlightColor)
                        End Select
                    ElseIf e.Index / 2 <> e.Index \ 2 Then
                        traitBackBrush.Dispose()
                        faintMarker = Color.FromArgb(modMarkerBrushAlpha, ColorProfile.AltTraitBackColor)
                        traitBackBrush = New SolidBrush(faintMarker)
                    End If
                End If
                g.FillRectangle(traitBackBrush, New RectangleF(BoxLocation, BoxSize))
                Dim strRect2 As New RectangleF(BoxLocation, BoxSize)
                ' sfHorz still holds the Far alignment from the last column of the loop. The box
                ' is exactly as wide as the text, though, so the tier lands at ColLefts(0).
                g.DrawString(DisplayText, sender.Font, traitForeBrush, strRect2, sfHorz)
            End If

        End If

        ' Every GDI object made in this routine is released here, including any replaced in the
        ' branches above. The ImageAttributes and bitmap were already released.
        traitForeBrush.Dispose() : traitBackBrush.Dispose() : traitBorderPen.Dispose() : sfHorz.Dispose() : sfWrap.Dispose()
        ' Draws the dotted focus frame when the item has focus. It comes last so it sits above
        ' everything else.
        e.DrawFocusRectangle()
    End Sub

    ''' <summary>
    ''' Computes the height of one row in a viewport-configured list for a MeasureItem event. Text
    ''' comes from each viewport column's tag, so ColLefts and ColWidths need an upper bound of at
    ''' least Display.Columns.Count. Column 0 is never measured. The value is returned, not written
    ''' to e.ItemHeight, so the caller must apply it.
    ''' </summary>
    Public Function MeasureCharacterViewportField(Viewport As GCA5Engine.TraitViewport, curField As GCA5Engine.RefField, ByVal ColLefts() As Integer, ByVal ColWidths() As Integer, ByVal sender As Object, ByVal e As System.Windows.Forms.MeasureItemEventArgs) As Integer
        Dim ItemHeight As Integer
        Dim ItemWidth As Integer = 0
        Dim DisplayText As String = ""
        Dim DisplayWidth As Integer = 0
        Dim ColumnCount As Integer
        Dim curTrait As GCA5Engine.GCATrait
        Dim CurColumn As GCA5Engine.TraitViewportDisplayColumn
        Dim DisplayFont As Font
        Dim DisplayBackBrush As Brush
        Dim sfHorz As StringFormat = New StringFormat
        Dim sfWrap As StringFormat = New StringFormat
        Dim g As Graphics
        Dim ItemPTW As SizeF

        ColumnCount = UBound(ColLefts)

        ' Measuring uses the sender's font, unless the viewport sets a trait font. In that case
        ' the trait font's face is used at the sender's size, and the font made here is disposed
        ' at the end.
        DisplayFont = sender.Font
        If Viewport.Display.Decoration.TraitFont IsNot Nothing Then
            DisplayFont = New Font(Viewport.Display.Decoration.TraitFont.Name, DisplayFont.Size)
        End If


        curTrait = curField.Data
        Dim isCategory As Boolean = False
        ' Category rows show only their name, in the viewport's name column, measured in bold.
        If curTrait.ItemType = TraitTypes.CharacterCategory Then
            isCategory = True
        End If

        sfHorz.Alignment = StringAlignment.Near
        sfHorz.LineAlignment = StringAlignment.Center
        sfHorz.FormatFlags = StringFormatFlags.NoWrap

        sfWrap.Alignment = StringAlignment.Near
        sfWrap.LineAlignment = StringAlignment.Center
        sfWrap.FormatFlags = StringFormatFlags.NoWrap

        g = e.Graphics

        If curTrait.BonusListItemsCount > 0 Then
            DisplayBackBrush = Brushes.Blue
        Else
            DisplayBackBrush = Viewport.Display.Decoration.TraitTextBrush
        End If

        Dim ColValues(ColumnCount) As String
        ' Column numbers run from 1 and match ColLefts indexes. A column with an empty tag leaves
        ' its slot Nothing.
        For x As Integer = 1 To Viewport.Display.Columns.Count
            CurColumn = Viewport.Display.Column(x)
            If CurColumn.Tag <> "" Then ColValues(x) = curTrait.TagItem(CurColumn.Tag)
        Next

        If isCategory = True Then
            For y As Integer = 0 To ColumnCount
                ColValues(y) = ""
            Next

            ColValues(Viewport.Display.NameColumn) = curTrait.Name
        End If

        ' Starts at the 16-pixel minimum row height; each column can only raise it.
        ItemHeight = 16
        For x As Integer = 1 To Viewport.Display.Columns.Count
            sfHorz.Alignment = Viewport.Display.Column(x).Alignment

            DisplayText = ColValues(x)
            ItemWidth = ColLefts(x)
            DisplayWidth = ColWidths(x)

            ' Only the name column loses width: 16 pixels for an indentme tag and 16 more per
            ' component level. A level-2 component with indentme is measured 48 pixels narrower.
            If x = Viewport.Display.NameColumn AndAlso curTrait.TagItem("indentme") <> "" Then
                ItemWidth = ItemWidth + 16
                DisplayWidth = DisplayWidth - 16
            End If

            If x = Viewport.Display.NameColumn AndAlso curField.IsComponent > 0 Then
                ItemWidth = ColLefts(x) + (16 * curField.IsComponent)
                DisplayWidth = DisplayWidth - (16 * curField.IsComponent)
            End If

            Dim ImgBit As Bitmap = Nothing
            ' When the owning character shows trait symbols, each symbol the character knows that
            ' has an image takes its image width from the name column. Two 16-pixel symbols turn a
            ' 200-pixel column into 168. Unknown or imageless symbols are skipped, and an error
            ' reading an image ends the loop, keeping the width subtracted so far.
            If x = Viewport.Display.NameColumn AndAlso curTrait.SymbolNames.Count > 0 Then
                ' A trait with symbol names must have an owning character here, because the next
                ' line reads from it.
                Dim abPC As GCACharacter = curTrait.Owner
                If abPC.ShowCharacterTraitSymbols Then
                    Dim idx As Integer
                    Dim curXBit As FlagSymbol
                    Dim ImgX As Integer = DisplayWidth
                    Dim iX = New Imaging.ImageAttributes
                    iX.SetColorKey(Color.White, Color.White)
                    Dim ImgY As Integer = 0
                    If ItemHeight > 16 Then ImgY = (ItemHeight - 16) \ 2
                    For idx = curTrait.SymbolNames.Count To 1 Step -1
                        If abPC.Symbols.Contains(curTrait.SymbolNames(idx)) Then
                            curXBit = abPC.Symbols(curTrait.SymbolNames(idx))
                            If curXBit.Image Is Nothing Then
                                Continue For
                            End If
                            Try
                                ImgBit = curXBit.Image
                            Catch ex As Exception
                                Exit For
                            End Try
                            ImgX = ImgX - ImgBit.Width
                        End If
                    Next
                    DisplayWidth = ImgX
                End If
            End If


            If isCategory Then
                Dim CatFont As Font = DisplayFont
                CatFont = New Font(CatFont.FontFamily, CatFont.Size, FontStyle.Bold)
                ' Passing a width makes MeasureString wrap the text, so a long name adds whole
                ' lines to the height instead of widening the row.
                ItemPTW = g.MeasureString(DisplayText, CatFont, DisplayWidth)
                CatFont.Dispose()
            Else
                ItemPTW = g.MeasureString(DisplayText, DisplayFont, DisplayWidth)
            End If
            ' The row takes the height of its tallest column; the Single height is rounded when it
            ' is assigned to the Integer.
            If ItemPTW.Height > ItemHeight Then ItemHeight = ItemPTW.Height
        Next

        ' Disposes only a font made above, never the control's own font.
        If DisplayFont IsNot sender.Font Then DisplayFont.Dispose()
        ' Rows taller than the minimum get one extra pixel, so two wrapped lines measuring 26
        ' pixels give 27. The result is then capped at 255, the largest item height a list box
        ' accepts.
        If ItemHeight > 16 Then ItemHeight = ItemHeight + 1
        If ItemHeight > 255 Then ItemHeight = 255

        Return ItemHeight
    End Function

    ''' <summary>
    ''' Computes one row's height for fixed-layout character lists. ItemType picks the layout: 1 is
    ''' the character tree, and 9, 10 and 11 are searches of the tree, the sheet and equipment. Any
    ''' other value is a search, compared against the trait's own type. Layouts 9 to 11 can fill
    ''' slot 4, so they need ColLefts with an upper bound of at least 4; layout 1 needs 3.
    ''' </summary>
    Public Function MeasureCharacterListBoxField(ByVal ItemType As Integer, ByVal curField As GCA5Engine.RefField, ByVal ColLefts() As Integer, ByVal ColWidths() As Integer, ByVal sender As Object, ByVal e As System.Windows.Forms.MeasureItemEventArgs) As Integer
        Dim ItemHeight As Integer
        Dim ItemWidth As Integer = 0
        Dim DisplayText As String = ""
        Dim DisplayWidth As Integer = 0
        Dim ColumnCount As Integer
        Dim curTrait As GCA5Engine.GCATrait
        Dim sfHorz As StringFormat = New StringFormat
        Dim sfWrap As StringFormat = New StringFormat
        Dim g As Graphics
        Dim ItemPTW As SizeF

        ColumnCount = UBound(ColLefts)

        curTrait = curField.Data
        Dim isCategory As Boolean = False
        If curTrait.ItemType = TraitTypes.CharacterCategory Then
            isCategory = True
        End If

        sfHorz.Alignment = StringAlignment.Near
        sfHorz.LineAlignment = StringAlignment.Center
        sfHorz.FormatFlags = StringFormatFlags.NoWrap

        sfWrap.Alignment = StringAlignment.Near
        sfWrap.LineAlignment = StringAlignment.Center
        sfWrap.FormatFlags = StringFormatFlags.NoWrap

        g = e.Graphics

        Dim ColValues(ColumnCount) As String

        Select Case ItemType
            Case 1 'Character Tree
                ColValues(1) = curTrait.DisplayName
                ColValues(2) = curTrait.DisplayScore
                ' Points carry a " pts" suffix unless the trait's owned tag is "yes"; then the
                ' bare number is shown. The same rule is used in every layout.
                ColValues(3) = curTrait.Points & " pts"
                If curTrait.TagItem("owned") = "yes" Then ColValues(3) = curTrait.Points

            Case 9 'search character tree
                ColValues(1) = curTrait.DisplayName
                ColValues(2) = curTrait.SkillType
                ColValues(4) = curTrait.Points & " pts"
                If curTrait.TagItem("owned") = "yes" Then ColValues(4) = curTrait.Points

                ' Val reads the leading number of the sd tag. When it is 2, the combolevel tag
                ' replaces the score.
                If Val(curTrait.TagItem("sd")) = 2 Then
                    ColValues(3) = curTrait.TagItem("combolevel")
                Else
                    ColValues(3) = curTrait.DisplayScore
                End If

            Case 10 'search character sheet

                ColValues(1) = curTrait.DisplayName
                ColValues(2) = curTrait.SkillType
                ColValues(3) = curTrait.DisplayScore
                ColValues(4) = curTrait.Points & " pts"
                If curTrait.TagItem("owned") = "yes" Then ColValues(4) = curTrait.Points

            Case 11 ' search equipment

                ' Equipment rows show name, score, cost and weight. Other trait types found by an
                ' equipment search show the name, and skills and spells also show a level and
                ' points.
                If curTrait.ItemType <> TraitTypes.Equipment Then
                    ColValues(1) = curTrait.DisplayName

                    Select Case curTrait.ItemType
                        Case TraitTypes.Skill, TraitTypes.Spell
                            ColValues(2) = curTrait.DisplayScore & " lvl"
                            ColValues(3) = curTrait.Points & " pts"
                    End Select
                Else

                    ' The weight unit defaults to pounds. For a metric owner it becomes kilograms,
                    ' unless the units tag overrides it with the text after its first "|", or with
                    ' the whole tag when there is no "|". A tag of "lb|kg" yields " kg", and the
                    ' leading space separates the unit from the number.
                    Dim weightUnit As String = " lb"
                    If curTrait.Owner IsNot Nothing AndAlso curTrait.Owner.IsMetric Then
                        weightUnit = " kg"
                        Dim unitTag As String = curTrait.TagItem("units")
                        If unitTag <> "" Then
                            Dim piPos As Integer = 0
                            piPos = InStr(unitTag, "|")
                            If piPos > 0 Then
                                weightUnit = Mid$(unitTag, piPos + 1).Trim
                            Else
                                weightUnit = unitTag.Trim
                            End If
                            weightUnit = " " & weightUnit
                        End If
                    End If

                    ColValues(1) = curTrait.DisplayName

                    ColValues(2) = curTrait.DisplayScore

                    ' Cost is formatted with thousands separators and up to two decimals, so
                    ' 1234.5 becomes "$1,234.5".
                    ColValues(3) = "$" & Format(Val(curTrait.TagItem("cost")), "##,##0.##")

                    ' With FormatWeights on, the weight is parsed and formatted with the
                    ' configured pattern; otherwise the raw tag text is shown. Either way, an
                    ' owned item drops the "$" and the unit.
                    If UIConfig.FormatWeights Then
                        ColValues(4) = Format(Val(curTrait.TagItem("weight")), UIConfig.WeightFormat) & weightUnit
                        If curTrait.TagItem("owned") = "yes" Then
                            ColValues(3) = Format(Val(curTrait.TagItem("cost")), "##,##0.##")
                            ColValues(4) = Format(Val(curTrait.TagItem("weight")), UIConfig.WeightFormat)
                        End If
                    Else
                        ColValues(4) = curTrait.TagItem("weight") & weightUnit
                        If curTrait.TagItem("owned") = "yes" Then
                            ColValues(3) = Format(Val(curTrait.TagItem("cost")), "##,##0.##")
                            ColValues(4) = curTrait.TagItem("weight")
                        End If
                    End If

                End If

            Case Else 'search
                ' Items whose type differs from the searched type get text that depends on their
                ' type. Items of the searched type show name and points.
                If curTrait.ItemType <> ItemType Then
                    ' Foreign types default to name, " x" and score. Skills and spells replace
                    ' this with name, a hyphen and level, and equipment keeps it and adds cost.
                    ColValues(1) = curTrait.DisplayName & " x" & curTrait.DisplayScore

                    Select Case curTrait.ItemType
                        Case TraitTypes.Skill, TraitTypes.Spell
                            ColValues(1) = curTrait.DisplayName
                            If Val(curTrait.TagItem("sd")) = 2 Then
                                ColValues(1) = ColValues(1) & "-" & curTrait.TagItem("combolevel")
                            Else
                                ColValues(1) = ColValues(1) & "-" & curTrait.DisplayScore
                            End If
                            ColValues(2) = curTrait.Points & " pts"
                            If curTrait.TagItem("owned") = "yes" Then ColValues(2) = curTrait.Points

                        Case TraitTypes.Equipment
                            ColValues(1) = curTrait.DisplayName & " x" & curTrait.DisplayScore
                            ColValues(2) = "$" & Format(Val(curTrait.TagItem("cost")), "##,##0.##")
                    End Select

                Else
                    ColValues(1) = curTrait.DisplayName
                    ColValues(2) = curTrait.Points & " pts"
                    If curTrait.TagItem("owned") = "yes" Then ColValues(2) = curTrait.Points
                End If
        End Select

        ' A category overrides every layout, showing just its name in slot 1.
        If isCategory Then
            For y As Integer = 0 To ColumnCount
                ColValues(y) = ""
            Next

            ColValues(1) = curTrait.Name
        End If

        ItemHeight = 16
        ' Slot 0 is not measured; only slots 1 up to the upper bound count toward the height.
        For x As Integer = 1 To ColumnCount

            Select Case x
                Case 1
                    sfHorz.Alignment = StringAlignment.Near
                Case Else
                    sfHorz.Alignment = StringAlignment.Far
            End Select

            DisplayText = ColValues(x)
            ItemWidth = ColLefts(x)
            DisplayWidth = ColWidths(x)

            ' Uses the same width reductions as the viewport version, but here column 1 is the
            ' name column.
            If x = 1 AndAlso curTrait.TagItem("indentme") <> "" Then
                ItemWidth = ItemWidth + 16
                DisplayWidth = DisplayWidth - 16
            End If

            If x = 1 AndAlso curField.IsComponent > 0 Then
                ItemWidth = ColLefts(x) + (16 * curField.IsComponent)
                DisplayWidth = DisplayWidth - (16 * curField.IsComponent)
            End If

            Dim ImgBit As Bitmap = Nothing
            ' Symbol images narrow column 1 as in MeasureCharacterViewportField, and the trait
            ' needs an owning character here too.
            If x = 1 AndAlso curTrait.SymbolNames.Count > 0 Then
                Dim myPC As GCACharacter = curTrait.Owner
                If myPC.ShowCharacterTraitSymbols Then
                    Dim idx As Integer
                    Dim curXBit As FlagSymbol
                    Dim ImgX As Integer = DisplayWidth
                    Dim iX = New Imaging.ImageAttributes
                    iX.SetColorKey(Color.White, Color.White)
                    Dim ImgY As Integer = 0
                    If ItemHeight > 16 Then ImgY = (ItemHeight - 16) \ 2
                    For idx = curTrait.SymbolNames.Count To 1 Step -1
                        If myPC.Symbols.Contains(curTrait.SymbolNames(idx)) Then
                            curXBit = myPC.Symbols(curTrait.SymbolNames(idx))
                            If curXBit.Image Is Nothing Then
                                Continue For
                            End If
                            Try
                                ImgBit = curXBit.Image
                            Catch ex As Exception
                                Exit For
                            End Try
                            ImgX = ImgX - ImgBit.Width
                        End If
                    Next
                    DisplayWidth = ImgX
                End If

            End If

            ' Categories are measured in a bold copy of the sender's font, which is disposed right
            ' after use.
            If isCategory Then
                Dim CatFont As Font = sender.Font
                CatFont = New Font(CatFont.FontFamily, CatFont.Size, FontStyle.Bold)
                ItemPTW = g.MeasureString(DisplayText, CatFont, DisplayWidth)
                CatFont.Dispose()
            Else
                ItemPTW = g.MeasureString(DisplayText, sender.Font, DisplayWidth)
            End If
            If ItemPTW.Height > ItemHeight Then ItemHeight = ItemPTW.Height
        Next
        ' Uses the same one-pixel padding and 255 cap as the viewport version.
        If ItemHeight > 16 Then ItemHeight = ItemHeight + 1
        If ItemHeight > 255 Then ItemHeight = 255
        Return ItemHeight
    End Function

End Module
