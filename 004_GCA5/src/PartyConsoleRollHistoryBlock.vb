' A user control that lists a character's roll history from a GMConsoleContainer in an owner-drawn
' list box, with two text lines for each roll. Changing the container, title, border width, bottom
' spacing or font runs AdjustLayout, which applies the trait colors, measures font-based sizes,
' sets the item height and refills the list through FillHistory. Each time an item is painted,
' SetColumns rebuilds the shared column geometry and supplies that line's text. The Clear and
' Delete buttons change the container and raise RollHistoryChanged. The list itself is refilled
' only when AdjustLayout runs again, for example through Rebuild or UpdateYourDirtyItems.
Imports GCA5Engine
Public Class PartyConsoleRollHistoryBlock

#Region " Fields "
    Private MyChar As GCACharacter
    Private MyConsoleBlockData As GMConsoleContainer
    Private MyColorProfile As New BoxSettingsTraits
    Private Refreshing As Boolean = False

    ''' <summary>
    ''' Height in pixels of one text line, never below 16. Both AdjustLayout and SetColumns
    ''' recompute it, and each list item is two of these lines tall.
    ''' </summary>
    Private LineHeight As Integer = 16
    ''' <summary>
    ''' Pixel width reserved for a trailing "..." when a column's text is too wide. SetColumns
    ''' refreshes it on every paint.
    ''' </summary>
    Private ellipsisWidth As Integer = 0
    Private minColWidth As Integer = 0
    Private numCols As Integer = 0
    ''' <summary>
    ''' Column geometry filled by SetColumns. Slot 0 is a zero-width origin, and real columns start
    ''' at index 1.
    ''' </summary>
    Private ColLefts(0) As Integer
    Private ColWidths(0) As Integer
    Private ColAligns(0) As StringAlignment
#End Region 'Fields

#Region " Events "
    ''' <summary>
    ''' Raised after the user clears or deletes rolls, so listeners can react to the changed
    ''' container.
    ''' </summary>
    Public Event RollHistoryChanged(ByVal sender As Object)
#End Region 'Events

#Region " Properties "
    Public Property ConsoleBlockData() As GMConsoleContainer
        Get
            Return MyConsoleBlockData
        End Get
        Set(ByVal value As GMConsoleContainer)
            MyConsoleBlockData = value
            ' A null container is stored but layout is skipped, so MyChar and the listed rolls
            ' keep their previous content.
            If MyConsoleBlockData Is Nothing Then Exit Property
            MyChar = MyConsoleBlockData.Character
            AdjustLayout()
        End Set
    End Property

    Public Property HighlightThisTrait() As GCATrait
        Get
            Return MyHighlightTrait
        End Get
        Set(ByVal value As GCATrait)
            MyHighlightTrait = value
            ' Deselecting is needed because the highlight colors are applied only to unselected
            ' items in DrawItem.
            lstBox.SelectedIndex = -1
            lstBox.Invalidate()
        End Set
    End Property
    Private MyHighlightTrait As GCATrait

    Public Property Title() As String
        Get
            Return MyTitle
        End Get
        Set(ByVal value As String)
            MyTitle = value
            AdjustLayout()
        End Set
    End Property
    Private MyTitle As String = "Roll History"

    Public Property ShadeAltLines() As Boolean
        Get
            Return _ShadeAltLines
        End Get
        Set(ByVal value As Boolean)
            _ShadeAltLines = value
        End Set
    End Property
    Private _ShadeAltLines As Boolean = True

    Public Property BorderWidth() As Integer
        Get
            Return MyBorderWidth
        End Get
        Set(ByVal value As Integer)
            MyBorderWidth = value
            AdjustLayout()
        End Set
    End Property
    Private MyBorderWidth As Integer = 3

    Public Property ExtraBottomSpacing() As Integer
        Get
            Return MyExtraBottomPadding
        End Get
        Set(ByVal value As Integer)
            MyExtraBottomPadding = value
            AdjustLayout()
        End Set
    End Property
    Private MyExtraBottomPadding As Integer = 1

    Public Property DesiredSize() As Size
        Get
            Return _DesiredSize
        End Get
        Set(value As Size)
            _DesiredSize = value
        End Set
    End Property
    Private _DesiredSize As New Size(0, 0)

