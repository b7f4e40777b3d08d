' Lays out and paints owner-drawn trait list rows in pixels. The Reset...Sizes routines measure
' sample strings with the list control's font and hand back parallel ColLefts/ColWidths arrays, a
' line height and an ellipsis width through ByRef parameters. DrawCharacterListBoxItem reads those
' arrays to place each row's text, so they go stale when the control's client width changes. The
' SubHeads routines fill heading and sort-key arrays whose indices line up with the same columns.
' Column 0 is a 16-pixel tag column in every layout, and sender is used late-bound for
' CreateGraphics, ClientSize and Font.
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Math
Imports GCA5Engine
Imports GCA5.Interfaces
Imports GuidedCreationAssistant
Imports System.ComponentModel

Partial Public Module modFuncs

  ''' <summary>
  ''' Paints one row: background, fill and border in the colour set for its state, then one text
  ''' slot per column 1..colMAX, then flag icons and the focus rectangle. Which item fields land in
  ''' which slot depends on ItemType, and those slot indices must match the layout that sized
  ''' ColLefts/ColWidths.
  ''' </summary>
  Public Sub DrawCharacterListBoxItem(ItemType As Integer, curItem As GCATrait, ColLefts() As Integer, ColWidths() As Integer, ellipsisWidth As Integer, ColorProfile As BoxSettingsTraits, sender As Object, e As DrawItemEventArgs)
    Dim curBounds As Rectangle = e.Bounds
    Dim x As Integer = curBounds.Left
    Dim y As Integer = curBounds.Top
    Dim wid As Integer = curBounds.Width
    Dim hit As Integer = curBounds.Height

    Dim myTextBrush As Brush
    Dim myFillBrush As Brush
    Dim myBorderPen As Pen
    Dim myTextDraw As Graphics
    Dim myBounds As RectangleF
    Dim myDims As SizeF
    Dim myKeyCol As Integer = 0
    Dim myKeyText As String = ""
    Dim myKeyWid As Integer = 0
    Dim myPoint As Point
    Dim mySize As SizeF
    Dim myarrSubText() As String
    Dim sARtest As String
    Dim sWImult As String
    Dim posAst As Integer
    Dim myCol As Integer

    Dim myLineFormat As New StringFormat
    Dim ellipsisFormat As New StringFormat

    ' colMAX is the last column index. Types 9, 10 and 11 fill columns up to 4, so ColLefts needs
    ' an upper bound of at least 4 then.
    Dim colMAX As Integer = UBound(ColLefts, 1)
    myLineFormat.Alignment = StringAlignment.Near
    myLineFormat.LineAlignment = StringAlignment.Center
    myLineFormat.FormatFlags = StringFormatFlags.NoWrap
    ellipsisFormat.Alignment = StringAlignment.Near
    ellipsisFormat.LineAlignment = StringAlignment.Center
    ellipsisFormat.FormatFlags = StringFormatFlags.NoWrap

    myTextDraw = e.Graphics
    e.DrawBackground()
    myTextBrush = New SolidBrush(ColorProfile.TraitForeColor)
    myFillBrush = New SolidBrush(ColorProfile.TraitBackColor)
    myBorderPen = New Pen(ColorProfile.TraitBorderColor)
    myPoint = New Point(0, y)
    myDims = New SizeF(wid, hit)
    ' Selected wins over the alternating colours. The else-test is true only for odd indices: for
    ' index 3, 3 / 2 = 1.5 but 3 \ 2 = 1, so the alternate colours apply; for index 4 both give 2.
    If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
      myTextBrush = New SolidBrush(ColorProfile.SelectedTraitForeColor)
      myFillBrush = New SolidBrush(ColorProfile.SelectedTraitBackColor)
      myBorderPen = New Pen(ColorProfile.SelectedTraitBorderColor)
    ElseIf e.Index / 2 <> e.Index \ 2 Then
      myTextBrush = New SolidBrush(ColorProfile.AltTraitForeColor)
      myFillBrush = New SolidBrush(ColorProfile.AltTraitBackColor)
      myBorderPen = New Pen(ColorProfile.AltTraitBorderColor)
    End If
    myTextDraw.FillRectangle(myFillBrush, New RectangleF(myPoint, myDims))
    ' Pen width is taken off the width and height so the right and bottom border lines stay inside
    ' the row bounds.
    myTextDraw.DrawRectangle(myBorderPen, myPoint.X, myPoint.Y, myDims.Width - myBorderPen.Width, myDims.Height - myBorderPen.Width)

    ' Slot 0 is never drawn, since the loop below starts at 1; slots a type does not fill stay
    ' Nothing.
    ReDim myarrSubText(colMAX)
    Select Case ItemType
      Case 1
        myarrSubText(1) = curItem.DisplayName
        myarrSubText(2) = curItem.Score
        myarrSubText(3) = curItem.Points & " pts"
        ' Owned items show the bare points number without the " pts" suffix; the same rule repeats
        ' in every case below.
        If curItem.TagItem("owned") = "yes" Then
          myarrSubText(3) = curItem.Points
        End If
      Case 9
        myarrSubText(1) = curItem.DisplayName
        myarrSubText(2) = curItem.SkillType
        myarrSubText(4) = curItem.Points & " pts"
        If curItem.TagItem("owned") = "yes" Then
          myarrSubText(4) = curItem.Points
        End If
        ' When the "sd" tag has the value 2, the level column shows the "combolevel" tag instead
        ' of the trait's Level.
        If Val(curItem.TagItem("sd")) = 2 Then
          myarrSubText(3) = curItem.TagItem("combolevel")
        Else
          myarrSubText(3) = curItem.Level
        End If
      Case 10
        myarrSubText(1) = curItem.DisplayName
        myarrSubText(2) = curItem.SkillType
        myarrSubText(3) = curItem.Level
        myarrSubText(4) = curItem.Points & " pts"
        If curItem.TagItem("owned") = "yes" Then
          myarrSubText(4) = curItem.Points
        End If
      Case 11
        ' Unit suffix for the weight column: " lb" by default, " kg" for a metric owner. A
        ' non-empty "units" tag overrides it, using only the text after the first "|" when one is
        ' present, so "x|y" gives " y".
        sWImult = " lb"
        If curItem.Owner IsNot Nothing Then
          If curItem.Owner.IsMetric Then
            sWImult = " kg"
            sARtest = curItem.TagItem("units")
            If sARtest <> "" Then
              posAst = 0
              posAst = InStr(sARtest, "|")
              If posAst > 0 Then
                sWImult = Mid(sARtest, posAst + 1).Trim()
              Else
                sWImult = sARtest.Trim()
              End If
              sWImult = " " & sWImult
            End If
          End If
        End If

        myarrSubText(1) = curItem.DisplayName
        myarrSubText(2) = curItem.TagItem("count")
        ' Val turns the tag text into a number before formatting with thousands separators and at
        ' most two decimals, e.g. 1234.5 gives "$1,234.5".
        myarrSubText(3) = "$" & Format(Val(curItem.TagItem("cost")), "##,##0.##")
        myarrSubText(4) = curItem.TagItem("weight") & sWImult
        ' Owned equipment drops both the "$" prefix and the weight unit.
        If curItem.TagItem("owned") = "yes" Then
          myarrSubText(3) = Format(Val(curItem.TagItem("cost")), "##,##0.##")
          myarrSubText(4) = curItem.TagItem("weight")
        End If
      Case Else
        myarrSubText(1) = curItem.DisplayName
        myarrSubText(2) = curItem.Points & " pts"
        If curItem.TagItem("owned") = "yes" Then
          myarrSubText(2) = curItem.Points
        End If

        ' For the generic layout, attributes append their score to the name and skills or spells
        ' append "-" and their level, e.g. "Name-12", because this layout has no separate score or
        ' level column.
        Select Case curItem.TraitType
          Case TraitTypes.attrib
            myarrSubText(1) = curItem.DisplayName & " " & curItem.Score
          Case TraitTypes.skill, TraitTypes.spell
            myarrSubText(1) = curItem.DisplayName
            If Val(curItem.TagItem("sd")) = 2 Then
              myarrSubText(1) = myarrSubText(1) & "-" & curItem.TagItem("combolevel")
            Else
              myarrSubText(1) = myarrSubText(1) & "-" & curItem.Level
            End If
        End Select
    End Select

    For myCol = 1 To colMAX
      ' The name column is left-aligned; all value columns are right-aligned against their
      ' column's right edge.
      If myCol = 1 Then
        myLineFormat.Alignment = StringAlignment.Near
      Else
        myLineFormat.Alignment = StringAlignment.Far
      End If
      myKeyText = myarrSubText(myCol)
      myKeyCol = ColLefts(myCol)
      myKeyWid = ColWidths(myCol)

      ' The "indentme" tag shifts only the name column: "yes" adds 16 px, a number n adds 16 × n
      ' px ("2" gives 32), and other text adds nothing because Val returns 0.
      If myCol = 1 AndAlso curItem.TagItem("indentme") <> "" Then
        If curItem.TagItem("indentme") = "yes" Then
          myKeyCol = myKeyCol + 16
        Else
          myKeyCol = myKeyCol + 16 * Val(curItem.TagItem("indentme"))
        End If
      End If

      myPoint = New Point(myKeyCol, y)
      myDims = New SizeF(myKeyWid, hit)

      ' Text that fits is drawn in the full column rectangle. Wider text is re-measured against
      ' the column width minus the ellipsis width, the drawing rectangle shrinks to that measured
      ' width, and "..." is drawn just right of it; with NoWrap the overflow is clipped.
      mySize = myTextDraw.MeasureString(myKeyText, sender.Font)
      If mySize.Width > myKeyWid Then
        mySize = myTextDraw.MeasureString(myKeyText, sender.Font, (myKeyWid - ellipsisWidth), myLineFormat)
        myDims = New SizeF(mySize.Width, hit)
        myTextDraw.DrawString("...", sender.Font, myTextBrush, New RectangleF(New Point(myKeyCol + myDims.Width, y), New SizeF(ellipsisWidth, hit)), ellipsisFormat)
      End If

      myBounds = New RectangleF(myPoint, myDims)
      myTextDraw.DrawString(myKeyText, sender.Font, myTextBrush, myBounds, myLineFormat)
    Next
    ' Icons are drawn after the text so they sit over it, and the focus rectangle goes on last.
    DrawCharacterFlagIcons(curItem, e)
    e.DrawFocusRectangle()

  End Sub

  ''' <summary>
  ''' Sizes the library list columns. Case 9/10 has one text column filling all width after the tag
  ''' column. Case 11 has a name column plus right-aligned quantity-sized and money-sized columns,
  ''' with one more money-sized column when ShowLibraryEQLC is set; every other type has a name
  ''' column and one small column.
  ''' </summary>
  Public Sub ResetLibraryTraitsListSizes(ItemType As Integer, ByRef LineHeight As Integer, ByRef ColLefts() As Integer, ByRef ColWidths() As Integer, ByRef ellipsisWidth As Integer, sender As Object)
    Dim TagWidth As Integer = 16  ' + checked icon space
    Dim sizeOfText As SizeF
    Dim myTextDraw As Graphics = sender.CreateGraphics()
    Dim frameWidth As Integer = sender.ClientSize.Width
    Dim colCount As Integer = 0
    sizeOfText = myTextDraw.MeasureString("...", sender.Font)
    ' The ellipsis width is the truncated measured width plus 1 px, so the "..." drawn in
    ' DrawCharacterListBoxItem is not clipped.
    ellipsisWidth = (Int(sizeOfText.Width) + 1)
    sizeOfText = myTextDraw.MeasureString("some variables", sender.Font, frameWidth, StringFormat.GenericDefault)
    Dim smallWid As Integer = sizeOfText.Width
    sizeOfText = myTextDraw.MeasureString("$500,000.00", sender.Font, frameWidth, StringFormat.GenericDefault)
    Dim bigWid As Integer = sizeOfText.Width
    ' Row height comes from the money sample's height, with a 16 px floor so 16 px icons fit.
    LineHeight = (Int(sizeOfText.Height) + 1)
    If LineHeight < 16 Then LineHeight = 16

    Select Case ItemType

      Case 9, 10
        colCount = 1
        ReDim ColWidths(1)
        ReDim ColLefts(1)
        ColLefts(0) = 0
        ColWidths(0) = TagWidth
        ColLefts(1) = ColLefts(0) + ColWidths(0)
        ColWidths(1) = frameWidth - ColLefts(1)
      Case 11
        colCount = 3
        If UIConfig.ShowLibraryEQLC Then
          colCount = 4
        End If
        ReDim ColWidths(colCount)
        ReDim ColLefts(colCount)
        ColLefts(0) = 0
        ColWidths(0) = TagWidth
        ' Columns are placed right to left from the control edge. With width 300, smallWid 60,
        ' bigWid 70 and colCount 3: ColLefts(3)=240, ColLefts(2)=170, ColLefts(1)=16,
        ' ColWidths(1)=154.
        ColLefts(colCount) = frameWidth - smallWid
        ColWidths(colCount) = smallWid
        ColLefts(colCount - 1) = ColLefts(colCount) - bigWid
        ColWidths(colCount - 1) = bigWid
        If UIConfig.ShowLibraryEQLC Then
          ColLefts(colCount - 2) = ColLefts(colCount - 1) - bigWid
          ColWidths(colCount - 2) = bigWid
        End If
        ' ColLefts(2) is already set here in both branches (as colCount-1 when colCount is 3, as
        ' colCount-2 when it is 4), so the name column takes everything between the tag column and
        ' it.
        ColLefts(1) = ColLefts(0) + ColWidths(0)
        ColWidths(1) = ColLefts(2) - ColLefts(1)
      Case Else
        colCount = 2
        ReDim ColWidths(2)
        ReDim ColLefts(2)
        ColLefts(0) = 0
        ColWidths(0) = TagWidth
        ColLefts(2) = frameWidth - smallWid
        ColWidths(2) = smallWid

        ColLefts(1) = ColLefts(0) + ColWidths(0)
        ColWidths(1) = ColLefts(2) - ColLefts(1)
    End Select

    myTextDraw.Dispose()
  End Sub

  ''' <summary>
  ''' Builds columns from a viewport definition: a 16 px tag column, one column per viewport column
  ''' (1-based), then two trailing 16 px columns. Columns with WidthText get its measured width;
  ''' those without share what is left. If Viewport is Nothing the ByRef outputs are left untouched.
  ''' </summary>
  Public Sub ResetCharacterViewportSizes(Viewport As TraitViewport, ByRef LineHeight As Integer, ByRef ColLefts() As Integer, ByRef ColWidths() As Integer, ByRef ellipsisWidth As Integer, sender As Object)
    Dim baseX As Integer = 0
    Dim TagWidth As Integer = 16  ' + checked icon space
    Dim myWid As Integer
    Dim curBuf As Integer
    Dim myTextFont As Font
    Dim curCol As TraitViewportDisplayColumn
    Dim myWids(0) As Integer
    Dim i As Integer
    Dim iFo As Integer
    Dim [iF] As Integer
    Dim myTextDraw As Graphics
    Dim frameWidth As Integer
    Dim sizeOfText As SizeF
    Dim colCount As Integer = 0

    If Viewport Is Nothing Then Exit Sub
    myTextFont = sender.Font
    ' The viewport's trait font name is used at the control font's size, so row height still
    ' follows the control.
    If Viewport.Display.Decoration.TraitFont IsNot Nothing Then
      myTextFont = New Font(Viewport.Display.Decoration.TraitFont.Name, myTextFont.Size)
    End If

    myTextDraw = sender.CreateGraphics()
    frameWidth = sender.ClientSize.Width
    sizeOfText = myTextDraw.MeasureString("...", myTextFont)
    ellipsisWidth = (Int(sizeOfText.Width) + 1)
    ' Row height here comes from the "..." measurement, again with a 16 px floor.
    LineHeight = (Int(sizeOfText.Height) + 1)
    If LineHeight < 16 Then LineHeight = 16

    colCount = Viewport.Display.Columns.Count
    ReDim myWids(colCount)
    iFo = 0

    Dim dyn As New Collection
    ' The starting reserve of three tag widths covers the leading tag column and the two trailing
    ' 16 px columns.
    iFo = 3 * TagWidth
    For i = 1 To colCount
      curCol = Viewport.Display.Columns(i)
      If curCol.WidthText = "" Then
        ' Dynamic columns are stored by their column index, keyed "k" plus that index, so the name
        ' column can be looked up below.
        dyn.Add(i, "k" & i)
      Else
        sizeOfText = myTextDraw.MeasureString(curCol.WidthText, myTextFont, frameWidth, StringFormat.GenericDefault)
        myWids(i) = sizeOfText.Width
        iFo = iFo + myWids(i)
      End If
    Next

    If dyn.Count > 0 Then
      ' Example: width 401, one fixed column of 100 px: used = 48 + 100 = 148, left = 253; two
      ' dynamic columns get 253 \ 2 = 126 each. If nothing is left over (myWid <= 0), dynamic
      ' columns keep width 0.
      [iF] = frameWidth - iFo
      myWid = [iF] \ dyn.Count
      If myWid > 0 Then
        For Each i In dyn
          curCol = Viewport.Display.Columns(i)
          myWids(i) = myWid
        Next
      End If
      If Viewport.Display.NameColumn > 0 AndAlso Viewport.Display.NameColumn <= Viewport.Display.Columns.Count Then
        ' curBuf holds the pixels the integer split leaves unused, 1 px in the example above. They
        ' go to the name column when it is one of the dynamic columns.
        curBuf = [iF] - (myWid * dyn.Count)
        If curBuf > 0 AndAlso dyn.Contains("k" & Viewport.Display.NameColumn) Then
          ' The stored value is the column index itself, so i ends up equal to NameColumn.
          i = dyn("k" & Viewport.Display.NameColumn)
          myWids(i) = myWids(i) + curBuf
        End If
      End If
    End If

    ' Two extra slots hold the trailing 16 px columns; each column starts where the previous one
    ' ends.
    ReDim ColWidths(colCount + 2)
    ReDim ColLefts(colCount + 2)
    curBuf = 0
    ColLefts(0) = baseX
    ColWidths(0) = TagWidth
    For i = 1 To colCount
      curCol = Viewport.Display.Columns(i)
      curBuf = i - 1
      ColLefts(i) = ColLefts(curBuf) + ColWidths(curBuf)
      ColWidths(i) = myWids(i)
    Next
    curBuf = colCount
    i = colCount + 1
    ColLefts(i) = ColLefts(curBuf) + ColWidths(curBuf)
    ColWidths(i) = TagWidth
    curBuf = i
    i = i + 1
    ColLefts(i) = ColLefts(curBuf) + ColWidths(curBuf)
    ColWidths(i) = TagWidth
    myTextDraw.Dispose()
  End Sub

  ''' <summary>
  ''' Sizes the character list columns right to left: two trailing 16 px columns, then value
  ''' columns, with the name column in slot 1 taking what remains after the tag column. Slot indices
  ''' match the text slots that DrawCharacterListBoxItem fills for the same ItemType.
  ''' </summary>
  Public Sub ResetCharacterTraitsListSizes(ItemType As Integer, ByRef LineHeight As Integer, ByRef ColLefts() As Integer, ByRef ColWidths() As Integer, ByRef ellipsisWidth As Integer, sender As Object)
    Dim baseX As Integer = 0
    Dim TagWidth As Integer = 16  ' + a checked icon space
    Dim sizeOfText As SizeF
    Dim myTextDraw As Graphics = sender.CreateGraphics()
    Dim frameWidth As Integer = sender.ClientSize.Width
    Dim colCount As Integer = 0

    sizeOfText = myTextDraw.MeasureString("...", sender.Font)
    ellipsisWidth = (Int(sizeOfText.Width) + 1)

    sizeOfText = myTextDraw.MeasureString("10+/20+/+", sender.Font, frameWidth, StringFormat.GenericDefault)
    Dim smallWid As Integer = sizeOfText.Width
    sizeOfText = myTextDraw.MeasureString("$500,000.00", sender.Font, frameWidth, StringFormat.GenericDefault)
    Dim bigWid As Integer = sizeOfText.Width
    LineHeight = (Int(sizeOfText.Height) + 1)
    If LineHeight < 16 Then LineHeight = 16
    sizeOfText = myTextDraw.MeasureString("99.99", sender.Font, frameWidth, StringFormat.GenericDefault)
    ' cwid is sized for the quantity column of type 11, narrower than the money-sized cost and
    ' weight columns.
    Dim cwid As Integer = Int(sizeOfText.Width)

    Select Case ItemType
      ' Type 1: name, then score and points at smallWid each, then the two icon columns.
      Case 1
        colCount = 5
        ReDim ColLefts(colCount)
        ReDim ColWidths(colCount)
        ColLefts(0) = baseX
        ColWidths(0) = TagWidth
        ColLefts(5) = frameWidth - TagWidth
        ColWidths(5) = TagWidth
        ColLefts(4) = ColLefts(5) - TagWidth
        ColWidths(4) = TagWidth
        ColLefts(3) = ColLefts(4) - smallWid
        ColWidths(3) = smallWid
        ColLefts(2) = ColLefts(3) - smallWid
        ColWidths(2) = smallWid
        ColLefts(1) = ColLefts(0) + ColWidths(0)
        ColWidths(1) = ColLefts(2) - ColLefts(1)
      ' Types 9 and 10: name, then type, level and points at smallWid each, then the icon columns.
      Case 9
        colCount = 6
        ReDim ColLefts(colCount)
        ReDim ColWidths(colCount)
        ColLefts(0) = baseX
        ColWidths(0) = TagWidth
        ColLefts(6) = frameWidth - TagWidth
        ColWidths(6) = TagWidth
        ColLefts(5) = ColLefts(6) - TagWidth
        ColWidths(5) = TagWidth
        ColLefts(4) = ColLefts(5) - smallWid
        ColWidths(4) = smallWid
        ColLefts(3) = ColLefts(4) - smallWid
        ColWidths(3) = smallWid
        ColLefts(2) = ColLefts(3) - smallWid
        ColWidths(2) = smallWid
        ColLefts(1) = ColLefts(0) + ColWidths(0)
        ColWidths(1) = ColLefts(2) - ColLefts(1)
      Case 10
        colCount = 6
        ReDim ColLefts(colCount)
        ReDim ColWidths(colCount)
        ColLefts(0) = baseX
        ColWidths(0) = TagWidth
        ColLefts(6) = frameWidth - TagWidth
        ColWidths(6) = TagWidth
        ColLefts(5) = ColLefts(6) - TagWidth
        ColWidths(5) = TagWidth
        ColLefts(4) = ColLefts(5) - smallWid
        ColWidths(4) = smallWid
        ColLefts(3) = ColLefts(4) - smallWid
        ColWidths(3) = smallWid
        ColLefts(2) = ColLefts(3) - smallWid
        ColWidths(2) = smallWid
        ColLefts(1) = ColLefts(0) + ColWidths(0)
        ColWidths(1) = ColLefts(2) - ColLefts(1)
      ' Type 11: name, quantity (cwid), cost and weight (bigWid each), then the icon columns.
      Case 11
        colCount = 6
        ReDim ColLefts(colCount)
        ReDim ColWidths(colCount)
        ColLefts(0) = baseX
        ColWidths(0) = TagWidth
        ColLefts(6) = frameWidth - TagWidth
        ColWidths(6) = TagWidth
        ColLefts(5) = ColLefts(6) - TagWidth
        ColWidths(5) = TagWidth
        ColLefts(4) = ColLefts(5) - bigWid
        ColWidths(4) = bigWid
        ColLefts(3) = ColLefts(4) - bigWid
        ColWidths(3) = bigWid
        ColLefts(2) = ColLefts(3) - cwid
        ColWidths(2) = cwid
        ColLefts(1) = ColLefts(0) + ColWidths(0)
        ColWidths(1) = ColLefts(2) - ColLefts(1)
      ' Example: width 300, smallWid 60: ColLefts(4)=284, ColLefts(3)=268, ColLefts(2)=208,
      ' ColLefts(1)=16, ColWidths(1)=192.
      Case Else  ' trait, perks,disads,quirks,templates,cultures, languages
        colCount = 4
        ReDim ColLefts(colCount)
        ReDim ColWidths(colCount)
        ColLefts(0) = baseX
        ColWidths(0) = TagWidth
        ColLefts(4) = frameWidth - TagWidth
        ColWidths(4) = TagWidth
        ColLefts(3) = ColLefts(4) - TagWidth
        ColWidths(3) = TagWidth
        ColLefts(2) = ColLefts(3) - smallWid
        ColWidths(2) = smallWid
        ColLefts(1) = ColLefts(0) + ColWidths(0)
        ColWidths(1) = ColLefts(2) - ColLefts(1)
    End Select

    myTextDraw.Dispose()
  End Sub

  ''' <summary>
  ''' Copies each viewport column's heading and sort key into 1-based slots. The arrays get the same
  ''' cols+2 upper bound as ResetCharacterViewportSizes so indices line up; slot 0 and the two
  ''' trailing slots stay Nothing.
  ''' </summary>
  Public Sub ResetCharacterViewportSubHeads(Viewport As TraitViewport, ByRef SubHeads() As String, ByRef SortFields() As String)
    Dim curCol As TraitViewportDisplayColumn
    Dim i As Integer
    Dim cols As Integer = 0

    If Viewport Is Nothing Then Exit Sub
    cols = Viewport.Display.Columns.Count

    ReDim SubHeads(cols + 2)
    ReDim SortFields(cols + 2)

    For i = 1 To cols
      curCol = Viewport.Display.Columns(i)
      SubHeads(i) = curCol.Subhead
      SortFields(i) = curCol.SortField
    Next

  End Sub

  ''' <summary>
  ''' Fills fixed headings and sort keys per ItemType, with indices matching
  ''' ResetCharacterTraitsListSizes. Icon columns have empty headings and no sort key.
  ''' </summary>
  Public Sub ResetCharacterTraitsListSubHeads(Character As GCACharacter, ItemType As Integer, ByRef SubHeads() As String, ByRef SortFields() As String, sender As Object)
    Dim colCount As Integer = 0

    Select Case ItemType
      Case 1
        colCount = 5
        ReDim SubHeads(colCount)
        SubHeads(0) = ""
        SubHeads(1) = "Attribute"
        SubHeads(2) = "Score"
        SubHeads(3) = "Points"
        SubHeads(4) = ""
        SubHeads(5) = ""
        ReDim SortFields(colCount)
        SortFields(1) = "fullname"
        SortFields(2) = "score"
        SortFields(3) = "points"
      Case 9
        colCount = 6
        ReDim SubHeads(colCount)
        SubHeads(0) = ""
        SubHeads(1) = "Skill"
        SubHeads(2) = "Type"
        SubHeads(3) = "Level"
        SubHeads(4) = "Points"
        SubHeads(5) = ""
        SubHeads(6) = ""
        ReDim SortFields(colCount)
        SortFields(1) = "fullname"
        SortFields(2) = "type"
        SortFields(3) = "level"
        SortFields(4) = "points"
      Case 10
        colCount = 6
        ReDim SubHeads(colCount)
        SubHeads(0) = ""
        SubHeads(1) = "Spell"
        SubHeads(2) = "Type"
        SubHeads(3) = "Level"
        SubHeads(4) = "Points"
        SubHeads(5) = ""
        SubHeads(6) = ""
        ReDim SortFields(colCount)
        SortFields(1) = "fullname"
        SortFields(2) = "type"
        SortFields(3) = "level"
        SortFields(4) = "points"
      Case 11
        colCount = 6
        ReDim SubHeads(colCount)
        SubHeads(0) = ""
        SubHeads(1) = "Equipment"
        SubHeads(2) = "Qty"
        SubHeads(3) = "Cost"
        SubHeads(4) = "Weight"
        SubHeads(5) = ""
        SubHeads(6) = ""
        ReDim SortFields(colCount)
        SortFields(1) = "fullname"
        SortFields(2) = "count"
        SortFields(3) = "cost"
        SortFields(4) = "weight"
      Case Else  ' trait, perks,disads,quirks,templates,cultures, languages
        colCount = 4
        ReDim SubHeads(colCount)
        SubHeads(0) = ""
        SubHeads(2) = "Points"
        SubHeads(3) = ""
        SubHeads(4) = ""
        ' Only the generic layout varies the name heading by type; unlisted types fall back to
        ' "Advantage".
        Select Case ItemType
          Case 5 : SubHeads(1) = "Perk"
          Case 6 : SubHeads(1) = "Disadvantage"
          Case 7 : SubHeads(1) = "Quirk"
          Case 12 : SubHeads(1) = "Template"
          Case 3 : SubHeads(1) = "Culture"
          Case 2 : SubHeads(1) = "Language"
          Case 8 : SubHeads(1) = "Feature"
          Case Else : SubHeads(1) = "Advantage"
        End Select
        ReDim SortFields(colCount)
        SortFields(1) = "fullname"
        SortFields(2) = "points"
    End Select
    ' When a character is given, its custom tab name replaces the column 1 heading for every type.
    If Character IsNot Nothing Then SubHeads(1) = Character.CustomTabName(ItemType)

  End Sub

  ''' <summary>
  ''' Overload that passes 16, the same width used for the tag columns in the layouts above.
  ''' </summary>
  Public Sub DrawCharacterFlagIcons(curField As RefField, e As DrawItemEventArgs)
    DrawCharacterFlagIcons(curField, 16, e)
  End Sub

End Module
