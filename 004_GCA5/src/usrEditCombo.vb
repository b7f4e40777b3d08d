' Provides an editor panel for a combination trait, which keeps its chosen attacks as a
' comma-separated list of character collection keys in the trait's "combokeys" tag. The EditItem
' setter and RefreshDisplay both run the same order: Rebuild sets colors and column layouts,
' SetStartingValues reads the stored flags and wanted count, ShowAvailableAttacks fills the source
' list, and ShowIncludedAttacks fills the chosen list. Every edit (add, remove, reorder, checkbox,
' rename, increment) rewrites "combokeys" and then calls RebuildCombo. RebuildCombo writes the
' flag bits, wanted count, combined name extension and source names back to the trait,
' recalculates it and raises events. PreservedSelections carries the selection across a list
' rebuild after a move.
Imports GCA5Engine
''' <summary>
''' User control that edits one combination trait and tells its host about name changes and about a
''' chosen count that differs from the wanted count.
''' </summary>
Public Class usrEditCombo
    ''' <summary>
    ''' Raised at the end of every RebuildCombo in which the number of included attacks differs from
    ''' NumChoices, so a host may get it many times in a row.
    ''' </summary>
    Public Event IllegalCombination(ByVal sender As Control, ByVal e As EventArgs)
    ''' <summary>
    ''' Raised when a rename is accepted in the name box, and by RebuildCombo whenever the owner's
    ''' FullName differs from the last value held in pName.
    ''' </summary>
    Public Event ItemNameChanged(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' Number of attacks the combination should hold; SetStartingValues loads it from the
    ''' "comboattacks" tag and RebuildCombo writes it back.
    ''' </summary>
    Public Property NumChoices() As Integer
        Get
            Return pNumChoices
        End Get
        Set(ByVal Value As Integer)
            ' The backing field is what RebuildCombo compares with the included count and what
            ' lstCharList_DrawItem uses to mark the surplus rows.
            pNumChoices = Value
            lblWantNumber.Text = "Want: " & Value
        End Set
    End Property
    ''' <summary>
    ''' Assigning a trait wires the whole editor to it; assigning Nothing stores it but skips every
    ''' refresh, so the lists keep showing the previous trait.
    ''' </summary>
    Public Property EditItem() As GCATrait
        Get
            Return MyComboOwner
        End Get
        Set(ByVal Value As GCATrait)
            MyComboOwner = Value
            If MyComboOwner Is Nothing Then
                Exit Property
            End If
            ' The character is resolved once here, and every later lookup of included or available
            ' traits goes through it.
            MyCharacter = RootOwnerChar(MyComboOwner)
            ' Both lists take their colors from the same profile entry, so they look alike.
            CharColorProfile = EngineConfig.SystemBoxColors.CharacterTraitColors(9)
            SysColorProfile = EngineConfig.SystemBoxColors.CharacterTraitColors(9)
            ' Layout must come first: the draw handlers rely on the column arrays and line height
            ' that Rebuild computes.
            Rebuild()
            ' Starting values must be loaded before ShowAvailableAttacks, because that method
            ' calls RebuildCombo, and RebuildCombo writes pTH, pTBAM, pWM and pNumChoices back
            ' into the trait's tags.
            SetStartingValues()
            ShowAvailableAttacks()
            ShowIncludedAttacks()

        End Set
    End Property
    ''' <summary>
    ''' Width of the icon columns at the left and right edges of the character list.
    ''' </summary>
    Private IconColWidth As Integer = 16
    Private IconColLeft As Integer = 0
    ''' <summary>
    ''' Column arrays are replaced with ByRef ReDim by the layout methods; index 0 is the icon
    ''' column, and the draw handlers draw text for indexes 1 through the upper bound.
    ''' </summary>
    Private SysColWidths(4) As Integer
    Private SysColLefts(4) As Integer
    Private CharColWidths(4) As Integer
    Private CharColLefts(4) As Integer
    Private CharSubHeads(4) As String
    ''' <summary>
    ''' Row height in pixels, recomputed from the font and never allowed below 16.
    ''' </summary>
    Private LineHeight As Integer = 16
    ''' <summary>
    ''' Pixel width reserved for a trailing "..." when a column's text is cut short.
    ''' </summary>
    Private ellipsisWidth As Integer = 0
    ''' <summary>
    ''' One Boolean per row of the character list, filled by the move buttons and used once by
    ''' ShowIncludedAttacks to select the moved rows again.
    ''' </summary>
    Private PreservedSelections As New Collection()
    Private pNumChoices As Integer
    ''' <summary>
    ''' Option flags that RebuildCombo packs into "comboflags" as bit 1, bit 2 and bit 4 in that
    ''' order.
    ''' </summary>
    Private pTH As Boolean
    Private pTBAM As Boolean
    Private pWM As Boolean
    ''' <summary>
    ''' Last FullName reported, so that ItemNameChanged fires only when the name actually changes.
    ''' </summary>
    Private pName As String
    Private MyCharacter As GCACharacter
    Private MyComboOwner As GCATrait
    Private CharColorProfile As New BoxSettingsTraits()
    Private SysColorProfile As New BoxSettingsTraits()
    ''' <summary>
    ''' True while SetStartingValues sets the checkboxes, so their handlers do not rebuild the
    ''' combination halfway through loading.
    ''' </summary>
    Private Loading As Boolean = False


    '''''''''''''''''''''''' STUFF FOR VISUAL THINGS
    Private Sub chkTBAM_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkTBAM.CheckedChanged
        ' Skipped during loading, because the remaining flags may not be set yet and RebuildCombo
        ' would write a partial "comboflags" value.
        If Loading = True Then Exit Sub
        If chkTBAM.Checked = True Then
            pTBAM = True
        Else
            pTBAM = False
        End If
        RebuildCombo()
    End Sub
    Private Sub chkWM_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkWM.CheckedChanged
        If Loading = True Then Exit Sub
        If chkWM.Checked = True Then
            pWM = True
        Else
            pWM = False
        End If
        RebuildCombo()

    End Sub
    Private Sub chkTH_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkTH.CheckedChanged
        If Loading = True Then Exit Sub
        If chkTH.Checked = True Then
            pTH = True
        Else
            pTH = False
        End If
        RebuildCombo()
    End Sub
    ''' <summary>
    ''' Only hides the explainer and saves the setting; clearing the box afterwards does not show it
    ''' again or reset the setting.
    ''' </summary>
    Private Sub chkHideExplainer_CheckedChanged(sender As Object, e As EventArgs) Handles chkHideExplainer.CheckedChanged
        If chkHideExplainer.Checked = True Then
            UIConfig.HideCombosExplainer = True
            Me.blockExplainer.Hide()
        End If
    End Sub
    Private Sub lstSysList_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstSysList.DoubleClick
        AddAttack()
    End Sub
    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        AddAttack()
    End Sub
    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        RemoveAttack()
    End Sub
    ''' <summary>
    ''' Column widths and row height are measured with the font, so a font change must recompute
    ''' them.
    ''' </summary>
    Private Sub usrEditCombo_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.FontChanged
        Rebuild()
    End Sub
    ''' <summary>
    ''' The owner does its own increment; RebuildCombo then recalculates and shows the new level and
    ''' points.
    ''' </summary>
    Private Sub usrIncDec_IncrementButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles usrIncDec.IncrementButtonClick
        EngineConfig.WorkingStart("btnIncrement", 1, "Incrementing...")
        ' RebuildCombo disables this control when no attacks are included, so these handlers are
        ' reached only while the combination has at least one attack.
        MyComboOwner.Increment()
        RebuildCombo()
        EngineConfig.WorkingEnd()
    End Sub
    Private Sub usrIncDec_DecrementButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles usrIncDec.DecrementButtonClick
        EngineConfig.WorkingStart("btnDecrement", 1, "Decrementing...")
        MyComboOwner.Decrement()
        RebuildCombo()
        EngineConfig.WorkingEnd()
    End Sub
    ''' <summary>
    ''' Column positions depend on the client width, so a resize recomputes them and forces a
    ''' redraw.
    ''' </summary>
    Private Sub lstSysList_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstSysList.Resize
        ResetLibraryTraitsListSizes(4, LineHeight, SysColLefts, SysColWidths, ellipsisWidth, lstSysList)
        lstSysList.ItemHeight = LineHeight
        lstSysList.Invalidate()
    End Sub
    Private Sub lstCharList_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstCharList.Resize
        ResetCharacterListSizes(LineHeight, CharColLefts, CharColWidths, ellipsisWidth, lstCharList)
        lstCharList.ItemHeight = LineHeight
        lstCharList.Invalidate()
    End Sub
    ''' <summary>
    ''' Moves each selected row up one place, writes the new order into "combokeys" and keeps the
    ''' moved rows selected.
    ''' </summary>
    Private Sub btnMoveUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoveUp.Click
        Dim Items As New Collection()
        Dim i As Integer
        Dim TheItem As ListSlot
        ' Flag records the selection on each slot, because the swaps below move slot contents,
        ' flag included, rather than the slot objects.
        For i = 0 To lstCharList.Items.Count - 1
            TheItem = lstCharList.Items(i)
            If lstCharList.SelectedItems.Contains(TheItem) Then
                TheItem.Flag = True
            Else
                TheItem.Flag = False
            End If
            Items.Add(TheItem)
        Next i

        ' IF LOADED THIS WAY: MOVE UP. PROCESS FROM TOP TO BOTTOM
        Dim TheTempItem As ListSlot
        Dim p As Integer
        ' Working top to bottom lets a run of selected rows climb one step together. Example with
        ' A, B, C where B and C are selected: B swaps with A to give B, A, C, then C swaps with
        ' the now unflagged A to give B, C, A.
        For i = 1 To Items.Count
            TheItem = Items.Item(i)
            If TheItem.Flag = True Then
                ' A selected row already at the top stays put, and so does a selected row right
                ' below another selected row. With A and B selected at the top, neither moves.
                If i = 1 Then
                Else
                    p = i - 1
                    If Items.Item(p).flag = True Then
                    Else
                        TheTempItem = New ListSlot()
                        ' A three-way copy through a temporary slot swaps the contents of the two
                        ' slots. The listbox holds the same objects, but only the rewritten keys
                        ' and the list rebuild below show the new order.
                        Items.Item(p).CopyTo(TheTempItem)
                        TheItem.CopyTo(Items.Item(p))
                        TheTempItem.CopyTo(TheItem)
                    End If
                End If
            End If
        Next i

        ' REBUILD RESYNC DATABASE
        PreservedSelections = New Collection()
        Dim newkeys As String = ""
        i = 0
        For Each TheItem In Items
            i += 1
            ' Index is renumbered to the row's 1-based position, which matches its place in the
            ' rewritten key list.
            TheItem.Index = i
            If TheItem.Flag = True Then
                PreservedSelections.Add(True)
            Else
                PreservedSelections.Add(False)
            End If
            If newkeys = "" Then
                newkeys = TheItem.Item.CollectionKey
            Else
                newkeys &= "," & TheItem.Item.CollectionKey
            End If

        Next TheItem

        ' The key string now follows the new row order, and GetIncludedAttacks reads the list back
        ' from it.
        MyComboOwner.TagItem("combokeys") = newkeys

        RebuildCombo()
        ' ShowIncludedAttacks comes after RebuildCombo, so the list is filled from the final keys
        ' and the preserved selections are used once.
        ShowIncludedAttacks()


    End Sub

    ''' <summary>
    ''' Mirror of the move-up handler: moves each selected row down one place, then rewrites
    ''' "combokeys" and keeps the selection.
    ''' </summary>
    Private Sub btnMoveDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoveDown.Click
        Dim Items As New Collection()
        Dim i As Integer
        Dim TheItem As ListSlot
        For i = 0 To lstCharList.Items.Count - 1
            TheItem = lstCharList.Items(i)
            If lstCharList.SelectedItems.Contains(TheItem) Then
                TheItem.Flag = True
            Else
                TheItem.Flag = False
            End If
            Items.Add(TheItem)
        Next i
        ' IF LOADED THIS WAY: MOVE DOWN. PROCESS FROM BOTTOM TO TOP
        Dim TheTempItem As ListSlot
        Dim p As Integer
        ' Working bottom to top lets a run of selected rows at the end move down together. A
        ' selected row at the bottom, or right above another selected row, stays where it is.
        For i = Items.Count To 1 Step -1
            TheItem = Items.Item(i)
            If TheItem.Flag = True Then
                If i = Items.Count Then
                Else
                    p = i + 1
                    If Items.Item(p).flag = True Then
                    Else
                        TheTempItem = New ListSlot()
                        Items.Item(p).CopyTo(TheTempItem)
                        TheItem.CopyTo(Items.Item(p))
                        TheTempItem.CopyTo(TheItem)
                    End If
                End If
            End If
        Next i

        ' REBUILD RESYNC DATABASE
        PreservedSelections = New Collection()
        Dim newkeys As String = ""
        i = 0
        For Each TheItem In Items
            i += 1
            TheItem.Index = i
            If TheItem.Flag = True Then
                PreservedSelections.Add(True)
            Else
                PreservedSelections.Add(False)
            End If
            If newkeys = "" Then
                newkeys = TheItem.Item.CollectionKey
            Else
                newkeys &= "," & TheItem.Item.CollectionKey
            End If

        Next TheItem

        MyComboOwner.TagItem("combokeys") = newkeys

        RebuildCombo()
        ShowIncludedAttacks()

    End Sub
    ''' <summary>
    ''' Owner-draws a row of the included list: a background by state, the name and level columns
    ''' cut to fit, and an error icon on rows beyond the wanted count.
    ''' </summary>
    Private Sub lstCharList_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles lstCharList.DrawItem
        If e.Index < 0 Then Exit Sub
        Dim SS As ListSlot = lstCharList.Items(e.Index)
        Dim TheTrait As GCATrait = SS.Item
        Dim itemX As Integer = e.Bounds.Left
        Dim itemY As Integer = e.Bounds.Top
        Dim itemW As Integer = e.Bounds.Width
        Dim itemH As Integer = e.Bounds.Height
        Dim firstX As Integer = 0
        Dim firstW As Integer = 0
        Dim useString As String = ""

        Dim gr As Graphics = e.Graphics
        Dim Fore As Brush
        Dim brush As Brush
        Dim pen As Pen
        Dim useRect As RectangleF
        Dim useWidth As SizeF
        Dim screenstr As StringFormat = New StringFormat()
        Dim tmpstr As StringFormat = New StringFormat()
        Dim p As Integer
        Dim pp As Integer
        Dim subs() As String
        Dim usecolor As Color
        Dim UseIcon As Bitmap = Nothing

        screenstr.Alignment = StringAlignment.Near
        screenstr.LineAlignment = StringAlignment.Center
        screenstr.FormatFlags = StringFormatFlags.NoWrap
        tmpstr.Alignment = StringAlignment.Near
        tmpstr.LineAlignment = StringAlignment.Center
        tmpstr.FormatFlags = StringFormatFlags.NoWrap

        gr = e.Graphics
        Dim CenterPoint As Point
        Dim sizeI As SizeF

        e.DrawBackground()

        ' Traits that have bonus list items are drawn in blue. That brush is shared by the system,
        ' so every dispose below skips it.
        If TheTrait.BonusListItemsCount > 0 Then
            Fore = Brushes.Blue
        Else
            Fore = New SolidBrush(CharColorProfile.TraitForeColor)
        End If


        CenterPoint = New Point(0, itemY)
        sizeI = New Size(itemW, itemH)
        If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
            ' The normal foreground brush made above is replaced, so it is disposed first unless
            ' it is the shared blue brush.
            If Fore IsNot Brushes.Blue Then Fore.Dispose()
            Fore = New SolidBrush(CharColorProfile.SelectedTraitForeColor)
            brush = New SolidBrush(CharColorProfile.SelectedTraitBackColor)
            pen = New Pen(CharColorProfile.SelectedTraitBorderColor)
            gr.FillRectangle(brush, New RectangleF(CenterPoint, sizeI))
            gr.DrawRectangle(pen, CenterPoint.X, CenterPoint.Y, sizeI.Width - pen.Width, sizeI.Height - pen.Width)
        Else
            ' A "highlight" tag tints the row. The value "yes" in any case means yellow; any other
            ' value is taken as a color name. Either color is made partly transparent with alpha
            ' 100 of 255, and highlighted rows get a fill but no border.
            If TheTrait.TagItem("highlight") <> "" Then
                Dim endcolor As String = TheTrait.TagItem("highlight").ToLower()
                If endcolor = "yes" Then
                    usecolor = Color.FromName("yellow")
                    usecolor = Color.FromArgb(100, usecolor)
                    brush = New SolidBrush(usecolor)
                    pen = New Pen(brush)
                Else
                    usecolor = Color.FromName(TheTrait.TagItem("highlight"))
                    usecolor = Color.FromArgb(100, usecolor)
                    brush = New SolidBrush(usecolor)
                    pen = New Pen(brush)
                End If
                gr.FillRectangle(brush, New RectangleF(CenterPoint, sizeI))
            Else
                ' Odd-row test: for index 3, 3 / 2 is 1.5 and 3 \ 2 is 1, so the row is odd and
                ' gets the alternate colors; for index 4 both give 2.
                If (e.Index / 2 <> e.Index \ 2) Then
                    brush = New SolidBrush(CharColorProfile.AltTraitBackColor)
                    pen = New Pen(CharColorProfile.AltTraitBorderColor)
                Else
                    brush = New SolidBrush(CharColorProfile.TraitBackColor)
                    pen = New Pen(CharColorProfile.TraitBorderColor)
                End If
                gr.FillRectangle(brush, New RectangleF(CenterPoint, sizeI))
                gr.DrawRectangle(pen, CenterPoint.X, CenterPoint.Y, sizeI.Width - pen.Width, sizeI.Height - pen.Width)
            End If
        End If

        Dim ColumnSlotX As Integer = 0
        Dim ColumnSlotW As Integer = 0
        Dim ColumnSlotUse As String = ""
        Dim ColumnSlotText As String = ""
        Dim ColumnSlotBrush As Brush = Nothing
        Dim ColumnSlotPen As Pen = Nothing
        ' The upper bound is 3 after ResetCharacterListSizes, so the loop draws column 1 (name,
        ' left-aligned), column 2 (level, right-aligned) and column 3, which has no text. Column 0
        ' is left for the icon.
        Dim TotalSlots As Integer = UBound(CharColLefts)
        Dim CustomRule As String = ""
        Dim ColumnStrings(UBound(CharColLefts)) As String

        ColumnStrings(1) = TheTrait.DisplayName
        ColumnStrings(2) = TheTrait.Level

        For i = 1 To TotalSlots
            Select Case i
                Case 1
                    screenstr.Alignment = StringAlignment.Near
                Case Else
                    screenstr.Alignment = StringAlignment.Far
            End Select
            ColumnSlotUse = ColumnStrings(i)
            ColumnSlotX = CharColLefts(i)
            ColumnSlotW = CharColWidths(i)
            CenterPoint = New Point(ColumnSlotX, itemY)
            sizeI = New Size(ColumnSlotW, itemH)


            useWidth = gr.MeasureString(ColumnSlotUse, sender.Font)
            ' Text wider than its column is measured again within the column width minus the
            ' ellipsis width. The text box is narrowed to that width, and "..." is drawn right
            ' after it.
            If useWidth.Width > ColumnSlotW Then
                useWidth = gr.MeasureString(ColumnSlotUse, sender.Font, ColumnSlotW - ellipsisWidth, screenstr)
                sizeI = New SizeF(useWidth.Width, itemH)
                gr.DrawString("...", sender.Font, Fore, New RectangleF(New Point(ColumnSlotX + sizeI.Width, itemY), New SizeF(ellipsisWidth, itemH)), tmpstr)
            End If
            useRect = New RectangleF(CenterPoint, sizeI)
            gr.DrawString(ColumnSlotUse, sender.Font, Fore, useRect, screenstr)
        Next
        Dim UseRedCross As Boolean = False

        ' Rows at or past the wanted count get the error icon. With NumChoices 2, the rows at
        ' index 2 and higher, the third onward, are marked.
        If e.Index >= pNumChoices Then
            UseRedCross = True
            UseIcon = New Bitmap(My.Resources.list_16a_error)
        End If
        If UseRedCross Then
            Dim t1 As Integer = 0
            If itemH > 16 Then
                ' Centers the 16-pixel icon in a taller row; a 20-pixel row gives an offset of (20
                ' - 16) \ 2 = 2.
                t1 = (itemH - 16) \ 2
            End If
            CenterPoint = New Point(IconColLeft, itemY + t1)
            Dim attr As New System.Drawing.Imaging.ImageAttributes()
            ' White pixels in the icon are made transparent, so the row background shows through.
            attr.SetColorKey(Color.White, Color.White)
            gr.DrawImage(UseIcon, New Rectangle(CenterPoint.X, CenterPoint.Y, UseIcon.Width, UseIcon.Height), 0, 0, UseIcon.Width, UseIcon.Height, GraphicsUnit.Pixel, attr)
            attr.Dispose()
        End If
        If Fore IsNot Brushes.Blue Then Fore.Dispose()
        brush.Dispose()
        pen.Dispose()
        screenstr.Dispose()
        tmpstr.Dispose()
        If UseIcon IsNot Nothing Then UseIcon.Dispose()
        e.DrawFocusRectangle()

    End Sub
    ''' <summary>
    ''' Owner-draws a row of the available list. A row holds either a library SystemTrait, shown as
    ''' its name and type tag with a build icon, or a character GCATrait, shown as its display name
    ''' and level name.
    ''' </summary>
    Private Sub lstSysList_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles lstSysList.DrawItem
        If e.Index < 0 Then Exit Sub
        Dim itemX As Integer = e.Bounds.Left
        Dim itemY As Integer = e.Bounds.Top
        Dim itemW As Integer = e.Bounds.Width
        Dim itemH As Integer = e.Bounds.Height
        Dim firstX As Integer = 0
        Dim firstW As Integer = 0
        Dim useString As String = ""
        Dim firstColor As Color = Color.WhiteSmoke
        Dim gr As Graphics = e.Graphics
        Dim Fore As Brush
        Dim brush As Brush
        Dim pen As Pen
        Dim useRect As RectangleF
        Dim useWidth As SizeF
        Dim screenstr As StringFormat = New StringFormat()
        Dim tmpstr As StringFormat = New StringFormat()
        Dim p As Integer
        Dim pp As Integer
        Dim subs() As String
        Dim usecolor As Color
        Dim UseIcon As Bitmap = Nothing

        Dim tmpname As Object = lstSysList.Items(e.Index)
        screenstr.Alignment = StringAlignment.Near
        screenstr.LineAlignment = StringAlignment.Center
        screenstr.FormatFlags = StringFormatFlags.NoWrap
        tmpstr.Alignment = StringAlignment.Near
        tmpstr.LineAlignment = StringAlignment.Center
        tmpstr.FormatFlags = StringFormatFlags.NoWrap

        gr = e.Graphics
        Dim CenterPoint As Point
        Dim sizeI As SizeF

        e.DrawBackground()

        CenterPoint = New Point(0, itemY)
        sizeI = New Size(itemW, itemH)
        If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
            Fore = New SolidBrush(SysColorProfile.SelectedTraitForeColor)
            brush = New SolidBrush(SysColorProfile.SelectedTraitBackColor)
            pen = New Pen(SysColorProfile.SelectedTraitBorderColor)
        Else
            ' Same odd-row test as the character list, but here the foreground color alternates as
            ' well as the background.
            If (e.Index / 2 <> e.Index \ 2) Then
                Fore = New SolidBrush(SysColorProfile.AltTraitForeColor)
                brush = New SolidBrush(SysColorProfile.AltTraitBackColor)
                pen = New Pen(SysColorProfile.AltTraitBorderColor)
            Else
                Fore = New SolidBrush(SysColorProfile.TraitForeColor)
                brush = New SolidBrush(SysColorProfile.TraitBackColor)
                pen = New Pen(SysColorProfile.TraitBorderColor)
            End If
        End If
        gr.FillRectangle(brush, New RectangleF(CenterPoint, sizeI))
        gr.DrawRectangle(pen, CenterPoint.X, CenterPoint.Y, sizeI.Width - pen.Width, sizeI.Height - pen.Width)

        Dim ColumnSlotX As Integer = 0
        Dim ColumnSlotW As Integer = 0
        Dim ColumnSlotUse As String = ""
        Dim ColumnSlotText As String = ""
        Dim ColumnSlotBrush As Brush = Nothing
        Dim ColumnSlotPen As Pen = Nothing
        ' The column count comes from whatever ResetLibraryTraitsListSizes leaves in SysColLefts;
        ' only columns 1 and 2 get text.
        Dim TotalSlots As Integer = UBound(SysColLefts)
        Dim CustomRule As String = ""
        Dim ColumnStrings(UBound(SysColLefts)) As String

        If TypeOf tmpname Is SystemTrait Then
            Dim tmp As SystemTrait = DirectCast(tmpname, SystemTrait)
            ColumnStrings(1) = tmp.FullNameTL & ", " & tmp.TagItem("type")
            ColumnStrings(2) = ""
        Else
            Dim tmp As GCATrait = DirectCast(tmpname, GCATrait)
            ColumnStrings(1) = tmp.DisplayName
            ColumnStrings(2) = tmp.LevelName
        End If

        For i = 1 To TotalSlots
            Select Case i
                Case 1
                    screenstr.Alignment = StringAlignment.Near
                Case Else
                    screenstr.Alignment = StringAlignment.Far
            End Select
            ColumnSlotUse = ColumnStrings(i)
            ColumnSlotX = SysColLefts(i)
            ColumnSlotW = SysColWidths(i)
            CenterPoint = New Point(ColumnSlotX, itemY)
            sizeI = New Size(ColumnSlotW, itemH)
            useWidth = gr.MeasureString(ColumnSlotUse, sender.Font)
            If useWidth.Width > ColumnSlotW Then
                useWidth = gr.MeasureString(ColumnSlotUse, sender.Font, ColumnSlotW - ellipsisWidth, screenstr)
                sizeI = New SizeF(useWidth.Width, itemH)
                gr.DrawString("...", sender.Font, Fore, New RectangleF(New Point(ColumnSlotX + sizeI.Width, itemY), New SizeF(ellipsisWidth, itemH)), tmpstr)
            End If
            useRect = New RectangleF(CenterPoint, sizeI)
            gr.DrawString(ColumnSlotUse, sender.Font, Fore, useRect, screenstr)
        Next
        If TypeOf tmpname Is SystemTrait Then
            Dim tmptr As SystemTrait = DirectCast(tmpname, SystemTrait)
            ' BuildIcon picks the icon: 3 gives the stop image, 2 the wand, and any other positive
            ' value the wrench. Zero or below draws no icon.
            If tmptr.BuildIcon > 0 Then
                Dim t1 As Integer = 0
                If itemH > 16 Then
                    t1 = (itemH - 16) \ 2
                End If
                CenterPoint = New Point(0, itemY + t1)
                Dim attr As New System.Drawing.Imaging.ImageAttributes()
                attr.SetColorKey(Color.White, Color.White)
                Select Case tmptr.BuildIcon
                    Case 3
                        UseIcon = New Bitmap(My.Resources.list_16_stop)
                    Case 2
                        UseIcon = New Bitmap(My.Resources.list_16_wand)
                    Case Else
                        UseIcon = New Bitmap(My.Resources.list_16_wrench)
                End Select
                gr.DrawImage(UseIcon, New Rectangle(CenterPoint.X, CenterPoint.Y, UseIcon.Width, UseIcon.Height), 0, 0, UseIcon.Width, UseIcon.Height, GraphicsUnit.Pixel, attr)
                attr.Dispose()
            End If
        Else
            Dim tmptr As GCATrait = DirectCast(tmpname, GCATrait)
        End If
        Fore.Dispose()
        brush.Dispose()
        pen.Dispose()
        screenstr.Dispose()
        tmpstr.Dispose()
        If UseIcon IsNot Nothing Then UseIcon.Dispose()
        e.DrawFocusRectangle()


    End Sub
    ''' <summary>
    ''' Runs when the name box loses focus. A blank name cancels validation, so focus stays in the
    ''' box; an unchanged name does nothing; otherwise the owner's collection renames the trait.
    ''' </summary>
    Private Sub txtName_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtName.Validating
        ' The yellow warning color set by ValidName is cleared first, so it stays only while the
        ' name is still blank.
        txtName.BackColor = SystemColors.Window
        If ValidName() Then
            Dim newname As String
            Dim newext As String
            Dim oldname As String = MyComboOwner.Name
            Dim oldext As String = MyComboOwner.NameExt
            newname = Trim(txtName.Text)
            ' Only the base name can be edited here; the current extension is passed back
            ' unchanged, and RebuildCombo then sets the extension again from the included attacks.
            newext = MyComboOwner.NameExt
            If newname = oldname Then Exit Sub
            Me.Cursor = Cursors.WaitCursor
            MyComboOwner.Owner.RenameItem(MyComboOwner, newname, newext, False, False)
            RebuildCombo()
            Me.Cursor = Cursors.Default
            RaiseEvent ItemNameChanged(Me, New EventArgs())
        Else
            e.Cancel = True
        End If
    End Sub

    ''''''''''''''''''''''''''' OTHER FUNCTIONS
    Public Sub Rebuild()
        lstCharList.ForeColor = CharColorProfile.TraitForeColor
        lstCharList.BackColor = CharColorProfile.TraitBackColor
        pnlCharStuff.BackColor = CharColorProfile.HeaderBackColor
        pnlCharStuff.ForeColor = CharColorProfile.HeaderForeColor
        lblCharItems.BackColor = CharColorProfile.HeaderBackColor
        lblCharItems.ForeColor = CharColorProfile.HeaderForeColor

        lstSysList.ForeColor = SysColorProfile.TraitForeColor
        lstSysList.BackColor = SysColorProfile.TraitBackColor
        pnlSysStuff.BackColor = SysColorProfile.HeaderBackColor
        pnlSysStuff.ForeColor = SysColorProfile.HeaderForeColor
        lblSysItems.BackColor = SysColorProfile.HeaderBackColor
        lblSysItems.ForeColor = SysColorProfile.HeaderForeColor

        pnlCharStuff.Padding = New Padding(frmMain.DisplayConfig.BorderWidths * 2)
        pnlSysStuff.Padding = New Padding(frmMain.DisplayConfig.BorderWidths * 2)
        If UIConfig.HideCombosExplainer = True Then
            blockExplainer.Hide()
        End If
        ResetLibraryTraitsListSizes(4, LineHeight, SysColLefts, SysColWidths, ellipsisWidth, lstSysList)
        ResetCharacterListSizes(LineHeight, CharColLefts, CharColWidths, ellipsisWidth, lstCharList)
        lstSysList.ItemHeight = LineHeight
        lstCharList.ItemHeight = LineHeight

    End Sub
    ''' <summary>
    ''' Lays out the included list as four columns: a left icon column, a name column that takes the
    ''' spare width, a level column as wide as "99.99", and a right icon column. All results go back
    ''' through the ByRef parameters.
    ''' </summary>
    Public Sub ResetCharacterListSizes(ByRef LineHeight As Integer, ByRef ColLefts() As Integer, ByRef ColWidths() As Integer, ByRef ellipsisWidth As Integer, ByVal sender As Object)
        Dim ColCount As Integer = 0
        Dim g, SizeOfX, SizeOf99_99, SizeOfName, SizeOfValue, SizeOf999, SizeOf999_999 As Integer
        Dim CounterHead As String = ""
        Dim tmpgraphic As Graphics
        Dim size As SizeF
        Dim clientwidth As Integer

        g = 0
        tmpgraphic = sender.CreateGraphics()
        clientwidth = sender.ClientSize.Width
        size = tmpgraphic.MeasureString("...", sender.Font)
        ' Rounds the "..." width down and adds one pixel, so the ellipsis always has room.
        ellipsisWidth = CInt(Int(size.Width) + 1)
        size = tmpgraphic.MeasureString("10+/20+/+", sender.Font, clientwidth, StringFormat.GenericDefault)
        SizeOfX = size.Width

        size = tmpgraphic.MeasureString("$500,000.00", sender.Font, clientwidth, StringFormat.GenericDefault)
        SizeOfValue = size.Width
        ' Row height is the measured text height plus one, with a floor of 16 pixels so the
        ' 16-pixel icons fit.
        LineHeight = CInt(Int(size.Height) + 1)
        If LineHeight < 16 Then LineHeight = 16

        size = tmpgraphic.MeasureString("99.99", sender.Font, clientwidth, StringFormat.GenericDefault)
        SizeOf99_99 = Int(size.Width)

        g = 3
        ' ReDim on the ByRef parameters replaces the caller's arrays, here the CharColLefts and
        ' CharColWidths fields, with arrays indexed 0 to 3.
        ReDim ColLefts(g)
        ReDim ColWidths(g)
        ColLefts(0) = IconColLeft
        ColWidths(0) = IconColWidth

        ' Columns are placed right to left. Example: client width 300 with "99.99" measuring 30
        ' gives column 3 at 284, column 2 at 254 with width 30, and column 1 at 16 with width 238.
        ColLefts(3) = clientwidth - IconColWidth
        ColWidths(3) = IconColWidth

        ColLefts(2) = ColLefts(3) - SizeOf99_99
        ColWidths(2) = SizeOf99_99

        ColLefts(1) = ColLefts(0) + ColWidths(0)
        ColWidths(1) = ColLefts(2) - ColLefts(1)
        tmpgraphic.Dispose()
    End Sub
    ''' <summary>
    ''' Turns "combokeys" into a 1-based collection of the character's traits in key order. Blank
    ''' entries are skipped, so an empty tag gives an empty collection, and a key listed twice gives
    ''' the same trait twice.
    ''' </summary>
    Public Function GetIncludedAttacks() As Collection
        Dim tmpcol As Collection
        Dim tmpsub() As String
        ReDim tmpsub(0)
        tmpsub = Split(MyComboOwner.TagItem("combokeys"), ",")
        tmpcol = New Collection()
        For i = 0 To UBound(tmpsub)
            If tmpsub(i).Trim() <> "" Then
                tmpcol.Add(MyCharacter.Items.Item(tmpsub(i).Trim()))
            End If
        Next
        Return tmpcol
    End Function
    ''' <summary>
    ''' Removes the selected rows from the combination by their 1-based positions and writes the
    ''' remaining keys back in order.
    ''' </summary>
    Private Sub RemoveAttack()
        Dim newkeys As String
        Dim TheTrait As ListSlot
        Dim j As Integer
        Dim subt As Collection

        Dim RemoveThese As New Collection()
        Dim MyTrait As GCATrait
        ' Copied out first because the rebuilds below clear and refill the list.
        For Each TheTrait In lstCharList.SelectedItems
            RemoveThese.Add(TheTrait)
        Next TheTrait

        If RemoveThese.Count = 0 Then
            Exit Sub
        End If
        ' Perform substractions in order from back to front
        subt = GetIncludedAttacks()
        ' SelectedItems come in display order, so walking them backwards removes higher positions
        ' first, and lower positions are not shifted. Example: with rows 2 and 4 selected out of
        ' 5, row 4 is removed, then row 2, which leaves rows 1, 3 and 5.
        For j = RemoveThese.Count To 1 Step -1
            TheTrait = RemoveThese.Item(j)
            subt.Remove(TheTrait.Index)
        Next j
        newkeys = ""
        ' Add traits back into combo ownership
        For Each MyTrait In subt
            If newkeys = "" Then
                newkeys = MyTrait.CollectionKey
            Else
                newkeys &= "," & MyTrait.CollectionKey
            End If
        Next
        MyComboOwner.TagItem("combokeys") = newkeys

        RebuildCombo()
        ShowIncludedAttacks()
    End Sub
    ''' <summary>
    ''' Appends each selected source item to "combokeys". A library item is first added to the
    ''' character as a new trait, and the key of that copy is used. No check is made for a key
    ''' already present.
    ''' </summary>
    Private Sub AddAttack()
        Dim newkeys As String
        Dim TheTrait As Object
        Dim AddTheseAfter As New Collection()
        Dim TheSysTrait As SystemTrait
        Dim TheGCATrait As GCATrait

        ' Copied out first because ShowAvailableAttacks, called inside the loop below, clears and
        ' refills lstSysList.
        For Each TheTrait In lstSysList.SelectedItems
            AddTheseAfter.Add(TheTrait)
        Next TheTrait
        If AddTheseAfter.Count = 0 Then
            Exit Sub
        End If
        Dim q As Long
        Dim SysKeyPlusOneBeforeAdd As Long
        Dim NewKeyOfClone As Long
        Dim CollectionOfClone As GCATrait

        For Each TheTrait In AddTheseAfter
            If TypeOf TheTrait Is SystemTrait Then
                TheSysTrait = DirectCast(TheTrait, SystemTrait)
                SysKeyPlusOneBeforeAdd = MyCharacter.LastKey
                ' AddItemFromSystem returns the new item's numeric key; only a positive result is
                ' used.
                NewKeyOfClone = MyCharacter.AddItemFromSystem(TheSysTrait.CollectionKey, "", False, False, False)
                If NewKeyOfClone > 0 AndAlso NewKeyOfClone <= SysKeyPlusOneBeforeAdd Then
                End If
                If NewKeyOfClone > 0 Then
                    ' Character items are keyed "k" plus the number, so a new key of 57 is looked
                    ' up as "k57".
                    CollectionOfClone = MyCharacter.Items("k" & NewKeyOfClone)
                    newkeys = MyComboOwner.TagItem("combokeys")
                    If newkeys = "" Then
                        newkeys = CollectionOfClone.CollectionKey
                    Else
                        newkeys &= "," & CollectionOfClone.CollectionKey
                    End If
                    MyComboOwner.TagItem("combokeys") = newkeys
                End If
                ' Refilling the list makes the new character copy appear as a choice. This also
                ' runs RebuildCombo, which rewrites the keys from the lookup.
                ShowAvailableAttacks()
            Else
                TheGCATrait = DirectCast(TheTrait, GCATrait)
                ' A trait already on the character is linked by its existing key, without making a
                ' copy.
                newkeys = MyComboOwner.TagItem("combokeys")
                If newkeys = "" Then
                    newkeys = TheGCATrait.CollectionKey
                Else
                    newkeys &= "," & TheGCATrait.CollectionKey
                End If
                MyComboOwner.TagItem("combokeys") = newkeys
            End If
        Next
        RebuildCombo()
        ShowIncludedAttacks()
    End Sub
    ''' <summary>
    ''' Fills the source list with library type 9 items whose lowercase name contains "targeted
    ''' attack", then character type 9 items named exactly "targeted attack" or carrying a "ta" tag.
    ''' It then enables the option checkboxes that match the character's type 4 items.
    ''' </summary>
    Private Sub ShowAvailableAttacks()
        Dim TBAM As Boolean = False
        Dim WM As Boolean = False
        Dim Include As Boolean

        lstSysList.BeginUpdate()
        lstSysList.Items.Clear()
        Dim tmptot, tmp As Integer
        Dim tmp1 As GCATrait

        tmptot = MyCharacter.Library.ItemsByType(9).Count()
        For tmp = 1 To tmptot
            Dim tmp1x As SystemTrait = MyCharacter.Library.ItemsByType(9).Item(tmp)
            If InStr(1, tmp1x.LCaseName, "targeted attack") = 0 Then Continue For
            lstSysList.Items.Add(tmp1x)
        Next
        tmptot = MyCharacter.ItemsByType(9).Count()
        For tmp = 1 To tmptot
            Include = False
            tmp1 = MyCharacter.ItemsByType(9).Item(tmp)
            If tmp1.LCaseName = "targeted attack" Then
                Include = True
            ElseIf tmp1.TagItem("ta") <> "" Then
                Include = True
            End If
            If Include = True Then
                lstSysList.Items.Add(tmp1)
            End If
        Next
        lstSysList.EndUpdate()
        ' The option checkboxes are available only when the character has a type 4 item with the
        ' matching name.
        tmptot = MyCharacter.ItemsByType(4).Count()
        For tmp = 1 To tmptot
            tmp1 = MyCharacter.ItemsByType(4).Item(tmp)
            If tmp1.LCaseName = "trained by a master" Then
                TBAM = True
            ElseIf tmp1.LCaseName = "weapon master" Then
                WM = True
            End If
        Next
        If TBAM = True Then
            chkTBAM.Enabled = True
        Else
            ' Clearing the box fires its handler, and the flag is also forced off here, so it is
            ' off even while Loading blocks the handler during setup.
            chkTBAM.Checked = False
            chkTBAM.Enabled = False
            pTBAM = False
        End If
        If WM = True Then
            chkWM.Enabled = True
        Else
            chkWM.Checked = False
            chkWM.Enabled = False
            pWM = False
        End If
        ' Always ends with RebuildCombo, so flags cleared above reach "comboflags" and the count
        ' labels are refreshed.
        RebuildCombo()

    End Sub
    ''' <summary>
    ''' Fills the included list in key order with one ListSlot per trait. Slot positions start at 1
    ''' to match GetIncludedAttacks.
    ''' </summary>
    Private Sub ShowIncludedAttacks()
        Dim i As Integer = 0
        Dim included As Collection = GetIncludedAttacks()
        lstCharList.BeginUpdate()
        lstCharList.Items.Clear()
        ' Saved selections are used only if their count matches the row count; otherwise they are
        ' dropped and no row is selected.
        If included.Count() <> PreservedSelections.Count Then
            PreservedSelections = New Collection()
        End If
        i = 0
        For Each TheTrait As GCATrait In included
            i += 1
            Dim NewSlot As ListSlot = New ListSlot()
            NewSlot.Index = i
            NewSlot.Item = TheTrait
            lstCharList.Items.Add(NewSlot)
            If PreservedSelections.Count > 0 Then
                If PreservedSelections.Item(i) = True Then
                    lstCharList.SelectedItems.Add(NewSlot)
                End If
            End If
        Next TheTrait
        ' Cleared after use, so a saved selection is used only in the first refresh after a move.
        PreservedSelections = New Collection()
        lstCharList.EndUpdate()


    End Sub

    ''' <summary>
    ''' Recomputes the combination from the current keys and options. It writes back the flags,
    ''' wanted count, keys, source names and name extension, recalculates the trait, refreshes the
    ''' displayed name, level and points, and raises the name and count events.
    ''' </summary>
    Private Sub RebuildCombo()
        Dim SubNeeded As Integer
        Dim LastChar, ThisChar As String
        Dim comboname, comboext As String
        Dim MyTrait As GCATrait
        Dim i As Integer
        Dim included As Collection = Nothing

        lblNotRecommended.ForeColor = SystemColors.ControlText
        ' The not-recommended note shows when either option is on, and turns red when the first
        ' option is also set.
        If pTBAM = True Or pWM = True Then
            lblNotRecommended.Visible = True
            If pTH = True Then
                lblNotRecommended.ForeColor = Color.Red
            End If
        Else
            lblNotRecommended.Visible = False
        End If


        included = GetIncludedAttacks()
        lblHaveNumber.Text = "Have: " & included.Count()
        ' The "Have" count is green with image 2 when it equals the wanted count; otherwise it is
        ' red with image 3.
        If pNumChoices <> included.Count Then
            lblHaveNumber.ForeColor = Color.Red
            lblItemsOK.ImageIndex = 3
        Else
            lblHaveNumber.ForeColor = Color.Green
            lblItemsOK.ImageIndex = 2
        End If

        ' The level buttons stay disabled unless at least one attack is included.
        usrIncDec.Enabled = False
        If included Is Nothing Then Exit Sub
        If MyComboOwner Is Nothing Then Exit Sub
        If included.Count <> 0 Then
            usrIncDec.Enabled = True
        End If

        SubNeeded = 0
        ' The options are packed as bits: the first option is 1, the second 2, the third 4. With
        ' the first and third on, the value is 1 + 4 = 5, and SetStartingValues reads this back.
        If pTH = True Then SubNeeded = 1
        If pTBAM = True Then SubNeeded += 2
        If pWM = True Then SubNeeded += 4
        MyComboOwner.TagItem("comboflags") = SubNeeded
        MyComboOwner.TagItem("comboattacks") = pNumChoices

        LastChar = ""
        ThisChar = ""
        comboname = ""
        comboext = ""
        Dim newkeys As String = ""
        ' The first trait starts each string and the later ones are appended. Two traits with
        ' extensions "Punch" and "Kick" give the extension "Punch + Kick", and their full names
        ' are joined with commas in "combodeffrom".
        For i = 1 To included.Count
            MyTrait = included.Item(i)
            If i = 1 Then
                newkeys = MyTrait.CollectionKey
                comboname = MyTrait.NameExt
                comboext = MyTrait.FullName
            Else
                newkeys &= "," & MyTrait.CollectionKey
                comboname &= " + " & MyTrait.NameExt
                comboext &= "," & MyTrait.FullName
            End If
        Next
        ' Keys are written back in collection order, so a key that matches no trait is never
        ' written back.
        MyComboOwner.TagItem("combokeys") = newkeys
        MyComboOwner.TagItem("combodeffrom") = comboext
        MyComboOwner.NameExt = comboname
        ' The trait is recalculated before its name, level and points are read into the boxes, so
        ' they show the new results.
        MyComboOwner.Calculate()

        txtName.Text = MyComboOwner.Name
        txtLevel.Text = MyComboOwner.TagItem("combolevel")
        txtPoints.Text = MyComboOwner.Points

        ' A level of "invalid" is flagged with a yellow background.
        If MyComboOwner.TagItem("combolevel") = "invalid" Then
            txtLevel.BackColor = Color.Yellow
        Else
            txtLevel.BackColor = SystemColors.Control
        End If
        If MyComboOwner.FullName <> pName Then
            RaiseEvent ItemNameChanged(Me, New EventArgs())
            pName = MyComboOwner.FullName
        End If

        If pNumChoices <> included.Count Then
            RaiseEvent IllegalCombination(Me, New EventArgs())

        End If
    End Sub
    ''' <summary>
    ''' Loads the wanted count and option flags from the trait's tags and sets the checkboxes to
    ''' match without triggering rebuilds. Val reads a missing or non-numeric tag as 0, so both the
    ''' count and the flags then start at zero.
    ''' </summary>
    Private Sub SetStartingValues()

        Dim DefValue As Integer = Val(MyComboOwner.TagItem("comboflags"))
        NumChoices = Val(MyComboOwner.TagItem("comboattacks"))

        pName = MyComboOwner.FullName
        pTH = False
        pTBAM = False
        pWM = False
        ' Each bit is tested on its own; "comboflags" of 5 sets the first and third options and
        ' clears the second.
        If (CLng(Val(DefValue)) And 1) Then
            pTH = True
        End If
        If (CLng(Val(DefValue)) And 2) Then
            pTBAM = True
        End If
        If (CLng(Val(DefValue)) And 4) Then
            pWM = True
        End If

        ' Setting Checked raises CheckedChanged; Loading makes those handlers return before they
        ' rebuild.
        Loading = True
        If pTH Then
            chkTH.Checked = True
        Else
            chkTH.Checked = False
        End If
        If pTBAM Then
            chkTBAM.Checked = True
        Else
            chkTBAM.Checked = False
        End If
        If pWM Then
            chkWM.Checked = True
        Else
            chkWM.Checked = False
        End If
        Loading = False

    End Sub


    ''' <summary>
    ''' One row of the included list: the trait, its 1-based position in the key list, which
    ''' RemoveAttack uses to remove by position, and a selection flag used while moving rows.
    ''' </summary>
    Private Class ListSlot
        Public Item As GCATrait
        Public Index As Integer
        Public Flag As Boolean
        ''' <summary>
        ''' Copies all three fields, so the move handlers can swap whole row contents through a
        ''' temporary slot.
        ''' </summary>
        Public Sub CopyTo(ByVal Target As ListSlot)
            Target.Item = Item
            Target.Index = Index
            Target.Flag = Flag
        End Sub
    End Class


    ''' <summary>
    ''' Accepts any name that is not blank after trimming. For a blank name it posts a warning,
    ''' shows a message box and marks the box yellow.
    ''' </summary>
    Public Function ValidName() As Boolean
        If Trim(txtName.Text) = "" Then
            Notify("You can't have a blank Name.", Priority.Warning)
            MsgBox("You can't have a blank Name.")
            txtName.BackColor = Color.Yellow
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Reloads the editor from the current trait in the same order the EditItem setter uses, for
    ''' when the trait changed outside this control.
    ''' </summary>
    Public Sub RefreshDisplay()
        Rebuild()
        SetStartingValues()
        ShowAvailableAttacks()
        ShowIncludedAttacks()
    End Sub


End Class
