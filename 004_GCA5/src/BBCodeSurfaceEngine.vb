''' <summary>
''' Lays out and draws text marked with bracket tags onto a GDI+ Graphics surface, covering bold,
''' italic, underline, font name and size, text color, background shade, highlight, line breaks,
''' paragraphs and tabs. Printing passes through three stages that share engine fields:
''' BBCodeProcess and the assembler strip the tags, note where each one applies, and cut the plain
''' text into word-sized TextRun objects that carry the formatting in force; the measurer packs
''' those runs into width-limited TextLine objects and totals their size; the printer walks the
''' lines, aligns the runs on a common baseline and paints shade, text and highlight. Tags change
''' formatting fields, and closing tags restore earlier values from per-kind stacks. SurfaceGraphics
''' must be set before any measuring or drawing, because every measurement goes through that
''' Graphics object. A separate untagged path, XNEW_MeasureTextRun with WhatTextFits, fits text one
''' line at a time and keeps whatever did not fit.
''' </summary>
Public Class BBCodeSurfaceEngine
    
    'This class is used to draw marked up text strings in styled and/or colored
    'font characteristics. It does not allow position alteration except at rectangle
    'starts (as in the first line of a paragraph). This object uses the graphics surface
    'of PictureBox and PDF picture objects.

    Private MyStringFormat As StringFormat

    'Modifier Properties
    Private FontBold As Boolean
    ''' <summary>
    ''' Together with FontBold above, these fields hold the formatting currently in force; BBFont
    ''' builds a new Font from the three style flags plus FontName and FontSize, and each run takes
    ''' a copy of that state at the moment it is added.
    ''' </summary>
    Private FontItalic As Boolean
    Private FontUnderline As Boolean
    Private FontName As String
    Private FontSize As Single
    Private FontColor As Color
 

    Private BBLastLine As String
    ''' <summary>
    ''' Pending marker counts that BBCodePrint raises for spacer, paragraph and tab tags; the
    ''' assembler turns them into marker runs right after each tag and then sets them back to zero.
    ''' </summary>
    Private SpacerCount As Integer
    Private PCount As Integer
    Private TCount As Integer

    ''' <summary>
    ''' Tab stop width in surface units, set only through TabsAt; the measurer divides by it, so it
    ''' must be set before text containing tabs is measured, or the integer division by zero throws.
    ''' </summary>
    Private TabWidth As Integer
    Private PSpace As Integer
    ''' <summary>
    ''' Multiplier on a line height, used for the extra run of a paragraph marker and for LF; it
    ''' stays zero until ParagraphSpacingFactor is assigned.
    ''' </summary>
    Private PLineFactor As Single
    Private TabMarkersEveryX As Integer

    ''' <summary>
    ''' Read only by the printer; Near is the enum's zero value, so lines stay left aligned unless
    ''' this field is changed.
    ''' </summary>
    Private TextAlignment As StringAlignment

    Private DefaultFont As Font
    ''' <summary>
    ''' Rebuilt by every XNEW_RunAssembler call and then read by XNEW_RunMeasurer, so the two must
    ''' run in that order on the same text.
    ''' </summary>
    Private AllRuns As TextRunManager
    ''' <summary>
    ''' XNEW_RunMeasurer replaces this collection, XNEW_MeasureTextRun appends to it, and PlainText
    ''' and the printer read it, so it always reflects the most recent measuring call.
    ''' </summary>
    Private TextLines As Collection

    ''' <summary>
    ''' Kept between XNEW_MeasureTextRun calls, so a later call goes on adding to the last line
    ''' created by the previous one.
    ''' </summary>
    Private curTextLine As TextLine
    Private ShadeColor As Color
    Private HiliteColor As Color

    ''' <summary>
    ''' Each Collection is used as a stack whose last item is the top: an opening tag pushes the
    ''' value it replaces and the matching closing tag pops it back. AddRun also reads the whole
    ''' hilite stack so that nested highlights stack up on a run.
    ''' </summary>
    Private oldFont As Collection
    Private oldFontSize As Collection
    Private oldFontColor As Collection
    Private oldShadeColor As Collection
    Private oldHiliteColor As Collection

    ''' <summary>
    ''' When true, one extra unit of height is added per line in the measurer, the printer and
    ''' XNEW_MeasureTextRun alike, so measured heights stay equal to the drawn ones.
    ''' </summary>
    Public Property InScreenMode As Boolean

    Public Property TabMarkersAt As Integer
        Get
            Return TabMarkersEveryX
        End Get
        Set(value As Integer)
            TabMarkersEveryX = value
        End Set
    End Property

    ''' <summary>
    ''' When true, the printer outlines each run's rectangle in green after filling its shade.
    ''' </summary>
    Public Property DrawTextBounds As Boolean

    ''' <summary>
    ''' When true, the printer draws orange rules along the top and bottom of the current line
    ''' across the whole FitRect, once for every visible run.
    ''' </summary>
    Public Property DrawLineRules As Boolean

    'Surface and Fitting Properties
    Dim MyGraphics As Graphics

    ''' <summary>
    ''' Setting the surface reads its visible clip size into SurfaceSize, which also recomputes
    ''' PrintableSize, and moves PageCursor back to the origin.
    ''' </summary>
    Public Property SurfaceGraphics As Graphics
        Get
            Return MyGraphics
        End Get
        Set(value As Graphics)
            MyGraphics = value

            ' The Single clip dimensions are converted to whole numbers for Size.
            SurfaceSize = New Size(MyGraphics.VisibleClipBounds.Width, MyGraphics.VisibleClipBounds.Height)

            PageCursor = New Point(0, 0)
        End Set
    End Property

    Dim MyPrintableSize As SizeF

    ''' <summary>
    ''' Canvas size minus margins, recomputed whenever SurfaceSize or Margins is assigned.
    ''' </summary>
    Public Function PrintableSize() As SizeF
        Return MyPrintableSize
    End Function

    Dim MyCanvasSize As Size

    Public Property SurfaceSize As Size
        Get
            Return MyCanvasSize
        End Get
        Set(value As Size)
            MyCanvasSize = value
            SetPrintableSize()
        End Set
    End Property

    Dim MyMargins As Padding

    Public Property Margins As Padding
        Get
            Return MyMargins
        End Get
        Set(value As Padding)
            MyMargins = value
            SetPrintableSize()
        End Set
    End Property

    Dim MyLeftOverText As String

    ''' <summary>
    ''' Text that the last XNEW_MeasureTextRun call could not place; an empty string means
    ''' everything fit.
    ''' </summary>
    Public Function LeftOverText() As String
        Return MyLeftOverText
    End Function

    Dim MyLineHeight As Single

    ''' <summary>
    ''' Set as a side effect by WhatTextFits and XNEW_MeasureTextRun; it is not refreshed by the
    ''' tagged print path.
    ''' </summary>
    Public Function TextLineHeight() As Single
        Return MyLineHeight
    End Function

    ''' <summary>
    ''' Units added on top of the scaled line height in the second run of each paragraph marker.
    ''' </summary>
    Public Property ParagraphExtraSpacing As Integer
        Get
            Return PSpace
        End Get
        Set(value As Integer)
            PSpace = value
        End Set
    End Property

    Public Property ParagraphSpacingFactor As Single
        Get
            Return PLineFactor
        End Get
        Set(value As Single)
            PLineFactor = value
        End Set
    End Property

    Dim MyMeasuredWidth As Single
    Public Function MeasuredWidth() As Single
        Return MyMeasuredWidth
    End Function

    ''' <summary>
    ''' Runs the assemble and measure stages in a 999 by 999 area and returns MeasuredWidth, which
    ''' is the sum of all line widths; for text that forms a single line this is that line's width,
    ''' but tags that break lines add up the widths of every line.
    ''' </summary>
    Public Function DesiredWidth(ByVal Text As String) As Single
        Dim FitRect As New RectangleF(0, 0, 999, 999)

        'Measure the desired width using the MeasureBBPrint function
        XNEW_MeasureBBPrint(Text, FitRect)

        'Return the measured width
        Return MyMeasuredWidth
    End Function

    ''' <summary>
    ''' Total of the line heights from the last XNEW_RunMeasurer call, including one extra unit per
    ''' line in screen mode.
    ''' </summary>
    Dim MyMeasuredHeight As Single

    Public Function MeasuredHeight() As Single
        Return MyMeasuredHeight
    End Function

    Dim MyFitLines As Integer

    Public Function FitLines() As Integer
        Return MyFitLines
    End Function

    ''' <summary>
    ''' Position used by the single-argument XNEW_BBPrint: Y sets the top of the fit rectangle and X
    ''' becomes the first-line indent; LF and CR move it, but printing does not.
    ''' </summary>
    Public PageCursor As PointF

    ''' <summary>
    ''' Assigning a font copies only its name and size into the current formatting; its bold, italic
    ''' or underline style is not taken over.
    ''' </summary>
    Public Property Font As Font
        Get
            Return DefaultFont
        End Get
        Set(value As Font)
            DefaultFont = value

            'Set Defaults all references.
            FontName = DefaultFont.Name
            FontSize = DefaultFont.Size

        End Set
    End Property

    Public Property TextColor As Color
        Get
            Return FontColor
        End Get
        Set(value As Color)
            FontColor = value
        End Set
    End Property

    Public Property StringFormat() As StringFormat
        Get
            Return MyStringFormat
        End Get
        Set(value As StringFormat)
            MyStringFormat = value
            ' Line alignment is forced to Near on every assignment, because the printer places
            ' each run by its own top-left point.
            MyStringFormat.LineAlignment = StringAlignment.Near

        End Set
    End Property

    ''' <summary>
    ''' The shade color is copied into each word and tab run when it is made, so it has to be set
    ''' before assembling.
    ''' </summary>
    Public Property BackColor As Color
        Get
            Return ShadeColor

        End Get
        Set(value As Color)
            ShadeColor = value
        End Set
    End Property

    Public Sub New()
        ' InitData needs a font; callers set their own Font before printing.
        DefaultFont = Control.DefaultFont
        InitData()
    End Sub

    ''' <summary>
    ''' Sets no Graphics, so SurfaceGraphics still has to be assigned before anything is measured.
    ''' </summary>
    Private Sub InitData()
        'Init all the data for this surface object.
        PageCursor = New Point(0, 0)

        FontName = DefaultFont.Name
        FontSize = DefaultFont.Size

        InitStringFormat()

    End Sub

    Public Property TabsAt As Integer
        Get
            Return TabWidth
        End Get
        Set(value As Integer)
            ' Values below 5 are raised to 5, so a tab stop always has some width.
            If value < 5 Then value = 5
            TabWidth = value
        End Set
    End Property

    Private Sub InitStringFormat()
        MyStringFormat = StringFormat.GenericTypographic

        MyStringFormat.LineAlignment = StringAlignment.Near

        ' MeasureTrailingSpaces matters here because each word run keeps its trailing space, and
        ' that space has to count toward the run's width.
        MyStringFormat.FormatFlags = StringFormatFlags.FitBlackBox Or _
                                     StringFormatFlags.MeasureTrailingSpaces Or _
                                     StringFormatFlags.NoClip


    End Sub

    ''' <summary>
    ''' Joins the text of every run in the last measured lines; marker runs have empty text, so line
    ''' breaks and paragraphs leave nothing behind, while the spaces kept on each word remain.
    ''' </summary>
    Public Function PlainText() As String
        Dim pl As String = ""
        Dim tl As TextLine

        For mL = 1 To TextLines.Count
            tl = TextLines.Item(mL)
            pl &= tl.PrintedPlainText
        Next
        Return pl
    End Function

    ''' <summary>
    ''' Returns the longest leading part of Text, cut at spaces, that fits FitRect when wrapped to
    ''' its width. The font and string format are taken into account; the brush is not used in the
    ''' measurement.
    ''' </summary>
    Public Function WhatTextFits(ByVal Text As String, ByVal DesiredFont As Font, _
                              ByVal DesiredTextBrush As Brush, _
                              ByVal FitRect As RectangleF) As String
        Dim Fits As String = ""
        Dim Adder As String
        Dim Sz As SizeF
        Dim Words() As String
        Dim FitLimit As String
        Dim Limit As String
        Dim LineHeight As Single
        Dim TW As Single = 0
        Dim LH As Single = 0

        ' Records the line height of the given font as TextLineHeight, whatever the result turns
        ' out to be.
        LineHeight = MyGraphics.MeasureString("[Wj]", DesiredFont, FitRect.Width, MyStringFormat).Height
        MyLineHeight = LineHeight

        Dim Valid As Boolean = True
        Dim FNFits As Boolean = True
        Dim FNMismatch As Boolean = False

        Dim OWidth As Single = FitRect.Width
        Dim ULeft As Single = FitRect.Left
        Dim UWidth As Single = FitRect.Width

        Sz = MyGraphics.MeasureString(Text, DesiredFont, FitRect.Location, MyStringFormat)
        ' The whole text is returned at once if it already fits without wrapping.
        If Sz.Width <= FitRect.Width And Sz.Height <= FitRect.Height Then
            Return Text
        End If

        Fits = ""
        FitLimit = ""

        ' Split on single spaces, each word except the last gets its space back, so joining the
        ' pieces rebuilds the original text.
        Words = Split(Text, " ")

        TW = 0
        LH = 0

        ' Words are added one at a time. With a rectangle one line high, as XNEW_MeasureTextRun
        ' passes, the first word that wraps onto a second line raises the measured height: for
        ' "one two three", if "three" wraps, the height doubles and "one two " is returned.
        For n = 0 To UBound(Words)
            Adder = Words(n)
            If n <> UBound(Words) Then Adder &= " "
            FitLimit &= Adder

            'Test width
            Sz = MyGraphics.MeasureString(FitLimit, DesiredFont, UWidth, MyStringFormat)

            ' The last prefix that fit is returned as soon as the accumulated text needs more
            ' height than the rectangle allows.
            If Sz.Height > FitRect.Height Then
                Return Fits
            End If

            'First Word Issues
            If Sz.Width > FitRect.Width Then
                ' Because of the wrapping width, Sz.Width can exceed the width only when a single
                ' word is wider than the rectangle; Valid tells whether any word has fit yet.
                If Valid Then
                Else
                    'Drop to next line
                    FNMismatch = True
                    Valid = True
                    ' Lowering the loop counter makes the next pass repeat the same word index.
                    n -= 1
                End If
            Else
                'Word fits
                Valid = False
                Fits = FitLimit
            End If

            If FNMismatch Then FNMismatch = False
        Next

        Return Fits

    End Function

    ''' <summary>
    ''' Fills the printable area from PageCursor.Y downward. The rectangle starts at x 0, so margins
    ''' shrink its width and height but do not move it.
    ''' </summary>
    Public Sub XNEW_BBPrint(ByVal Text As String)
        Dim wd As Single = MyPrintableSize.Width
        Dim ht As Single = MyPrintableSize.Height - PageCursor.Y

        Dim FitRect As New RectangleF(0, PageCursor.Y, wd, ht)

        XNEW_BBPrint(Text, FitRect, PageCursor.X)

    End Sub

    Public Sub XNEW_BBPrint(ByVal Text As String, ByVal FitRect As RectangleF, _
                            Optional ByVal FirstLineIndent As Single = 0)
        'Builds and prints to the surface or the specified PDF page the String in the form of
        'BBCodes provided in Text. One optional parameter allows the specification of a first line
        'indent.
        'This method uses a 'Three Stage' process: 1. Assemble, 2. Measure, and 3.Allocate.
        'Once measured and specified as to font, color, shading, the text is finally printed.
        XNEW_RunAssembler(Text, FirstLineIndent)
        ' Measuring packs the runs that the assembler just built into lines.
        XNEW_RunMeasurer(FitRect)
        ' Printing draws the lines the measurer just stored, so these three calls must keep this
        ' order.
        XNEW_RunPrinter(FitRect)
    End Sub

    ''' <summary>
    ''' Fills TextLines, MeasuredWidth, MeasuredHeight and FitLines exactly as a print would, so a
    ''' caller can size a layout before drawing.
    ''' </summary>
    Public Sub XNEW_MeasureBBPrint(ByVal Text As String, ByVal FitRect As RectangleF, _
                       Optional ByVal FirstLineIndent As Single = 0)
        'Used only for measurement, does not Allocate and Print to Surface.
        XNEW_RunAssembler(Text, FirstLineIndent)
        XNEW_RunMeasurer(FitRect)

    End Sub

    ''' <summary>
    ''' Draws every measured line from the top of FitRect downward, whether or not it passes
    ''' FitLines; each line's height and the screen-mode extra unit move the pen down.
    ''' </summary>
    Public Sub XNEW_RunPrinter(ByVal FitRect As RectangleF)
        'Prints the measured TextLines and their TextRuns to the surface.
        Dim FitWidth As Single = FitRect.Width
        Dim FitLeft As Single = FitRect.Left
        Dim FitTop As Single = FitRect.Top

        Dim MyTextLine As TextLine
        Dim FitLeftStart As Single
        Dim FitTopStart As Single
        Dim FitWidthStart As Single

        FitLeftStart = FitLeft
        FitTopStart = FitTop
        ' Used only for centering: FitRect width minus left, which equals the usable width when
        ' the rectangle starts at x 0.
        FitWidthStart = FitWidth - FitLeft

        'Start at TextLine 1 and Iterate through the TextLines collection
        For Line As Integer = 1 To TextLines.Count
            MyTextLine = TextLines.Item(Line)

            'Justify the Current TextLine based on this.TextAlignment
            If TextAlignment = StringAlignment.Center Then
                ' Centering splits the free space: a 300 wide line in a 400 wide area starting at
                ' 0 begins at 50.
                FitLeft += (FitWidthStart - MyTextLine.Width) / 2
            ElseIf TextAlignment = StringAlignment.Far Then
                ' Right alignment puts the line's end at FitRect.Width, so a 300 wide line in a
                ' 400 width begins at 100.
                FitLeft = FitWidth - MyTextLine.Width
            End If

            'Now that we have Aligned(Horz) the Line, We iterate through the TextRuns
            Dim MyTextRun As TextRun, RunTextLoc As PointF, RunTextSize As SizeF, RTRect As RectangleF
            Dim MyBrush As SolidBrush, TRun As Integer, HBrush As SolidBrush, ThisHilite As Color
            For TRun = 1 To MyTextLine.Runs.Count
                ' Zero-width runs such as spacer and paragraph markers are skipped, which is why
                ' those markers add height but paint nothing.
                MyTextRun = MyTextLine.Runs.Item(TRun)

                'Validate: Ignore any null or zero width markers
                If MyTextRun.Width = 0 Then Continue For

                'Determine Print location
                If DrawLineRules Then
                    'Draw Rules
                    RunTextLoc = New PointF(FitLeft, FitTop)
                    MyGraphics.DrawLine(Pens.Orange, FitRect.Left, FitTop, FitRect.Right, FitTop)
                    MyGraphics.DrawLine(Pens.Orange, FitRect.Left, FitTop + MyTextLine.Height, FitRect.Right, FitTop + MyTextLine.Height)
                End If

                'Print Run to Surface
                RunTextLoc = New PointF(FitLeft, FitTop + MyTextLine.Height - MyTextLine.BaseLine - MyTextRun.BaselineOffset)
                RunTextSize = New SizeF(MyTextRun.Width, MyTextRun.Height)
                RTRect = New RectangleF(RunTextLoc, RunTextSize)

                'First Do the Shade/BackColor.
                MyBrush = New SolidBrush(MyTextRun.Shade)
                ' The shade is filled before the text so that the text is drawn on top of it. The
                ' Single rectangle is converted to whole units and grows by one unit each way,
                ' overlapping the next run by one unit.
                MyGraphics.FillRectangle(MyBrush, New Rectangle(RTRect.X, RTRect.Y, RTRect.Width + 1, RTRect.Height + 1))
                MyBrush.Dispose()

                'Trace the text
                If DrawTextBounds Then
                    MyGraphics.DrawRectangle(Pens.SpringGreen, New Rectangle(RTRect.X, RTRect.Y, RTRect.Width, RTRect.Height))
                End If

                'Make the Print
                MyGraphics.DrawString(MyTextRun.Text, MyTextRun.Font, MyTextRun.Brush, RTRect.X, RTRect.Y, MyStringFormat)

                'Handle Highlighting Here
                If MyTextRun.ApplicableHilites.Count > 0 Then
                    ' Highlights are filled after the text, in stack order, over the same
                    ' rectangle, so the text stays visible only where a highlight color is partly
                    ' transparent; the default highlight color has zero alpha and paints nothing.
                    For Ht = 1 To MyTextRun.ApplicableHilites.Count
                        ThisHilite = MyTextRun.ApplicableHilites.Item(Ht)
                        HBrush = New SolidBrush(ThisHilite)
                        MyGraphics.FillRectangle(HBrush, New Rectangle(RTRect.X, RTRect.Y, RTRect.Width + 1, RTRect.Height + 1))
                        HBrush.Dispose()
                    Next
                End If

                ' Runs are placed side by side using their measured widths, with no extra gap.
                FitLeft += MyTextRun.Width

            Next
            ' The next line returns to the rectangle's left edge, and its alignment is then worked
            ' out again from that edge.
            FitLeft = FitRect.Left
            FitTop += MyTextLine.Height

            'Adjust for Local Screen Devices


            If InScreenMode Then FitTop += 1
        Next


    End Sub

    ''' <summary>
    ''' Every call starts from an empty first line, so the result depends only on the runs in
    ''' AllRuns. A newline marker always ends its line; other runs start a new line only when they
    ''' would pass PrintWidth.
    ''' </summary>
    Public Sub XNEW_RunMeasurer(ByVal FitRect As RectangleF)
        'Arranges the runs in TextLine objects that fit the width of the printing rectangle,
        'then measures the resulting lines.

        'Instantiate LineRuns Collection
        TextLines = New Collection

        Dim PrintWidth As Single = FitRect.Width
        Dim LineHeight As Single
        Dim CurRunRemWidth As Single

        ' The first line is added before any run is seen, so TextLines is never empty, even for
        ' empty text.
        Dim CurrentTextLine As New TextLine

        TextLines.Add(CurrentTextLine)

        MyMeasuredWidth = 0
        'Start looking at the TextRuns
        For Each MyTextRun As TextRun In AllRuns.Runs
            ' The first run on a line is always accepted, even if it is wider than PrintWidth, so
            ' an overlong word gets a line of its own instead of being dropped.
            If CurrentTextLine.Runs.Count = 0 Then
                If MyTextRun.IsNewLineMarker Then
                    'Add to the current line runs and the break off the line.
                    CurrentTextLine.AddRun(MyTextRun)
                    'Readjust; we are a new line.
                    CurrentTextLine = New TextLine
                    TextLines.Add(CurrentTextLine)
                Else
                    'Add to the current line runs
                    CurrentTextLine.AddRun(MyTextRun)
                End If

            Else
                'Test
                If MyTextRun.IsTabMarker Then
                    'If Adding a tab marker, set the TextRun width
                    Dim pins As Integer
                    pins = CurrentTextLine.Width \ TabWidth
                    pins += 1

                    Dim td As Single
                    td = pins * TabWidth

                    td -= CurrentTextLine.Width

                    MyTextRun.Width = td

                End If

                ' The marker joins the line it ends, so its height, such as a paragraph's extra
                ' space, adds to that line; the new line that follows can remain empty with zero
                ' height.
                If MyTextRun.IsNewLineMarker Then
                    CurrentTextLine.AddRun(MyTextRun)
                    CurrentTextLine = New TextLine
                    TextLines.Add(CurrentTextLine)
                Else
                    CurRunRemWidth = MyTextRun.Width

                    'We know that this TextRun is not a carriage return marker so
                    'test run has width or is reserved for a Tab Marker ?
                    If CurrentTextLine.Width + CurRunRemWidth <= PrintWidth Then
                        'If Run Width will fit the available space of the TextLine's printed width, 
                        'then add the MyTextRun without regard to Textline Height since no additional
                        'Height is added with this run and height limitations is for short lines

                        CurrentTextLine.AddRun(MyTextRun)

                    Else
                        'We Have to break off this run and all others into a new text line.
                        'So create a new textline and add the unfit TextRun to that line

                        CurrentTextLine = New TextLine
                        TextLines.Add(CurrentTextLine)
                        CurrentTextLine.AddRun(MyTextRun)

                    End If
                End If
            End If
        Next

        'Now go through the Collection and set the text line measures

        Dim bottmlimit As Single = FitRect.Height

        Dim lft As Single = FitRect.Top
        Dim tp As Single = 0
        Dim l As Integer = 1

        MyFitLines = 0
        MyMeasuredHeight = 0

        ' Heights add up line by line so that FitLines can record the first line whose bottom
        ' passes FitRect.Height; MeasuredWidth meanwhile sums the line widths rather than taking
        ' the widest one.
        For Each CurrentTextLine In TextLines
            MyMeasuredWidth += CurrentTextLine.Width

            tp += CurrentTextLine.Height

            If InScreenMode Then tp += 1

            ' Only the first overflow is recorded; later lines leave FitLines unchanged.
            If tp > bottmlimit Then
                If MyFitLines = 0 Then
                    'First Over the Top
                    MyFitLines = l
                End If

            End If

            l += 1

        Next

        MyMeasuredHeight = tp

    End Sub

    ''' <summary>
    ''' Turns tagged text into AllRuns, applying each tag when the text reaches its position. For
    ''' "a[b]c", BBCodeProcess returns "ac" with "[b]" at position 2; the first pass stops at that
    ''' tag and emits "a" plain, the second applies bold and emits "c". The font name, size and
    ''' color are put back when it ends, but bold, italic, underline, shade and highlight are not.
    ''' </summary>
    Public Sub XNEW_RunAssembler(ByVal Text As String, Optional ByVal FirstLineIndent As Single = 0)

        AllRuns = New TextRunManager(Me)
        ' A nonzero indent becomes a blank run of that width with a transparent shade, so the
        ' first text run starts further right and no fill shows behind the indent.
        If FirstLineIndent <> 0 Then
            Dim IndentRun As New TextRun
            IndentRun.Width = FirstLineIndent
            IndentRun.Shade = Color.Transparent
            AllRuns.Runs.Add(IndentRun)
        End If
        Dim BsCode As String
        Dim Limit As String
        Dim n As Integer
        Dim nStart As Integer
        Dim Finished As Boolean = False
        Dim CPos As Integer
        Dim PPos As Integer

        Finished = False

        Dim CurrentFont As String
        Dim CurrentFontColor As Color
        Dim curfontsize As Single

        'Store the Current formatting values for later restoration
        CurrentFont = FontName
        curfontsize = FontSize
        CurrentFontColor = FontColor

        oldFont = New Collection
        oldFontSize = New Collection
        oldFontColor = New Collection
        oldShadeColor = New Collection
        oldHiliteColor = New Collection

        Dim BBList As New Collection
        Dim BBPosList As New Collection

        ' Tags are removed from the text here; BBList holds them in order and BBPosList holds the
        ' 1-based position in the returned text at which each one applies.
        Text = BBCodeProcess(Text, BBList, BBPosList)

        nStart = 1
        PPos = 0
        n = 1

        MyMeasuredHeight = 0

        ' nStart marks the start of the text not yet emitted, and PPos the position of the next
        ' tag still to come; each pass emits the text between them in the formatting in force.
        While PPos <= Len(Text)
            For CPos = n To BBPosList.Count
                ' Every tag at or before the current start is applied now, and any marker runs it
                ' asks for are added straight away in the current font.
                If BBPosList.Item(CPos) <= nStart Then
                    BBCodePrint(BBList.Item(CPos), oldFont, oldFontSize, oldFontColor, oldShadeColor, oldHiliteColor)
                    If SpacerCount > 0 Then
                        For cc = 1 To SpacerCount
                            AllRuns.AddSpacerMarker(BBFont)
                        Next
                        SpacerCount = 0
                    End If

                    If PCount > 0 Then
                        For cc = 1 To PCount
                            AllRuns.AddParagraphMarker(BBFont)
                        Next
                        PCount = 0
                    End If

                    If TCount > 0 Then
                        For cc = 1 To TCount
                            AllRuns.AddTabMarker(BBFont)
                        Next
                        TCount = 0
                    End If

                Else
                    ' The first tag lying ahead ends the slice of text; n remembers it so that the
                    ' next pass starts its search there.
                    n = CPos
                    PPos = BBPosList.Item(CPos)
                    Exit For
                End If
            Next

            ' When no tag is left, the slice extends to the end of the text and the outer loop
            ' finishes after it.
            If CPos > BBPosList.Count Then
                n = BBPosList.Count + 1
                PPos = Len(Text) + 1
            End If

            ' This guard keeps the length passed to Mid from going negative by treating the slice
            ' as running to the end of the text.
            If PPos < nStart Then PPos = Len(Text) + 1

            Limit = Mid(Text, nStart, PPos - nStart)

            'Handle TextRun and word fitment
            Dim ThisWord As String
            Dim Sz As SizeF

            'This loop shreds the limiting text to manageable pieces to be used as
            'TextRuns.

            Dim CDX As Integer
            ' The slice is cut at each space, and every piece keeps its space: "big red dog" gives
            ' "big ", "red " and "dog", so the measurer can break lines between words.
            CDX = InStr(Limit, " ")

            While CDX > 0
                ThisWord = Left(Limit, CDX)
                Limit = Mid(Limit, CDX + 1)
                ' Each piece is measured once in the current tag font, with a wide layout width so
                ' that it never wraps while being measured.
                Sz = MyGraphics.MeasureString(ThisWord, BBFont, 1999, MyStringFormat)
                AllRuns.AddRun(ThisWord, BBFont, Sz.Width, TextColor)
                CDX = InStr(Limit, " ")
            End While

            If Limit <> "" Then
                Sz = MyGraphics.MeasureString(Limit, BBFont, 1999, MyStringFormat)
                AllRuns.AddRun(Limit, BBFont, Sz.Width, TextColor)
            End If

            nStart = PPos


        End While

        ' Tags placed at the very end of the text are never reached by the loop above, so they are
        ' applied here, which lets trailing breaks, paragraphs and tabs still add their markers.
        For CPos = n To BBPosList.Count
            BBCodePrint(BBList.Item(CPos), oldFont, oldFontSize, oldFontColor, oldShadeColor, oldHiliteColor)
            If SpacerCount > 0 Then
                For cc = 1 To SpacerCount
                    AllRuns.AddSpacerMarker(BBFont)
                Next
                SpacerCount = 0
            End If

            If PCount > 0 Then

                Dim ht As Single = 0
                ht = BBFont.Height
                ht = ht * PLineFactor + PSpace

                For cc = 1 To PCount
                    AllRuns.AddParagraphMarker(BBFont)
                Next
                PCount = 0
            End If

            If TCount > 0 Then
                For cc = 1 To TCount
                    AllRuns.AddTabMarker(BBFont)
                Next
                TCount = 0
            End If
        Next

        'Restore the stored formatting values
        FontName = CurrentFont
        ' Only these three values were saved at the start, so a caller's font name, size and color
        ' are unchanged after assembling.
        FontSize = curfontsize
        FontColor = CurrentFontColor

    End Sub

    ''' <summary>
    ''' Wraps the color in a new SolidBrush and passes the call on to the brush overload.
    ''' </summary>
    Public Function XNEW_MeasureTextRun(ByVal Text As String, ByVal DesiredFont As Font, _
                          ByVal DesiredColor As Color, ByVal FitRect As RectangleF, _
                          Optional ByVal FirstLineIndent As Single = 0) As Boolean

        Dim DesiredBrush As Brush = New SolidBrush(DesiredColor)
        XNEW_MeasureTextRun = XNEW_MeasureTextRun(Text, DesiredFont, DesiredBrush, FitRect, FirstLineIndent)

    End Function

    ''' <summary>
    ''' Places untagged text line by line inside FitRect in a single font and returns True when all
    ''' of it was placed. Whatever does not fit is left in LeftOverText, and the placed lines are
    ''' added to TextLines.
    ''' </summary>
    Public Function XNEW_MeasureTextRun(ByVal Text As String, ByVal DesiredFont As Font, _
                           ByVal DesiredTextBrush As Brush, ByVal FitRect As RectangleF, _
                           Optional ByVal FirstLineIndent As Single = 0) As Boolean

        Dim FitWidth As Single = FitRect.Width
        Dim FitLeft As Single = FitRect.Left
        Dim FitHeight As Single = FitRect.Height

        ' Only the first line is indented; after each line, the test rectangle goes back to the
        ' full width at FitLeft.
        Dim FitLeftIndented As Single = FitLeft + FirstLineIndent
        Dim FitWidthIndented As Single = FitWidth - FirstLineIndent

        'This function attempts to place TEXT segment as TextLines in specified FitRectangle span.
        'It also establishes the dimensions of the complete BBTextItem. Naturally, we are talking
        'only of that that portion of Text that can be placed in the FitRect area filling the
        'Text Rectangle starting from the TopLeft corner and filling from Left to Right until
        'the Bottom Limit is reached or the full amount of text is assumed. Any text that cannot
        'be placed is carried over, and the overall text Rectangle is Retruned with the Leftover
        'Text in LeftOverText.

        Dim LH As Single = BBLineHeight()
        MyLineHeight = LH

        'Going to handle one line of text at a time until all input TEXT is exhausted
        Dim PrintedHeight As Single = 0
        ' The test rectangle is one line high, which makes WhatTextFits return no more than what
        ' fits on a single line.
        Dim TestPoint As New PointF(FitLeftIndented, FitRect.Top)
        Dim TestSize As New SizeF(FitWidthIndented, LH)
        Dim TestRect As New RectangleF(TestPoint, TestSize)

        Dim ThisTextFit As String
        Dim LineSz As SizeF

        ' A line left over from an earlier call is reused, so text can continue on the same
        ' collection.
        If curTextLine Is Nothing Then
            curTextLine = New TextLine
            If TextLines Is Nothing Then TextLines = New Collection
            TextLines.Add(curTextLine)
        End If

        ' The loop ends at the first of three conditions: the next line would pass the bottom,
        ' nothing fits on a full-width line, or the text runs out.
        While True
            'This loop is going to try to fit our text into one line of the area
            If TestPoint.Y + LH > FitRect.Bottom Then
                Exit While
            End If

            ' The fitted part is cut from the front of Text, and the remainder loses its leading
            ' spaces before the next line is tried.
            ThisTextFit = WhatTextFits(Text, DesiredFont, DesiredTextBrush, TestRect)

            If ThisTextFit <> "" Then
                'A Line was Fitted
                Text = Mid(Text, Len(ThisTextFit) + 1).TrimStart


                ' The line's run takes its measured height and width, so the line's Height comes
                ' from this measurement rather than from LH.
                LineSz = MyGraphics.MeasureString(ThisTextFit, DesiredFont, TestPoint, MyStringFormat)

                curTextLine.AddRun(Me, ThisTextFit, DesiredFont, LineSz.Height, LineSz.Width, DesiredTextBrush)


                'Increment the line counts, adjust points and rectangles
                PrintedHeight += LH
                If InScreenMode Then PrintedHeight += 1

            Else
                'Cant even fit one letter in that rectangle so exit the loop
                If TestSize.Width = FitWidth Then Exit While

                'A line was not fitted, but we are not at the beginning of the line
                'Start at a new line and try once more

                PrintedHeight += LH
                If InScreenMode Then PrintedHeight += 1

            End If

            ' After each line, a new empty TextLine is added; if the next pass then stops at the
            ' bottom check, that empty line stays in TextLines.
            If Text = "" Then Exit While

            TestPoint = New PointF(FitLeft, FitRect.Top + PrintedHeight)
            TestSize = New SizeF(FitWidth, LH)
            TestRect = New RectangleF(TestPoint, TestSize)
            curTextLine = New TextLine

            TextLines.Add(curTextLine)

        End While

        ' When the loop stops early, the unplaced remainder is saved here, already stripped of
        ' leading spaces.
        MyLeftOverText = Text

        If Text = "" Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Only X is reset; Y stays where it is until LF is called.
    ''' </summary>
    Public Sub CR()
        PageCursor.X = 0
    End Sub

    ''' <summary>
    ''' The cursor moves down by the height of the default font, scaled by ParagraphSpacingFactor;
    ''' an 18 high font with a factor of 1.5 moves it 27, and a factor left at zero does not move it
    ''' at all.
    ''' </summary>
    Public Sub LF()
        Dim BumpY As Single

        'BumpY is calculated with the present font's LineHeight property
        BumpY = MyGraphics.MeasureString("[Wj]", DefaultFont, 100, MyStringFormat).Height
        PageCursor.Y = PageCursor.Y + (BumpY * ParagraphSpacingFactor)
    End Sub

    Public Sub CRLF()
        'Combines above procedures
        CR()
        LF()
    End Sub

    ''' <summary>
    ''' A new Font is created on every call from the current tag state, so each run keeps its own
    ''' Font object.
    ''' </summary>
    Private Function BBFont() As Font
        Dim FS As FontStyle

        FS = Nothing

        'Build Font Style Based on font Specifications
        If FontBold Then FS += FontStyle.Bold
        ' Each style flag is added at most once, so the sum equals the bitwise combination of the
        ' chosen styles.
        If FontItalic Then FS += FontStyle.Italic
        If FontUnderline Then FS += FontStyle.Underline

        Return New Font(FontName, FontSize, FS)
    End Function

    Private Function BBTextSize(ByVal Text As String, ByVal Width As Single) As SizeF
        Return MyGraphics.MeasureString(Text, BBFont, Width, MyStringFormat)
    End Function

    ''' <summary>
    ''' The measured height is truncated and then raised by one, so 18.4 becomes 19; every word, tab
    ''' and paragraph run uses this value as its height.
    ''' </summary>
    Private Function BBLineHeight() As Single
        Return Int(BBTextSize("[Mj]", 999).Height) + 1
    End Function

    ''' <summary>
    ''' Applies one tag to the formatting fields. Tags that open a value push the old one onto the
    ''' matching stack, closing tags pop it back, and a closing tag with an empty stack leaves the
    ''' value as it is. Break, paragraph and tab tags only increase the pending counts.
    ''' </summary>
    Private Sub BBCodePrint(ByVal BBCode As String, _
                                    ByVal oldFont As Collection, _
                                    ByVal oldFontSize As Collection, _
                                    ByVal oldFontColor As Collection, _
                                    ByVal oldShadeColor As Collection, _
                                    ByVal oldHiliteColor As Collection)

        Dim OldValue As String
        Dim OldVSize As Single
        Dim NewColor As Color
        Dim OldColor As Color
        ' The tag is lowercased for the fixed tags, while the prefix tags under Case Else are
        ' tested against the text exactly as written.
        Select Case BBCode.ToLower
            Case "[spacer]", "[newline]", "[line]", "[nl]"
                SpacerCount += 1
                TCount = 0
            Case "[p]"
                PCount += 1
                TCount = 0
            Case "[tab]"
                TCount += 1
            Case "[b]"
                FontBold = True
            Case "[/b]"
                FontBold = False
            Case "[i]"
                FontItalic = True
            Case "[/i]"
                FontItalic = False
            Case "[u]"
                FontUnderline = True
            Case "[/u]"
                FontUnderline = False
            Case "[/font]"
                ' Popping takes the last item, so nested font tags close from the inside out.
                If oldFont.Count > 0 Then
                    OldValue = oldFont.Item(oldFont.Count)
                    oldFont.Remove(oldFont.Count)
                    FontName = OldValue
                End If
            Case "[/size]"
                If oldFontSize.Count > 0 Then
                    OldVSize = oldFontSize.Item(oldFontSize.Count)
                    oldFontSize.Remove(oldFontSize.Count)
                    FontSize = OldVSize
                End If

            Case "[/color]"
                If oldFontColor.Count > 0 Then
                    OldColor = oldFontColor.Item(oldFontColor.Count)
                    oldFontColor.Remove(oldFontColor.Count)
                    FontColor = OldColor
                End If
            Case "[/shade]"
                If oldShadeColor.Count > 0 Then
                    OldColor = oldShadeColor.Item(oldShadeColor.Count)
                    oldShadeColor.Remove(oldShadeColor.Count)
                    ShadeColor = OldColor
                End If

            Case "[/hilite]"
                If oldHiliteColor.Count > 0 Then
                    OldColor = oldHiliteColor.Item(oldHiliteColor.Count)
                    oldHiliteColor.Remove(oldHiliteColor.Count)
                    HiliteColor = OldColor
                End If

            Case Else
                'possibly font, font size, color, shade or hilite
                If Left(BBCode, 6) = "[font=" Then
                    'font name
                    BBCode = Mid(BBCode, 7)
                    BBCode = Left(BBCode, Len(BBCode) - 1)

                    ' The old name is pushed in both branches so that every opening font tag
                    ' matches exactly one pop by "[/font]".
                    If FontAvailable(BBCode) Then
                        oldFont.Add(FontName)
                        FontName = BBCode
                    Else
                        oldFont.Add(FontName)
                    End If
                ElseIf Left(BBCode, 6) = "[size=" Then

                    ' The tag prefix and the closing bracket are stripped, so "[size=+2]" leaves
                    ' "+2".
                    BBCode = Mid(BBCode, 7)
                    BBCode = Left(BBCode, Len(BBCode) - 1).Trim

                    ' "+n" and "-n" change the current size, and only the minus form is held at 4
                    ' or more. Size 12 with "[size=-10]" gives 4. Val of a non-number is 0, so
                    ' "[size=+x]", "[size=x]" and "[size=0]" keep the size.
                    oldFontSize.Add(FontSize)
                    'see if plus or minus preceeding it
                    If Left(BBCode, 1) = "+" Then
                        OldValue = Mid(BBCode, 2).Trim
                        FontSize += Val(OldValue)

                    ElseIf Left(BBCode, 1) = "-" Then
                        OldValue = Mid(BBCode, 2).Trim
                        FontSize -= Val(OldValue)
                        If FontSize < 4 Then FontSize = 4
                    ElseIf Val(BBCode) > 0 Then
                        FontSize = Val(BBCode)
                    End If


                ElseIf Left(BBCode, 7) = "[color=" Then
                    'Color
                    BBCode = Mid(BBCode, 8)
                    BBCode = Left(BBCode, Len(BBCode) - 1)

                    oldFontColor.Add(FontColor)

                    FontColor = GetColor(BBCode)

                ElseIf Left(BBCode, 7) = "[shade=" Then
                    BBCode = Mid(BBCode, 8)
                    BBCode = Left(BBCode, Len(BBCode) - 1)

                    oldShadeColor.Add(ShadeColor)
                    ShadeColor = GetColor(BBCode)

                ElseIf Left(BBCode, 8) = "[hilite=" Then
                    BBCode = Mid(BBCode, 9)
                    BBCode = Left(BBCode, Len(BBCode) - 1)

                    oldHiliteColor.Add(HiliteColor)

                    HiliteColor = GetColor(BBCode)

                End If

        End Select

    End Sub

    Private Function FontAvailable(ByVal FontName As String) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' A value starting with "&amp;" is read as hex. Otherwise a known color name such as "Red" is
    ''' used, and a name that resolves to an all-zero ARGB value is parsed as hex, so "FF0000" gives
    ''' red.
    ''' </summary>
    Private Function GetColor(ByVal Value As String) As Color
        'We have to figure out if the color is in hex or otherstring

        If Left(Value, 1) = "&" Then
            Return GetHexToColor(Value)
        End If

        'Try to extract first
        Dim GCol As Color = Color.FromName(Value)

        If GCol.ToArgb = 0 Then
            Return GetHexToColor(Value)
        Else
            Return GCol
        End If

    End Function

    ''' <summary>
    ''' Reads six hex digits as RRGGBB or eight as AARRGGBB after removing a leading "&amp;x",
    ''' "&amp;h" or "&amp;", with alpha 255 when only six are given; "&amp;hFF8000" gives opaque
    ''' 255, 128, 0, and any other length gives black.
    ''' </summary>
    Private Function GetHexToColor(ByVal HexCode As String) As Color
        Dim Hx As Integer
        Hx = Val("&hFF")

        If Left(HexCode, 2) = "&x" Then HexCode = Mid(HexCode, 3)
        If Left(HexCode, 2) = "&h" Then HexCode = Mid(HexCode, 3)
        If Left(HexCode, 1) = "&" Then HexCode = Mid(HexCode, 2)

        ' With eight digits, the first two become the alpha and the last six remain for the color.
        If Len(HexCode) = 8 Then
            Hx = Val("&h" & Left(HexCode, 2))
            HexCode = Right(HexCode, 6)
        End If

        If Len(HexCode) <> 6 Then Return Color.FromArgb(0, 0, 0)

        Dim R As Integer = Val("&h" & Mid(HexCode, 1, 2))
        Dim G As Integer = Val("&h" & Mid(HexCode, 3, 2))
        Dim B As Integer = Val("&h" & Mid(HexCode, 5, 2))

        Return Color.FromArgb(Hx, R, G, B)

    End Function

    ''' <summary>
    ''' Scans Text for known bracket tags, removes each one, and adds the tag and its position in
    ''' the shrinking text to the two collections. Earlier tags have already been removed by then,
    ''' so each stored position is where the tag applies in the returned text.
    ''' </summary>
    Private Function BBCodeProcess(ByVal Text As String, ByVal BBCode As Collection, ByVal Starts As Collection) As String
        'Notes that the BBCodeProcess function moves through the text
        'find BBCodes (starting with "[") and collecting their characteristics
        'into collections. The positional characteristics of the BBCode relative
        'to the text is stored in the Starts collection. Moving forward, the
        'processed Text is printed according to the BBCode characteristics and on
        'completion of the print, the BBCodePrint Sub formats the text to the
        'original BBCode state.
        Dim gPos As Integer
        Dim pPos As Integer
        Dim limit As String
        Dim uLimit As String

        ' The search starts at the first "[", and each later search begins at the same index, so
        ' tags that sit next to each other are all found after a removal.
        gPos = InStr(Text, "[")

        While gPos > 0
            pPos = InStr(gPos + 1, Text, "]")
            If pPos > 0 Then
                ' The candidate runs from "[" to the first "]" after it, brackets included.
                limit = Mid(Text, gPos, (pPos - gPos) + 1)

                'This is the important part here...
                Select Case limit.ToLower
                    Case "[spacer]", "[newline]", "[line]", "[nl]"
                        'Spacers Are Tagged
                        BBCode.Add(limit)
                        Starts.Add(gPos)
                        ' Replace from position 1 with a count of 1 removes the first occurrence;
                        ' recognized earlier copies are already gone, so it removes the tag just
                        ' found.
                        Text = Replace(Text, limit, "", 1, 1)
                        'We are done with this one, no different in code than anything else

                    Case "[p]"
                        'Removed
                        BBCode.Add(limit)
                        Starts.Add(gPos)
                        Text = Replace(Text, limit, "", 1, 1)

                    Case "[tab]"
                        BBCode.Add(limit)
                        Starts.Add(gPos)
                        Text = Replace(Text, limit, "", 1, 1)

                    Case "[b]", "[/b]", "[i]", "[/i]", "[u]", "[/u]", _
                         "[/font]", "[/size]", "[/color]"
                        'Handle this sequence somewhere else
                        BBCode.Add(limit)
                        Starts.Add(gPos)
                        Text = Replace(Text, limit, "", 1, 1)
                    Case "[/shade]", "[/hilite]"
                        BBCode.Add(limit)
                        Starts.Add(gPos)
                        Text = Replace(Text, limit, "", 1, 1)
                    ' Brackets that are not a known tag stay in the text as ordinary characters,
                    ' and the search moves one character past them.
                    Case Else

                        If Left(limit, 6) = "[font=" Then
                            BBCode.Add(limit)
                            Starts.Add(gPos)
                            Text = Replace(Text, limit, "", 1, 1)
                        ElseIf Left(limit, 6) = "[size=" Then
                            BBCode.Add(limit)
                            Starts.Add(gPos)
                            Text = Replace(Text, limit, "", 1, 1)
                        ElseIf Left(limit, 7) = "[color=" Then
                            BBCode.Add(limit)
                            Starts.Add(gPos)
                            Text = Replace(Text, limit, "", 1, 1)
                        ElseIf Left(limit, 7) = "[shade=" Then
                            BBCode.Add(limit)
                            Starts.Add(gPos)
                            Text = Replace(Text, limit, "", 1, 1)
                        ElseIf Left(limit, 8) = "[hilite=" Then
                            BBCode.Add(limit)
                            Starts.Add(gPos)
                            Text = Replace(Text, limit, "", 1, 1)
                        Else
                            'Everything else
                            gPos += 1
                        End If
                End Select
            Else
                ' A "[" without a closing "]" ends the scan, so the rest of the text, brackets
                ' included, stays as plain text.
                Exit While
            End If

            'Go get the next BBCoded item
            gPos = InStr(gPos, Text, "[")

        End While

        Return Text

    End Function

    ''' <summary>
    ''' The float rectangle is converted to whole-number coordinates before drawing.
    ''' </summary>
    Public Sub Box(ByVal BoxPen As Pen, ByVal Rect As RectangleF)
        Box(BoxPen, New Rectangle(New Point(Rect.X, Rect.Y), New Size(Rect.Width, Rect.Height)))
    End Sub

    Public Sub Box(ByVal BoxPen As Pen, ByVal Rect As Rectangle)
        MyGraphics.DrawRectangle(BoxPen, Rect)
    End Sub

    ''' <summary>
    ''' The fill goes in first so that the border, unless NoBorder is set, is drawn on top of it.
    ''' </summary>
    Public Sub BoxFilled(ByVal BoxPen As Pen, ByVal FillBrush As Brush, ByVal Rect As Rectangle, _
                         Optional ByVal NoBorder As Boolean = False)
        MyGraphics.FillRectangle(FillBrush, Rect)

        If NoBorder Then
        Else
            MyGraphics.DrawRectangle(BoxPen, Rect)
        End If
    End Sub

    Public Sub Line(ByVal LinePen As Pen, ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer)
        Line(LinePen, New Point(x1, y1), New Point(x2, y2))
    End Sub

    ''' <summary>
    ''' Builds a pen from the color and thickness for this one line.
    ''' </summary>
    Public Sub Line(ByVal LineColor As Color, ByVal LineThickness As Single, ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer)
        Dim LinePen As New Pen(LineColor, LineThickness)
        Line(LinePen, New Point(x1, y1), New Point(x2, y2))
    End Sub

    Public Sub Line(ByVal LineColor As Color, ByVal LineThickness As Single, ByVal Point1 As PointF, ByVal Point2 As PointF)
        Dim LinePen As New Pen(LineColor, LineThickness)
        Line(LinePen, Point1, Point2)
    End Sub

    Public Sub Line(ByVal LinePen As Pen, ByVal Point1 As Point, ByVal Point2 As Point)
        MyGraphics.DrawLine(LinePen, Point1, Point2)
    End Sub

    Public Sub Line(ByVal LinePen As Pen, ByVal Point1 As PointF, ByVal Point2 As PointF)
        MyGraphics.DrawLine(LinePen, Point1, Point2)
    End Sub

    ''' <summary>
    ''' For example, an 850 by 1100 canvas with margins of 50 on every side leaves 750 by 1000.
    ''' </summary>
    Private Sub SetPrintableSize()
        MyPrintableSize.Width = MyCanvasSize.Width - MyMargins.Left - MyMargins.Right
        MyPrintableSize.Height = MyCanvasSize.Height - MyMargins.Top - MyMargins.Bottom
    End Sub

    ''' <summary>
    ''' One placed piece of text or an invisible marker, holding everything the printer needs for
    ''' it: text, font, brush, size, ascent, shade and the stacked highlight colors.
    ''' </summary>
    Private Class TextRun

        Public Property Text As String 'Chunk of text
        Public Property Font As Font 'The text font
        Public Property Height As Single 'The height of the run
        Public Property Width As Single 'The width of the Run
        Public Property Brush As Brush 'The color brush to use
        Public Property BaselineOffset As Single
        Public Property IsNewLineMarker As Boolean
        Public Property IsTabMarker As Boolean

        Public Property Shade As Color
        Public Property ApplicableHilites As Collection
        ''' <summary>
        ''' Defaults give a white shade and an empty highlight list; markers keep the white shade,
        ''' but their zero width means the printer never fills it.
        ''' </summary>
        Public Sub New()
            Text = ""
            Font = New Font("Times New Roman", 12)
            Height = 0
            Width = 0
            Brush = Brushes.Black
            BaselineOffset = 0
            IsNewLineMarker = False
            IsTabMarker = False
            Shade = Color.White
            ApplicableHilites = New Collection
        End Sub

    End Class

    ''' <summary>
    ''' Builds the ordered run list from the engine's current font, shade and highlight state,
    ''' reading its line height and ascent through MyEngine.
    ''' </summary>
    Private Class TextRunManager
        Dim MyEngine As BBCodeSurfaceEngine

        Public Runs As New Collection

        ''' <summary>
        ''' A spacer is a zero-width line break half a line high, truncated; it is left out when
        ''' that half rounds down to zero.
        ''' </summary>
        Public Sub AddSpacerMarker(ByVal SegmentFont As Font)

            Dim MyTextRun As New TextRun

            MyTextRun.Text = ""
            MyTextRun.Font = SegmentFont
            MyTextRun.Height = Int(MyEngine.BBLineHeight / 2)
            MyTextRun.Width = 0
            MyTextRun.BaselineOffset = MyEngine.BaselineOffset(SegmentFont)
            MyTextRun.IsNewLineMarker = True

            If MyTextRun.Height > 0 Then Runs.Add(MyTextRun)

        End Sub

        ''' <summary>
        ''' A paragraph is a full-height line break followed by a second break carrying only the
        ''' extra spacing.
        ''' </summary>
        Public Sub AddParagraphMarker(ByVal SegmentFont As Font)
            Dim MyTextRun As New TextRun
            MyTextRun.Text = ""
            MyTextRun.Font = SegmentFont
            MyTextRun.Height = MyEngine.BBLineHeight
            Dim ob As Single = MyTextRun.Height
            MyTextRun.Width = 0
            MyTextRun.BaselineOffset = MyEngine.BaselineOffset(SegmentFont)
            MyTextRun.IsNewLineMarker = True
            Runs.Add(MyTextRun)

            'second part
            MyTextRun = New TextRun
            MyTextRun.Text = ""
            MyTextRun.Font = SegmentFont
            ' The second run adds scaled height minus one line plus the extra: with 20, a factor
            ' of 1.5 and an extra of 4, that is 30 + 4 - 20 = 14; with a factor of 1 and no extra
            ' it is 0 and the run is not added.
            MyTextRun.Height = (ob * MyEngine.ParagraphSpacingFactor) + MyEngine.ParagraphExtraSpacing - ob
            MyTextRun.Width = 0
            MyTextRun.BaselineOffset = MyEngine.BaselineOffset(SegmentFont)
            MyTextRun.IsNewLineMarker = True

            If MyTextRun.Height > 0 Then Runs.Add(MyTextRun)

        End Sub

        ''' <summary>
        ''' A tab run gets a full TabWidth here; the measurer later shortens it to reach the next
        ''' stop, unless it starts a line.
        ''' </summary>
        Public Sub AddTabMarker(ByVal SegmentFont As Font)
            Dim MyTextRun As New TextRun
            MyTextRun.Text = ""
            MyTextRun.Font = SegmentFont
            MyTextRun.Height = MyEngine.BBLineHeight
            MyTextRun.Width = MyEngine.TabWidth
            MyTextRun.BaselineOffset = MyEngine.BaselineOffset(SegmentFont)
            MyTextRun.IsTabMarker = True
            MyTextRun.Shade = MyEngine.ShadeColor

            Runs.Add(MyTextRun)
        End Sub

        ''' <summary>
        ''' The color is wrapped in a new SolidBrush for this run.
        ''' </summary>
        Public Sub AddRun(ByVal SegmentText As String, ByVal SegmentFont As Font, _
                          ByVal SegmentWidth As Single, ByVal SegmentColor As Color)

            Dim SegmentBrush As Brush = New SolidBrush(SegmentColor)
            AddRun(SegmentText, SegmentFont, SegmentWidth, SegmentBrush)

        End Sub

        ''' <summary>
        ''' The run takes a snapshot of the current shade and highlight state; a later tag change
        ''' does not affect runs that already exist.
        ''' </summary>
        Public Sub AddRun(ByVal SegmentText As String, ByVal SegmentFont As Font, _
                          ByVal SegmentWidth As Single, ByVal SegmentBrush As Brush)

            Dim MyTextRun As New TextRun

            MyTextRun.Text = SegmentText
            MyTextRun.Font = SegmentFont
            MyTextRun.Height = MyEngine.BBLineHeight
            MyTextRun.Width = SegmentWidth
            MyTextRun.Brush = SegmentBrush
            MyTextRun.BaselineOffset = MyEngine.BaselineOffset(SegmentFont)
            MyTextRun.Shade = MyEngine.ShadeColor
            MyTextRun.ApplicableHilites = New Collection

            Dim HiliteResult As Color
            ' Every stacked highlight is added, followed by the current one, so in
            ' "[hilite=A][hilite=B]x" the run gets the default color, then A, then B, painted in
            ' that order.
            For Each HiliteResult In MyEngine.oldHiliteColor
                MyTextRun.ApplicableHilites.Add(HiliteResult)
            Next
            MyTextRun.ApplicableHilites.Add(MyEngine.HiliteColor)

            Runs.Add(MyTextRun)

        End Sub

        Public Sub New(ByVal Engine As BBCodeSurfaceEngine)
            MyEngine = Engine
        End Sub

    End Class

    ''' <summary>
    ''' A row of runs whose Width is the sum of their widths and whose Height is the tallest run's
    ''' height; BaseLine stores Height minus that run's ascent, for the printer's alignment.
    ''' </summary>
    Private Class TextLine
        Public Runs As New Collection
        Public Height As Single
        Public Width As Single
        Public BaseLine As Single

        Public Sub New()
            Height = 0
            Width = 0
            BaseLine = 0
        End Sub

        ''' <summary>
        ''' A run raises the line's height and resets BaseLine only if it is strictly taller, so
        ''' among runs of equal height the first one sets the baseline.
        ''' </summary>
        Public Sub AddRun(ByVal Run As TextRun)
            Runs.Add(Run)

            If Run.Height > Height Then
                Height = Run.Height
                BaseLine = Height - Run.BaselineOffset
            End If


            Width += Run.Width
        End Sub

        Public Sub AddRun(ByVal Engine As BBCodeSurfaceEngine, ByVal SegmentText As String, ByVal SegmentFont As Font, _
                     ByVal SegmentHeight As Single, ByVal SegmentWidth As Single, ByVal SegmentColor As Color)
            Dim SegmentBrush As Brush = New SolidBrush(SegmentColor)
            AddRun(Engine, SegmentText, SegmentFont, SegmentHeight, SegmentWidth, SegmentBrush)
        End Sub

        ''' <summary>
        ''' Used by XNEW_MeasureTextRun: the run keeps the default white shade and an empty
        ''' highlight list, and takes its height from the caller instead of from BBLineHeight.
        ''' </summary>
        Public Sub AddRun(ByVal Engine As BBCodeSurfaceEngine, ByVal SegmentText As String, ByVal SegmentFont As Font, _
                          ByVal SegmentHeight As Single, ByVal SegmentWidth As Single, ByVal SegmentBrush As Brush)

            Dim MyTextRun As New TextRun
            MyTextRun.Text = SegmentText
            MyTextRun.Font = SegmentFont
            MyTextRun.Height = SegmentHeight
            MyTextRun.Width = SegmentWidth
            MyTextRun.Brush = SegmentBrush
            MyTextRun.BaselineOffset = Engine.BaselineOffset(SegmentFont)
            Runs.Add(MyTextRun)
            If MyTextRun.Height > Height Then

                Height = MyTextRun.Height
                BaseLine = Height - MyTextRun.BaselineOffset
            End If


            Width += MyTextRun.Width
        End Sub

        ''' <summary>
        ''' Concatenates the text of the runs in order, leaving markers and indents empty.
        ''' </summary>
        Public Function PrintedPlainText() As String
            Dim pl As String = ""
            Dim tr As TextRun

            For Each tr In Runs
                pl &= tr.Text
            Next

            Return pl

        End Function

    End Class

    ''' <summary>
    ''' CInt rounds the ascent to the nearest whole number before one is added, so 16.4 gives 17.
    ''' </summary>
    Public Function Baseline(ByVal AFont As Font) As Integer
        Dim B As Single, FA As Integer

        B = BaselineOffset(AFont)
        FA = CInt(B) + 1

        Return FA
    End Function

    ''' <summary>
    ''' Gives the font's ascent in surface units: its height on the surface times cell ascent over
    ''' line spacing, so a height of 20 with an ascent of 1600 and a spacing of 2000 gives 16.
    ''' </summary>
    Public Function BaselineOffset(ByVal AFont As Font) As Single
        Dim FF As FontFamily = AFont.FontFamily
        Dim LS As Single = FF.GetLineSpacing(AFont.Style)
        Dim BO As Single = FF.GetCellAscent(AFont.Style)
        Dim Y As Single

        ' The height depends on the surface's resolution, so SurfaceGraphics must already be set.
        Y = AFont.GetHeight(SurfaceGraphics)
        Y = Y * BO / LS

        Return Y
    End Function

End Class
