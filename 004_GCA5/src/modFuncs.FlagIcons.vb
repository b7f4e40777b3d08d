Imports GCA5.CustomExtensions
Imports GCA5Engine
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Diagnostics.CodeAnalysis
Imports System.Drawing.Imaging
Imports System.Reflection
Imports System.Security.Cryptography
Imports System.Xml.Serialization

Partial Public Module modFuncs

    ''' <summary>
    ''' Paints one list row: the status icon at the left, tree connector lines and the expander at
    ''' the component's indent, then the flag icons in the two rightmost 16-pixel slots.
    ''' </summary>
    Public Sub DrawCharacterFlagIcons(ByVal curField As GCA5Engine.RefField, ByVal NameColLeft As Integer, ByVal e As System.Windows.Forms.DrawItemEventArgs)
        'this draws the indicators (P flag, taboo flag,
        'did it cost points? etc)

        Dim tmpImage As Bitmap
        Dim iLeft As Integer
        Dim iTop As Integer
        Dim iWidth As Integer
        Dim iHeight As Integer
        Dim iCounter As Integer
        Dim boolDrawnItem As Boolean
        Dim strNeedsCheck As String
        Dim strDeffed As String
        Dim curTrait As GCATrait
        Dim curPen As Pen
        Dim isParent As Boolean, drewOne As Boolean
        Dim g As Graphics
        Dim iconLeftCol As Integer, iconLeftXOffset As Integer 'positions to draw the icons
        Dim iconPlace As Integer
        Dim xferAttr As ImageAttributes
        Dim hiddenAttr As ImageAttributes
        Dim alphaMatrix As ColorMatrix
        Dim hiddenAlpha As Integer
        Dim hideGrayOutItem As Boolean
        Dim iconHalfHeightDiff As Integer 'where to draw the icons, vertically, based on the ICON height and the BOX height.
        'if the text's taller than this, then draw the icon a little further down to keep it vertically aligned with the text.

        Dim pt As Point
        Dim pt2 As Point 'next two are for the tree lines on the components.
        Dim pt3 As Point
        With e.Bounds
            iLeft = .Left
            iTop = .Top
            iWidth = .Width 'this is the total width of the listbox
            iHeight = .Height 'total height of just this one item
        End With
        iconLeftXOffset = 16
        iconLeftCol = 0
        tmpImage = Nothing
        pt = New Point
        strNeedsCheck = ""
        boolDrawnItem = False
        curTrait = CType(curField.Data, GCATrait)
        iconHalfHeightDiff = 0
        ' Icons are 16 pixels tall, so taller rows centre them. A 24-pixel row gives (24-16)\2 =
        ' 4; rows of 16 pixels or less get 0.
        If iHeight > 16 Then
            iconHalfHeightDiff = (iHeight - 16) \ 2
        End If
        xferAttr = New ImageAttributes
        ' The colour key makes pure white pixels of each icon skip drawing, so whatever is already
        ' on the row shows through.
        xferAttr.SetColorKey(Color.White, Color.White) 'setting .Transparent for these icons doesn't work, so the white/blank parts of the icons are just skipped.
        hiddenAlpha = UIConfig.HiddenItemTransparencyLevel
        hideGrayOutItem = False
        ' Only the exact value "yes" hides the item. An inactive item is grayed only when its root
        ' character asks for it.
        If curTrait.TagItem("hide") = "yes" Then
            hideGrayOutItem = True
        End If
        If curTrait.TagItem("inactive") <> "" Then
            If RootOwnerChar(curTrait).GrayOutInactiveItems Then 'if the character is set to gray this out, gray it out.
                hideGrayOutItem = True
            End If
        End If

        If hideGrayOutItem = True Then
            hiddenAttr = New ImageAttributes
            hiddenAttr.SetColorKey(Color.White, Color.White)
            ' A level of 250 leaves hidden icons unfaded. Any other level scales alpha by
            ' level/255; for example 128 gives a factor of about 0.502.
            If UIConfig.HiddenItemTransparencyLevel <> 250 Then
                'ok, when you hit on an item, you want to show the full hidden color.
                'but it too often messes with the text, making it VERY hard to read.
                'most people, most of the time, probably want to be reminded that it's NOT valid.
                alphaMatrix = New ColorMatrix
                alphaMatrix.Matrix33 = CSng(hiddenAlpha / 255)
                hiddenAttr.SetColorMatrix(alphaMatrix)
                ' From here on, every icon drawn with xferAttr is both faded and white-keyed. The
                ' tree expand and collapse images pass no attributes, so they stay at full opacity
                ' and are not colour-keyed.
                xferAttr = hiddenAttr
            End If
        End If

        isParent = False
        drewOne = False
        If curTrait.Children.Count > 0 OrElse curTrait.TagItem("pkids") <> "" Then
            isParent = True
        End If
        If curTrait.TagItem("collapse") <> "" Then
            drewOne = True
        End If
        g = e.Graphics


        If Trim(curTrait.TagItem("deffrom")) <> "" Then
            strDeffed = "d"
        Else
            strDeffed = " "
        End If
        ' The order of these checks matters. A "/" in cost, or an up or down tag, overrides the
        ' "d" set above, so "c" wins over "d".
        If InStr(curTrait.TagItem("cost"), "/") > 0 Then
            strDeffed = "c" 'points tracked
        End If
        If curTrait.TagItem("up") <> "" OrElse curTrait.TagItem("down") <> "" Then
            strDeffed = "c"
        End If
        ' strNeedsCheck is always two characters. The first is "P" when the trait does not need
        ' checking, otherwise a space; the second is "d", "c" or a space. "  " (two spaces)
        ' matches no case below.
        If curTrait.NeedsCheck = False Then
            strNeedsCheck = "P" & strDeffed
        Else
            strNeedsCheck = " " & strDeffed
        End If

        ' A failed taboo always draws an icon and falls back to the plain taboo image. The
        ' non-taboo branch below draws nothing for "  ".
        If curTrait.TabooFailed Then
            boolDrawnItem = True
            Select Case strNeedsCheck
                Case "P "
                    tmpImage = New Bitmap(My.Resources.list_16_taboo_p)
                Case " d"
                    tmpImage = New Bitmap(My.Resources.list_16_taboo_d)
                Case "Pd"
                    tmpImage = New Bitmap(My.Resources.list_16_taboo_pd)
                Case " c"
                    tmpImage = New Bitmap(My.Resources.list_16_taboo_c)
                Case "Pc"
                    tmpImage = New Bitmap(My.Resources.list_16_taboo_pc)
                Case Else
                    tmpImage = New Bitmap(My.Resources.list_16_taboo)
            End Select
        Else
            boolDrawnItem = True
            Select Case strNeedsCheck
                Case "P "
                    tmpImage = New Bitmap(My.Resources.list_16_p)
                Case " d"
                    tmpImage = New Bitmap(My.Resources.list_16_d)
                Case "Pd"
                    tmpImage = New Bitmap(My.Resources.list_16_pd)
                Case " c"
                    tmpImage = New Bitmap(My.Resources.list_16_c)
                Case "Pc"
                    tmpImage = New Bitmap(My.Resources.list_16_pc)
                Case Else
                    boolDrawnItem = False
            End Select
        End If

        If boolDrawnItem Then
            pt = New Point(iconLeftCol, iTop + iconHalfHeightDiff)
            ' The status icon always starts at x 0 rather than at the row's Left bound.
            g.DrawImage(tmpImage, New Rectangle(pt.X, pt.Y, tmpImage.Width, tmpImage.Height), 0, 0, tmpImage.Width, tmpImage.Height, GraphicsUnit.Pixel, xferAttr)
        End If

        If curField.IsComponent > 0 Then
            'if this is a component, draw the line connecting this to it's parent
            curPen = curField.LinePen

            ' The connector for a component sits half an icon into its indent slot. With
            ' NameColLeft 40 and IsComponent 2, the horizontal stub runs from x 64 (40-16+32+8) to
            ' x 72 (40-16+32+16) at the row's middle.
            pt = New Point(NameColLeft - iconLeftXOffset + (iconLeftXOffset * curField.IsComponent) + (iconLeftXOffset \ 2), iTop + (iHeight \ 2))
            pt2 = New Point(NameColLeft - iconLeftXOffset + (iconLeftXOffset * curField.IsComponent) + iconLeftXOffset, pt.Y)
            g.DrawLine(curPen, pt, pt2)
            pt3 = New Point(pt.X, iTop)
            ' The last component's vertical line stops at the middle, giving an "L" shape. Any
            ' other component's line runs the full row height so it joins the next sibling.
            If curField.IsLastComponent = True Then
                pt2 = New Point(pt.X, pt.Y)
            Else
                pt2 = New Point(pt.X, iTop + iHeight)
            End If
            g.DrawLine(curPen, pt3, pt2)
            For iCounter = 1 To curField.IsComponent - 1
                ' OutsideComponentLinesToDraw is a bitmask. Bit value 2^iCounter asks for a
                ' pass-through vertical line at ancestor depth iCounter; depth 1 tests value 2 and
                ' depth 2 tests value 4. Bit value 1 is never tested, and any nonzero And result
                ' counts as true.
                If (curField.OutsideComponentLinesToDraw And CType(2 ^ iCounter, Long)) Then
                    pt3 = New Point(NameColLeft - iconLeftXOffset + (iconLeftXOffset * iCounter) + (iconLeftXOffset \ 2), iTop)
                    pt2 = New Point(pt3.X, iTop + iHeight)
                    g.DrawLine(curPen, pt3, pt2)
                End If
            Next iCounter
        End If

        ' The collapse tag takes precedence over isParent, so a collapsed item shows the expand
        ' image even when it has children or pkids.
        If drewOne Then
            ' The expander sits one slot left of the component's connector. For a top-level item
            ' (IsComponent 0), it lands 16 pixels left of NameColLeft.
            pt = New Point(NameColLeft - iconLeftXOffset + (iconLeftXOffset * curField.IsComponent), iTop)

            tmpImage = New Bitmap(My.Resources.alpha_16_tree_expand)
            g.DrawImage(tmpImage, New Rectangle(pt.X, pt.Y, tmpImage.Width, tmpImage.Height), 0, 0, tmpImage.Width, tmpImage.Height, GraphicsUnit.Pixel)
        ElseIf isParent Then
            pt = New Point(NameColLeft - iconLeftXOffset + (iconLeftXOffset * curField.IsComponent), iTop)
            tmpImage = New Bitmap(My.Resources.alpha_16_tree_collapse)
            g.DrawImage(tmpImage, New Rectangle(pt.X, pt.Y, tmpImage.Width, tmpImage.Height), 0, 0, tmpImage.Width, tmpImage.Height, GraphicsUnit.Pixel)
        End If

        ' The right-hand icons take the last two 16-pixel slots of the list's width. A width of
        ' 300 gives iconLeftCol 268 and iconPlace 284.
        iconLeftCol = iWidth - iconLeftXOffset * 2
        iconPlace = iWidth - iconLeftXOffset
        ' Only one of locked, inactive, keep, linked or linkedfrom is shown, in that priority
        ' order. The gms, points-over and waslevel icons below are drawn later into the same slot,
        ' on top of it.
        If curTrait.TagItem("locked") <> "" Then
            tmpImage = New Bitmap(My.Resources.list_16_lock)
            pt = New Point(iconLeftCol, iTop + iconHalfHeightDiff)
            g.DrawImage(tmpImage, New Rectangle(pt.X, pt.Y, tmpImage.Width, tmpImage.Height), 0, 0, tmpImage.Width, tmpImage.Height, GraphicsUnit.Pixel, xferAttr)
        ElseIf curTrait.TagItem("inactive") <> "" Then
            tmpImage = New Bitmap(My.Resources.list_16_stop)
            pt = New Point(iconLeftCol, iTop + iconHalfHeightDiff)
            g.DrawImage(tmpImage, New Rectangle(pt.X, pt.Y, tmpImage.Width, tmpImage.Height), 0, 0, tmpImage.Width, tmpImage.Height, GraphicsUnit.Pixel, xferAttr)
        ElseIf curTrait.TagItem("keep") <> "" Then
            tmpImage = New Bitmap(My.Resources.list_16_link)
            pt = New Point(iconLeftCol, iTop + iconHalfHeightDiff)
            g.DrawImage(tmpImage, New Rectangle(pt.X, pt.Y, tmpImage.Width, tmpImage.Height), 0, 0, tmpImage.Width, tmpImage.Height, GraphicsUnit.Pixel, xferAttr)
        ElseIf curTrait.TagItem("linked") <> "" Then
            If curTrait.TagItem("linkedname") = "" Then
                ' An empty linkedname gets the broken-link image, which marks a link that never
                ' resolved to an item.
                tmpImage = GetResourceImage("list_16_link_break") 'differentiates in the UI whether
                'the item has its name resolved or it's just an abstract name of a missing item.
            Else
                tmpImage = GetResourceImage("list_16_link")
            End If
            pt = New Point(iconLeftCol, iTop + iconHalfHeightDiff)
            g.DrawImage(tmpImage, New Rectangle(pt.X, pt.Y, tmpImage.Width, tmpImage.Height), 0, 0, tmpImage.Width, tmpImage.Height, GraphicsUnit.Pixel, xferAttr)
        ElseIf curTrait.TagItem("linkedfrom") <> "" Then
            ' For linkedfrom, a non-empty brokenlinks tag switches to the broken-link image.
            If curTrait.TagItem("brokenlinks") = "" Then
                tmpImage = GetResourceImage("list_16_link")
            Else
                tmpImage = GetResourceImage("list_16_link_break")
            End If
            pt = New Point(iconLeftCol, iTop + iconHalfHeightDiff)
            g.DrawImage(tmpImage, New Rectangle(pt.X, pt.Y, tmpImage.Width, tmpImage.Height), 0, 0, tmpImage.Width, tmpImage.Height, GraphicsUnit.Pixel, xferAttr)
        End If

        If curTrait.TagItem("gms") <> "" Then
            tmpImage = New Bitmap(My.Resources.alpha_16_watch)
            pt = New Point(iconLeftCol, iTop + iconHalfHeightDiff)
            g.DrawImage(tmpImage, New Rectangle(pt.X, pt.Y, tmpImage.Width, tmpImage.Height), 0, 0, tmpImage.Width, tmpImage.Height, GraphicsUnit.Pixel, xferAttr)
        End If

        If curTrait.IsPointsOver Then
            tmpImage = New Bitmap(My.Resources.alpha_16_flag_green)

            pt = New Point(iconLeftCol, iTop + iconHalfHeightDiff)
            g.DrawImage(tmpImage, New Rectangle(pt.X, pt.Y, tmpImage.Width, tmpImage.Height), 0, 0, tmpImage.Width, tmpImage.Height, GraphicsUnit.Pixel, xferAttr)
        End If

        '-"was level" (used when a level advancement takes more than one level (an increment of more than 1 to hit the
        'next level).  it'll put 1 point into each levelling skill until it wraps to the next level then tag it "was level"
        'so you can't buy 2 points into the same skill to increment several levels and not pay points into other skills.
        If curTrait.TagItem("waslevel") <> "" Then
            tmpImage = New Bitmap(My.Resources.alpha_16_pin_blue)
            pt = New Point(iconLeftCol, iTop + iconHalfHeightDiff)
            g.DrawImage(tmpImage, New Rectangle(pt.X, pt.Y, tmpImage.Width, tmpImage.Height), 0, 0, tmpImage.Width, tmpImage.Height, GraphicsUnit.Pixel, xferAttr)
        End If

        boolDrawnItem = False

        ' The isparent tag is preferred over the children count, and either draws into the
        ' rightmost slot.
        If curTrait.TagItem("isparent") <> "" Then
            tmpImage = New Bitmap(My.Resources.alpha_16_parent_open)
            boolDrawnItem = True
        ElseIf curTrait.Children.Count > 0 Then
            tmpImage = New Bitmap(My.Resources.alpha_16_parent_closed)
            boolDrawnItem = True
        End If
        If boolDrawnItem Then
            pt = New Point(iconPlace, iTop + iconHalfHeightDiff)
            g.DrawImage(tmpImage, New Rectangle(pt.X, pt.Y, tmpImage.Width, tmpImage.Height), 0, 0, tmpImage.Width, tmpImage.Height, GraphicsUnit.Pixel, xferAttr)
        End If

        If curTrait.ParentKey <> "" Then
            Dim tmptrait As GCATrait
            ' ParentKey may name an item that is no longer present, so the result is checked for
            ' Nothing before use.
            tmptrait = curTrait.Owner.Items(curTrait.ParentKey)
            If tmptrait IsNot Nothing Then
                ' A childprofile that is missing or not numeric reads as 0 through Val and draws
                ' nothing.
                Select Case CInt(Val(tmptrait.TagItem("childprofile")))
                    Case 1 'this points to alt/child record hierarchies, but has no base record of its own
                        tmpImage = New Bitmap(My.Resources.alpha_16_alts)
                        pt = New Point(iconPlace, iTop + iconHalfHeightDiff)
                        g.DrawImage(tmpImage, New Rectangle(pt.X, pt.Y, tmpImage.Width, tmpImage.Height), 0, 0, tmpImage.Width, tmpImage.Height, GraphicsUnit.Pixel, xferAttr)
                    Case 2 'this points to record hierarchies but has its own record already in place.
                        tmpImage = New Bitmap(My.Resources.alpha_16_shared_mods)
                        pt = New Point(iconPlace, iTop + iconHalfHeightDiff)
                        g.DrawImage(tmpImage, New Rectangle(pt.X, pt.Y, tmpImage.Width, tmpImage.Height), 0, 0, tmpImage.Width, tmpImage.Height, GraphicsUnit.Pixel, xferAttr)
                    Case Else
                        'nothing to do.
                End Select
            End If

        End If

        'bundle *has* an ID mark.  otherwise, there'd be nothing to group into it.
        If curTrait.TagItem("pkids") <> "" Then
            'draw bundle icon
            tmpImage = New Bitmap(My.Resources.alpha_16_bundle)
            ' The bundle icon is drawn last into the rightmost slot, so it covers the parent or
            ' child-profile icon drawn there.
            pt = New Point(iconPlace, iTop + iconHalfHeightDiff)
            g.DrawImage(tmpImage, New Rectangle(pt.X, pt.Y, tmpImage.Width, tmpImage.Height), 0, 0, tmpImage.Width, tmpImage.Height, GraphicsUnit.Pixel, xferAttr)
        End If
    End Sub
    ''' <summary>
    ''' Lighter overload for rows with no RefField. It draws no tree lines and does no hiding or
    ''' graying. Up and down tags do not yield "c", any ParentKey shows the link icon, and waslevel
    ''' goes in the rightmost slot rather than the one beside it.
    ''' </summary>
    Public Sub DrawCharacterFlagIcons(curItem As GCATrait, e As DrawItemEventArgs)
        Dim tmpImage As Bitmap
        Dim iLeft As Integer
        Dim iTop As Integer
        Dim iWidth As Integer
        Dim iHeight As Integer
        Dim boolDrawnItem As Boolean
        Dim strNeedsCheck As String
        Dim strDeffed As String
        Dim g As Graphics
        Dim iconLeftCol As Integer, iconLeftXOffset As Integer 'positions to draw the icons
        Dim iconPlace As Integer
        Dim xferAttr As ImageAttributes
        Dim iconHalfHeightDiff As Integer 'where to draw the icons, vertically, based on the ICON height and the BOX height.
        'if the text's taller than this, then draw the icon a little further down to keep it vertically aligned with the text.

        Dim pt As Point
        With e.Bounds
            iLeft = .Left
            iTop = .Top
            iWidth = .Width 'this is the total width of the listbox
            iHeight = .Height 'total height of just this one item
        End With
        iconLeftXOffset = 16
        iconLeftCol = 0
        tmpImage = Nothing
        pt = New Point
        strNeedsCheck = ""

        boolDrawnItem = False

        g = e.Graphics

        iconHalfHeightDiff = 0
        If iHeight > 16 Then
            iconHalfHeightDiff = (iHeight - 16) \ 2
        End If

        xferAttr = New ImageAttributes
        xferAttr.SetColorKey(Color.White, Color.White)

        ' strDeffed is always overwritten by the If below; the empty value never reaches
        ' strNeedsCheck.
        strDeffed = ""
        If Trim(curItem.TagItem("deffrom")) <> "" Then
            strDeffed = "d"
        Else
            strDeffed = " "
        End If
        If InStr(curItem.TagItem("cost"), "/") > 0 Then
            strDeffed = "c" 'points tracked
        End If

        If curItem.NeedsCheck = False Then
            strNeedsCheck = "P" & strDeffed
        Else
            strNeedsCheck = " " & strDeffed
        End If

        If curItem.TabooFailed Then
            boolDrawnItem = True
            Select Case strNeedsCheck
                Case "P "
                    tmpImage = New Bitmap(My.Resources.list_16_taboo_p)
                Case " d"
                    tmpImage = New Bitmap(My.Resources.list_16_taboo_d)
                Case "Pd"
                    tmpImage = New Bitmap(My.Resources.list_16_taboo_pd)
                Case " c"
                    tmpImage = New Bitmap(My.Resources.list_16_taboo_c)
                Case "Pc"
                    tmpImage = New Bitmap(My.Resources.list_16_taboo_pc)
                Case Else
                    tmpImage = New Bitmap(My.Resources.list_16_taboo)
            End Select
        Else
            boolDrawnItem = True
            Select Case strNeedsCheck
                Case "P "
                    tmpImage = New Bitmap(My.Resources.list_16_p)
                Case " d"
                    tmpImage = New Bitmap(My.Resources.list_16_d)
                Case "Pd"
                    tmpImage = New Bitmap(My.Resources.list_16_pd)
                Case " c"
                    tmpImage = New Bitmap(My.Resources.list_16_c)
                Case "Pc"
                    tmpImage = New Bitmap(My.Resources.list_16_pc)
                Case Else
                    boolDrawnItem = False
            End Select
        End If

        If boolDrawnItem Then
            pt = New Point(iconLeftCol, iTop + iconHalfHeightDiff)
            g.DrawImage(tmpImage, New Rectangle(pt.X, pt.Y, tmpImage.Width, tmpImage.Height), 0, 0, tmpImage.Width, tmpImage.Height, GraphicsUnit.Pixel, xferAttr)
        End If

        iconLeftCol = iWidth - iconLeftXOffset * 2
        iconPlace = iWidth - iconLeftXOffset
        If curItem.TagItem("locked") <> "" Then
            tmpImage = New Bitmap(My.Resources.list_16_lock)
            pt = New Point(iconLeftCol, iTop + iconHalfHeightDiff)
            g.DrawImage(tmpImage, New Rectangle(pt.X, pt.Y, tmpImage.Width, tmpImage.Height), 0, 0, tmpImage.Width, tmpImage.Height, GraphicsUnit.Pixel, xferAttr)
        ElseIf curItem.TagItem("keep") <> "" OrElse curItem.ParentKey <> "" Then
            tmpImage = New Bitmap(My.Resources.list_16_link)
            pt = New Point(iconLeftCol, iTop + iconHalfHeightDiff)
            g.DrawImage(tmpImage, New Rectangle(pt.X, pt.Y, tmpImage.Width, tmpImage.Height), 0, 0, tmpImage.Width, tmpImage.Height, GraphicsUnit.Pixel, xferAttr)
        End If

        If curItem.TagItem("gms") <> "" Then
            tmpImage = New Bitmap(My.Resources.alpha_16_watch)
            pt = New Point(iconLeftCol, iTop + iconHalfHeightDiff)
            g.DrawImage(tmpImage, New Rectangle(pt.X, pt.Y, tmpImage.Width, tmpImage.Height), 0, 0, tmpImage.Width, tmpImage.Height, GraphicsUnit.Pixel, xferAttr)
        End If

        If curItem.IsPointsOver Then
            tmpImage = New Bitmap(My.Resources.alpha_16_flag_green)
            pt = New Point(iconLeftCol, iTop + iconHalfHeightDiff)
            g.DrawImage(tmpImage, New Rectangle(pt.X, pt.Y, tmpImage.Width, tmpImage.Height), 0, 0, tmpImage.Width, tmpImage.Height, GraphicsUnit.Pixel, xferAttr)
        End If

        '-"was level" (used when a level advancement takes more than one level (an increment of more than 1 to hit the
        'next level).  it'll put 1 point into each levelling skill until it wraps to the next level then tag it "was level"
        'so you can't buy 2 points into the same skill to increment several levels and not pay points into other skills.
        If curItem.TagItem("waslevel") <> "" Then
            tmpImage = New Bitmap(My.Resources.alpha_16_pin_blue)
            pt = New Point(iconPlace, iTop + iconHalfHeightDiff)
            g.DrawImage(tmpImage, New Rectangle(pt.X, pt.Y, tmpImage.Width, tmpImage.Height), 0, 0, tmpImage.Width, tmpImage.Height, GraphicsUnit.Pixel, xferAttr)
        End If

    End Sub

    ''' <summary>
    ''' "Sword" and "Broad" give "Sword (Broad)". An empty Ext returns Name unchanged.
    ''' </summary>
    Public Function ReturnFullName(ByVal Name As String, ByVal Ext As String) As String
        Dim tmp As String
        tmp = ""
        If Ext <> "" Then
            tmp = Name & " (" & Ext & ")"
        Else
            tmp = Name
        End If
        Return tmp
    End Function

    'for checking flags/debugging
    Public Function CatAny(ByVal itemCatList As String, GivenCatList As String) As Boolean
        'if it has ANY of the categories in the GIVEN list, return true.
        Dim TraitCategories(0) As String, i As Integer
        Dim boolHasCat As Boolean

        ' Index 0 of the parsed array is never tested. If the given list yields nothing above
        ' index 0, CatAny returns False while CatAll and CatNone return True.
        CatAny = False
        TraitCategories = ParseArray(GivenCatList, ",", ParserMatch.None)
        For i = 1 To UBound(TraitCategories)
            boolHasCat = InCat(TraitCategories(i), itemCatList)
            If boolHasCat = True Then
                CatAny = True
                Exit For
            End If
        Next i
    End Function

    ''' <summary>
    ''' Stops at the first given category the item lacks.
    ''' </summary>
    Public Function CatAll(ByVal itemCatList As String, GivenCatList As String) As Boolean
        'if it has ALL of the categories in the GIVEN list, return true.
        Dim TraitCategories(0) As String, i As Integer
        Dim boolHasCat As Boolean

        CatAll = True
        TraitCategories = ParseArray(GivenCatList, ",", ParserMatch.None)
        For i = 1 To UBound(TraitCategories)
            boolHasCat = InCat(TraitCategories(i), itemCatList)
            If boolHasCat = False Then
                CatAll = False
                Exit For
            End If
        Next i
    End Function

    ''' <summary>
    ''' Stops at the first given category the item has.
    ''' </summary>
    Public Function CatNone(ByVal itemCatList As String, GivenCatList As String) As Boolean
        'if it has NONE of the categories in the GIVEN list, return true.
        Dim TraitCategories(0) As String, i As Integer
        Dim boolHasCat As Boolean

        CatNone = True
        TraitCategories = ParseArray(GivenCatList, ",", ParserMatch.None)
        For i = 1 To UBound(TraitCategories)
            boolHasCat = InCat(TraitCategories(i), itemCatList)
            If boolHasCat = True Then
                CatNone = False
                Exit For
            End If
        Next i
    End Function

    ''' <summary>
    ''' Returns the 1-based position of the chosen entry in Choices. It returns 0 for Nothing, an
    ''' empty collection or a cancelled dialog.
    ''' </summary>
    Public Function QuickUserSelection(ByVal FormTitle As String, ByVal FormPrompt As String,
                                       ByVal Choices As Collection) As Integer
        Dim frmSelectItem As frmChoose
        Dim tmp As ChooseListItem
        Dim tmpDialog As DialogOptions_Choose
        Dim tmpChoices As Collection
        Dim i As Integer
        Dim tmpResult As Integer
        If Choices Is Nothing Then Return 0
        ' With exactly one choice, 1 is returned without showing the dialog.
        If Choices.Count <= 1 Then Return Choices.Count
        frmSelectItem = New frmChoose
        tmpDialog = New DialogOptions_Choose

        tmpDialog.FormTitle = FormTitle
        tmpDialog.FormExplainer = FormPrompt
        tmpDialog.MaxNumber = 1
        tmpDialog.MinNumber = 1
        'with 0 minimum, you dont see Apply buttons.  with anything higher,
        'you can see the # items chosen until you as many as the max, then it just applies (as there's no more choices needed. )

        tmpChoices = New Collection
        For i = 1 To Choices.Count
            tmp = New ChooseListItem
            tmp.DisplayName = Choices(i).ToString
            tmp.Name = Choices(i).ToString
            tmp.SourceIndex = i
            tmp.SourceObject = Choices(i)
            tmpChoices.Add(tmp)
        Next i
        tmpDialog.ListItems = tmpChoices
        frmSelectItem.Options = tmpDialog
        frmSelectItem.Font = frmMain.Font
        ' The dialog is modal and owned by frmMain, so this call blocks until the user finishes.
        frmSelectItem.ShowDialog(frmMain)
        ' The options are read back before Close and Dispose, because the selection lives in the
        ' form's Options.
        tmpDialog = frmSelectItem.Options
        frmSelectItem.Close()
        frmSelectItem.Dispose()
        If tmpDialog.WasCanceled Then Return 0
        'ok, we just need the # chosen is all.

        For Each tmp In tmpDialog.ListItems
            If tmp.Selected = True Then
                tmpResult = tmp.SourceIndex
                Exit For
            End If
        Next
        Return tmpResult
    End Function


    ''' <summary>
    ''' Returns a String typed as Object. It lists every loaded assembly whose full name starts with
    ''' "GCA5" (case-sensitive), as "Name, Version=…" entries joined by "; ".
    ''' </summary>
    Public Function GetAllActivePluginVersions() As Object
        Dim dom As AppDomain
        Dim assemblies As Assembly()
        Dim a As Assembly

        Dim tmp As String
        tmp = ""
        dom = AppDomain.CurrentDomain
        ' Loading GCA5Engine here makes sure it is among the assemblies listed below.
        dom.Load("GCA5Engine")
        assemblies = dom.GetAssemblies()

        Dim tmpList As New ArrayList
        Dim tmpArray() As String

        For Each a In assemblies
            If a.FullName.Substring(0, 4) = "GCA5" Then
                ReDim tmpArray(0)
                ' A full assembly name is comma-separated (name, Version, Culture,
                ' PublicKeyToken); only the name and the Version part are kept. The Version part
                ' keeps its leading space.
                tmpArray = a.FullName.Split(CType(",", Char))
                tmpList.Add(tmpArray(0) + "," + tmpArray(1))
            End If
        Next

        For i = 0 To tmpList.Count - 1
            If i > 0 Then tmp &= "; "
            tmp = tmp & tmpList(i)
        Next
        Return tmp
    End Function


End Module
