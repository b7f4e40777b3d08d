' Owner-draws one row of a character trait list box. It fills the row background according to
' selection, highlight, alternate-line shading and dirty state, then builds one text string per
' column from the trait, depending on which list is being drawn. Each column's text is drawn with
' manual ellipsis truncation, and symbol images are drawn beside the first column. Bonus rows stop
' after the text. Other rows then add a capacity bar, flag icons and, when the row is the drop
' target of a parent item, a "Make child of" caption whose rectangle is handed back through
' m_ChildBox.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports GCA5.modConstants
Imports GCA5Engine.modConstants
Imports GCA5Engine
Imports GCA5.modEnumerations
Imports GCA5Engine.modEnumerations
Imports GCA5.modFuncs
Imports GCA5Engine.modFuncs
Imports GCA5Engine.modHelperFunctions
Imports GCA5Engine.modErrorHandling
Partial Public Module modFuncs
#Region "Drawing Functions"
    ''' <summary>
    ''' ColLefts and ColWidths are read from index 1 up to UBound(ColLefts), so ColWidths needs at
    ''' least as many entries. Index 0 is never drawn. The sender must expose a Font property, which
    ''' is read late-bound. m_ChildBox is assigned only when the drop caption is drawn; otherwise it
    ''' keeps whatever value the caller passed.
    ''' </summary>
    Public Sub DrawCharacterListBoxField(ByVal ItemType As Integer, ByVal curField As RefField, ByVal ColLefts() As Integer, ByVal ColWidths() As Integer, ByVal ellipsisWidth As Integer, ByVal ColorProfile As BoxSettingsTraits, ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs, Optional ByVal m_DropTargetField As RefField = Nothing, Optional ByRef m_ChildBox As RectangleF = Nothing, Optional ByVal UseWrapping As Boolean = False, Optional ByVal ShadeAltLines As Boolean = True)
        Dim curTrait As GCATrait
        Dim line1Text As String
        Dim line2Text As String
        Dim answerText As String
        Dim itemLine As String
        Dim useText As String
        Dim ix As Integer
        Dim msize As SizeF
        Dim padLeft As Integer
        Dim padWidth As Integer
        Dim bounds As RectangleF
        Dim strfmt, ellipsesstrfmt As StringFormat
        Dim useForeColor As Color
        Dim useTheFont As Font
        Dim strBoxColor As String
        Dim textBrush, dirtyBrush As Brush
        Dim atextPen, linePen, dirtyPen As Pen
        Dim drawBounds As Rectangle
        Dim elips As String
        Dim zmsize As SizeF
        Dim highlighted As Boolean
        Dim selected As Boolean
        Dim hidden As Boolean
        Dim parentItem As Boolean
        Dim bonusItem As Boolean
        Dim txtPnt, zpnt, chldCapPoint As Point
        Dim zsize, chldCapSize As SizeF
        Dim boxWidth As Single
        Dim zi, at As Integer
        Dim symImage As Bitmap
        Dim imgAtr As System.Drawing.Imaging.ImageAttributes
        Dim symOwner As GCACharacter
        Dim ySym As FlagSymbol
        Dim nSym As Integer
        Dim ellipsisAt As Integer
        Dim imgOffsetY As Integer
        Dim ipt As Integer
        Dim editing As Boolean
        Dim CapColor As Color
        Dim barColor As Color
        Dim barWidth As Single
        Dim CurXAlign As StringAlignment
        Dim s() As String

        Dim ItemTextX As Integer = e.Bounds.Left           'reference for text x pos
        Dim ItemTextY As Integer = e.Bounds.Top            'reference for text y pos
        Dim ItemWidth As Integer = e.Bounds.Width            'reference for text max width
        Dim ItemHeight As Integer = e.Bounds.Height            'reference for text max height
        line1Text = ""
        ellipsesstrfmt = New StringFormat
        strfmt = New StringFormat

        ' ubnd sets both the size of the column-text array and the last column drawn.
        Dim ubnd As Integer = UBound(ColLefts)
        Symimage = Nothing
        curTrait = curField.Data
        ' This value is the alpha used for the text brush of hidden rows. Color.FromArgb throws if
        ' it falls outside 0 to 255.
        ellipsisAt = UIConfig.HiddenItemTransparencyLevel
        hidden = False
        ' Hidden rows keep their normal background and only get dimmed text. A row is hidden by a
        ' "hide" tag of "yes", or by an "inactive" tag when the owning character grays out
        ' inactive items.
        If curTrait.TagItem("hide") = "yes" Then
            hidden = True
        End If

        If curTrait.TagItem("inactive") <> "" AndAlso RootOwnerChar(curTrait).GrayOutInactiveItems Then
            hidden = True
        End If

        parentItem = False
        ' Here parentItem means the trait has bonus list items, which only changes the fore color.
        ' Further down, the same variable is reused for containers with capacity tags.
        If curTrait.BonusListItemsCount > 0 Then
            parentItem = True
        End If

        bonusItem = False
        If curTrait.ItemType = TraitTypes.ClassBonusItem Then
            bonusItem = True
        End If

        CurXAlign = StringAlignment.Near
        strfmt.Alignment = StringAlignment.Near
        strfmt.LineAlignment = StringAlignment.Center
        ' With wrapping off, NoWrap keeps each column on one line so the ellipsis logic below can
        ' truncate it. With wrapping on, the default wrapping format is left unchanged.
        If UseWrapping Then
        Else
            strfmt.FormatFlags = StringFormatFlags.NoWrap
        End If
        ellipsesstrfmt.Alignment = StringAlignment.Near
        ellipsesstrfmt.LineAlignment = StringAlignment.Center
        ellipsesstrfmt.FormatFlags = StringFormatFlags.NoWrap

        Dim g As Graphics = e.Graphics
        e.DrawBackground()

        useForeColor = ColorProfile.TraitForeColor
        If parentItem Then useForeColor = ColorProfile.BonusTraitForeColor
        textBrush = New SolidBrush(ColorProfile.TraitBackColor)
        atextPen = New Pen(ColorProfile.TraitBorderColor)

        ' Colors are chosen in priority order. Selection wins outright. Otherwise a highlight tag
        ' beats alternate shading, and dirty colors (when ShowMeDirty is on) replace either. Odd
        ' indexes are shaded: for index 3, 3/2 = 1.5 differs from 3\2 = 1, while for index 4 both
        ' give 2.
        If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
            useForeColor = ColorProfile.SelectedTraitForeColor
            textBrush.Dispose() : atextPen.Dispose()
            textBrush = New SolidBrush(ColorProfile.SelectedTraitBackColor)
            atextPen = New Pen(ColorProfile.SelectedTraitBorderColor)
        Else
            If Not curTrait.TagItem("highlight") = "" Then
                useForeColor = ColorProfile.HightlightedTraitForeColor
                If parentItem Then useForeColor = ColorProfile.BonusHightlightedTraitForeColor
                strBoxColor = curTrait.TagItem("highlight").ToLower
                ' A highlight of "yes" means yellow, and any other value goes through GetColor.
                ' Both are given alpha 100 of 255, so the fill is translucent over the drawn
                ' background.
                If strBoxColor = "yes" Then
                    CapColor = Color.FromName("yellow")
                    CapColor = Color.FromArgb(100, CapColor)
                Else
                    CapColor = GetColor(curTrait.TagItem("highlight"))
                    CapColor = Color.FromArgb(100, CapColor)
                End If
                textBrush.Dispose() : atextPen.Dispose()
                textBrush = New SolidBrush(CapColor)
                ' A pen from a transparent brush means highlighted rows get no visible border.
                atextPen = New Pen(Brushes.Transparent)
            ElseIf (ShadeAltLines AndAlso e.Index / 2 <> e.Index \ 2) Then
                useForeColor = ColorProfile.AltTraitForeColor
                If parentItem Then useForeColor = ColorProfile.BonusTraitForeColor
                textBrush.Dispose() : atextPen.Dispose()
                textBrush = New SolidBrush(ColorProfile.AltTraitBackColor)
                atextPen = New Pen(ColorProfile.AltTraitBorderColor)
            End If
            If EngineConfig.ShowMeDirty AndAlso curTrait.Dirty Then
                useForeColor = ColorProfile.DirtyTraitForeColor
                textBrush.Dispose() : atextPen.Dispose()
                textBrush = New SolidBrush(ColorProfile.DirtyTraitBackColor)
                atextPen = New Pen(ColorProfile.DirtyTraitBorderColor)
            End If
        End If
        ' The fill starts at x = 0 rather than the item's left, so it covers the row from the
        ' control's left edge.
        bounds = New RectangleF(New Point(0, ItemTextY), _
                                      New SizeF(ItemWidth, ItemHeight))
        g.FillRectangle(textBrush, bounds)
        ' Subtracting the pen width keeps the right and bottom border lines inside the filled
        ' area.
        g.DrawRectangle(atextPen, bounds.X, bounds.Y, bounds.Width - atextPen.Width, bounds.Height - atextPen.Width)
        textBrush.Dispose() : atextPen.Dispose()

        If hidden Then
            dirtyBrush = New SolidBrush(Color.FromArgb(ellipsisAt, useForeColor))
        Else
            dirtyBrush = New SolidBrush(useForeColor)
        End If
        ' A 2-pixel black bar along the top of the row marks where a dragged item would drop.
        If m_DropTargetField IsNot Nothing AndAlso m_DropTargetField.Data.CollectionKey = curTrait.CollectionKey Then
            bounds = New RectangleF(0, ItemTextY, ItemWidth, 2)
            textBrush = Brushes.Black
            g.FillRectangle(textBrush, bounds)
        End If

        ' Columns that the chosen case does not set stay Nothing. Which columns get filled depends
        ' on the list being drawn (ItemType), not on the trait's own type.
        ReDim s(ubnd)
        Select Case ItemType
            Case TraitTypes.Stats
                s(1) = curTrait.DisplayName
                s(2) = curTrait.DisplayScore
                s(3) = curTrait.Points & " pts"
                ' The "owned" tag drops the " pts" suffix and shows the bare number. The same
                ' pattern is used in every case below.
                If curTrait.TagItem("owned") = "yes" Then
                    s(3) = curTrait.Points
                End If
                'Check for long numbers (largest number seen is 664534657 [replicator power unit])
                If curTrait.Score > 1000000 Then
                    ' Large scores are reformatted only when the displayed score is numeric, so
                    ' text scores are kept as they are.
                    If VB.IsNumeric(curTrait.DisplayScore) Then
                        s(2) = ToStringMegaValue(curTrait.Score)
                    End If
                End If
            Case TraitTypes.Skills
                s(1) = curTrait.DisplayName
                s(2) = curTrait.SkillType
                s(4) = curTrait.Points & " pts"
                If curTrait.TagItem("owned") = "yes" Then
                    s(4) = curTrait.Points
                End If
                ' When "sd" is 2, the level column shows the "combolevel" tag instead of the
                ' display score.
                If Val(curTrait.TagItem("sd")) = 2 Then
                    s(3) = curTrait.TagItem("combolevel")
                Else
                    s(3) = curTrait.DisplayScore
                End If
            Case TraitTypes.Spells
                s(1) = curTrait.DisplayName
                s(2) = curTrait.SkillType
                s(3) = curTrait.DisplayScore
                s(4) = curTrait.Points & " pts"
                If curTrait.TagItem("owned") = "yes" Then
                    s(4) = curTrait.Points
                End If

            Case TraitTypes.Equipment
                ' The equipment list can also hold non-equipment rows. Skills and spells show
                ' level and points there, and any other type shows only its name.
                If curTrait.ItemType = TraitTypes.Equipment Then
                    ' Weights use " lb" unless the "charunits" tag supplies another unit. Owned
                    ' items drop both the unit and the dollar sign.
                    Dim untName As String = "lb"
                    Dim altName As String = curTrait.TagItem("charunits")
                    If altName <> "" Then untName = altName
                    untName = " " & untName
                    s(1) = curTrait.DisplayName
                    s(2) = curTrait.DisplayScore
                    If UIConfig.FormatDollarCosts Then
                        s(3) = "$" & VB.Format(Val(curTrait.TagItem("cost")), UIConfig.DollarCostFormat)
                        If curTrait.TagItem("owned") = "yes" Then
                            s(3) = VB.Format(Val(curTrait.TagItem("cost")), UIConfig.DollarCostFormat)
                        End If
                    Else
                        ' The fallback format groups thousands and keeps up to two decimals, so a
                        ' cost of 1234.5 shows as "$1,234.5".
                        s(3) = "$" & VB.Format(Val(curTrait.TagItem("cost")), "##,##0.##")
                        If curTrait.TagItem("owned") = "yes" Then
                            s(3) = VB.Format(Val(curTrait.TagItem("cost")), "##,##0.##")
                        End If
                    End If
                    If UIConfig.FormatWeights Then
                        s(4) = VB.Format(Val(curTrait.TagItem("weight")), UIConfig.WeightFormat) & untName
                        If curTrait.TagItem("owned") = "yes" Then
                            s(4) = VB.Format(Val(curTrait.TagItem("weight")), UIConfig.WeightFormat)
                        End If
                    Else
                        ' Without weight formatting, the raw tag text is shown unchanged.
                        s(4) = curTrait.TagItem("weight") & untName
                        If curTrait.TagItem("owned") = "yes" Then
                            s(4) = curTrait.TagItem("weight")
                        End If
                    End If
                Else
                    s(1) = curTrait.DisplayName
                    Select Case curTrait.ItemType
                        Case TraitTypes.Skill, TraitTypes.Spell
                            s(2) = curTrait.DisplayScore & " lvl"
                            s(3) = curTrait.Points & " pts"
                    End Select
                End If
            Case Else
                'Character Traits display points or skill levels
                If curTrait.ItemType <> ItemType Then 'This is a subitem of a point-based item, so show score (like poison level)
                    Select Case curTrait.ItemType
                        Case TraitTypes.Patron, TraitTypes.Feature, TraitTypes.Meta, TraitTypes.Advantage, TraitTypes.Language, TraitTypes.Culture, TraitTypes.Other, TraitTypes.Organization
                            s(1) = curTrait.DisplayName
                            s(2) = curTrait.Points & " pts"
                            If curTrait.TagItem("owned") = "yes" Then
                                s(2) = curTrait.Points
                            End If
                        Case TraitTypes.Equipment
                            ' An equipment sub-item merges its score into the name, so "Rope" with
                            ' score "3" becomes "Rope x3". The cost is shown without honoring the
                            ' dollar-format settings.
                            s(1) = curTrait.DisplayName & " x" & curTrait.DisplayScore
                            s(2) = "$" & VB.Format(Val(curTrait.TagItem("cost")), "##,##0.##")
                        Case Else
                            ' Other sub-items append their level to the name, for example
                            ' "Broadsword-12", taking "combolevel" instead when "sd" is 2.
                            s(1) = curTrait.DisplayName
                            If Val(curTrait.TagItem("sd")) = 2 Then
                                s(1) = s(1) & "-" & curTrait.TagItem("combolevel")
                            Else
                                s(1) = s(1) & "-" & curTrait.DisplayScore
                            End If
                            s(2) = curTrait.Points & " pts"
                            If curTrait.TagItem("owned") = "yes" Then
                                s(2) = curTrait.Points
                            End If
                    End Select
                Else
                    s(1) = curTrait.DisplayName
                    s(2) = curTrait.Points & " pts"
                    If curTrait.TagItem("owned") = "yes" Then
                        s(2) = curTrait.Points
                    End If
                End If
        End Select

        ' Bonus rows blank every column and show the trait's raw Name, not DisplayName, in column
        ' 1.
        If bonusItem Then
            For zi = 0 To ubnd
                s(zi) = ""
                s(1) = curTrait.Name
            Next
        End If

        ' Column 1 is left-aligned and every later column is right-aligned within its own width.
        For ipt = 1 To ubnd
            Select Case ipt
                Case 1
                    strfmt.Alignment = StringAlignment.Near
                Case Else
                    strfmt.Alignment = StringAlignment.Far
            End Select
            itemLine = s(ipt)
            padLeft = ColLefts(ipt)
            padWidth = ColWidths(ipt)

            ' The indent shifts the text 16 pixels but leaves the width unchanged. For component
            ' rows the next step recomputes padLeft from ColLefts, so the component offset
            ' replaces this indent instead of adding to it.
            If ipt = 1 AndAlso curTrait.TagItem("indentme") <> "" Then padLeft += 16
            ' Skill component offset
            If ipt = 1 AndAlso curField.IsComponent > 0 Then
                ' Each component level moves the text 16 pixels right and narrows it by the same
                ' amount. For example, IsComponent = 2 gives +32 left and -32 width.
                padLeft = ColLefts(ipt) + (16 * curField.IsComponent)
                padWidth = padWidth - (16 * curField.IsComponent)
            End If

            ' Symbols are packed leftward from the right edge of column 1, starting with the last
            ' symbol name. The text then gets only the width that remains. For example, width 200
            ' with two 16-pixel images places them at 184 and 168 and leaves 168 for text.
            If ipt = 1 AndAlso curTrait.SymbolNames.Count > 0 Then
                symOwner = curTrait.Owner
                If symOwner.ShowCharacterTraitSymbols Then
                    imgAtr = New System.Drawing.Imaging.ImageAttributes()
                    ' The color key makes white pixels of the symbol images transparent.
                    imgAtr.SetColorKey(Color.White, Color.White)
                    at = padWidth
                    imgOffsetY = 0
                    ' Images are vertically centered as if 16 pixels tall. A 20-pixel row gives an
                    ' offset of (20 - 16) \ 2 = 2.
                    If ItemHeight > 16 Then
                        imgOffsetY = (ItemHeight - 16) \ 2
                    End If
                    For nSym = curTrait.SymbolNames.Count() To 1 Step -1
                        ' Unknown symbol names and symbols without an image are skipped. An
                        ' exception while reading an image stops drawing the remaining symbols,
                        ' and the width already used is still reserved.
                        If symOwner.Symbols.Contains(curTrait.SymbolNames(nSym)) Then
                            ySym = symOwner.Symbols(curTrait.SymbolNames(nSym))
                            If ySym.Image Is Nothing Then Continue For
                            Try
                                symImage = ySym.Image
                            Catch ex As Exception
                                Exit For
                            End Try
                            at = at - symImage.Width
                            txtPnt = New Point(padLeft + at, ItemTextY + imgOffsetY)
                            drawBounds = New Rectangle(txtPnt.X, txtPnt.Y, symImage.Width, symImage.Height)
                            g.DrawImage(symImage, drawBounds, 0, 0, symImage.Width, symImage.Height, GraphicsUnit.Pixel, imgAtr)
                        End If
                    Next
                    padWidth = at
                End If
            End If

            txtPnt = New Point(padLeft, ItemTextY)
            msize = New SizeF(padWidth, ItemHeight)
            useTheFont = sender.font
            If UseWrapping Then
            Else
                If bonusItem AndAlso ipt = 1 Then
                    useTheFont = New Font(useTheFont.FontFamily, useTheFont.Size, FontStyle.Bold)
                End If
                ' Text is measured unconstrained first. Only when it overflows the column is it
                ' re-measured within padWidth - ellipsisWidth, and "..." is drawn right after the
                ' measured width. For example, padWidth 100 and ellipsisWidth 12 limit the text to
                ' 88 pixels. A column narrower than the ellipsis gets a text width of 1.
                zmsize = g.MeasureString(itemLine, useTheFont)
                If zmsize.Width > padWidth Then
                    zmsize = g.MeasureString(itemLine, useTheFont, padWidth - ellipsisWidth, strfmt)
                    If padWidth - ellipsisWidth < 1 Then
                        zmsize.Width = 1
                    End If
                    msize = New SizeF(zmsize.Width, ItemHeight)
                    g.DrawString("...", useTheFont, dirtyBrush, New RectangleF(New Point(padLeft + msize.Width, ItemTextY), New SizeF(ellipsisWidth, ItemHeight)), ellipsesstrfmt)
                End If
            End If
            ' Bonus rows draw bold text. The previous font is disposed only if it was the bold
            ' copy created above, never the control's own font, and the bold font made here is
            ' disposed after drawing.
            If bonusItem Then
                bounds = New RectangleF(txtPnt, msize)
                Dim prevFont As Font = useTheFont
                useTheFont = New Font(prevFont.FontFamily, prevFont.Size, FontStyle.Bold)
                If prevFont IsNot sender.font Then prevFont.Dispose()
                g.DrawString(itemLine, useTheFont, dirtyBrush, bounds, strfmt)
                useTheFont.Dispose()
            Else
                bounds = New RectangleF(txtPnt, msize)
                g.DrawString(itemLine, useTheFont, dirtyBrush, bounds, strfmt)
            End If
        Next

        ' Bonus rows end here, with no capacity bar, flag icons or drop caption.
        If bonusItem Then
            e.DrawFocusRectangle()
            Return
        End If

        ' From here, parentItem marks a container with any weight, count or child capacity tag.
        parentItem = False
        If curTrait.TagItem("charweightcapacity") <> "" Then
            parentItem = True
        End If
        If curTrait.TagItem("countcapacity") <> "" Then
            parentItem = True
        End If
        If curTrait.TagItem("childcapacity") <> "" Then
            parentItem = True
        End If
        ' Draw Capacity Status Separately
        If parentItem Then
            CapColor = Color.Black
            ' The capacity bar is 2 pixels tall at the row's bottom, starting 16 pixels in and 48
            ' pixels shorter than the row.
            padWidth = ItemWidth - 48
            padLeft = ItemTextX + 16
            ' Any over-capacity tag draws the whole bar in solid red.
            If curTrait.TagItem("overweightcapacity") <> "" _
            OrElse curTrait.TagItem("overcountcapacity") <> "" _
            OrElse curTrait.TagItem("overchildcapacity") <> "" Then
                CapColor = Color.Red
                textBrush = New SolidBrush(CapColor)
                bounds = New RectangleF(padLeft, ItemTextY + ItemHeight - 2, padWidth, 2)
                g.FillRectangle(textBrush, bounds)
            Else
                ' Otherwise a faint track is drawn, and a solid bar for the largest of the three
                ' levels is drawn over it. Weight uses green and count or child capacity use blue.
                ' A tie keeps the earlier level because the test is strictly greater.
                CapColor = Color.FromArgb(50, Color.Green)
                barWidth = 0
                If curTrait.TagItem("weightcapacitylevel") <> "" Then
                    barWidth = CSng(Val(curTrait.TagItem("weightcapacitylevel")))
                    barColor = Color.Green
                    CapColor = Color.FromArgb(50, Color.Green)
                End If

                If curTrait.TagItem("countcapacitylevel") <> "" Then
                    boxWidth = CSng(Val(curTrait.TagItem("countcapacitylevel")))
                    If boxWidth > barWidth Then
                        barWidth = boxWidth
                        barColor = Color.Blue
                        CapColor = Color.FromArgb(50, Color.Blue)
                    End If
                End If

                If curTrait.TagItem("childcapacitylevel") <> "" Then
                    boxWidth = CSng(Val(curTrait.TagItem("childcapacitylevel")))
                    If boxWidth > barWidth Then
                        barWidth = boxWidth
                        barColor = Color.Blue
                        CapColor = Color.FromArgb(50, Color.Blue)
                    End If
                End If

                textBrush = New SolidBrush(CapColor)
                bounds = New RectangleF(padLeft, ItemTextY + ItemHeight - 2, padWidth, 2)
                g.FillRectangle(textBrush, bounds)
                If barWidth > 0 Then
                    textBrush = New SolidBrush(barColor)
                    ' Levels are treated as percentages of the track. For example, level 40 on a
                    ' 200-pixel track fills 80 pixels.
                    bounds = New RectangleF(padLeft, ItemTextY + ItemHeight - 2, padWidth * barWidth / 100, 2)
                    g.FillRectangle(textBrush, bounds)
                End If
            End If
        End If

        ' Flag icons are drawn after the text so they sit on top of it.
        DrawCharacterFlagIcons(curField, e)

        ' When the row being dropped on is a parent, a gold caption box is drawn at the right
        ' edge, 1.1 times the width of the text. For example, row width 300 and text width 80 give
        ' x = 212 and width 88. Its rectangle is written to m_ChildBox.
        If m_DropTargetField IsNot Nothing AndAlso m_DropTargetField.Data.CollectionKey = curTrait.CollectionKey Then
            Dim curDropTrait As GCATrait
            curDropTrait = m_DropTargetField.Data
            If curDropTrait.TagItem("isparent") <> "" Then
                line1Text = "Make child of"
                msize = g.MeasureString(line1Text, sender.Font)
                txtPnt = New Point((ItemWidth - (msize.Width * 1.1)), ItemTextY)
                zsize = New SizeF(ItemWidth - txtPnt.X, ItemHeight)
                dirtyBrush = Brushes.Black
                textBrush = Brushes.Gold
                atextPen = Pens.Gold
                g.FillRectangle(textBrush, New RectangleF(txtPnt, zsize))
                g.DrawRectangle(atextPen, txtPnt.X, txtPnt.Y, zsize.Width - atextPen.Width, zsize.Height - atextPen.Width)

                strfmt.Alignment = StringAlignment.Center
                bounds = New RectangleF(txtPnt, zsize)
                g.DrawString(line1Text, sender.Font, dirtyBrush, bounds, strfmt)
                m_ChildBox = bounds
            End If
        End If
        ' The focus rectangle is drawn last so it stays visible over everything else.
        e.DrawFocusRectangle()
    End Sub
#End Region

End Module
