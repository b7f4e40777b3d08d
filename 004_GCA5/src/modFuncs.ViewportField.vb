' Owner-draws a single trait row of a list box inside a trait viewport, using column positions and
' widths the caller has already worked out. The row background is picked from selection, highlight
' and odd/even index. Each display column's value is then pulled from the trait's tags and drawn
' clipped to its column, with symbol images packed against the right of the name column. During
' drag-and-drop the caller passes the current drop target, and the row may draw an insertion bar
' and a "Make child of" box whose bounds go back through a ByRef argument. GDI objects this
' routine creates are released through DisposeDrawObjects on both exit paths.
Imports System.Drawing.Imaging
Imports GCA5.modNeededINIFuncs
Imports System.Windows
Imports GCA5Engine
Imports GCA5Engine.modNeededINIFuncs
Imports GCA5Engine.modHelperFunctions
Imports C1.C1Excel
Imports C1.C1Preview
Imports C1.Win.C1FlexGrid


Partial Public Module modFuncs

    ''' <summary>
    ''' ColLefts and ColWidths are indexed by 1-based display column number, so their upper bound
    ''' must reach the column count. ellipsisWidth is the pixel width kept for "..." when text is
    ''' cut. m_ChildBox is written only when the "Make child of" box is drawn; otherwise the
    ''' caller's value stays as it was.
    ''' </summary>
    Public Sub DrawCharacterViewportField(Viewport As TraitViewport, curField As RefField, ColLefts() As Integer, ColWidths() As Integer, ellipsisWidth As Integer, sender As Object, e As DrawItemEventArgs,
                                          Optional m_DropTargetField As RefField = Nothing, Optional ByRef m_ChildBox As RectangleF = Nothing, Optional UseWrapping As Boolean = False)
        Dim s As Integer = e.Bounds.Left
        Dim t As Integer = e.Bounds.Top
        Dim w As Integer = e.Bounds.Width
        Dim h As Integer = e.Bounds.Height
        Dim LeftPos As Integer = 0
        Dim ColWidth As Integer = 0
        Dim DisplayValue As String = ""
        Dim sf As New StringFormat()
        Dim nsf As New StringFormat()
        Dim cColUB As Integer = UBound(ColLefts)
        Dim srcImage As System.Drawing.Bitmap = Nothing
        Dim curChar As GCACharacter
        Dim curColumn As TraitViewportDisplayColumn
        Dim theSymbol As FlagSymbol

        Dim COLORKEY As Color
        Dim SymbolNameIdx As Integer
        Dim iaAttr As ImageAttributes = Nothing

        Dim curTrait As GCATrait
        ' curField.Data must be a GCATrait; the cast throws for anything else.
        curTrait = CType(curField.Data, GCATrait)
        Dim FadeItemLevel As Integer = UIConfig.HiddenItemTransparencyLevel
        Dim FadeDrawLevel As Integer = UIConfig.HiddenItemTransparencyLevel

        ' Rows fade when tagged hide=yes, or when they carry any inactive tag and the owning
        ' character grays out inactive items.
        Dim HideMe As Boolean = False
        If curTrait.TagItem("hide") = "yes" Then HideMe = True
        If curTrait.TagItem("inactive") <> "" Then
            If RootOwnerChar(curTrait).GrayOutInactiveItems Then
                HideMe = True
            End If
        End If
        Dim IsHilited As Boolean = False
        If curTrait.TagItem("highlight") <> "" Then IsHilited = True

        Dim HasBonus As Boolean = False
        If curTrait.BonusListItemsCount > 0 Then HasBonus = True

        Dim IsHeading As Boolean = False : If curTrait.ItemType = TraitTypes.Heading Then IsHeading = True

        sf.Alignment = StringAlignment.Near
        sf.LineAlignment = StringAlignment.Center
        ' Only sf follows UseWrapping; nsf always stays single-line because it draws the fixed
        ' "..." marker.
        If UseWrapping = True Then
            'do nothing
        Else
            sf.FormatFlags = StringFormatFlags.NoWrap
        End If

        nsf.Alignment = StringAlignment.Near
        nsf.LineAlignment = StringAlignment.Center
        nsf.FormatFlags = StringFormatFlags.NoWrap

        Dim Fnt As Font = sender.Font
        Dim TraitFnt As Font = Nothing
        Dim BonusFnt As Font = Nothing
        Dim FadeBrush As SolidBrush = Nothing
        ' Fonts are rebuilt at the list box's own size, so a decoration font changes only family
        ' and style, never row height.
        If Viewport.Display.Decoration.TraitFont IsNot Nothing Then
            TraitFnt = New Font(Viewport.Display.Decoration.TraitFont.FontFamily, Fnt.Size, Viewport.Display.Decoration.TraitFont.Style)
            Fnt = TraitFnt
        End If
        ' BoldFnt is built before the bonus font swap below, so headings use the trait font family
        ' even if the trait has bonus items.
        Dim BoldFnt As New Font(Fnt.FontFamily, Fnt.Size, FontStyle.Bold)
        Dim g As Graphics = e.Graphics
        e.DrawBackground()
        Dim brshTextBrush As System.Drawing.Brush
        Dim brshDrawBrush As System.Drawing.Brush
        Dim DrawPen As System.Drawing.Pen

        ' Traits with bonus items use the bonused text brush and font. When faded, a new brush
        ' with alpha FadeItemLevel replaces the text brush, and that FadeBrush is the only brush
        ' this routine owns and disposes.
        If HasBonus Then
            brshTextBrush = Viewport.Display.Decoration.BonusedTraitTextBrush
            BonusFnt = New Font(Viewport.Display.Decoration.BonusedTraitFont.FontFamily, Fnt.Size, Viewport.Display.Decoration.BonusedTraitFont.Style)
            Fnt = BonusFnt
            If HideMe = True Then FadeBrush = New SolidBrush(Color.FromArgb(FadeItemLevel, Viewport.Display.Decoration.BonusedTraitTextColor)) : brshTextBrush = FadeBrush
        Else
            brshTextBrush = Viewport.Display.Decoration.TraitTextBrush
            If HideMe = True Then FadeBrush = New SolidBrush(Color.FromArgb(FadeItemLevel, Viewport.Display.Decoration.TraitTextColor)) : brshTextBrush = FadeBrush
        End If

        ' pt starts at X 0 rather than e.Bounds.Left, so backgrounds span from the control's left
        ' edge across the bound width.
        Dim pt As New Point(0, t)
        Dim sz As New SizeF(w, h)

        If ((e.State And DrawItemState.Selected) = DrawItemState.Selected) Then

            ' Floating division against integer division tests parity: index 5 gives 2.5 against
            ' 2, so it takes the Alt colours, while index 4 gives 2 against 2.
            If (e.Index / 2 <> e.Index \ 2) Then 'this and the next line produce and odd/even test
                brshTextBrush = Viewport.Display.Decoration.SelectedTraitTextBrushAlt
                ' FadeBrush already exists here because HideMe also created it above, so it is
                ' disposed before the faded selected brush replaces it.
                If HideMe = True Then FadeBrush.Dispose() : FadeBrush = New SolidBrush(Color.FromArgb(FadeItemLevel, Viewport.Display.Decoration.SelectedTraitTextColorAlt)) : brshTextBrush = FadeBrush
                brshDrawBrush = Viewport.Display.Decoration.SelectedTraitDrawBrushAlt
                DrawPen = Viewport.Display.Decoration.SelectedTraitDrawPenAlt
                g.FillRectangle(brshDrawBrush, New RectangleF(pt, sz))
                ' Width and height are shortened by the pen width so the outline stays inside the
                ' row instead of spilling into the next one.
                g.DrawRectangle(DrawPen, pt.X, pt.Y, sz.Width - DrawPen.Width, sz.Height - DrawPen.Width)
            Else
                brshTextBrush = Viewport.Display.Decoration.SelectedTraitTextBrush
                If HideMe = True Then FadeBrush.Dispose() : FadeBrush = New SolidBrush(Color.FromArgb(FadeItemLevel, Viewport.Display.Decoration.SelectedTraitTextColor)) : brshTextBrush = FadeBrush
                brshDrawBrush = Viewport.Display.Decoration.SelectedTraitDrawBrush
                DrawPen = Viewport.Display.Decoration.SelectedTraitDrawPen
                g.FillRectangle(brshDrawBrush, New RectangleF(pt, sz))
                g.DrawRectangle(DrawPen, pt.X, pt.Y, sz.Width - DrawPen.Width, sz.Height - DrawPen.Width)
            End If

        ElseIf IsHilited Then
            ' Highlight applies only to unselected rows and ignores parity.
            brshDrawBrush = Viewport.Display.Decoration.HilitedTraitDrawBrush
            DrawPen = Viewport.Display.Decoration.HilitedTraitDrawPen
            g.FillRectangle(brshDrawBrush, New RectangleF(pt, sz))
            g.DrawRectangle(DrawPen, pt.X, pt.Y, sz.Width - DrawPen.Width, sz.Height - DrawPen.Width)
        Else

            If (e.Index / 2 <> e.Index \ 2) Then 'this and the next line produce and odd/even test
                brshDrawBrush = Viewport.Display.Decoration.TraitDrawBrushAlt
                DrawPen = Viewport.Display.Decoration.TraitDrawPenAlt
                g.FillRectangle(brshDrawBrush, New RectangleF(pt, sz))
                g.DrawRectangle(DrawPen, pt.X, pt.Y, sz.Width - DrawPen.Width, sz.Height - DrawPen.Width)
            Else
                brshDrawBrush = Viewport.Display.Decoration.TraitDrawBrush
                DrawPen = Viewport.Display.Decoration.TraitDrawPen
                g.FillRectangle(brshDrawBrush, New RectangleF(pt, sz))
                g.DrawRectangle(DrawPen, pt.X, pt.Y, sz.Width - DrawPen.Width, sz.Height - DrawPen.Width)
            End If

        End If

        ' A row whose trait is the current drop target gets a 2-pixel black bar along its top edge
        ' to mark the insertion point.
        If m_DropTargetField IsNot Nothing _
        AndAlso m_DropTargetField.Data.CollectionKey = curTrait.CollectionKey Then
            sz = New SizeF(w, 2)
            brshDrawBrush = System.Drawing.Brushes.Black
            g.FillRectangle(brshDrawBrush, New RectangleF(pt, sz))
        End If

        Dim cCol As Integer
        Dim ty As Integer

        ' rowData is 1-based like the column arrays. Columns with an empty Tag leave their entry
        ' as Nothing, which draws as no text.
        Dim rowData(cColUB) As String
        For cCol = 1 To Viewport.Display.Columns().Count
            curColumn = Viewport.Display.Column(cCol)
            If curColumn.Tag = "" Then
                'do nothing
            Else
                ' Formatted columns go through FormatViewportColumnValue; others show the raw tag
                ' text.
                If curColumn.TagIsFormatted Then
                    rowData(cCol) = FormatViewportColumnValue(curTrait, curColumn)
                Else
                    rowData(cCol) = curTrait.TagItem(curColumn.Tag)
                End If
            End If
        Next

        'if a heading, then overwrite the display values here
        If IsHeading Then
            ' Headings blank every column and show only their name in the name column.
            For tc As Integer = 0 To cColUB
                rowData(tc) = ""
            Next
            rowData(Viewport.Display.NameColumn) = curTrait.Name
        End If

        For ty = 1 To Viewport.Display.Columns().Count
            ' sf is reused for every column, so its alignment is reset from each column before
            ' measuring and drawing.
            sf.Alignment = Viewport.Display.Column(ty).Alignment
            DisplayValue = rowData(ty)
            LeftPos = ColLefts(ty)
            ColWidth = ColWidths(ty)

            ' An indentme tag shifts the name 16 pixels right without narrowing the column.
            If ty = Viewport.Display.NameColumn AndAlso curTrait.TagItem("indentme") <> "" Then
                LeftPos += 16
            End If

            ' Component rows indent 16 pixels per level from the column's own left, replacing any
            ' indentme shift. IsComponent 2 gives LeftPos + 32 and a width 32 narrower.
            If ty = Viewport.Display.NameColumn AndAlso curField.IsComponent > 0 Then
                LeftPos = ColLefts(ty) + (16 * curField.IsComponent)
                ColWidth = ColWidth - (16 * curField.IsComponent)
            End If

            If ty = Viewport.Display.NameColumn AndAlso curTrait.SymbolNames.Count > 0 Then  'and it actually has some symbols
                curChar = curTrait.Owner
                If curChar.ShowCharacterTraitSymbols Then
                    ' Symbols are packed from the column's right edge leftward, last name first,
                    ' and the text width is cut to what remains. With ColWidth 200 and two
                    ' 16-pixel symbols, the last is drawn at LeftPos + 184, the other at LeftPos +
                    ' 168, and the name gets 168.
                    Dim RightMargin As Integer = ColWidth
                    iaAttr = New ImageAttributes()
                    COLORKEY = Color.White
                    ' Keying white to white makes pure white pixels in symbol images transparent.
                    iaAttr.SetColorKey(COLORKEY, COLORKEY)
                    Dim YVertPadding As Integer = 0
                    ' Symbols are centred on the assumption that they are 16 pixels tall; a
                    ' 20-pixel row gives (20 - 16) \ 2 = 2 pixels of top padding.
                    If h > 16 Then YVertPadding = (h - 16) \ 2
                    For SymbolNameIdx = curTrait.SymbolNames.Count To 1 Step -1
                        ' Names with no entry in the character's symbol collection, and symbols
                        ' with no image, are skipped. An image that is not a Bitmap stops symbol
                        ' drawing for the rest of the row.
                        If (curChar.Symbols.Contains(curTrait.SymbolNames(SymbolNameIdx))) Then
                            theSymbol = CType(curChar.Symbols(curTrait.SymbolNames(SymbolNameIdx)), FlagSymbol)
                            If theSymbol.Image Is Nothing Then Continue For
                            Try
                                srcImage = CType(theSymbol.Image, System.Drawing.Bitmap)
                            Catch ex As Exception
                                Exit For
                            End Try
                            RightMargin -= srcImage.Width
                            pt = New Point(LeftPos + RightMargin, t + YVertPadding)
                            g.DrawImage(srcImage, New Rectangle(pt.X, pt.Y, srcImage.Width, srcImage.Height), 0, 0, srcImage.Width, srcImage.Height, GraphicsUnit.Pixel, iaAttr)
                        End If
                    Next
                    ColWidth = RightMargin
                End If
            End If


            pt = New Point(LeftPos, t)
            sz = New SizeF(ColWidth, h)

            Dim fNm As Font
            If IsHeading Then
                fNm = BoldFnt
            Else : fNm = Fnt
            End If

            If UseWrapping = True Then
                'do nothing for now
            Else
                ' In non-wrapping mode, text wider than the column is measured again in a layout
                ' box narrowed by ellipsisWidth. The text rectangle shrinks to that measured
                ' width, and "..." is drawn right after it. With ColWidth 100 and ellipsisWidth
                ' 12, the text must fit in 88 pixels.
                Dim szWorks As SizeF = g.MeasureString(DisplayValue, fNm)
                If szWorks.Width > ColWidth Then
                    szWorks = g.MeasureString(DisplayValue, fNm, ColWidth - ellipsisWidth, sf)
                    ' If the ellipsis leaves no room, the text width is forced to 1, so the marker
                    ' starts near the column's left edge.
                    If ColWidth - ellipsisWidth < 1 Then szWorks.Width = 1
                    sz = New SizeF(szWorks.Width, h)

                    g.DrawString("...", fNm, brshTextBrush, New RectangleF(New Point(CInt(LeftPos + sz.Width), t), New SizeF(ellipsisWidth, h)), nsf)
                End If
            End If

            Dim rectf As RectangleF = New RectangleF(pt, sz)


            If IsHeading Then
                g.DrawString(DisplayValue, fNm, brshTextBrush, rectf, sf)
            Else
                g.DrawString(DisplayValue, fNm, brshTextBrush, rectf, sf)
            End If

        Next


        ' Headings skip flag icons and the child box. Both paths draw the focus rectangle and
        ' dispose the drawing objects.
        If Not IsHeading Then
            DrawCharacterFlagIcons(curField, ColLefts(Viewport.Display.NameColumn), e)

            If Not m_DropTargetField Is Nothing Then
                If m_DropTargetField.Data.CollectionKey = curTrait.CollectionKey Then
                    Dim ParentTrait As GCATrait = m_DropTargetField.Data
                    ' The gold "Make child of" box is drawn at the row's right only when this row
                    ' is the drop target and that trait carries an isparent tag.
                    If ParentTrait.TagItem("isparent") <> "" Then
                        DisplayValue = "Make child of"
                        ' The measured text width is padded by 10 percent, and the box runs from w
                        ' minus that width to w.
                        Dim scOK As Double = g.MeasureString(DisplayValue, Fnt).Width * 1.1   'it says it's bigger but there's extra padding, so let's see how that looks...
                        pt = New Point(CInt(w - scOK), t)
                        sz = New SizeF(w - pt.X, h)

                        brshTextBrush = Brushes.Black
                        brshDrawBrush = System.Drawing.Brushes.Gold
                        DrawPen = System.Drawing.Pens.Gold

                        g.FillRectangle(brshDrawBrush, New RectangleF(pt, sz))
                        g.DrawRectangle(DrawPen, pt.X, pt.Y, sz.Width - DrawPen.Width, sz.Height - DrawPen.Width)

                        ' Changing sf's alignment here affects nothing else, because sf is
                        ' disposed right after.
                        sf.Alignment = StringAlignment.Center
                        Dim rectf As RectangleF = New RectangleF(pt, sz)
                        g.DrawString(DisplayValue, Fnt, brshTextBrush, rectf, sf)

                        ' The box bounds go back to the caller through the ByRef argument.
                        m_ChildBox = rectf
                    End If
                End If
            End If
            e.DrawFocusRectangle()
        Else
            e.DrawFocusRectangle()
            DisposeDrawObjects(sf, nsf, iaAttr, TraitFnt, BonusFnt, BoldFnt, FadeBrush)
            Exit Sub
        End If
        DisposeDrawObjects(sf, nsf, iaAttr, TraitFnt, BonusFnt, BoldFnt, FadeBrush)
    End Sub

    ''' <summary>
    ''' Disposes each item that is not Nothing, in order. Decoration brushes and sender.Font are
    ''' never passed in, so shared drawing objects stay alive.
    ''' </summary>
    Private Sub DisposeDrawObjects(ParamArray items() As IDisposable)
        For Each item As IDisposable In items
            If item IsNot Nothing Then item.Dispose()
        Next
    End Sub

End Module