#End Region 'Properties 

#Region " Methods "
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        MyColorProfile = New BoxSettingsTraits
        ' The freshly created profile is replaced by the engine's library trait colors, which then
        ' drive every brush and pen in this control.
        MyColorProfile = EngineConfig.SystemBoxColors.LibraryTraitColors

    End Sub
    Private Sub PartyConsoleHistoryBlock_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.FontChanged
        ' A new font changes the measured line height and ellipsis width, so the item height must
        ' be recomputed.
        AdjustLayout()
    End Sub
    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        MyConsoleBlockData.ResetRolls()
        RaiseEvent RollHistoryChanged(Me)
    End Sub
    Private Sub lstHistory_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles lstBox.DrawItem
        Dim myRoll As GMConsoleRoll
        Dim rollKey As String
        Dim MyText As String = ""

        Dim itemTop, ww, xx, yy As Integer
        Dim brsh, hitBrsh, ItemColor As Brush, pn As Pen
        Dim fontColor As Color
        Dim pnSize As Point
        ' Alpha value for the second-line brush, which draws that line partly transparent and so
        ' dimmer than the first.
        Dim COL As Integer = 175

        '//SET UP STRING ALIGNMENT FOR TEXT DRAWING//
        Dim ST As New StringFormat
        Dim S As New StringFormat
        ' Collects every brush and pen created here so they can be disposed after painting. The
        ' stock Brushes and Pens used for highlighting are never added, because they are shared
        ' system objects.
        Dim drawTools As New List(Of IDisposable)

        Dim pnSizeF As SizeF
        Dim textSize As SizeF
        Dim dRect As RectangleF


        ST.Alignment = StringAlignment.Near
        ST.LineAlignment = StringAlignment.Center
        ST.FormatFlags = StringFormatFlags.NoWrap
        S.Alignment = StringAlignment.Near
        S.LineAlignment = StringAlignment.Center
        S.FormatFlags = StringFormatFlags.NoWrap

        '// NOW WE GET TO FIGURE OUT WHAT LISTBOX ITEM WE'RE DRAWING//
        Dim g As Graphics = e.Graphics

        ' Make sure the listbox item has a valid index
        If e.Index >= 0 AndAlso MyChar IsNot Nothing Then

            'grab a roll from the list
            myRoll = CType(lstBox.Items(e.Index), GMConsoleRoll)
            ' Compared later against the highlighted trait's CollectionKey to decide whether this
            ' row gets the yellow highlight.
            rollKey = myRoll.RollTraitKey
            itemTop = e.Bounds.Top

            'Draw the background
            e.DrawBackground()

            '//DID WE SELECT LISTBOX ITEM?  SET UP FONT COLOR AND BRUSH ACCORDINGLY//
            pnSize = New Point(0, itemTop)
            pnSizeF = New SizeF(e.Bounds.Width, e.Bounds.Height)

            MyText = ""
            Dim I As Integer
            Dim J As Integer = UBound(ColLefts)
            Dim TextArray() As String
            Dim LineNum As Integer
            '+
            '//NOW WE DRAW THE TEXT - WE CAN ONLY GET ONE LINE TO PRINT AT
            '// A TIME, SO WE HAVE TO RUN A DO LOOP MORE THAN ONCE//
            '-

            If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
                '//SET UP BRUSH AND TEXT COLOR FOR SELECTED LISTBOX ITEM//
                brsh = New SolidBrush(MyColorProfile.SelectedTraitForeColor) : drawTools.Add(brsh)
                fontColor = Color.FromArgb(COL, MyColorProfile.SelectedTraitForeColor)
                hitBrsh = New SolidBrush(fontColor) : drawTools.Add(hitBrsh)

                ItemColor = New SolidBrush(MyColorProfile.SelectedTraitBackColor) : drawTools.Add(ItemColor)

                pn = New Pen(MyColorProfile.SelectedTraitBorderColor) : drawTools.Add(pn)
                g.FillRectangle(ItemColor, New RectangleF(pnSize, pnSizeF))
                ' Subtracting the pen width keeps the right and bottom border edges inside the
                ' item bounds.
                g.DrawRectangle(pn, pnSize.X, pnSize.Y, pnSizeF.Width - pn.Width, pnSizeF.Height - pn.Width)

            Else
                '//SET UP BRUSH AND TEXT COLOR FOR NON-SELECTED LISTBOX ITEM//
                brsh = New SolidBrush(MyColorProfile.TraitForeColor) : drawTools.Add(brsh)
                fontColor = Color.FromArgb(COL, MyColorProfile.TraitForeColor)
                hitBrsh = New SolidBrush(fontColor) : drawTools.Add(hitBrsh)

                ' Real division and integer division differ only for odd indexes. Index 3 gives
                ' 1.5 versus 1, so it is shaded, while index 4 gives 2 both ways, so it is not.
                If _ShadeAltLines AndAlso e.Index / 2 <> e.Index \ 2 Then
                    '//ITEM IS ODD, SO WE SHADE IT.
                    brsh = New SolidBrush(MyColorProfile.AltTraitForeColor) : drawTools.Add(brsh)
                    fontColor = Color.FromArgb(COL, MyColorProfile.AltTraitForeColor)
                    hitBrsh = New SolidBrush(fontColor) : drawTools.Add(hitBrsh)

                    ItemColor = New SolidBrush(MyColorProfile.AltTraitBackColor) : drawTools.Add(ItemColor)

                    pn = New Pen(MyColorProfile.AltTraitBorderColor) : drawTools.Add(pn)

                    g.FillRectangle(ItemColor, New RectangleF(pnSize, pnSizeF))
                    g.DrawRectangle(pn, pnSize.X, pnSize.Y, pnSizeF.Width - pn.Width, pnSizeF.Height - pn.Width)

                End If

                ' Applied after the alternate shading, so a highlighted roll shows yellow with
                ' black text even on a shaded row.
                If MyHighlightTrait IsNot Nothing AndAlso MyHighlightTrait.CollectionKey = rollKey Then
                    brsh = Brushes.Black
                    fontColor = Color.FromArgb(COL, Color.Black)
                    hitBrsh = New SolidBrush(fontColor) : drawTools.Add(hitBrsh)

                    ItemColor = Brushes.Yellow

                    pn = Pens.Yellow

                    g.FillRectangle(ItemColor, New RectangleF(pnSize, pnSizeF))
                    g.DrawRectangle(pn, pnSize.X, pnSize.Y, pnSizeF.Width - pn.Width, pnSizeF.Height - pn.Width)

                End If

            End If
            ' SetColumns runs for each line and rebuilds ColLefts and ColWidths, so the column
            ' bounds used below always match the current list width.
            For LineNum = 1 To 2
                If LineNum = 2 Then
                    TextArray = SetColumns(myRoll, g, True)
                Else
                    TextArray = SetColumns(myRoll, g, False)
                End If

                J = UBound(ColLefts)
                For I = 1 To J
                    Select Case I
                        Case 1
                            ST.Alignment = StringAlignment.Near
                        Case Else
                            ST.Alignment = StringAlignment.Far
                    End Select
                    If LineNum = 2 AndAlso J = 1 Then
                        ST.Alignment = StringAlignment.Far
                    End If
                    If LineNum = 1 Then
                        ST.Alignment = StringAlignment.Near
                    End If

                    If LineNum = 2 Then
                        ' The second line is drawn with the semi-transparent brush built from COL.
                        brsh = hitBrsh
                    End If

                    MyText = TextArray(I)
                    xx = ColLefts(I)
                    ww = ColWidths(I)
                    If LineNum = 2 Then
                        ' The second line sits one LineHeight below the item top, which is why
                        ' ItemHeight is twice LineHeight.
                        yy = itemTop + LineHeight
                    Else
                        yy = itemTop
                    End If
                    pnSize = New Point(xx, yy)

                    pnSizeF = New SizeF(ww, LineHeight)

                    textSize = g.MeasureString(MyText, sender.Font)
                    If textSize.Width > ww Then
                        'the text is too wide, so we shorten it to fit beside the ellipsis
                        textSize = g.MeasureString(MyText, sender.Font, ww - ellipsisWidth, ST)
                        pnSizeF = New SizeF(textSize.Width, LineHeight)

                        g.DrawString("...", sender.Font, brsh, New RectangleF(New Point(CInt(xx + pnSizeF.Width), yy), New SizeF(ellipsisWidth, LineHeight)), S)
                    End If

                    dRect = New RectangleF(pnSize, pnSizeF)
                    g.DrawString(MyText, sender.Font, brsh, dRect, ST)


                Next

            Next

            '// FINALLY -  WE DROP THE FOCUS RECTANGLE ON THE CURRENTLY SELECTED ITEM//
            e.DrawFocusRectangle()

        End If

        ' Disposes every collected GDI object, including those created when a later branch
        ' replaced brsh or hitBrsh.
        For Each tool As IDisposable In drawTools
            tool.Dispose()
        Next
        ST.Dispose()
        S.Dispose()

    End Sub
    Private Sub lstBox_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstBox.SizeChanged
        AdjustLayout()
    End Sub
    Private Sub lstHistory_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstBox.SelectedIndexChanged
        ' Delete is usable only while a roll is selected.
        If lstBox.SelectedItems.Count > 0 Then
            btnDelete.Enabled = True
        Else
            btnDelete.Enabled = False
        End If
    End Sub
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Dim r = CType(lstBox.SelectedItem, GMConsoleRoll)
        MyConsoleBlockData.RemoveRoll(r)
        RaiseEvent RollHistoryChanged(Me)
    End Sub

    ''' <summary>
    ''' Reapplies colors, title and border padding, measures font-based sizes, sets the item height,
    ''' refills the list when a character is set, and computes DesiredSize.
    ''' </summary>
    Private Sub AdjustLayout()
        Refreshing = True
        If MyColorProfile IsNot Nothing Then
            lblHeader.BackColor = MyColorProfile.TitleBackColor
            lblHeader.ForeColor = MyColorProfile.TitleForeColor
            pnlSurface.BackColor = MyColorProfile.BorderColor

        End If
        lblHeader.Text = MyTitle

        pnlSurface.Padding = New Padding(MyBorderWidth, MyBorderWidth, MyBorderWidth, MyBorderWidth)

        Dim LBWidth, LBRealWidth As Integer
        LBWidth = lstBox.ClientSize.Width 'actual width of the listbox
        LBRealWidth = 50


        Dim g As Graphics = lstBox.CreateGraphics
        Dim pnsz As SizeF
        pnsz = g.MeasureString("...", lstBox.Font)
        ' The width is truncated and then has 1 added, so a fractional width is rounded up. For
        ' example, 11.3 becomes 12.
        ellipsisWidth = CInt(Int(pnsz.Width) + 1)


        ' The sample dice string sets both the first column's width and the line height.
        pnsz = g.MeasureString("6+6+6", lstBox.Font, LBWidth, StringFormat.GenericDefault)
        LBRealWidth = CInt(Int(pnsz.Width) + 1)
        LineHeight = CInt(Int(pnsz.Height) + 1)
        If LineHeight < 16 Then LineHeight = 16

        g.Dispose()


        ' Each roll occupies two text lines.
        lstBox.ItemHeight = LineHeight * 2


        If MyColorProfile IsNot Nothing Then
            lblHeader.BackColor = MyColorProfile.TitleBackColor
            lblHeader.ForeColor = MyColorProfile.TitleForeColor
            pnlSurface.BackColor = MyColorProfile.BorderColor

        End If

        pnlLine.BackColor = pnlSurface.BackColor
        ' Without a character, DrawItem would skip every row, so the list is refilled only when
        ' one is set.
        If MyChar IsNot Nothing Then FillHistory()

        ' The width needed to show both buttons is Delete's size plus 6 and its right margin,
        ' added to Clear's right edge. With Clear.Right = 80, Delete.Width = 60 and margin 3, that
        ' gives 149, and a border of 3 then adds 6 for 155.
        Dim av As New Size(btnClear.Right + btnDelete.Width + 6 + btnDelete.Margin.Right, Me.Size.Height)

        av = New Size(av.Width + pnlSurface.Padding.Horizontal, av.Height)

        ' Leaves MyExtraBottomPadding pixels of the control below the bordered surface.
        pnlSurface.Size = New Size(pnlSurface.Size.Width, Me.Size.Height - MyExtraBottomPadding)

        DesiredSize = New Size(av.Width, Me.Size.Height)

        Refreshing = False

    End Sub

    ''' <summary>
    ''' Column 1 starts at 0 with the measured width of "6+6+6", and column 2 takes the remaining
    ''' list width. For example, with a 200-pixel list and a 40-pixel sample, column 2 starts at 40
    ''' and is 160 wide. The returned array leaves index 0 unused, to match the column arrays.
    ''' </summary>
    Private Function SetColumns(ByVal roll As GMConsoleRoll, ByVal g As Graphics, ByVal IsSecondLine As Boolean) As String()

        Dim LBWidth, LBRealWidth As Integer
        LBWidth = lstBox.ClientSize.Width 'actual width of the listbox
        LBRealWidth = 0

        Dim pnsz As SizeF
        pnsz = g.MeasureString("...", lstBox.Font)
        ellipsisWidth = CInt(Int(pnsz.Width) + 1)

        pnsz = g.MeasureString("6+6+6", lstBox.Font, LBWidth, StringFormat.GenericDefault)
        LBRealWidth = CInt(Int(pnsz.Width) + 1)
        LineHeight = CInt(Int(pnsz.Height) + 1)
        If LineHeight < 16 Then LineHeight = 16

        numCols = 2
        ReDim ColLefts(numCols)
        ReDim ColWidths(numCols)
        ColLefts(0) = 0 : ColWidths(0) = 0
        ColLefts(1) = ColLefts(0) + ColWidths(0) : ColWidths(1) = LBRealWidth
        ColLefts(2) = ColLefts(1) + ColWidths(1) : ColWidths(2) = LBWidth - ColLefts(2)

        If IsSecondLine Then
            Dim SecondLineStrings(numCols) As String
            SecondLineStrings(1) = roll.RollDieValues
            SecondLineStrings(2) = roll.TimeString()
            Return SecondLineStrings
        Else

            Dim firstLineStrings(numCols) As String
            firstLineStrings(1) = roll.RollTotal
            firstLineStrings(2) = roll.RollTrait
            Return firstLineStrings

        End If
    End Function
    ''' <summary>
    ''' Rolls is read with indexes 1 to Count. When ShowNewHistoryAtTop is set, the collection's
    ''' last roll is listed first and the view scrolls to the top. Otherwise the list runs in
    ''' collection order and scrolls to the last item.
    ''' </summary>
    Private Sub FillHistory()
        If MyConsoleBlockData Is Nothing Then Exit Sub

        ' Suspends repainting while the items are replaced, so the list is not redrawn once per
        ' added roll.
        lstBox.BeginUpdate()
        lstBox.Items.Clear()
        Dim I As Integer
        Dim r As GMConsoleRoll

        If MyConsoleBlockData.Rolls.Count > 0 Then
            Dim Start, Finish, inc As Integer
            If MyConsoleBlockData.ShowNewHistoryAtTop Then
                Start = MyConsoleBlockData.Rolls.Count
                Finish = 1
                inc = -1
            Else
                Start = 1
                Finish = MyConsoleBlockData.Rolls.Count
                inc = 1
            End If

            For I = Start To Finish Step inc
                r = CType(MyConsoleBlockData.Rolls.Item(I), GMConsoleRoll)


                lstBox.Items.Add(r)

            Next

            If MyConsoleBlockData.ShowNewHistoryAtTop Then
                lstBox.TopIndex = 0
            Else
                lstBox.TopIndex = lstBox.Items.Count - 1
            End If


        End If

        lstBox.EndUpdate()
        ' Clearing the items removes any selection, so Delete is disabled to match.
        btnDelete.Enabled = False

    End Sub
#End Region 'Methods

#Region " Usage Specific "
    Public Sub UpdateYourDirtyItems()
        ' Lets the host force a relayout and refill after changing the container's rolls.
        AdjustLayout()
    End Sub
    Public Sub Rebuild()
        AdjustLayout()
    End Sub
#End Region

End Class
