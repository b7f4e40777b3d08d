Imports GCA5Engine

Partial Public Module modFuncs

    ''' <summary>
    ''' Paints one library trait row in the columns that ResetLibraryTraitsListSizes built for the
    ''' same item type: the name, then the cost (skills and spells show the name only; equipment
    ''' shows LC when that column is on, cost and weight). Unless IgnoreNeeds is set, an item the
    ''' current character's needs rule out is drawn faded, as in the library pane.
    ''' </summary>
    Public Sub DrawLibraryListBoxItem(ItemType As Integer, curItem As SystemTrait, ColLefts() As Integer, ColWidths() As Integer, ellipsisWidth As Integer, ColorProfile As BoxSettingsTraits, sender As Object, e As DrawItemEventArgs, IgnoreNeeds As Boolean)
        Dim colMAX As Integer = UBound(ColLefts)
        Dim Parts(colMAX) As String
        Parts(1) = curItem.DisplayName
        Select Case ItemType
            Case 9, 10
            Case 11
                Dim c As Integer = 2
                If UIConfig.ShowLibraryEQLC AndAlso colMAX >= 4 Then
                    Parts(2) = Split(curItem.TagItem("lc"), "|")(0)
                    c = 3
                End If
                If c <= colMAX Then Parts(c) = curItem.ListDisplayCost
                If c + 1 <= colMAX Then Parts(c + 1) = curItem.ListDisplayWeight
            Case Else
                If colMAX >= 2 Then Parts(2) = curItem.ListDisplayCost
        End Select

        Dim Faded As Boolean = False
        If Not IgnoreNeeds AndAlso UIConfig.SysNeedsFilter AndAlso frmMain.Sys IsNot Nothing AndAlso frmMain.Sys.CurChar IsNot Nothing Then
            Dim StillNeeds As String = ""
            EngineConfig.WorkingCharacter = frmMain.Sys.CurChar
            Faded = Not frmMain.Sys.CurChar.Library.LibItemNeedsCheck(curItem.CollectionKey, StillNeeds)
        End If
        DrawLibraryRow(Parts, Faded, ColLefts, ColWidths, ellipsisWidth, ColorProfile, sender, e)
    End Sub

    ''' <summary>
    ''' Paints one library modifier row in the columns of ResetLibraryModifiersListSizes: the name
    ''' and the modifier's cost.
    ''' </summary>
    Public Sub DrawLibraryModifierListBoxItem(curItem As GCAModifier, ColLefts() As Integer, ColWidths() As Integer, ellipsisWidth As Integer, ColorProfile As BoxSettingsTraits, sender As Object, e As DrawItemEventArgs)
        Dim Parts(UBound(ColLefts)) As String
        Parts(1) = curItem.DisplayName
        If UBound(Parts) >= 2 Then Parts(2) = curItem.TagItem("cost")
        DrawLibraryRow(Parts, False, ColLefts, ColWidths, ellipsisWidth, ColorProfile, sender, e)
    End Sub

    ''' <summary>
    ''' The row of the two routines above: selected, alternate or plain colours, the name column
    ''' left-aligned and the others right-aligned, each cut with "..." to its column width.
    ''' </summary>
    Private Sub DrawLibraryRow(Parts() As String, Faded As Boolean, ColLefts() As Integer, ColWidths() As Integer, ellipsisWidth As Integer, ColorProfile As BoxSettingsTraits, sender As Object, e As DrawItemEventArgs)
        Dim g As Graphics = e.Graphics
        Dim y As Integer = e.Bounds.Top
        Dim hit As Integer = e.Bounds.Height
        Dim TextColor As Color = ColorProfile.TraitForeColor
        Dim FillColor As Color = ColorProfile.TraitBackColor
        Dim BorderColor As Color = ColorProfile.TraitBorderColor
        If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
            TextColor = ColorProfile.SelectedTraitForeColor
            FillColor = ColorProfile.SelectedTraitBackColor
            BorderColor = ColorProfile.SelectedTraitBorderColor
        ElseIf e.Index Mod 2 = 1 Then
            TextColor = ColorProfile.AltTraitForeColor
            FillColor = ColorProfile.AltTraitBackColor
            BorderColor = ColorProfile.AltTraitBorderColor
        End If
        If Faded Then TextColor = Color.FromArgb(UIConfig.HiddenItemTransparencyLevel, TextColor)
        Dim TextBrush As New SolidBrush(TextColor)
        Dim BorderPen As New Pen(BorderColor)
        e.DrawBackground()
        g.FillRectangle(New SolidBrush(FillColor), 0, y, e.Bounds.Width, hit)
        g.DrawRectangle(BorderPen, 0, y, e.Bounds.Width - BorderPen.Width, hit - BorderPen.Width)

        Dim LineFormat As New StringFormat
        LineFormat.LineAlignment = StringAlignment.Center
        LineFormat.FormatFlags = StringFormatFlags.NoWrap
        For col As Integer = 1 To UBound(Parts)
            If Parts(col) = "" Then Continue For
            LineFormat.Alignment = If(col = 1, StringAlignment.Near, StringAlignment.Far)
            Dim TextWidth As Single = ColWidths(col)
            If g.MeasureString(Parts(col), sender.Font).Width > ColWidths(col) Then
                TextWidth = g.MeasureString(Parts(col), sender.Font, ColWidths(col) - ellipsisWidth, LineFormat).Width
                g.DrawString("...", sender.Font, TextBrush, New RectangleF(ColLefts(col) + TextWidth, y, ellipsisWidth, hit), LineFormat)
            End If
            g.DrawString(Parts(col), sender.Font, TextBrush, New RectangleF(ColLefts(col), y, TextWidth, hit), LineFormat)
        Next
        e.DrawFocusRectangle()
    End Sub

End Module
