' A user control that lists the current character's library traits of one chosen type, lets the
' user narrow the list and then add, inspect or drag the chosen traits. Changing the character,
' the trait type, the category, the filter text or the excluded categories ends in
' UpdateLibraryList. That method rebuilds the category combo, recomputes the column layout and
' refills the owner-drawn list box. lstBox_DrawItem then paints each row from the column arrays,
' the colour profile and the symbol collection that UpdateLibraryList prepared. Mouse and keyboard
' handlers share flags and a type-ahead buffer to tell drags, double-clicks and searches apart.
Imports GCA5Engine
Imports System.Drawing.Imaging

Public Class usrLibraryPanel

#Region "Constructors and Declarations"

    ''' <summary>
    ''' Holds where the left button went down and came up, and which list row was under the pointer
    ''' each time. A row index of -1 means the point was below the last row.
    ''' </summary>
    Private Class MouseTrack
        Public DownLocation As Point
        Public DownListIndex As Integer = 0
        Public UpLocation As Point
        Public UpListIndex As Integer = 0
    End Class

    ''' <summary>
    ''' The ampersand marks the mnemonic letter in the menu text, so both captions keep the same
    ''' access key.
    ''' </summary>
    Private Const ShowFilterText As String = "Show &Filter Pane"
    Private Const HideFilterText As String = "Hide &Filter Pane"

    ''' <summary>
    ''' Drag and click state shared by the mouse handlers. m_DoNotDrag blocks a drag for the rest of
    ''' one button press once the pointer has left the row it was pressed on.
    ''' </summary>
    Private m_Dragging As Boolean = False
    Private m_DoNotDrag As Boolean = False
    Private m_MouseDown As Boolean = False
    Private m_X As Integer = 0
    Private m_Y As Integer = 0
    Private m_Clicking As Boolean = False
    Private m_DoubleClicking As Boolean = False

    Private MousePoint As New MouseTrack

    ''' <summary>
    ''' While True, the combo SelectedIndexChanged handlers return at once. This stops the code's
    ''' own repopulation of the combos from re-entering UpdateLibraryList.
    ''' </summary>
    Private Loading As Boolean = False
    ''' <summary>
    ''' Letters typed into the list for type-ahead search. It is cleared on click, on focus, on any
    ''' non-matching key and on non-printable keys.
    ''' </summary>
    Private SearchBuffer As String = ""

    ''' <summary>
    ''' Per-column left edges and widths used by lstBox_DrawItem. Column 0 is the 16 px icon strip
    ''' and columns 1 to TraitNumCols hold text. ResetTraitsListSizes re-dimensions both arrays.
    ''' </summary>
    Private TraitColWidths(4) As Integer
    Private TraitColLefts(4) As Integer
    Private TraitNumCols As Integer = 0

    Private TraitLineHeight As Integer = 16
    Private ellipsisWidth As Integer = 0

    ''' <summary>
    ''' Indexed like the trait type lists. CurCatSelected is indexed by this value, so each trait
    ''' type remembers its own selected category.
    ''' </summary>
    Private CurTraitList As Integer = 4
    Private CurCatSelected(0) As String

    Private MySymbols As Collection

    Private FilterText As String = ""
    ''' <summary>
    ''' Categories hidden from the list, keyed by lower-cased name with the original spelling as the
    ''' value. Lookups are therefore case-insensitive.
    ''' </summary>
    Private NoShowCats As New Collection

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        ReDim CurCatSelected(12)

        Dim i As Integer = 0
        Do
            CurCatSelected(i) = ""
            i += 1
        Loop Until i > 12

        MySymbols = New Collection

        Loading = True
        cmbTraits.BeginUpdate()
        cmbTraits.Items.Clear()
        ' The combo offers only list indexes 2 to 12. UpdateLibraryList relies on this range when
        ' it maps CurTraitList back to a combo entry by name.
        For i = 2 To 12
            cmbTraits.Items.Add(modHelperFunctions.ReturnLongListName(i))
        Next i
        cmbTraits.EndUpdate()
        Loading = False

    End Sub

    Private MyCharacter As GCACharacter
    Private MyColorProfile As GCA5Engine.BoxSettingsTraits

#End Region

#Region "Properties"

    ''' <summary>
    ''' Setting the character repopulates the whole panel immediately. Setting Nothing empties both
    ''' the category combo and the list.
    ''' </summary>
    Public Property Character As GCACharacter
        Get
            Return MyCharacter
        End Get

        Set(ByVal value As GCACharacter)
            MyCharacter = value
            UpdateLibraryList()
        End Set
    End Property

    ''' <summary>
    ''' Setting the list type first shows or hides the filter pane, then rebuilds the list for the
    ''' new type.
    ''' </summary>
    Public Property TraitList As GCA5Engine.TraitTypes
        Get
            Return CurTraitList
        End Get

        Set(ByVal value As GCA5Engine.TraitTypes)
            CurTraitList = value
            SetFilterPane()
            UpdateLibraryList()
        End Set
    End Property

    ''' <summary>
    ''' The value lives in the shared UIConfig rather than in this control, so it persists with the
    ''' other UI settings.
    ''' </summary>
    Public Property ShowFilterPane() As Boolean
        Get
            Return UIConfig.ShowLibraryListFilterPane
        End Get

        Set(ByVal value As Boolean)
            UIConfig.ShowLibraryListFilterPane = value
            SetFilterPane()
        End Set
    End Property

#End Region

