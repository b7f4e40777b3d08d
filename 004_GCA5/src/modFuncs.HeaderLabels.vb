' Builds the rich-text headers used by the item info viewer, reports the program's own assembly
' names and versions, and paints the header labels that sit above item lists. The RTF headers come
' either from a per-type ViewInfoTemplate looked up in UIConfig or from a fixed built-in header
' whose color table ends with the configured link color. The version helpers first load the engine
' assembly into the current AppDomain so that it is always among the assemblies they scan. The
' three Draw routines are Paint handlers for a Label: each clears the label, draws a bold title
' bar, and the two longer ones add a column sub-header row with a sort-direction marker. Every
' Title or SubTitle color in the BoxSettingsBasic profile falls back to the matching Header color
' when it is Color.Empty.
Option Strict Off
Option Explicit On
Imports System.Threading 'for autosave thread
Imports GCA5Engine
Imports C1.Win.C1FlexGrid

Partial Public Module modFuncs

    ''' <summary>
    ''' Picks the ViewInfoTemplate for the queried object and returns its PreferredHeader. Traits
    ''' use the template stored under their own ItemType, modifiers use entry 0, and anything else
    ''' gets a freshly constructed default template.
    ''' </summary>
    Public Function ViewInfoRTFHeader(ByVal QueryObject As Object) As String
        'dynamically returns the proper RTF header rows based on the
        'type of item being queried.
        Dim myTemplate As ViewInfoTemplate = Nothing
        ' ItemType() is resolved at run time on the Object parameter, which works because Option
        ' Strict is Off.
        If TypeOf QueryObject Is GCATrait OrElse TypeOf QueryObject Is SystemTrait Then
            'Has to be before, since both other Types derive from Trait
            myTemplate = UIConfig.Item(QueryObject.ItemType())
        ElseIf TypeOf QueryObject Is GCAModifier Then
            myTemplate = UIConfig.Item(0)
        End If
        If Not IsNothing(myTemplate) Then
            ' In debug mode the template is reloaded from the file it came from on every call, so
            ' the returned header matches that file's current contents.
            If myTemplate.DebugMode Then
                myTemplate.LoadFile(myTemplate.FileUsed, "")
            End If
        Else
            ' This covers both an unrecognised object and a UIConfig lookup that yields Nothing,
            ' so PreferredHeader is never read from a null template.
            myTemplate = New ViewInfoTemplate
        End If
        Return myTemplate.PreferredHeader
    End Function

    ''' <summary>
    ''' Builds the fixed default header. The returned text opens the outer "{\rtf1" group but does
    ''' not close it, so the caller must append the body and the final closing brace.
    ''' </summary>
    Public Function ViewInfoRTFHeader() As String
        'returns the default RTF header rows, with the link color appended to the color table
        Dim myColor As Color = EngineConfig.PDFLinkColor
        Dim myHeader As String = ""

        myHeader &= "{\rtf1\ansi\ansicpg1252\deff0\deflang1033"
        myHeader &= "{\fonttbl"
        myHeader &= "{\f0\froman\fcharset0 Times New Roman;}"
        myHeader &= "{\f1\fswiss\fcharset0 Arial;}}"
        ' The leading ";" makes entry 0 the automatic color. The five colors that follow are
        ' indices 1 to 5, which makes the link color appended below index 6.
        myHeader &= "{\colortbl ;\red255\green0\blue0;\red0\green160\blue0;\red0\green0\blue255;\red192\green192\blue192;\red210\green0\blue210;"
        ' The components are written as plain decimal numbers. For example, a link color of R=0,
        ' G=0, B=238 adds "\red0\green0\blue238".
        myHeader = myHeader & "\red" & myColor.R.ToString & "\green" & myColor.G.ToString & "\blue" & myColor.B.ToString
        ' The ";" ends the link color's table entry and the brace closes the color table.
        myHeader &= ";}"
        myHeader &= "{\*\generator GCA5;}"
        ' RTF \fs is measured in half-points, and Int drops any fraction first, so a value of 20
        ' gives "\fs20", which is 10-point text. The trailing space ends the control word so the
        ' body text can follow directly.
        myHeader = myHeader & "\viewkind4\uc1\pard\f0\fs" & CStr(Int(ViewInfoDefaultFontSize())) & " "

        Return myHeader
    End Function

    ''' <summary>
    ''' Combines the fixed program title with the assembly list from VeryLongFormVersion, placed in
    ''' parentheses.
    ''' </summary>
    Public Function VeryLongFormName() As String
        Dim myName As String
        myName = ""

        myName = "GURPS Character Assistant 5 (" & VeryLongFormVersion() & ")"

        Return myName
    End Function
    ''' <summary>
    ''' Returns "name, version" pairs for each loaded assembly whose full name starts with "GCA5",
    ''' joined with "; ". The order is the order in which GetAssemblies reports them.
    ''' </summary>
    Public Function VeryLongFormVersion() As String
        Dim myAssembly As Reflection.Assembly
        Dim Idx As Integer
        Dim myName As String
        myName = ""

        Dim MyAppDom As AppDomain = AppDomain.CurrentDomain

        ' Loading the engine by name ensures it appears in GetAssemblies even if nothing has
        ' touched it yet. If it is already loaded, the domain reuses it.
        MyAppDom.Load("GCA5Engine")
        Dim AssembliesLoaded() As Reflection.Assembly = MyAppDom.GetAssemblies


        Dim results As New ArrayList
        Dim resultstring() As String


        For Each myAssembly In AssembliesLoaded


            ' The comparison is case-sensitive and looks only at the first four characters of
            ' FullName.
            If myAssembly.FullName.Substring(0, 4) = "GCA5" Then
                ReDim resultstring(0)
                resultstring = myAssembly.FullName.Split(",")
                results.Add(resultstring(0) & "," & resultstring(1))
            End If

        Next


        ' A separator is added before every entry except the first, so two matches give "A,
        ' Version=1; B, Version=2" with no trailing separator.
        For Idx = 0 To results.Count - 1
            If Idx > 0 Then myName &= "; "
            myName &= results(Idx)
        Next

        Return myName
    End Function

    ''' <summary>
    ''' Returns a VB Collection with one AssemblyInfo for each loaded assembly whose file lies under
    ''' the program folder. The filter is on file location, not on name as in VeryLongFormVersion.
    ''' </summary>
    Public Function ReturnRunningAssemblyData() As Collection
        Dim myassembly As Reflection.Assembly
        Dim MyAppDom As AppDomain = AppDomain.CurrentDomain

        Dim results As New Collection
        Dim resultstring() As String
        Dim resulttemp As AssemblyInfo

        MyAppDom.Load("GCA5Engine")
        Dim AssembliesLoaded() As Reflection.Assembly = MyAppDom.GetAssemblies

        Dim AList As New ArrayList

        Dim tempstring As String
        For Each myassembly In AssembliesLoaded
            ' Location can throw for assemblies that have no file behind them. The catch turns
            ' that into an empty path so the scan carries on with the next assembly.
            Try
                tempstring = myassembly.Location
            Catch ex As Exception
                tempstring = ""
            End Try
            ' StartsWith here is case-sensitive, so a path that differs from BaseProgramFolder
            ' only in letter case is excluded.
            If tempstring.StartsWith(EngineConfig.BaseProgramFolder) Then
                resulttemp = New AssemblyInfo
                resulttemp.AssemblyPath = tempstring
                ReDim resultstring(0)
                resultstring = myassembly.FullName.Split(",")
                resulttemp.ClassName = resultstring(0)
                resulttemp.Version = resultstring(1)
                results.Add(resulttemp)
            End If
        Next

        ' The Collection is 1-based like any VB Collection, and it is empty when no assembly
        ' matches.
        Return results
    End Function

    ''' <summary>
    ''' Paint handler that draws only a title bar across the top of the Label passed as sender. It
    ''' measures the title in a bold font one point larger than the label's font and fills a bar of
    ''' that height across the full width.
    ''' </summary>
    Public Sub DrawHeaderLabel( _
        ByVal Title As String, _
        ByVal ColorProfile As BoxSettingsBasic, _
        ByVal sender As Object, _
        ByVal e As System.Windows.Forms.PaintEventArgs)

        Dim BarBrush1 As SolidBrush
        Dim BarBrush2 As SolidBrush
        Dim BarPen1 As Pen
        Dim spacer As Integer

        Dim g As Graphics

        Dim x As Integer
        Dim wd As Integer

        Dim ht As Integer
        Dim y As Integer

        Dim f As Font
        Dim sf As StringFormat

        Dim ctlLeft As Integer

        Dim ctlHeight As Integer
        Dim CurWid As Integer

        Dim HeaderNameRect As RectangleF

        Dim RightOffsetIcon As Integer
        Dim RightOffsetArrow As Integer

        Dim SubTitle As String

        Dim starting_line_title As Integer
        Dim myLabel As System.Windows.Forms.Label

        Dim sortupplement As Bitmap 'use this to draw in the sort marker

        Dim PointOnScreen As System.Drawing.Point
        Dim SizeOnScreen As System.Drawing.SizeF
        Dim sortCaret As StringFormat

        ' The cast throws if sender is not a Label, so this handler must only be attached to Label
        ' Paint events.
        myLabel = CType(sender, System.Windows.Forms.Label)

        x = 0
        y = 0

        wd = myLabel.Width
        ht = myLabel.Height

        ctlHeight = 0

        ' The two 16-pixel offsets reserve room at the right edge for an icon and an arrow.
        RightOffsetIcon = 16
        RightOffsetArrow = 16  'width of the up/down pixmap at the right edge

        ctlLeft = 0
        CurWid = 0
        SubTitle = ""
        spacer = 0

        sf = New StringFormat
        sortCaret = New StringFormat

        sortupplement = Nothing

        ' Near with NoWrap keeps the title on one line starting at the left. Center alignment
        ' centres it vertically in the measured bar.
        sf.Alignment = StringAlignment.Near
        sf.LineAlignment = StringAlignment.Center
        sf.FormatFlags = StringFormatFlags.NoWrap

        sortCaret.Alignment = StringAlignment.Near
        sortCaret.LineAlignment = StringAlignment.Center
        sortCaret.FormatFlags = StringFormatFlags.NoWrap

        g = e.Graphics

        'The color of the text depends on the shade of the back panel as it is displayed
        If ColorProfile.TitleBackColor = Color.Empty OrElse ColorProfile.TitleBackColor = Color.Transparent Then
            ' A transparent title back color would leave the previous paint showing, so the label
            ' is cleared with the header back color instead. The transparent brush made below then
            ' fills the bar without changing that color.
            g.Clear(ColorProfile.HeaderBackColor)
        Else
            g.Clear(ColorProfile.TitleBackColor)
        End If

        starting_line_title = y

        ' Each Title color falls back to its Header counterpart when it is Color.Empty. The title
        ' text, bar fill and border can therefore each be themed on their own.
        If ColorProfile.TitleForeColor = Color.Empty Then
            BarBrush1 = New SolidBrush(ColorProfile.HeaderForeColor)
        Else
            BarBrush1 = New SolidBrush(ColorProfile.TitleForeColor)
        End If

        If ColorProfile.TitleBackColor = Color.Empty Then
            BarBrush2 = New SolidBrush(ColorProfile.HeaderBackColor)
        Else
            BarBrush2 = New SolidBrush(ColorProfile.TitleBackColor)
        End If

        If ColorProfile.TitleBorderColor = Color.Empty Then
            BarPen1 = New Pen(ColorProfile.HeaderBorderColor)
        Else
            BarPen1 = New Pen(ColorProfile.TitleBorderColor)
        End If
        ' Adding one point to the font size keeps the title visibly larger than the sub-header
        ' text, which uses the label's own font.
        f = New Font(myLabel.Font.FontFamily, myLabel.Font.Size + 1, FontStyle.Bold)

        ' The bar height comes from the rendered title height, rounded by CInt. Everything below
        ' the bar is left in the cleared background color.
        ctlHeight = CInt(g.MeasureString(Title, f).Height)

        PointOnScreen = New System.Drawing.Point(x, starting_line_title)
        SizeOnScreen = New System.Drawing.SizeF(width:=wd, height:=ctlHeight)
        HeaderNameRect = New RectangleF(PointOnScreen, SizeOnScreen)

        g.FillRectangle(BarBrush2, HeaderNameRect)

        PointOnScreen = New System.Drawing.Point(x, starting_line_title)
        ' The text area is the label width minus 32 pixels. A 200-pixel label gives a 168-pixel
        ' area, and longer titles are clipped there rather than wrapped.
        SizeOnScreen = New System.Drawing.SizeF(width:=wd - RightOffsetIcon - RightOffsetArrow, height:=ctlHeight)
        HeaderNameRect = New RectangleF(PointOnScreen, SizeOnScreen)

        g.DrawString(Title, f, BarBrush1, HeaderNameRect, sf)

        ' Fonts, brushes, pens and StringFormats hold GDI resources and are created anew on every
        ' paint, so they are released before the handler returns.
        f.Dispose()
        BarBrush1.Dispose()
        BarBrush2.Dispose()
        BarPen1.Dispose()
        sf.Dispose()
        sortCaret.Dispose()

    End Sub

    ''' <summary>
    ''' Paint handler for a library list header: a title bar, then a row of column captions at y =
    ''' title height + 1, with an arrow beside the sorted column. Columns are numbered from 1 to
    ''' UBound(ColLefts), and element 0 of each array is never read.
    ''' </summary>
    Public Sub DrawLibraryHeaderLabel( _
    ItemType As Integer, _
ByVal Title As String, _
ByVal SortCol As Integer, _
ByVal ColLefts() As Integer, _
ByVal ColWidths() As Integer, _
ByVal SubHeads() As String, _
ByVal LineHeight As Integer, _
ByVal ellipsisWidth As Integer, _
ByVal ColorProfile As GCA5Engine.BoxSettingsBasic, _
ByVal sender As Object, _
ByVal e As System.Windows.Forms.PaintEventArgs, _
Optional ByVal HasOptionsButton As Boolean = Nothing)

        ' Draw a line section with the most current sort info
        ' using the line data in the arrays
        ' and the user settings for color, sort arrow, and behavior

        Dim BarBrush1 As SolidBrush
        Dim BarBrush2 As SolidBrush
        Dim BarPen1 As Pen
        Dim spacer As Integer

        Dim g As Graphics

        Dim x As Integer
        Dim wd As Integer

        Dim ht As Integer
        Dim y As Integer

        Dim f As Font
        Dim sf As StringFormat

        Dim ctlLeft As Integer

        Dim ctlHeight As Integer
        Dim CurWid As Integer
        Dim HeaderNameRect As RectangleF

        Dim RightOffsetIcon As Integer
        Dim RightOffsetArrow As Integer

        Dim SubTitle As String

        Dim idx As Integer

        Dim SortFlag As Boolean

        Dim starting_line_title As Integer
        Dim starting_line_header As Integer
        Dim myLabel As System.Windows.Forms.Label

        Dim sortupplement As Bitmap 'use this to draw in the sort marker
        Dim myAttr As Drawing.Imaging.ImageAttributes
        Dim movedownY As Integer ' used to set drawing start point so icon is vertically centered
        Dim maxcol As Integer
        Dim StringDimensions As System.Drawing.SizeF

        Dim PointOnScreen As System.Drawing.Point
        Dim SizeOnScreen As System.Drawing.SizeF
        Dim sortCaret As StringFormat

        myLabel = CType(sender, System.Windows.Forms.Label)

        x = 0
        y = 0

        wd = myLabel.Width
        ht = myLabel.Height

        ctlHeight = 0

        RightOffsetIcon = 16
        RightOffsetArrow = 16  'width of the up/down pixmap at the right edge

        ' The sign of SortCol carries the sort direction. For example, -3 means column 3 with a
        ' down arrow and 3 means column 3 with an up arrow, while 0 matches no column, so no
        ' marker is drawn.
        SortFlag = True
        If SortCol < 0 Then
            SortFlag = False
            SortCol = Math.Abs(SortCol)
        End If

        ctlLeft = 0
        CurWid = 0
        SubTitle = ""
        spacer = 0

        sf = New StringFormat
        sortCaret = New StringFormat

        ' ColWidths must have at least as many elements as ColLefts, because both are read with
        ' the same index in the loop below.
        maxcol = UBound(ColLefts)
        sortupplement = Nothing

        sf.Alignment = StringAlignment.Near
        sf.LineAlignment = StringAlignment.Center
        sf.FormatFlags = StringFormatFlags.NoWrap

        sortCaret.Alignment = StringAlignment.Near
        sortCaret.LineAlignment = StringAlignment.Center
        sortCaret.FormatFlags = StringFormatFlags.NoWrap

        g = e.Graphics

        'The color of the text depends on the shade of the back panel as it is displayed
        If ColorProfile.TitleBackColor = Color.Empty OrElse ColorProfile.TitleBackColor = Color.Transparent Then
            g.Clear(ColorProfile.HeaderBackColor)
        Else
            g.Clear(ColorProfile.TitleBackColor)
        End If

        starting_line_title = y

        If ColorProfile.TitleForeColor = Color.Empty Then
            BarBrush1 = New SolidBrush(ColorProfile.HeaderForeColor)
        Else
            BarBrush1 = New SolidBrush(ColorProfile.TitleForeColor)
        End If

        If ColorProfile.TitleBackColor = Color.Empty Then
            BarBrush2 = New SolidBrush(ColorProfile.HeaderBackColor)
        Else
            BarBrush2 = New SolidBrush(ColorProfile.TitleBackColor)
        End If

        If ColorProfile.TitleBorderColor = Color.Empty Then
            BarPen1 = New Pen(ColorProfile.HeaderBorderColor)
        Else
            BarPen1 = New Pen(ColorProfile.TitleBorderColor)
        End If

        ' The title uses the same enlarged bold font as the simple DrawHeaderLabel.
        f = New Font(myLabel.Font.FontFamily, myLabel.Font.Size + 1, FontStyle.Bold)

        ctlHeight = CInt(g.MeasureString(Title, f).Height)

        PointOnScreen = New System.Drawing.Point(x, starting_line_title)
        SizeOnScreen = New System.Drawing.SizeF(width:=wd, height:=ctlHeight)
        HeaderNameRect = New RectangleF(PointOnScreen, SizeOnScreen)
        g.FillRectangle(BarBrush2, HeaderNameRect)

        ' Subtracting the pen width from the size keeps the right and bottom border lines inside
        ' the filled bar.
        g.DrawRectangle(BarPen1, x, starting_line_title, SizeOnScreen.Width - BarPen1.Width, SizeOnScreen.Height - BarPen1.Width)

        PointOnScreen = New System.Drawing.Point(x, starting_line_title)
        SizeOnScreen = New System.Drawing.SizeF(width:=wd - RightOffsetIcon - RightOffsetArrow, height:=ctlHeight)
        HeaderNameRect = New RectangleF(PointOnScreen, SizeOnScreen)

        g.DrawString(Title, f, BarBrush1, HeaderNameRect, sf)

        ' The caption row starts one pixel below the title bar and is LineHeight pixels tall.
        starting_line_header = ctlHeight + 1

        ' The title brushes and pen are released and replaced with the SubTitle colors, which fall
        ' back to the Header colors the same way.
        BarBrush1.Dispose() : BarBrush2.Dispose() : BarPen1.Dispose()
        If ColorProfile.SubTitleForeColor = Color.Empty Then
            BarBrush1 = New SolidBrush(ColorProfile.HeaderForeColor)
        Else
            BarBrush1 = New SolidBrush(ColorProfile.SubTitleForeColor)
        End If

        If ColorProfile.SubTitleBackColor = Color.Empty Then
            BarBrush2 = New SolidBrush(ColorProfile.HeaderBackColor)
        Else
            BarBrush2 = New SolidBrush(ColorProfile.SubTitleBackColor)
        End If

        If ColorProfile.SubTitleBorderColor = Color.Empty Then
            BarPen1 = New Pen(ColorProfile.HeaderBorderColor)
        Else
            BarPen1 = New Pen(ColorProfile.SubTitleBorderColor)
        End If

        ' This rectangle covers the full label width, and its border is drawn before any caption
        ' text.
        PointOnScreen = New System.Drawing.Point(x, starting_line_header)
        SizeOnScreen = New System.Drawing.SizeF(width:=wd, height:=LineHeight)
        HeaderNameRect = New RectangleF(PointOnScreen, SizeOnScreen)
        g.FillRectangle(BarBrush2, HeaderNameRect)
        g.DrawRectangle(BarPen1, x, starting_line_header, SizeOnScreen.Width - BarPen1.Width, SizeOnScreen.Height)

        For idx = 1 To maxcol

            ' The first column's caption is left-aligned and every later caption is right-aligned
            ' within its column.
            Select Case idx
                Case 1
                    sf.Alignment = StringAlignment.Near
                Case Else
                    sf.Alignment = StringAlignment.Far
            End Select

            ctlLeft = ColLefts(idx)
            CurWid = ColWidths(idx)
            ' A SubHeads array shorter than ColLefts is allowed, and the columns past its end get
            ' an empty caption.
            If idx <= UBound(SubHeads) Then SubTitle = SubHeads(idx) Else SubTitle = ""
            PointOnScreen = New System.Drawing.Point(ctlLeft, starting_line_header)
            SizeOnScreen = New System.Drawing.SizeF(width:=CurWid, height:=LineHeight)

            StringDimensions = g.MeasureString(SubTitle, myLabel.Font)

            spacer = CInt(StringDimensions.Width)

            ' A caption wider than its column is replaced whole by "...", and spacer is capped at
            ' the column width. For example, a 90-pixel caption in a 60-pixel column shows "..."
            ' and puts the marker at offset 60.
            If spacer > CurWid Then
                'ellipses handling
                SubTitle = "..."
                spacer = CurWid

            End If

            HeaderNameRect = New RectangleF(PointOnScreen, SizeOnScreen)

            g.DrawString(SubTitle, myLabel.Font, BarBrush1, HeaderNameRect, sf)

            ' Only one column gets a marker. The bitmap chosen depends on the profile's marker
            ' color, with gray as the default, and on the direction taken from SortCol's sign.
            If SortCol = idx Then 'this is the active sorting column
                Select Case ColorProfile.SortOrderMarker
                    Case BoxSettingsBasic.SortOrderMarkerType.Red
                        If SortFlag Then
                            sortupplement = New Bitmap(My.Resources.alpha_16_indicate_sort_up_red)
                        Else
                            sortupplement = New Bitmap(My.Resources.alpha_16_indicate_sort_down_red)
                        End If
                    Case BoxSettingsBasic.SortOrderMarkerType.Yellow
                        If SortFlag Then
                            sortupplement = New Bitmap(My.Resources.alpha_16_indicate_sort_up_yellow)
                        Else
                            sortupplement = New Bitmap(My.Resources.alpha_16_indicate_sort_down_yellow)
                        End If
                    Case Else
                        If SortFlag Then
                            sortupplement = New Bitmap(My.Resources.alpha_16_indicate_sort_up_gray)
                        Else
                            sortupplement = New Bitmap(My.Resources.alpha_16_indicate_sort_down_gray)
                        End If
                End Select

                'movedownY is meant to take care what if the user sets the linesize large enough to require the 24x24 bmp
                'to be moved down to be positioned y-center
                movedownY = 0
                ' The marker is vertically centred on a 16-pixel image height. For LineHeight 24
                ' it moves down (24 - 16) \ 2 = 4 pixels, and for 16 or less it stays at the top
                ' of the row.
                If LineHeight > 16 Then movedownY = (LineHeight - 16) \ 2

                ' In the left-aligned column the marker follows the measured caption. In
                ' right-aligned columns it starts at the column's right edge, just past the
                ' caption.
                If sf.Alignment = StringAlignment.Near Then
                    PointOnScreen = New System.Drawing.Point(ctlLeft + spacer, starting_line_header + movedownY)
                Else
                    PointOnScreen = New System.Drawing.Point(ctlLeft + CurWid, starting_line_header + movedownY)
                End If
                myAttr = New Drawing.Imaging.ImageAttributes
                ' Setting magenta as both ends of the color key makes magenta pixels in the marker
                ' bitmap transparent.
                myAttr.SetColorKey(Color.Magenta, Color.Magenta)
                g.DrawImage(sortupplement, New Rectangle(PointOnScreen.X, PointOnScreen.Y, sortupplement.Width, sortupplement.Height), 0, 0, sortupplement.Width, sortupplement.Height, GraphicsUnit.Pixel, myAttr)
                myAttr.Dispose()
                ' Each marker bitmap is a copy made for this paint and is disposed straight away.
                sortupplement.Dispose()
            End If

        Next
        ' Releases the subtitle brushes, pen, font and formats that are still held after the loop.
        f.Dispose() : BarBrush1.Dispose() : BarBrush2.Dispose() : BarPen1.Dispose() : sf.Dispose() : sortCaret.Dispose()

    End Sub

    ''' <summary>
    ''' Paint handler for a character list header. It draws what DrawLibraryHeaderLabel draws and
    ''' adds, when a character is given, that character's cost total right-aligned on the title row.
    ''' Unlike the library version, it always clears with the header back color.
    ''' </summary>
    Public Sub DrawHeaderLabel( _
    MyChar As GCACharacter, _
ItemType As Integer, _
    ByVal Title As String, _
    ByVal SortCol As Integer, _
    ByVal ColLefts() As Integer, _
    ByVal ColWidths() As Integer, _
    ByVal SubHeads() As String, _
    ByVal LineHeight As Integer, _
    ByVal ellipsisWidth As Integer, _
    ByVal ColorProfile As GCA5Engine.BoxSettingsBasic, _
    ByVal sender As Object, _
    ByVal e As System.Windows.Forms.PaintEventArgs, _
Optional ByVal HasOptionsButton As Boolean = Nothing)

        ' Draw a line section with the most current sort info
        ' using the line data in the arrays
        ' and the user settings for color, sort arrow, and behavior

        Dim BarBrush1 As SolidBrush
        Dim BarBrush2 As SolidBrush
        Dim BarPen1 As Pen
        Dim spacer As Integer

        Dim g As Graphics

        Dim x As Integer
        Dim wd As Integer

        Dim ht As Integer
        Dim y As Integer

        Dim f As Font
        Dim sf As StringFormat

        Dim ctlLeft As Integer

        Dim ctlHeight As Integer
        Dim CurWid As Integer
        Dim HeaderNameRect As RectangleF

        Dim RightOffsetIcon As Integer
        Dim RightOffsetArrow As Integer

        Dim SubTitle As String

        Dim idx As Integer

        Dim SortFlag As Boolean

        Dim starting_line_title As Integer
        Dim starting_line_header As Integer
        Dim myLabel As System.Windows.Forms.Label

        Dim sortupplement As Bitmap 'use this to draw in the sort marker
        Dim myAttr As Drawing.Imaging.ImageAttributes
        Dim movedownY As Integer ' used to set drawing start point so icon is vertically centered
        Dim maxcol As Integer
        Dim StringDimensions As System.Drawing.SizeF

        Dim PointOnScreen As System.Drawing.Point
        Dim SizeOnScreen As System.Drawing.SizeF
        Dim sortCaret As StringFormat
        Dim myPts As Double
        Dim CostInfo As String

        myLabel = CType(sender, System.Windows.Forms.Label)

        x = 0
        y = 0

        wd = myLabel.Width
        ht = myLabel.Height

        ctlHeight = 0

        RightOffsetIcon = 16
        RightOffsetArrow = 16  'width of the up/down pixmap at the right edge

        SortFlag = True
        If SortCol < 0 Then
            SortFlag = False
            SortCol = Math.Abs(SortCol)
        End If

        ctlLeft = 0
        CurWid = 0
        SubTitle = ""
        spacer = 0

        sf = New StringFormat
        sortCaret = New StringFormat

        maxcol = UBound(ColLefts)
        sortupplement = Nothing

        sf.Alignment = StringAlignment.Near
        sf.LineAlignment = StringAlignment.Center
        sf.FormatFlags = StringFormatFlags.NoWrap

        sortCaret.Alignment = StringAlignment.Near
        sortCaret.LineAlignment = StringAlignment.Center
        sortCaret.FormatFlags = StringFormatFlags.NoWrap

        g = e.Graphics

        ' The background is the header back color even when a title back color is set. The title
        ' bar fill below then covers it where it applies.
        g.Clear(ColorProfile.HeaderBackColor)

        starting_line_title = y

        If ColorProfile.TitleForeColor = Color.Empty Then
            BarBrush1 = New SolidBrush(ColorProfile.HeaderForeColor)
        Else
            BarBrush1 = New SolidBrush(ColorProfile.TitleForeColor)
        End If

        If ColorProfile.TitleBackColor = Color.Empty Then
            BarBrush2 = New SolidBrush(ColorProfile.HeaderBackColor)
        Else
            BarBrush2 = New SolidBrush(ColorProfile.TitleBackColor)
        End If

        If ColorProfile.TitleBorderColor = Color.Empty Then
            BarPen1 = New Pen(ColorProfile.HeaderBorderColor)
        Else
            BarPen1 = New Pen(ColorProfile.TitleBorderColor)
        End If

        f = New Font(myLabel.Font.FontFamily, myLabel.Font.Size + 1.0!, FontStyle.Bold)

        ctlHeight = CInt(g.MeasureString(Title, f).Height)

        PointOnScreen = New System.Drawing.Point(x, starting_line_title)
        SizeOnScreen = New System.Drawing.SizeF(width:=wd, height:=ctlHeight)
        HeaderNameRect = New RectangleF(PointOnScreen, SizeOnScreen)
        g.FillRectangle(BarBrush2, HeaderNameRect)

        g.DrawRectangle(BarPen1, x, starting_line_title, SizeOnScreen.Width - BarPen1.Width, SizeOnScreen.Height - BarPen1.Width)

        PointOnScreen = New System.Drawing.Point(x, starting_line_title)
        SizeOnScreen = New System.Drawing.SizeF(width:=wd - RightOffsetIcon - RightOffsetArrow, height:=ctlHeight)
        HeaderNameRect = New RectangleF(PointOnScreen, SizeOnScreen)

        g.DrawString(Title, f, BarBrush1, HeaderNameRect, sf)

        ' With no character only the title and captions are drawn. With one, its total for
        ' ItemType is drawn right-aligned in the label's normal font.
        If MyChar IsNot Nothing Then
            'The Header for Character draws to the full width
            PointOnScreen = New System.Drawing.Point(x, starting_line_title)
            ' The Optional parameter defaults to False. When it is True, 16 pixels at the right
            ' are kept clear so the total does not run under the options button.
            If HasOptionsButton Then
                SizeOnScreen = New System.Drawing.SizeF(width:=wd - RightOffsetArrow, height:=LineHeight)
            Else
                SizeOnScreen = New System.Drawing.SizeF(width:=wd, height:=LineHeight)
            End If

            HeaderNameRect = New RectangleF(PointOnScreen, SizeOnScreen)

            ' Right alignment puts the total flush against the right edge of the title row,
            ' opposite the left-aligned title.
            sf.Alignment = StringAlignment.Far
            myPts = MyChar.Cost(ItemType)
            ' Type 11 is shown as money with MoneyFormat. Type 12 shows points only when package
            ' costs are kept separate and a fixed caption otherwise. Other types below 100 show
            ' points, and types 100 and above show no total.
            If ItemType = 11 Then
                CostInfo = "$" & Format(myPts, MoneyFormat)
                g.DrawString(CostInfo, myLabel.Font, BarBrush1, HeaderNameRect, sf)
            ElseIf ItemType = 12 Then
                If EngineConfig.SeparatePackageCosts Then
                    CostInfo = myPts & " pts"
                    g.DrawString(CostInfo, myLabel.Font, BarBrush1, HeaderNameRect, sf)
                Else
                    CostInfo = "Ads./Disads."
                    g.DrawString(CostInfo, myLabel.Font, BarBrush1, HeaderNameRect, sf)
                End If
            ElseIf ItemType < 100 Then
                ' The Double is turned into text with the current culture, so 150 gives "150 pts"
                ' and 12.5 gives "12.5" or "12,5" depending on the locale.
                CostInfo = myPts & " pts"
                g.DrawString(CostInfo, myLabel.Font, BarBrush1, HeaderNameRect, sf)
            End If

        End If

        ' As in the library version, the caption row starts one pixel below the measured title
        ' height.
        starting_line_header = ctlHeight + 1

        ' BarBrush1 stays alive here because nothing else reuses it, and it is released at the
        ' end. The back brush and pen are swapped for the SubTitle colors.
        BarBrush2.Dispose() : BarPen1.Dispose()
        If ColorProfile.SubTitleBackColor = Color.Empty Then
            BarBrush2 = New SolidBrush(ColorProfile.HeaderBackColor)
        Else
            BarBrush2 = New SolidBrush(ColorProfile.SubTitleBackColor)
        End If

        If ColorProfile.SubTitleBorderColor = Color.Empty Then
            BarPen1 = New Pen(ColorProfile.HeaderBorderColor)
        Else
            BarPen1 = New Pen(ColorProfile.SubTitleBorderColor)
        End If

        PointOnScreen = New System.Drawing.Point(x, starting_line_header)
        SizeOnScreen = New System.Drawing.SizeF(width:=wd, height:=LineHeight)
        HeaderNameRect = New RectangleF(PointOnScreen, SizeOnScreen)
        g.FillRectangle(BarBrush2, HeaderNameRect)
        g.DrawRectangle(BarPen1, x, starting_line_header, SizeOnScreen.Width - BarPen1.Width, SizeOnScreen.Height)
        ' The row's back brush is released here so the variable can hold a new text brush for each
        ' column in the loop.
        BarBrush2.Dispose()

        ' Column layout, the ellipsis rule and marker placement follow the same steps as in
        ' DrawLibraryHeaderLabel.
        For idx = 1 To maxcol

            Select Case idx
                Case 1
                    sf.Alignment = StringAlignment.Near
                Case Else
                    sf.Alignment = StringAlignment.Far
            End Select

            ctlLeft = ColLefts(idx)
            CurWid = ColWidths(idx)
            If idx <= UBound(SubHeads) Then SubTitle = SubHeads(idx) Else SubTitle = ""
            PointOnScreen = New System.Drawing.Point(ctlLeft, starting_line_header)
            SizeOnScreen = New System.Drawing.SizeF(width:=CurWid, height:=LineHeight)

            StringDimensions = g.MeasureString(SubTitle, myLabel.Font)

            spacer = CInt(StringDimensions.Width)

            If spacer > CurWid Then
                'ellipses handling
                SubTitle = "..."
                spacer = CurWid

            End If

            HeaderNameRect = New RectangleF(PointOnScreen, SizeOnScreen)

            ' The caption brush is made and disposed once per column, using the SubTitle
            ' foreground or the header foreground when that is Color.Empty.
            If ColorProfile.SubTitleForeColor = Color.Empty Then
                BarBrush2 = New SolidBrush(ColorProfile.HeaderForeColor)
            Else
                BarBrush2 = New SolidBrush(ColorProfile.SubTitleForeColor)
            End If

            g.DrawString(SubTitle, myLabel.Font, BarBrush2, HeaderNameRect, sf)
            BarBrush2.Dispose()

            ' A negative SortCol was converted above to its absolute value with SortFlag False,
            ' which selects the down-pointing bitmap here.
            If SortCol = idx Then 'this is the active sorting column
                Select Case ColorProfile.SortOrderMarker
                    Case BoxSettingsBasic.SortOrderMarkerType.Red
                        If SortFlag Then
                            sortupplement = New Bitmap(My.Resources.alpha_16_indicate_sort_up_red)
                        Else
                            sortupplement = New Bitmap(My.Resources.alpha_16_indicate_sort_down_red)
                        End If
                    Case BoxSettingsBasic.SortOrderMarkerType.Yellow
                        If SortFlag Then
                            sortupplement = New Bitmap(My.Resources.alpha_16_indicate_sort_up_yellow)
                        Else
                            sortupplement = New Bitmap(My.Resources.alpha_16_indicate_sort_down_yellow)
                        End If
                    Case Else
                        If SortFlag Then
                            sortupplement = New Bitmap(My.Resources.alpha_16_indicate_sort_up_gray)
                        Else
                            sortupplement = New Bitmap(My.Resources.alpha_16_indicate_sort_down_gray)
                        End If
                End Select

                'movedownY is meant to take care what if the user sets the linesize large enough to require the 24x24 bmp
                'to be moved down to be positioned y-center
                movedownY = 0
                ' For example, a LineHeight of 20 moves the 16-pixel marker down (20 - 16) \ 2 = 2
                ' pixels.
                If LineHeight > 16 Then movedownY = (LineHeight - 16) \ 2

                ' sf.Alignment was last set by the column Select above, so only column 1 places
                ' the marker after its caption.
                If sf.Alignment = StringAlignment.Near Then
                    PointOnScreen = New System.Drawing.Point(ctlLeft + spacer, starting_line_header + movedownY)
                Else
                    PointOnScreen = New System.Drawing.Point(ctlLeft + CurWid, starting_line_header + movedownY)
                End If
                myAttr = New Drawing.Imaging.ImageAttributes
                myAttr.SetColorKey(Color.Magenta, Color.Magenta)
                g.DrawImage(sortupplement, New Rectangle(PointOnScreen.X, PointOnScreen.Y, sortupplement.Width, sortupplement.Height), 0, 0, sortupplement.Width, sortupplement.Height, GraphicsUnit.Pixel, myAttr)
                myAttr.Dispose()
                sortupplement.Dispose()
            End If

        Next
        ' BarBrush1 is the title text brush created at the start. It is released here together
        ' with the pen used for the caption row.
        f.Dispose() : BarBrush1.Dispose() : BarPen1.Dispose() : sf.Dispose() : sortCaret.Dispose()

    End Sub


End Module