#Region "Form Code"

    Public Event TraitListChanged(ByVal sender As usrLibraryPanel)

    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        Dim Chk As CheckBox = CType(sender, CheckBox)
        ' Only checking hides the explainer and records the choice. Unchecking does nothing, so
        ' the block stays hidden.
        If Chk.Checked Then
            blockLibraryExplainer.Hide()
            UIConfig.HideLibraryExplainer = True
        End If
    End Sub
    Private Sub CheckBox2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox2.CheckedChanged
        Dim Chk As CheckBox = CType(sender, CheckBox)
        If Chk.Checked Then
            blockAddExplainer.Hide()
            UIConfig.HideAddExplainer = True
        End If
    End Sub

    Private Sub cmbTraits_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbTraits.SelectedIndexChanged
        If Loading Then Return
        If MyCharacter Is Nothing Then Return

        ' The selected display name is translated back to a list index. Results of 1 or less are
        ' ignored, so neither the list nor the TraitListChanged listeners see an invalid type.
        Dim myName As String = CType(cmbTraits.Items(cmbTraits.SelectedIndex), String)
        CurTraitList = 0
        CurTraitList = modHelperFunctions.GetListToUseFromName(myName)

        If CurTraitList > 1 Then
            UpdateLibraryList()
            RaiseEvent TraitListChanged(Me)
        End If
    End Sub

    Private Sub cmbCats_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbCats.SelectedIndexChanged
        If Loading Then Return
        If MyCharacter Is Nothing Then Return
        ' Stores the category for the current trait type only; other types keep their own choice.
        CurCatSelected(CurTraitList) = CType(cmbCats.Items(cmbCats.SelectedIndex), String)
        UpdateLibraryList()
        Return
    End Sub

    Private Sub ShowFilterBoxToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowFilterBoxToolStripMenuItem.Click
        ShowFilterPane = Not UIConfig.ShowLibraryListFilterPane
    End Sub

    Private Sub btnClearFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearFilter.Click
        ' Clearing the text raises cmbFilter_TextChanged, which rebuilds the list when a filter
        ' had been active.
        cmbFilter.Text = ""
    End Sub

    ''' <summary>
    ''' When focus leaves the filter box, the current text is remembered in UIConfig.FiltersUsed
    ''' under its lower-cased key and added to the drop-down. For example, "Sword" and later "sword"
    ''' are stored once.
    ''' </summary>
    Private Sub cmbFilter_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbFilter.Leave
        If FilterText = "" Then Return
        If Not UIConfig.FiltersUsed.Contains(FilterText.ToLower) Then
            UIConfig.FiltersUsed.Add(FilterText, FilterText.ToLower)
            cmbFilter.Items.Add(FilterText)
        End If
    End Sub

    Private Sub cmbFilter_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbFilter.TextChanged
        ' The comparison avoids a second rebuild when the text is set to the value it already has.
        If FilterText <> cmbFilter.Text Then
            FilterText = cmbFilter.Text
            UpdateLibraryList()
        End If
    End Sub

    ''' <summary>
    ''' Type-ahead search. Each printable key is appended to SearchBuffer, and the first item whose
    ''' display name starts with the buffer becomes the only selection. For example, typing "a" then
    ''' "c" selects the first item beginning "ac". A key that extends the buffer to no match clears
    ''' the buffer. Enter adds the selected items instead.
    ''' </summary>
    Private Sub lstBox_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles lstBox.KeyPress
        If e.KeyChar = ChrW(Keys.Enter) Then
            e.Handled = True
            AddItems()
        End If

        If e.Handled Then
            ClearSearchBuffer()
            Exit Sub
        End If

        SetSearchBuffer(SearchBuffer & e.KeyChar.ToString.ToLower)

        Dim TL As SystemTrait
        For Each TL In lstBox.Items
            If TL.DisplayName.ToLower.StartsWith(SearchBuffer) Then
                lstBox.ClearSelected()
                lstBox.SelectedItem = TL
                Dim NewIndex As Integer = lstBox.SelectedIndex
                Dim r As Rectangle
                r = lstBox.GetItemRectangle(NewIndex)
                ' When the matched row's top is below the last fully visible row position, scroll
                ' one row. This keeps step-by-step matches in view.
                If r.Top > (lstBox.ClientRectangle.Height - r.Height) Then
                    lstBox.TopIndex = lstBox.TopIndex + 1
                End If
                e.Handled = True
                Exit For
            End If
        Next

        If Not e.Handled Then
            ClearSearchBuffer()
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Numpad plus and the main plus key add the selection. Digit keys are swallowed unless Ctrl or
    ''' Alt alone is held. When a search is in progress, any key whose name is longer than one
    ''' character clears it.
    ''' </summary>
    Private Sub lstBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstBox.KeyUp
        If e.KeyCode = Keys.Add Then
            e.Handled = True
            AddItems()
        ElseIf e.KeyCode = Keys.Oemplus Then
            e.Handled = True
            AddItems()
        End If

        'exit if the KeyUp was already handled
        If e.Handled Then Exit Sub

        Dim SearchChar As String = e.KeyCode.ToString

        ' The key name "Space" is mapped to a single character so it does not count as a
        ' non-printable key and cancel the search.
        If SearchChar = "Space" Then SearchChar = " "

        'ignore numbers
        If e.KeyCode >= 48 AndAlso e.KeyCode <= 57 AndAlso Control.ModifierKeys <> Keys.Control AndAlso Control.ModifierKeys <> Keys.Alt Then
            'numbers
            e.Handled = True
            Exit Sub
        ElseIf e.KeyCode >= 96 AndAlso e.KeyCode <= 105 AndAlso Control.ModifierKeys <> Keys.Control AndAlso Control.ModifierKeys <> Keys.Alt Then
            'numberpad numbers
            e.Handled = True
            Exit Sub
        End If

        If SearchBuffer <> "" Then
            If SearchChar.Length > 1 Then
                'non-printable character - clear buffer
                ClearSearchBuffer()
                e.Handled = True
                Exit Sub
            End If
        End If

    End Sub

    Private Sub lstBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstBox.SelectedIndexChanged
        If MyCharacter Is Nothing Then Exit Sub

        ' Every selected trait, not just the focused one, is passed to the main form's info
        ' display.
        If lstBox.SelectedItems.Count = 0 Then Exit Sub

        Dim c As SystemTrait
        Dim TempColl As New Collection
        For Each c In lstBox.SelectedItems
            TempColl.Add(c)
        Next
        frmMain.InfoPrint(TempColl)
        Return

    End Sub

    ''' <summary>
    ''' Paints one row: background and border in normal, alternate or selected colours, then text
    ''' clipped per column with an ellipsis, then symbols and a build icon. Items the system filter
    ''' would reject are drawn with translucent text.
    ''' </summary>
    Private Sub lstBox_DrawItem(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles lstBox.DrawItem
        If e.Index < 0 Then Exit Sub
        If MyCharacter Is Nothing Then Exit Sub

        Dim Left As Integer = e.Bounds.Left
        Dim Top As Integer = e.Bounds.Top
        Dim Width As Integer = e.Bounds.Width
        Dim Height As Integer = e.Bounds.Height
        Dim FColor As Color = Color.WhiteSmoke

        Dim ColX As Integer = 0
        Dim ColWidth As Integer = 0
        Dim ColText As String = ""
        Dim PerBoard As Double = 0
        Dim TextSize As SizeF

        Dim SysNeedsFilter As Boolean = True
        Dim MissedFilter As String = ""


        Dim T1 As New StringFormat
        Dim T2 As New StringFormat
        Dim MyImage As Bitmap = Nothing

        T1.Alignment = StringAlignment.Near
        T1.LineAlignment = StringAlignment.Center
        T1.FormatFlags = StringFormatFlags.NoWrap

        T2.Alignment = StringAlignment.Near
        T2.LineAlignment = StringAlignment.Center
        T2.FormatFlags = StringFormatFlags.NoWrap

        Dim g As Graphics = e.Graphics
        Dim myPoint As Point
        Dim mySize As SizeF
        e.DrawBackground()

        Dim BrushText As Brush = New SolidBrush(MyColorProfile.TraitForeColor)
        Dim BrushBackground As Brush = New SolidBrush(MyColorProfile.TraitBackColor)
        Dim PenBorder As Pen = New Pen(MyColorProfile.TraitBorderColor)

        myPoint = New Point(0, Top)
        mySize = New SizeF(Width, Height)

        If ((e.State And DrawItemState.Selected) = DrawItemState.Selected) Then
            'selected item - simulate focus
            BrushText.Dispose()
            BrushBackground.Dispose()
            PenBorder.Dispose()
            BrushText = New SolidBrush(MyColorProfile.SelectedTraitForeColor)
            BrushBackground = New SolidBrush(MyColorProfile.SelectedTraitBackColor)
            PenBorder = New Pen(MyColorProfile.SelectedTraitBorderColor)
        ElseIf (e.Index / 2.0) <> (e.Index \ 2) Then
            'Not selected - alternate rows
            BrushText.Dispose()
            BrushBackground.Dispose()
            PenBorder.Dispose()
            BrushText = New SolidBrush(MyColorProfile.AltTraitForeColor)
            BrushBackground = New SolidBrush(MyColorProfile.AltTraitBackColor)
            PenBorder = New Pen(MyColorProfile.AltTraitBorderColor)
        End If

        g.FillRectangle(BrushBackground, New RectangleF(myPoint, mySize))
        g.DrawRectangle(PenBorder, myPoint.X, myPoint.Y, mySize.Width - PenBorder.Width, mySize.Height - PenBorder.Width)

        Dim TL As SystemTrait = lstBox.Items.Item(e.Index)

        If UIConfig.SysNeedsFilter Then
            MissedFilter = ""
            SysNeedsFilter = True
            ' The check runs against the main form's current character, which is also set as the
            ' engine's working character before the call. MissedFilter receives the reason text
            ' but is not drawn.
            Dim [lib] As GCALibrary = frmMain.Sys.CurChar.Library
            modConstants.EngineConfig.WorkingCharacter = frmMain.Sys.CurChar
            SysNeedsFilter = [lib].LibItemNeedsCheck(TL, MissedFilter)
            If Not SysNeedsFilter Then
                BrushText.Dispose()
                BrushText = New SolidBrush(Color.FromArgb(UIConfig.HiddenItemTransparencyLevel, MyColorProfile.TraitForeColor))
            End If
        End If

        ' Part is sized by the column count that ResetTraitsListSizes computed for this list type,
        ' so the Select below must fill no more columns than that layout has.
        Dim Part(TraitNumCols) As String

        Select Case TL.ItemType
            Case TraitTypes.Skills, TraitTypes.Spells
                Part(1) = TL.DisplayName & ", " & TL.TagItem("type")
            Case TraitTypes.Equipment
                Dim PartCol As Integer = 0
                PartCol += 1
                Part(PartCol) = TL.DisplayName
                If UIConfig.ShowLibraryEQLC Then
                    PartCol += 1
                    ' Only the text before the first "|" of the lc tag is shown. For example,
                    ' "3|extra" displays "3".
                    ColText = TL.TagItem("lc")
                    ColX = InStr(ColText, "|", CompareMethod.Binary)
                    If ColX > 0 Then ColText = Mid(ColText, 1, ColX - 1)
                    Part(PartCol) = ColText
                End If
                ' Cost and weight each come from the display tag when present. Otherwise the base
                ' value is formatted with the configured format, or ListDisplayCost and
                ' ListDisplayWeight are used when formatting is off.
                If UIConfig.ApplyFormatsToLibraryLists AndAlso UIConfig.FormatDollarCosts Then
                    PartCol += 1
                    If TL.TagItem("displaycost") <> "" Then
                        Part(PartCol) = TL.TagItem("displaycost")
                    Else
                        PerBoard = Val(TL.TagItem("basecost"))
                        Part(PartCol) = "$" & Format(PerBoard, UIConfig.DollarCostFormat)
                    End If
                Else
                    PartCol += 1
                    Part(PartCol) = TL.ListDisplayCost
                End If

                If UIConfig.ApplyFormatsToLibraryLists AndAlso UIConfig.FormatWeights Then
                    PartCol += 1
                    If TL.TagItem("displayweight") <> "" Then
                        Part(PartCol) = TL.TagItem("displayweight")
                    Else
                        PerBoard = Val(TL.TagItem("baseweight"))
                        Part(PartCol) = Format(PerBoard, UIConfig.WeightFormat)
                    End If
                Else
                    PartCol += 1
                    Part(PartCol) = TL.ListDisplayWeight
                End If

            Case Else
                Part(1) = TL.DisplayName
                Part(2) = TL.ListDisplayCost
        End Select

        ' Column 1 (the name) is left-aligned; every other column is right-aligned against its
        ' right edge.
        For col As Integer = 1 To TraitNumCols
            Select Case col
                Case 1
                    T1.Alignment = StringAlignment.Near
                Case Else
                    T1.Alignment = StringAlignment.Far
            End Select
            ColText = Part(col)
            ColX = TraitColLefts(col)
            ColWidth = TraitColWidths(col)

            ' Symbols are drawn right to left from the right edge of column 1, and each one
            ' narrows the space left for the name. For example, a 150 px column with two 16 px
            ' symbols leaves 118 px of text width. White pixels are keyed out so they show the row
            ' colour.
            If col = 1 AndAlso UIConfig.ShowSystemTraitSymbols AndAlso TL.SymbolNames.Count > 0 Then
                Dim SymbolSpaceLeft As Integer = ColWidth
                Dim MyAttributes As ImageAttributes = New ImageAttributes()
                MyAttributes.SetColorKey(Color.White, Color.White)
                Dim VerticalCenter As Integer = 0
                ' Icons are assumed 16 px tall and centred vertically. For example, a 20 px row
                ' gives an offset of 2.
                If Height > 16 Then
                    VerticalCenter = (Height - 16) \ 2
                End If
                For i As Integer = TL.SymbolNames.Count To 1 Step -1
                    If MySymbols.Contains(CStr(TL.SymbolNames(i))) Then
                        Dim sym As FlagSymbol = CType(MySymbols(TL.SymbolNames(i)), FlagSymbol)
                        If sym.Image Is Nothing Then Continue For
                        Try
                            MyImage = CType(sym.Image, Bitmap)
                        Catch ex As Exception
                            Exit For
                        End Try

                        SymbolSpaceLeft = SymbolSpaceLeft - (MyImage.Width)
                        myPoint = New Point(ColX + SymbolSpaceLeft, Top + VerticalCenter)
                        g.DrawImage(MyImage, New Rectangle(myPoint.X, myPoint.Y, MyImage.Width, MyImage.Height), 0, 0, MyImage.Width, MyImage.Height, GraphicsUnit.Pixel, MyAttributes)
                    End If
                Next
                ColWidth = SymbolSpaceLeft
            End If

            myPoint = New Point(ColX, Top)
            mySize = New SizeF(ColWidth, Height)

            TextSize = g.MeasureString(ColText, Me.Font)
            ' Text that does not fit is re-measured in the width minus the ellipsis width. The
            ' clipped text is drawn in that measured width, with "..." placed immediately after
            ' it.
            If TextSize.Width > ColWidth Then
                TextSize = g.MeasureString(ColText, Me.Font, (ColWidth - ellipsisWidth), T1)
                mySize = New SizeF(TextSize.Width, Height)
                g.DrawString("...", Me.Font, BrushText, New RectangleF(New Point(ColX + mySize.Width, Top), New SizeF(ellipsisWidth, Height)), T2)
            End If
            g.DrawString(ColText, Me.Font, BrushText, New RectangleF(myPoint, mySize), T1)
        Next

        'add build icons.
        If TL.BuildIcon > 0 Then
            Dim vCenterBuild As Integer = 0
            If Height > 16 Then vCenterBuild = (Height - 16) \ 2
            myPoint = New Point(0, Top + vCenterBuild)
            Dim myAttrBuild As ImageAttributes = New ImageAttributes()
            myAttrBuild.SetColorKey(Color.White, Color.White)
            Select Case TL.BuildIcon
                Case 3
                    MyImage = My.Resources.list_16_stop
                Case 2
                    MyImage = My.Resources.list_16_wand
                Case Else
                    MyImage = My.Resources.list_16_wrench
            End Select

            g.DrawImage(MyImage, New Rectangle(myPoint.X, myPoint.Y, MyImage.Width, MyImage.Height), 0, 0, MyImage.Width, MyImage.Height, GraphicsUnit.Pixel, myAttrBuild)
            MyImage.Dispose()
        End If

        e.DrawFocusRectangle()
        BrushText.Dispose()
        BrushBackground.Dispose()
        PenBorder.Dispose()
        T1.Dispose()
        T2.Dispose()
        Exit Sub

    End Sub

    ''' <summary>
    ''' Column positions depend on the list's client width, so a resize recomputes them and repaints
    ''' every row.
    ''' </summary>
    Private Sub lstBox_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstBox.Resize
        ResetTraitsListSizes()
        lstBox.Invalidate()
    End Sub

    Private Sub lstBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstBox.Click
        ClearSearchBuffer()
        Return
    End Sub

    Private Sub lstBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstBox.Enter
        ClearSearchBuffer()
    End Sub

    ''' <summary>
    ''' The press position and row are recorded for every button. Only the left button arms dragging
    ''' and clears the no-drag block.
    ''' </summary>
    Private Sub lstBox_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstBox.MouseDown
        MousePoint.DownLocation = e.Location
        MousePoint.DownListIndex = lstBox.IndexFromPoint(New Point(e.X, e.Y))

        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            m_MouseDown = True
            m_X = e.X
            m_Y = e.Y
            m_DoNotDrag = False
            Return
        End If
    End Sub

    ''' <summary>
    ''' A drag starts only while the left button is held, the pointer is still over the pressed row,
    ''' and its horizontal distance from the press exceeds the system drag width. Moving onto
    ''' another row first blocks dragging for the rest of this press, so sweeping a multi-selection
    ''' does not start a drag.
    ''' </summary>
    Private Sub lstBox_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstBox.MouseMove
        Dim Diff As Integer
        Dim ListIndex As Integer = 0

        ListIndex = lstBox.IndexFromPoint(New Point(e.X, e.Y))
        If ListIndex < 0 Then Return
        If ListIndex > lstBox.Items.Count - 1 Then Return

        If m_MouseDown AndAlso Not m_Dragging AndAlso Not m_Clicking AndAlso Not m_DoNotDrag Then
            If ListIndex = MousePoint.DownListIndex Then
                Diff = MousePoint.DownLocation.X - e.X
                If System.Math.Abs(Diff) > System.Windows.Forms.SystemInformation.DragSize.Width Then
                    BeginDragging()
                    Return
                End If
            Else
                m_DoNotDrag = True
            End If
        End If

        ' Reached whenever no drag was started on this move.
        m_Dragging = False
    End Sub

    Private Sub lstBox_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstBox.MouseUp
        If m_Dragging Then
            m_MouseDown = False
            m_Dragging = False
        End If

        MousePoint.UpLocation = e.Location
        MousePoint.UpListIndex = lstBox.IndexFromPoint(New Point(e.X, e.Y))

        If m_Clicking Then
            m_Clicking = False
            m_DoubleClicking = False
            Return
        End If

        ' Items are added here only when a double-click was flagged during this press; otherwise
        ' the release just resets the press state.
        If m_MouseDown AndAlso m_DoubleClicking Then
            AddItems()
            m_DoubleClicking = False
        End If
        m_DoNotDrag = False
        m_MouseDown = False
    End Sub

    ''' <summary>
    ''' Losing mouse capture, for example to a drag-and-drop loop or another window, resets all
    ''' press state so the next press starts clean.
    ''' </summary>
    Private Sub lstBox_MouseCaptureChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstBox.MouseCaptureChanged
        m_MouseDown = False
        m_Dragging = False
        m_DoNotDrag = False
        m_Clicking = False
        m_DoubleClicking = False
    End Sub

    Private Sub btnAddTraits_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddTraits.Click
        Dim TL As SystemTrait
        Dim Temp As New Collection
        For Each TL In Me.lstBox.SelectedItems
            Temp.Add(TL)
        Next
        frmMain.AddLibraryItemsToCharacter(Temp, False)
    End Sub

    Private Sub lstBox_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstBox.DoubleClick
        AddItems()
        Return
    End Sub

    Private Sub btnOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOptions.Click
        Dim MyPoint As Point
        ' Location is relative to this control, so it is converted to screen coordinates. The menu
        ' then opens just below the button.
        MyPoint = PointToScreen(btnOptions.Location)
        ContextMenuStrip1.Show(MyPoint.X, MyPoint.Y + btnOptions.Height)
    End Sub

    Private Sub ReloadLibraryToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReloadLibraryToolStripMenuItem.Click
        frmMain.ReloadCurCharLibrary()
    End Sub

    ''' <summary>
    ''' Toggles one category in the exclusion set by its menu text, then rebuilds the list and the
    ''' chip list.
    ''' </summary>
    Private Sub NoShowCatMenuItemHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        If TypeOf sender Is ToolStripMenuItem Then
            Dim mymenu As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
            Dim myText As String = mymenu.Text
            If NoShowCats.Contains(myText.ToLower) Then
                NoShowCats.Remove(myText.ToLower)
            Else
                NoShowCats.Add(myText, myText.ToLower)
            End If
        End If
        UpdateLibraryList()
    End Sub

    ''' <summary>
    ''' Builds the "exclude" submenu from the categories of the selected items. Each Category value
    ''' is split on commas and trimmed, blanks are skipped and duplicates are merged
    ''' case-insensitively. Categories already excluded are shown checked. The submenu stays
    ''' disabled when nothing is selected or no category was found.
    ''' </summary>
    Private Sub menuLibraryRightClick_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles menuLibraryRightClick.Opening
        Dim CatsList As New Collection
        Dim MyTL As SystemTrait
        Dim ToolItem As ToolStripMenuItem
        mnuExcludeCats.DropDownItems.Clear()
        mnuExcludeCats.Enabled = False
        If lstBox.SelectedItems.Count > 0 Then
            For Each MyTL In lstBox.SelectedItems
                Dim MyCatList() As String = Split(MyTL.Category, ",")
                For Each sCat As String In MyCatList
                    sCat = sCat.Trim()
                    If sCat = "" Then
                        Continue For
                    End If
                    If Not CatsList.Contains(sCat.ToLower) Then
                        CatsList.Add(sCat, sCat.ToLower)
                        ToolItem = New ToolStripMenuItem
                        ToolItem.Name = "NoShowCat_" & sCat
                        ToolItem.Text = sCat
                        If NoShowCats.Contains(sCat.ToLower) Then
                            ToolItem.Checked = True
                        Else
                            ToolItem.Checked = False
                        End If
                        AddHandler ToolItem.Click, AddressOf NoShowCatMenuItemHandler
                        mnuExcludeCats.DropDownItems.Add(ToolItem)
                    End If
                Next
            Next
            If mnuExcludeCats.DropDownItems.Count > 0 Then
                mnuExcludeCats.Enabled = True
            End If
        End If

    End Sub

    Private Sub mnuExcludeCatsFromAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExcludeCatsFromAll.Click
        PickListCatsToExclude()
    End Sub

    Private Sub btnClearNoShowCats_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearNoShowCats.Click
        NoShowCats.Clear()
        UpdateLibraryList()
    End Sub

#End Region

#Region "Sub-procedures"

    ''' <summary>
    ''' Lays out the columns for the current trait type. Column 0 is a 16 px icon strip, the
    ''' right-hand value columns get fixed widths measured from sample strings, and column 1 takes
    ''' the rest. For example, a 300 px equipment list with LC shown, no formatting and a 40 px date
    ''' width gives columns 4, 3 and 2 at 260, 220 and 180, and column 1 from 16 with width 164.
    ''' </summary>
    Private Sub ResetTraitsListSizes()
        Dim MinColWidthPX As Integer = 16

        Dim g As Graphics = lstBox.CreateGraphics()
        Dim MaxColWidthPX As Integer = lstBox.ClientSize.Width
        Dim MinDateWidthPX As Integer
        Dim sz As SizeF = g.MeasureString("...", Me.Font)
        ellipsisWidth = CInt(Int(sz.Width) + 1)
        Dim TextNeeded As String = "10/20/+"
        sz = g.MeasureString(TextNeeded, lstBox.Font, MaxColWidthPX, StringFormat.GenericDefault)
        MinDateWidthPX = CInt(sz.Width)
        TextNeeded = "9,000,000.00"
        sz = g.MeasureString(TextNeeded, lstBox.Font, MaxColWidthPX, StringFormat.GenericDefault)
        Dim MinMoneyWidthPX As Integer = CInt(sz.Width)

        ' The row height follows the font height measured from the money sample, plus one, with a
        ' floor of 16 px so the 16 px icons fit.
        TraitLineHeight = CInt(Int(sz.Height) + 1)

        If TraitLineHeight < 16 Then TraitLineHeight = 16

        lstBox.ItemHeight = TraitLineHeight

        Select Case CurTraitList
            Case TraitTypes.Skills, TraitTypes.Spells
                TraitNumCols = 1
                ReDim TraitColWidths(1)
                ReDim TraitColLefts(1)
                TraitColLefts(0) = 0
                TraitColWidths(0) = MinColWidthPX
                TraitColLefts(1) = TraitColLefts(0) + TraitColWidths(0)
                TraitColWidths(1) = MaxColWidthPX - TraitColLefts(1)
            Case TraitTypes.Equipment
                TraitNumCols = 3
                If UIConfig.ShowLibraryEQLC Then
                    TraitNumCols = 4
                End If
                ReDim TraitColWidths(TraitNumCols)
                ReDim TraitColLefts(TraitNumCols)
                TraitColLefts(0) = 0
                TraitColWidths(0) = MinColWidthPX
                ' The right-hand columns are placed from the right edge leftward. Weight comes
                ' last, cost before it, and the optional LC column before that. Each uses the
                ' wider money width when its formatting option is on.
                TraitColLefts(TraitNumCols) = MaxColWidthPX - MinDateWidthPX
                TraitColWidths(TraitNumCols) = MinDateWidthPX
                If UIConfig.ApplyFormatsToLibraryLists AndAlso UIConfig.FormatWeights Then
                    TraitColLefts(TraitNumCols) = MaxColWidthPX - MinMoneyWidthPX
                    TraitColWidths(TraitNumCols) = MinMoneyWidthPX
                End If
                TraitColLefts(TraitNumCols - 1) = TraitColLefts(TraitNumCols) - MinDateWidthPX
                TraitColWidths(TraitNumCols - 1) = MinDateWidthPX
                If UIConfig.ApplyFormatsToLibraryLists AndAlso UIConfig.FormatDollarCosts Then
                    TraitColLefts(TraitNumCols - 1) = TraitColLefts(TraitNumCols) - MinMoneyWidthPX
                    TraitColWidths(TraitNumCols - 1) = MinMoneyWidthPX
                End If
                If UIConfig.ShowLibraryEQLC Then
                    TraitColLefts(TraitNumCols - 2) = TraitColLefts(TraitNumCols - 1) - MinDateWidthPX
                    TraitColWidths(TraitNumCols - 2) = MinDateWidthPX
                End If

                ' For equipment, column 2 is LC when shown, otherwise cost; column 1 ends where it
                ' begins.
                TraitColLefts(1) = TraitColLefts(0) + TraitColWidths(0)
                TraitColWidths(1) = TraitColLefts(2) - TraitColLefts(1)
            Case Else
                TraitNumCols = 2
                ReDim TraitColWidths(2)
                ReDim TraitColLefts(2)
                TraitColLefts(0) = 0
                TraitColWidths(0) = MinColWidthPX
                TraitColLefts(2) = MaxColWidthPX - MinDateWidthPX
                TraitColWidths(2) = MinDateWidthPX
                TraitColLefts(1) = TraitColLefts(0) + TraitColWidths(0)
                TraitColWidths(1) = TraitColLefts(2) - TraitColLefts(1)
        End Select

        g.Dispose()
        Return
    End Sub

    Private Sub ClearSearchBuffer()
        SearchBuffer = ""
        frmMain.StatusSearchHide()
    End Sub

    ''' <summary>
    ''' Shows the buffer in the main form's status area as it is typed.
    ''' </summary>
    Private Sub SetSearchBuffer(ByVal NewText As String)
        SearchBuffer = NewText
        frmMain.StatusSearchShow(SearchBuffer, 1)
    End Sub

    ''' <summary>
    ''' Adds the current selection to the character through the main form, the same way as the Add
    ''' button.
    ''' </summary>
    Private Sub AddItems()
        Dim TL As SystemTrait
        Dim Temp As New Collection
        For Each TL In lstBox.SelectedItems
            Temp.Add(TL)
        Next
        frmMain.AddLibraryItemsToCharacter(Temp, False)
    End Sub

    ''' <summary>
    ''' Rebuilds the panel for CurTraitList. It refreshes colours and symbols, reselects the trait
    ''' type in its combo, rebuilds the category combo, recomputes the column layout and refills the
    ''' list box. The optional flag is passed to UpdateNoShowCats so the chip list can keep its
    ''' current items.
    ''' </summary>
    Private Sub UpdateLibraryList(Optional ByVal DoNotRebuildNoShowCatListBox As Boolean = False)

        Dim ListSwitched As Boolean = True
        Dim pcCat As Category
        Dim TL As SystemTrait
        Dim i As Integer
        Dim j As Integer
        Dim Marker As Integer
        Dim Skip As String

        MyColorProfile = modConstants.EngineConfig.SystemBoxColors.LibraryTraitColors

        If UIConfig.ShowLibraryListFilterPane Then
            ShowFilterBoxToolStripMenuItem.Text = HideFilterText
        Else
            ShowFilterBoxToolStripMenuItem.Text = ShowFilterText
        End If

        If MyCharacter Is Nothing Then
            cmbCats.Items.Clear()
            lstBox.Items.Clear()
            Return
        End If

        MySymbols = MyCharacter.Library.Symbols

        pnlNoShowCats.Enabled = False

        ' Only list indexes 2 to 12 are shown. Any other value selects the combo's third entry,
        ' whose change handler then sets a valid type and calls back in here.
        If CurTraitList > 1 And CurTraitList <= 12 Then
            labelLibraryHeaderCaption.Text = "Library: " & MyCharacter.Library.LibraryFile
            Loading = True

            Marker = -1
            For i = 0 To cmbTraits.Items.Count - 1
                If cmbTraits.Items(i).ToString = modHelperFunctions.ReturnLongListName(CurTraitList) Then
                    Marker = i
                    Exit For
                End If
            Next i
            If Marker > -1 Then cmbTraits.SelectedIndex = Marker

            cmbCats.BeginUpdate()
            cmbCats.Items.Clear()
            cmbCats.Items.Add("All Categories")
            ' Marker 0 is "All Categories". A remembered category that no longer exists in the
            ' library is reset to empty, so the list falls back to showing all categories.
            Marker = 0
            j = 0
            For i = 1 To MyCharacter.Library.Cats.Count
                pcCat = MyCharacter.Library.Cats(i)
                If pcCat.ItemType = CurTraitList Then
                    j += 1
                    cmbCats.Items.Add(pcCat.Name)
                    If pcCat.Name.ToLower = CurCatSelected(CurTraitList).ToLower Then
                        Marker = j
                    End If
                End If
            Next i
            If Marker = 0 Then
                CurCatSelected(CurTraitList) = ""
            End If
            cmbCats.SelectedIndex = Marker
            cmbCats.EndUpdate()

            ResetTraitsListSizes()

            lstBox.BeginUpdate()
            lstBox.Items.Clear()

            ' An item is listed only if it has no invisible tag, is in the selected category
            ' (unless all are selected), is in none of the excluded categories, and its display
            ' name contains the filter text ignoring case.
            For i = 1 To MyCharacter.Library.ItemsByType(CurTraitList).Count
                TL = MyCharacter.Library.ItemsByType(CurTraitList).Item(i)
                If TL.TagItem("invisible") <> "" Then Continue For
                If CurCatSelected(CurTraitList) <> "All Categories" Then
                    If CurCatSelected(CurTraitList) <> "" Then
                        If Not modTools.InCat(CurCatSelected(CurTraitList), TL.Category) Then
                            Continue For
                        End If
                    End If
                End If
                ListSwitched = True
                For Each Skip In NoShowCats
                    If modTools.InCat(Skip, TL.Category) Then
                        ListSwitched = False
                        Exit For
                    End If
                Next
                If ListSwitched Then
                    If FilterText = "" Then
                        lstBox.Items.Add(TL)
                    Else
                        If TL.DisplayName.ToLower.Contains(FilterText.ToLower) Then
                            lstBox.Items.Add(TL)
                        End If
                    End If
                End If
            Next i
            lstBox.EndUpdate()
            Loading = False
        Else
            cmbTraits.SelectedIndex = 2
        End If

        Call UpdateNoShowCats(DoNotRebuildNoShowCatListBox)

        pnlNoShowCats.Enabled = True


    End Sub

    Private Sub BeginDragging()
        Dim TL As SystemTrait
        ' The selected traits are packaged as an array under the "GCA5.SystemTrait" format for
        ' drop targets. DoDragDrop does not return until the drop finishes, after which the list
        ' is repainted.
        Dim SelItems(lstBox.SelectedItems.Count - 1) As SystemTrait
        Dim k As Integer = 0
        For Each TL In lstBox.SelectedItems
            SelItems(k) = TL
            k += 1
        Next
        m_Dragging = True
        m_DoNotDrag = False
        lstBox.DoDragDrop(New DataObject("GCA5.SystemTrait", SelItems), DragDropEffects.Move)
        lstBox.Invalidate()
        Return
    End Sub

    ''' <summary>
    ''' Re-reads the library colour profile and repaints this control and its children without
    ''' rebuilding the list.
    ''' </summary>
    Public Sub RefreshColors()
        MyColorProfile = modConstants.EngineConfig.SystemBoxColors.LibraryTraitColors
        Me.Invalidate(True)
    End Sub

    ''' <summary>
    ''' Showing the pane reloads its drop-down from the saved filters. Hiding it also clears the
    ''' filter text, which rebuilds the list unfiltered.
    ''' </summary>
    Private Sub SetFilterPane()
        If UIConfig.ShowLibraryListFilterPane Then
            UpdateFilterList()
        End If
        If UIConfig.ShowLibraryListFilterPane Then
            ShowFilterBoxToolStripMenuItem.Text = HideFilterText
            pnlFilter.Show()
        Else
            ShowFilterBoxToolStripMenuItem.Text = ShowFilterText
            pnlFilter.Hide()
            cmbFilter.Text = ""
        End If
    End Sub

    Public Sub UpdateFilterList()
        cmbFilter.SuspendLayout()
        cmbFilter.Items.Clear()
        For Each filterWord As String In UIConfig.FiltersUsed
            cmbFilter.Items.Add(filterWord)
        Next
        cmbFilter.ResumeLayout()
    End Sub
    
    ''' <summary>
    ''' Offers every category of the current trait type in a pick dialog, pre-checked where already
    ''' excluded. On OK the exclusion set is replaced by the checked ones, so exclusions from other
    ''' trait types are dropped. Nothing happens when the type has no categories.
    ''' </summary>
    Private Sub PickListCatsToExclude()
        Dim chkList As New Collection
        Dim pcCat As Category
        Dim i As Integer
        For i = 1 To MyCharacter.Library.Cats.Count
            pcCat = MyCharacter.Library.Cats(i)
            If pcCat.ItemType = CurTraitList Then
                Dim CatName As String = pcCat.Name
                Dim qpField As frmQuickPick.QuickPickItem = New frmQuickPick.QuickPickItem
                qpField.DisplayText = CatName
                qpField.UserData = CatName
                If NoShowCats.Contains(CatName.ToLower) Then
                    qpField.IsSelected = True
                Else
                    qpField.IsSelected = False
                End If
                chkList.Add(qpField)
            End If
        Next
        If chkList.Count = 0 Then
            Return
        End If
        Dim frmPickCats As New frmQuickPick
        Me.Cursor = Cursors.WaitCursor
        frmPickCats.Hide()
        frmPickCats.Font = Me.Font
        frmPickCats.ListItems = chkList
        frmPickCats.Caption = "Pick the categories of traits to exclude from those displayed."
        Me.Cursor = Cursors.Default
        frmPickCats.ShowDialog(Me)
        If Not frmPickCats.Canceled Then
            NoShowCats.Clear()
            For Each selItem As frmQuickPick.QuickPickItem In chkList
                If selItem.IsSelected Then
                    Dim newCat As String = CType(selItem.UserData, String)
                    If Not NoShowCats.Contains(newCat.ToLower) Then
                        NoShowCats.Add(newCat, newCat.ToLower)
                    End If
                End If
            Next
            UpdateLibraryList()
        End If
        frmPickCats.Dispose()
    End Sub

#Region "No Show Cat Multiselect Box Handlers"
    ''' <summary>
    ''' One chip in the exclusion list. Name keeps the category, and ToString supplies the shown
    ''' text.
    ''' </summary>
    Public Class NoShowCatChecklistSled
        Public Property Name As String
        Public Property Text As String
        Public Overrides Function ToString() As String
            Return Me.Text
        End Function
    End Class

    ''' <summary>
    ''' Shows the excluded categories as checked chips, or hides the panel when none remain. The
    ''' list box grows with the count up to three rows. For example, two categories at an 18 px item
    ''' height with 4 px of interior space give 40 px.
    ''' </summary>
    Private Sub UpdateNoShowCats(Optional ByVal DoNotRebuildListBox As Boolean = False)
        Loading = True


        If NoShowCats.Count = 0 Then
            pnlNoShowCats.Hide()
        Else
            If Not DoNotRebuildListBox Then
                mylistCloud.AllowSingleClickChecking = False
                mylistCloud.ClearItems()
                mylistCloud.BeginUpdate()
                For Each myCat In NoShowCats
                    Dim mybox As New NoShowCatChecklistSled()
                    mybox.Name = myCat
                    mybox.Text = " No '" & myCat & "'"
                    mylistCloud.AddItem(mybox, True)
                Next
                mylistCloud.EndUpdate()
            End If
            Dim linespace As Integer = mylistCloud.InteriorBoxHeight()
            If NoShowCats.Count <= 3 Then
                mylistCloud.Height = (NoShowCats.Count * mylistCloud.ItemHeight) + linespace
            Else
                mylistCloud.Height = (3 * mylistCloud.ItemHeight) + linespace
            End If
            pnlNoShowCats.Show()
        End If

        Loading = False
    End Sub

    ''' <summary>
    ''' Unchecking a chip removes its category from the exclusion set and removes the chip itself.
    ''' The rebuild is then told not to recreate the chip list, since it is already up to date.
    ''' </summary>
    Private Sub mylistCloud_CheckChanged(ByVal IndexChanged As Integer, ByVal sender As Object) Handles mylistCloud.CheckChanged
        Dim UnCheckedItem As NoShowCatChecklistSled = CType(mylistCloud.Item(IndexChanged), NoShowCatChecklistSled)
        Dim myCat As String = UnCheckedItem.Name
        If NoShowCats.Contains(myCat.ToLower) Then
            NoShowCats.Remove(myCat.ToLower)
        End If
        mylistCloud.RemoveItem(IndexChanged)
        UpdateLibraryList(True)
    End Sub
#End Region

#End Region

End Class
