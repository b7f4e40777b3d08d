' Builds a bitmap "paper doll" of a character's protection: the body image, scaled to a requested
' width, with a box at each displayed body location holding its name and DR (plus DB when
' present), and optionally a shield-arc hex image labelled with six values. GetProtectionPaperDoll
' first calls GetProtectionPaperDoll_CreateMyLoadOuts, which assembles a LoadOutManager from
' copies of the character's loadouts plus a catch-all loadout for unassigned protection items,
' then hands back the loadout to draw. DrawProtectionShieldArcsInset paints the same hex image and
' labels onto a Graphics supplied by its caller. DisallowParent walks an item's parent chain to
' detect whether nesting one item under another would put it inside itself.
Imports System.Reflection
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.IO
Imports System.Security.AccessControl
Imports System.Security.Principal
Imports System.Math

Partial Public Module modHelperFunctions
    ''' <summary>
    ''' Draws the shield-arc hex image in the bottom-left corner of g, scaled by ImageScaleFactor,
    ''' with a "Shield Arcs" caption above it and six loadout values placed over its facings;
    ''' TargetImageHeight must be the height of the surface behind g, since the image is anchored
    ''' from it.
    ''' </summary>
    Private Sub DrawProtectionShieldArcsInset(g As Graphics, MyCurrentLoadOut As LoadOut, TargetImageHeight As Int32, ImageScaleFactor As Double, Settings As ProtectionBodyImageSettings)
        Dim MySF As New StringFormat

        ' Fixed x offsets for the left and right label columns, scaled with the image so the
        ' labels stay over the same hex facings at any size.
        Dim HighwidthW2 As Int32 = 33 * ImageScaleFactor
        Dim WidthW2 As Int32 = 112 * ImageScaleFactor
        Dim IconWidth As Int32 = 80
        Dim ShieldStringBrush As System.Drawing.Brush
        Dim MyTraitColor As BoxSettingsTraits
        Dim ShieldArc As String
        Dim MyShieldArcs As Bitmap
        Dim OffsetPoint As Point
        Dim WorkSize As Size
        Dim measuresize As SizeF


        ' Per-settings colours win; when none are set, the engine's default box colours for the
        ' ProtectionBodyImage trait type supply the text colour.
        MyTraitColor = Settings.ColorSettings
        If MyTraitColor Is Nothing Then
            MyTraitColor = EngineConfig.SystemBoxColors.CharacterTraitColors(TraitTypes.ProtectionBodyImage)
        End If

        'If changing this, also change the spot that draws the ShieldArcs
        MyShieldArcs = New Bitmap(My.Resources.megahex_none)
        ' The loadout's six-character mask is matched against fixed patterns; any mask not listed
        ' here keeps the "none" image loaded just above.
        Select Case MyCurrentLoadOut.HexMask
            Case "++++++"
                MyShieldArcs = New Bitmap(My.Resources.megahex_all)
            Case "-+++--"
                MyShieldArcs = New Bitmap(My.Resources.megahex_front)
            Case "++++--"
                MyShieldArcs = New Bitmap(My.Resources.megahex_leftarc)
            Case "++++-+"
                MyShieldArcs = New Bitmap(My.Resources.megahex_leftarc_back)
            Case "+-----"
                MyShieldArcs = New Bitmap(My.Resources.megahex_leftflank)
            Case "+++++-"
                MyShieldArcs = New Bitmap(My.Resources.megahex_leftrightarc)
            Case "------"
                MyShieldArcs = New Bitmap(My.Resources.megahex_none)
            Case "-----+"
                MyShieldArcs = New Bitmap(My.Resources.megahex_rear)
            Case "-++++-"
                MyShieldArcs = New Bitmap(My.Resources.megahex_rightarc)
            Case "-+++++"
                MyShieldArcs = New Bitmap(My.Resources.megahex_rightarc_back)
            Case "----+-"
                MyShieldArcs = New Bitmap(My.Resources.megahex_rightflank)
        End Select

        MySF.Alignment = StringAlignment.Near
        MySF.LineAlignment = StringAlignment.Center
        MySF.FormatFlags = StringFormatFlags.MeasureTrailingSpaces

        With MyShieldArcs
            ' The hex image is scaled like the body image and placed flush with the bottom edge, 1
            ' pixel above it, so a 1.5 scale turns a 100 px high image into 150 px drawn from y =
            ' TargetImageHeight - 151.
            WorkSize = New Size(.Width * ImageScaleFactor, .Height * ImageScaleFactor)
            OffsetPoint = New Point(0, TargetImageHeight - WorkSize.Height - 1)
            g.DrawImage(MyShieldArcs, New Rectangle(OffsetPoint, WorkSize), 0, 0, .Width, .Height, GraphicsUnit.Pixel)
        End With
        ' The bitmap is disposed right after drawing; only OffsetPoint and WorkSize are used from
        ' here on to place the labels.
        MyShieldArcs.Dispose()


        MySF.Alignment = StringAlignment.Center
        MySF.LineAlignment = StringAlignment.Center
        MySF.FormatFlags = StringFormatFlags.NoWrap

        ShieldStringBrush = New System.Drawing.SolidBrush(MyTraitColor.TraitForeColor)

        Dim MyTop As Int32 = OffsetPoint.Y
        Dim MyLeft As Int32 = OffsetPoint.X
        Dim MyWidth As Int32 = WorkSize.Width
        Dim MyHeight As Int32 = WorkSize.Height
        ' Row positions are fractions of the drawn hex height, rounded to Int32: with a height of
        ' 120, FourthH is 40 and HalfH is 20, so rows sit at 20, 40, 80 and 100 pixels below the
        ' top of the image.
        Dim FourthH As Int32 = MyHeight / 3
        Dim HalfW As Int32 = MyWidth / 2
        Dim HalfH As Int32 = MyHeight / 6

        'Draw the labels
        ShieldArc = "Shield Arcs"
        ' Text is measured with an 80-pixel width limit, and that measured size becomes the layout
        ' rectangle, so each label is centred on its anchor point.
        measuresize = g.MeasureString(ShieldArc, Settings.TextFont, IconWidth, MySF)
        ' The caption is centred horizontally over the image and sits 2 pixels above its top edge.
        Dim ParentArea As New Point((MyLeft + HalfW) - (measuresize.Width / 2), MyTop - measuresize.Height - 2)
        Dim MySizeF = New SizeF(measuresize.Width, measuresize.Height)
        Dim Rect As New RectangleF(ParentArea, MySizeF)
        g.DrawString(ShieldArc, Settings.TextFont, ShieldStringBrush, Rect, MySF)

        'draw the ShieldArc records
        ShieldArc = MyCurrentLoadOut.Item(6).ToString
        ' Value 6 is centred at the bottom row (5/6 of the height) and value 3 at the top row
        ' (1/6), both in the horizontal middle.
        measuresize = g.MeasureString(ShieldArc, Settings.TextFont, IconWidth, MySF)
        ParentArea = New Point((MyLeft + HalfW) - (measuresize.Width / 2), (MyTop + (HalfH * 5)) - (measuresize.Height / 2))
        MySizeF = New SizeF(measuresize.Width, measuresize.Height)
        Rect = New RectangleF(ParentArea, MySizeF)
        g.DrawString(ShieldArc, Settings.TextFont, ShieldStringBrush, Rect, MySF)

        ShieldArc = MyCurrentLoadOut.Item(3).ToString
        measuresize = g.MeasureString(ShieldArc, Settings.TextFont, IconWidth, MySF)
        ParentArea = New Point((MyLeft + HalfW) - (measuresize.Width / 2), (MyTop + (HalfH)) - (measuresize.Height / 2))
        MySizeF = New SizeF(measuresize.Width, measuresize.Height)
        Rect = New RectangleF(ParentArea, MySizeF)
        g.DrawString(ShieldArc, Settings.TextFont, ShieldStringBrush, Rect, MySF)

        ' Values 2 and 1 go in the left column at 1/3 and 2/3 of the height; values 4 and 5 below
        ' use the same rows in the right column.
        ShieldArc = MyCurrentLoadOut.Item(2).ToString
        measuresize = g.MeasureString(ShieldArc, Settings.TextFont, IconWidth, MySF)
        ParentArea = New Point((MyLeft + HighwidthW2) - (measuresize.Width / 2), (MyTop + FourthH) - (measuresize.Height / 2))
        MySizeF = New SizeF(measuresize.Width, measuresize.Height)
        Rect = New RectangleF(ParentArea, MySizeF)
        g.DrawString(ShieldArc, Settings.TextFont, ShieldStringBrush, Rect, MySF)

        ShieldArc = MyCurrentLoadOut.Item(1).ToString
        measuresize = g.MeasureString(ShieldArc, Settings.TextFont, IconWidth, MySF)
        ParentArea = New Point((MyLeft + HighwidthW2) - (measuresize.Width / 2), (MyTop + (FourthH * 2)) - (measuresize.Height / 2))
        MySizeF = New SizeF(measuresize.Width, measuresize.Height)
        Rect = New RectangleF(ParentArea, MySizeF)
        g.DrawString(ShieldArc, Settings.TextFont, ShieldStringBrush, Rect, MySF)

        ShieldArc = MyCurrentLoadOut.Item(4).ToString
        measuresize = g.MeasureString(ShieldArc, Settings.TextFont, IconWidth, MySF)
        ParentArea = New Point((MyLeft + WidthW2) - (measuresize.Width / 2), (MyTop + FourthH) - (measuresize.Height / 2))
        MySizeF = New SizeF(measuresize.Width, measuresize.Height)
        Rect = New RectangleF(ParentArea, MySizeF)
        g.DrawString(ShieldArc, Settings.TextFont, ShieldStringBrush, Rect, MySF)

        ShieldArc = MyCurrentLoadOut.Item(5).ToString
        measuresize = g.MeasureString(ShieldArc, Settings.TextFont, IconWidth, MySF)
        ParentArea = New Point((MyLeft + WidthW2) - (measuresize.Width / 2), (MyTop + (FourthH * 2)) - (measuresize.Height / 2))
        MySizeF = New SizeF(measuresize.Width, measuresize.Height)
        Rect = New RectangleF(ParentArea, MySizeF)
        g.DrawString(ShieldArc, Settings.TextFont, ShieldStringBrush, Rect, MySF)

    End Sub

    ''' <summary>
    ''' Returns a new bitmap the caller owns, DesiredWidthInPixels wide, with the body image drawn
    ''' first, then one box per displayed body location, then the optional shield arcs on top. With
    ''' no character it returns the unscaled default body image instead.
    ''' </summary>
    Public Function GetProtectionPaperDoll(Settings As ProtectionPaperDollSettings) As Bitmap
        Dim MyData As String
        Dim MyDataSize As System.Drawing.Size
        Dim MyNamePoint As Point
        Dim MyDataPoint As Point
        Dim MyBoxDataSize As System.Drawing.Size
        Dim MyName As String
        Dim MyBodyItem As BodyItem
        Dim MyBrush As SolidBrush
        Dim txtSize As SizeF
        Dim DataSize As System.Drawing.Size
        Dim NameSize As Size
        Dim MyBoxSize As Size
        Dim MyBrush2 As SolidBrush

        Dim MyRect As New Rectangle
        Dim MyGraphics As Graphics
        Dim ImageScaleFactor As Double
        Dim MyLayout As New RectangleF
        Dim ImageHeight, ImageWidth, TopPosition, LeftPosition, MyWidth, MyHeight As Int32
        Dim MySF As StringFormat
        Dim MySizeF As System.Drawing.SizeF
        Dim MyCurrentLoadOut As LoadOut
        Dim ErrMsg As String
        Dim Temp As Bitmap
        Dim OffsetPoint As Point
        Dim ParentArea As Point
        Dim WorkSize As Size
        Dim ShieldArc As String
        Dim MyBodyImage As New Bitmap(My.Resources.image_body_locations_small)
        Dim MyShieldArcs = New Bitmap(My.Resources.megahex_none)

        ' Nothing below can run without a character, so the stock image is returned as is.
        If Settings.Character Is Nothing Then Return MyBodyImage

        ErrMsg = ""
        MyCurrentLoadOut = New LoadOut
        ' The returned value is the name of the chosen loadout, not an error text; the loadout
        ' itself arrives through the ByRef argument.
        ErrMsg = GetProtectionPaperDoll_CreateMyLoadOuts(Settings.Character, MyCurrentLoadOut)

        ' An image embedded in the character wins over a named file; the file is only tried when
        ' nothing is embedded, and any failure falls back to the stock image.
        If Settings.Character.BodyImage IsNot Nothing Then
            'If there is an embedded body image, then try to use that first
            Try
                MyBodyImage = Settings.Character.BodyImage
            Catch ex As Exception
                Notify("Bad Body Image embedded in character", Priority.Red)
                MyBodyImage = New Bitmap(My.Resources.image_body_locations_small)
            End Try

        ElseIf Settings.Character.BodyImageFile <> "" Then
            'Only if there is no BodyImage, then try to load the BodyImageFile
            Dim BodyImageFile As String = ReturnFileNameWithFullyQualifiedPath(DFTypes.fImage, UserOrSysTypes.tSysOnly, Settings.Character.BodyImageFile)
            ' When the resolved file does not exist, the stock image loaded at the start is kept
            ' without a notice.
            If FileExists(BodyImageFile) Then
                Try
                    MyBodyImage = New Bitmap(BodyImageFile)
                Catch ex As Exception
                    Notify("Bad Body Image: " & Settings.Character.BodyImageFile & " (Fully qualified as: " & BodyImageFile & ")", Priority.Red)
                    MyBodyImage = New Bitmap(My.Resources.image_body_locations_small)
                End Try
            End If
        End If

        ImageScaleFactor = 1.0
        MySF = New StringFormat
        TopPosition = 0
        ' A width of 0 means "native width" and is written back into Settings. The scale is then
        ' the ratio of widths: asking for 300 px from a 200 x 400 image gives 1.5 and a 300 x 600
        ' canvas.
        If Settings.DesiredWidthInPixels = 0 Then Settings.DesiredWidthInPixels = MyBodyImage.Width
        ImageScaleFactor = Settings.DesiredWidthInPixels / MyBodyImage.Width
        MyRect = New Rectangle(New Point(0, 0), New Size(Settings.DesiredWidthInPixels, ImageScaleFactor * MyBodyImage.Height))

        Temp = New Bitmap(MyRect.Width, MyRect.Height)
        LeftPosition = 0
        TopPosition = 0
        MyWidth = Temp.Width
        MyHeight = Temp.Height

        'Set the format for the Name
        With MySF
            .Alignment = StringAlignment.Near
            .LineAlignment = StringAlignment.Center
            .FormatFlags = StringFormatFlags.NoWrap
        End With

        ' The canvas is cleared to the background colour before the body image is stretched over
        ' it, so any area the image leaves uncovered shows that colour.
        MyGraphics = Graphics.FromImage(Temp)
        MyGraphics.Clear(Settings.BackColor)

        MyGraphics.DrawImage(MyBodyImage, MyRect)

        'This is DIFFERENT than the MySF above
        With MySF
            .Alignment = StringAlignment.Near
            .LineAlignment = StringAlignment.Center
            .FormatFlags = StringFormatFlags.MeasureTrailingSpaces
        End With

        'Setup the brushes to be used
        MyBrush = New System.Drawing.SolidBrush(Settings.TextColor)
        ' The alternate colour is used for the location names and the main text colour for the
        ' DR/DB data.
        MyBrush2 = New System.Drawing.SolidBrush(Settings.TextColorAlt)

        'setup the size for measuring
        MySizeF = MyGraphics.MeasureString("Box Title", Settings.TextFont, LeftPosition, MySF)

        ' One line of the box font, measured on sample text, sets the height of every name band
        ' and the gap between name and data.
        Dim LineHeight As Int32 = MySizeF.Height

        ' Body items are read 1-based, from 1 to Count inclusive.
        For BodyItemCounter As Int32 = 1 To MyCurrentLoadOut.Body.Count
            MyBodyItem = MyCurrentLoadOut.Body.Item(BodyItemCounter)
            If MyBodyItem.Display Then
                ' With DoNotShowDRZero set, locations whose DR is empty or exactly "0" get no box
                ' at all.
                If Settings.DoNotShowDRZero Then
                    If MyBodyItem.DR = "" Then Continue For
                    If MyBodyItem.DR = "0" Then Continue For

                End If
                ' Items with their own size use it, scaled; items without a size get a fixed 116 x
                ' 77 box, scaled the same way.
                If MyBodyItem.Width <> 0 AndAlso MyBodyItem.Height <> 0 Then
                    'For PaperDoll displays of the actual images (generated)
                    DataSize = New Size(MyBodyItem.Width * ImageScaleFactor, MyBodyItem.Height * ImageScaleFactor)

                Else
                    'For the GMHMB data file (which currently doesn't include the sizes
                    DataSize = New Size(116 * ImageScaleFactor, 77 * ImageScaleFactor)
                End If
                ' The box is split into a name band one line high across the full width, and a
                ' data area taking the remaining height.
                NameSize = New Size(DataSize.Width, LineHeight)
                MyDataSize = New Size(DataSize.Width, DataSize.Height - LineHeight)

                ' Layer counts and unstacked deflect or fortify items add suffixes: a 3-layer
                ' location with unstacked items shows as "Torso (3L-s)", a single-layer one as
                ' "Torso (s)".
                If MyBodyItem.Layers > 1 Then
                    MyName = MyBodyItem.Name & " (" & MyBodyItem.Layers & "L)"
                    If MyBodyItem.ThereAreUnstackedDeflectItems OrElse MyBodyItem.ThereAreUnstackedFortifyItems Then
                        MyName = MyBodyItem.Name & " (" & MyBodyItem.Layers & "L-s)"
                    End If
                Else
                    MyName = MyBodyItem.Name
                    If MyBodyItem.ThereAreUnstackedDeflectItems OrElse MyBodyItem.ThereAreUnstackedFortifyItems Then
                        MyName = MyBodyItem.Name & " (s)"
                    End If
                End If

                MyData = MyBodyItem.DR
                ' A DB other than empty or "0" turns the data into two lines, "DR:" and "DB:";
                ' otherwise the bare DR value is shown.
                If MyBodyItem.DB <> "" AndAlso MyBodyItem.DB <> "0" Then
                    MyData = "DR:" & MyData & vbCrLf & "DB:" & MyBodyItem.DB

                End If

                ' Positions from the body item are in unscaled image pixels, so they are scaled
                ' like the image; the data starts one LineHeight below the name.
                MyNamePoint = New Point(MyBodyItem.PosX * ImageScaleFactor, MyBodyItem.PosY * ImageScaleFactor)
                MyDataPoint = New Point(MyBodyItem.PosX * ImageScaleFactor, CInt(MyBodyItem.PosY * ImageScaleFactor) + LineHeight)
                MyBoxDataSize = MyDataSize
                MyBoxSize = DataSize

                'Calculate the area of the box
                MySizeF = MyGraphics.MeasureString(MyData, Settings.TextFont, MyDataSize.Width, MySF)
                ' Boxes grow downward when the data text is too tall. With a 77 px box, a 15 px
                ' LineHeight and 70 px of measured text, the data area becomes 70 and the box 77 -
                ' 62 + 70 = 85.
                If MySizeF.Height > MyDataSize.Height Then
                    MyBoxDataSize.Height = MySizeF.Height
                    MyBoxSize.Height = DataSize.Height - MyDataSize.Height + MyBoxDataSize.Height
                End If

                'Draw the background and the border
                Dim MyBackGroundBrush = New System.Drawing.SolidBrush(Settings.BackColor)
                ' The whole box is filled first so the body image doesn't show through; the name
                ' band and text are painted over this fill.
                MyRect = New Rectangle(MyNamePoint, MyBoxSize)
                MyGraphics.FillRectangle(MyBackGroundBrush, MyRect)
                MyBackGroundBrush.Dispose()

                'Draw the name in a different background
                MyRect = New Rectangle(MyNamePoint, NameSize)
                MyLayout = New System.Drawing.RectangleF(MyNamePoint, NameSize)
                ' Layered locations are set apart with a MistyRose name band and a red border; all
                ' others use the configured shade and border colours.
                If MyBodyItem.Layers > 1 Then
                    Using NameBrush As New SolidBrush(Color.MistyRose)
                        MyGraphics.FillRectangle(NameBrush, MyRect)
                    End Using
                Else
                    Using NameBrush As New SolidBrush(Settings.ShadeColor)
                        MyGraphics.FillRectangle(NameBrush, MyRect)
                    End Using
                End If
                MyGraphics.DrawString(MyName, Settings.TextFont, MyBrush2, MyLayout, MySF)

                'Draw the data
                MyLayout = New System.Drawing.RectangleF(MyDataPoint, MyBoxDataSize)
                ' The border is drawn after the text so it stays visible at the box edge.
                MyGraphics.DrawString(MyData, Settings.TextFont, MyBrush, MyLayout, MySF)
                If MyBodyItem.Layers > 1 Then
                    MyGraphics.DrawRectangle(Pens.Red, New Rectangle(MyNamePoint, MyBoxSize))
                Else
                    Using BorderPen As New Pen(Settings.BorderColor)
                        MyGraphics.DrawRectangle(BorderPen, New Rectangle(MyNamePoint, MyBoxSize))
                    End Using
                End If

            End If
        Next BodyItemCounter


        ' Same hex mask selection and placement as in DrawProtectionShieldArcsInset, done directly
        ' on this canvas with the configured text colour.
        If Settings.IncludeShieldArcs Then
            Select Case MyCurrentLoadOut.HexMask
                Case "++++++"
                    MyShieldArcs = New Bitmap(My.Resources.megahex_all)
                Case "-+++--"
                    MyShieldArcs = New Bitmap(My.Resources.megahex_front)
                Case "++++--"
                    MyShieldArcs = New Bitmap(My.Resources.megahex_leftarc)
                Case "++++-+"
                    MyShieldArcs = New Bitmap(My.Resources.megahex_leftarc_back)
                Case "+-----"
                    MyShieldArcs = New Bitmap(My.Resources.megahex_leftflank)
                Case "+++++-"
                    MyShieldArcs = New Bitmap(My.Resources.megahex_leftrightarc)
                Case "------"
                    MyShieldArcs = New Bitmap(My.Resources.megahex_none)
                Case "-----+"
                    MyShieldArcs = New Bitmap(My.Resources.megahex_rear)
                Case "-++++-"
                    MyShieldArcs = New Bitmap(My.Resources.megahex_rightarc)
                Case "-+++++"
                    MyShieldArcs = New Bitmap(My.Resources.megahex_rightarc_back)
                Case "----+-"
                    MyShieldArcs = New Bitmap(My.Resources.megahex_rightflank)
            End Select
            With MyShieldArcs
                WorkSize = New Size(.Width * ImageScaleFactor, .Height * ImageScaleFactor)
                ' Anchored to the bottom-left of the canvas with 1 pixel to spare, so it can
                ' overlap body boxes placed low on the image.
                OffsetPoint = New Point(0, Temp.Height - WorkSize.Height - 1)
                MyGraphics.DrawImage(MyShieldArcs, New Rectangle(OffsetPoint, WorkSize), 0, 0, .Width, .Height, GraphicsUnit.Pixel)
            End With


            MySF.Alignment = StringAlignment.Center
            MySF.LineAlignment = StringAlignment.Center
            MySF.FormatFlags = StringFormatFlags.NoWrap

            MyBrush = New System.Drawing.SolidBrush(Settings.TextColor)

            Dim MyTop As Int32 = OffsetPoint.Y
            Dim MyLeft As Int32 = OffsetPoint.X
            Dim ArcWidth As Int32 = WorkSize.Width
            Dim ArcHeight As Int32 = WorkSize.Height
            ' Same row fractions as the inset version: a 120 px high image puts rows at 20, 40, 80
            ' and 100 px below its top.
            Dim FourthH As Int32 = ArcHeight / 3
            Dim HalfH As Int32 = ArcHeight / 6
            Dim HighwidthW2 As Int32 = 33 * ImageScaleFactor
            Dim HalfW As Int32 = ArcWidth / 2
            Dim WidthW2 As Int32 = 112 * ImageScaleFactor

            'Draw the labels
            ShieldArc = "Shield Arcs"
            MySizeF = MyGraphics.MeasureString(ShieldArc, Settings.TextFont, LeftPosition, MySF)
            ' X positions are taken from 0 rather than MyLeft; this gives the same result because
            ' the image is always placed at x = 0.
            ParentArea = New Point(HalfW - CInt(MySizeF.Width / 2), MyTop - CInt(MySizeF.Height) - 2)
            txtSize = New SizeF(MySizeF.Width, MySizeF.Height)
            MyLayout = New RectangleF(ParentArea, txtSize)
            MyGraphics.DrawString(ShieldArc, Settings.TextFont, MyBrush, MyLayout, MySF)

            'draw the ShieldArc records
            ShieldArc = MyCurrentLoadOut.Item(6).ToString
            ' Values 6 and 3 are centred at the bottom and top rows; 2 and 1 follow in the left
            ' column, and 4 and 5 in the right column.
            MySizeF = MyGraphics.MeasureString(ShieldArc, Settings.TextFont, LeftPosition, MySF)
            ParentArea = New Point(HalfW - CInt(MySizeF.Width / 2), (MyTop + (HalfH * 5)) - CInt(MySizeF.Height / 2))
            txtSize = New SizeF(MySizeF.Width, MySizeF.Height)
            MyLayout = New RectangleF(ParentArea, txtSize)
            MyGraphics.DrawString(ShieldArc, Settings.TextFont, MyBrush, MyLayout, MySF)

            ShieldArc = MyCurrentLoadOut.Item(3).ToString
            MySizeF = MyGraphics.MeasureString(ShieldArc, Settings.TextFont, LeftPosition, MySF)
            ParentArea = New Point(HalfW - CInt(MySizeF.Width / 2), (MyTop + HalfH) - CInt(MySizeF.Height / 2))
            txtSize = New SizeF(MySizeF.Width, MySizeF.Height)
            MyLayout = New RectangleF(ParentArea, txtSize)
            MyGraphics.DrawString(ShieldArc, Settings.TextFont, MyBrush, MyLayout, MySF)

            ShieldArc = MyCurrentLoadOut.Item(2).ToString
            MySizeF = MyGraphics.MeasureString(ShieldArc, Settings.TextFont, LeftPosition, MySF)
            ParentArea = New Point(HighwidthW2 - CInt(MySizeF.Width / 2), (MyTop + FourthH) - CInt(MySizeF.Height / 2))
            txtSize = New SizeF(MySizeF.Width, MySizeF.Height)
            MyLayout = New RectangleF(ParentArea, txtSize)
            MyGraphics.DrawString(ShieldArc, Settings.TextFont, MyBrush, MyLayout, MySF)

            ShieldArc = MyCurrentLoadOut.Item(1).ToString
            MySizeF = MyGraphics.MeasureString(ShieldArc, Settings.TextFont, LeftPosition, MySF)
            ParentArea = New Point(HighwidthW2 - CInt(MySizeF.Width / 2), (MyTop + (FourthH * 2)) - CInt(MySizeF.Height / 2))
            txtSize = New SizeF(MySizeF.Width, MySizeF.Height)
            MyLayout = New RectangleF(ParentArea, txtSize)
            MyGraphics.DrawString(ShieldArc, Settings.TextFont, MyBrush, MyLayout, MySF)

            ShieldArc = MyCurrentLoadOut.Item(4).ToString
            MySizeF = MyGraphics.MeasureString(ShieldArc, Settings.TextFont, LeftPosition, MySF)
            ParentArea = New Point(WidthW2 - CInt(MySizeF.Width / 2), (MyTop + FourthH) - CInt(MySizeF.Height / 2))
            txtSize = New SizeF(MySizeF.Width, MySizeF.Height)
            MyLayout = New RectangleF(ParentArea, txtSize)
            MyGraphics.DrawString(ShieldArc, Settings.TextFont, MyBrush, MyLayout, MySF)

            ShieldArc = MyCurrentLoadOut.Item(5).ToString
            MySizeF = MyGraphics.MeasureString(ShieldArc, Settings.TextFont, LeftPosition, MySF)
            ParentArea = New Point(WidthW2 - CInt(MySizeF.Width / 2), (MyTop + (FourthH * 2)) - CInt(MySizeF.Height / 2))
            txtSize = New SizeF(MySizeF.Width, MySizeF.Height)
            MyLayout = New RectangleF(ParentArea, txtSize)
            MyGraphics.DrawString(ShieldArc, Settings.TextFont, MyBrush, MyLayout, MySF)

        End If

        MyGraphics.Dispose()
        ' Only the Graphics is disposed here; Temp is handed to the caller.
        Return Temp


    End Function

    ''' <summary>
    ''' Builds a LoadOutManager from fresh LoadOut objects filled by CopyTo from the character's
    ''' loadouts, adds or reuses the catch-all loadout named by AllUnassignedItemsText, and fills it
    ''' with protection items held by no other loadout. It then sets MyCurrentLoadOut to the
    ''' character's current loadout, or to the catch-all when that is blank or unknown, and returns
    ''' the chosen name.
    ''' </summary>
    Private Function GetProtectionPaperDoll_CreateMyLoadOuts(MyChar As GCACharacter, ByRef MyCurrentLoadOut As LoadOut) As String
        Dim AllLoadoutsKey As String = AllUnassignedItemsText
        Dim MyLoadoutNames As New SortedStringCollection
        Dim I As Int32
        Dim MyLoadOutManager As LoadOutManager
        Dim tmpLoadOut As LoadOut
        Dim MyItem As GCATrait
        Dim MyItems As Collection
        Dim MyNewLoadoutItems As SortedTraitCollection

        ' With no character, MyCurrentLoadOut is left as passed in and only the catch-all name is
        ' returned.
        If MyChar Is Nothing Then Return AllLoadoutsKey

        'Gather all the loadout names
        For I = 1 To MyChar.LoadOuts.Count
            ' Each name is added with itself as key, so the loop below visits loadouts in the
            ' collection's sorted order.
            MyLoadoutNames.Add(MyChar.LoadOuts.Item(I).Name, MyChar.LoadOuts.Item(I).Name)
        Next I

        MyLoadOutManager = New LoadOutManager(MyChar)

        For I = 1 To MyLoadoutNames.Count
            Dim tmpStr As String = MyLoadoutNames.Item(I)
            tmpLoadOut = New LoadOut
            ' The character's loadout is copied into the new object, and that object, not the
            ' character's own instance, is what gets rebuilt and added to the manager.
            MyChar.LoadOuts.Item(tmpStr).CopyTo(tmpLoadOut)
            MyLoadOutManager.Add(tmpLoadOut)

            'Rebuild the remainder of the LoadOut
            If tmpLoadOut.ArmorItems.Count > 0 Then tmpLoadOut.RebuildActiveArmorParts()
            ' Armor parts and shields are rebuilt only when the copy holds items of that kind.
            If tmpLoadOut.ShieldItems.Count > 0 Then tmpLoadOut.RebuildActiveShields()
        Next I

        AllLoadoutsKey = AllUnassignedItemsText
        ' An existing catch-all loadout is reused; otherwise a new one is created, owned by the
        ' character, started from the character's default body, registered and calculated.
        If MyLoadOutManager.Contains(AllLoadoutsKey) Then
            tmpLoadOut = MyLoadOutManager.LoadOut(AllLoadoutsKey)
        Else
            tmpLoadOut = New LoadOut
            tmpLoadOut.Name = AllLoadoutsKey
            tmpLoadOut.Owner = MyChar
            'Always give the initial Defaults (probably empty)
            MyChar.DefaultBody.CopyTo(tmpLoadOut.Body)
            MyLoadOutManager.Add(tmpLoadOut)

            tmpLoadOut.Calculate()
        End If


        'Rebuild ShieldItems and ArmorItems
        'Move All the Shield and Armor Items to the all loadout
        MyNewLoadoutItems = New SortedTraitCollection
        MyNewLoadoutItems = MyChar.ItemsByType(TraitTypes.ProtectionBodyImage)
        ' Only protection items not already in some loadout go into the catch-all, so no item is
        ' counted in two loadouts.
        For I = 1 To MyNewLoadoutItems.Count
            MyItem = MyNewLoadoutItems.Item(I)
            If MyLoadOutManager.ItemIsInALoadOut(MyItem) = False Then
                tmpLoadOut.Items.Add(MyItem)
            End If
        Next I

        'Now go through the super loadout and put the items in the proper tabs
        ' + only if the item does NOT exist in any other LoadOut tab that exists.
        MyItems = tmpLoadOut.AllPossibleArmorItems
        For I = 1 To MyItems.Count()
            MyItem = MyItems.Item(I)
            ' Only items tagged with a chardr or chardb value qualify. An "aa" tag puts an item in
            ' the armor list and a "shieldarc" tag in the shield list, so an item with both tags
            ' lands in both lists.
            If MyItem.TagItem("chardr") <> "" OrElse MyItem.TagItem("chardb") <> "" Then
                If MyItem.TagItem("aa") <> "" Then
                    tmpLoadOut.ArmorItems.Add(MyItem)
                End If
                If MyItem.TagItem("shieldarc") <> "" Then
                    tmpLoadOut.ShieldItems.Add(MyItem)
                    ' The arc tag value is stored under the item's collection key, so each item
                    ' has at most one arc entry here.
                    tmpLoadOut.ShieldArcs.Add(MyItem.TagItem("shieldarc"), MyItem.CollectionKey)
                End If
            End If
        Next I


        'And ask it to rebuild
        tmpLoadOut.RebuildActiveArmorParts()
        ' Both rebuilds run after all items are in place, so the catch-all's body and arcs reflect
        ' the full item lists.
        tmpLoadOut.RebuildActiveShields()


        'Next, now that we have the loadout, figure out the approprite settings for this layout
        AllLoadoutsKey = MyChar.CurrentLoadout
        ' A blank or unknown current loadout falls back to the catch-all, which always exists by
        ' this point, so the lookup below finds a loadout.
        If AllLoadoutsKey = "" Then AllLoadoutsKey = AllUnassignedItemsText
        If MyLoadOutManager.Contains(AllLoadoutsKey) Then
        Else
            AllLoadoutsKey = AllUnassignedItemsText
        End If

        MyCurrentLoadOut = MyLoadOutManager.LoadOut(AllLoadoutsKey)
        Return AllLoadoutsKey
    End Function


    ''' <summary>
    ''' Returns True when PotentialParentItem is ChildItem or has ChildItem among its ancestors,
    ''' found by recursing through ParentKey lookups in the owning character's items. For A holding
    ''' B holding C, DisallowParent(A, C) goes C, then B, then A, matches A and returns True.
    ''' </summary>
    Public Function DisallowParent(ChildItem As GCATrait, PotentialParentItem As GCATrait) As Boolean
        'ChildItem is the item that you want to put in LoadItem,
        'PotentialParent Item is the item that is sitting in LoadItem,
        'and you want to continue putting the item in the Parents.

        Dim MyChar As GCACharacter = RootOwnerChar(ChildItem)

        ' An item can never be its own parent, so a key match ends the climb with True.
        If ChildItem.CollectionKey = PotentialParentItem.CollectionKey Then
            'This obviously shouldn't happen, but the user can get 'creative'
            Return True
        End If

        ' An empty ParentKey marks the top of the chain: ChildItem was not found on the way up, so
        ' the parent is allowed.
        If PotentialParentItem.ParentKey = "" Then
            'We finally got to the top, and didn't find the current item.  The current item's parents can hold this item
            Return False
        End If

        'Recurse up the tree to the top until we either reach the top, or we find the item we're looking for
        Return DisallowParent(ChildItem, MyChar.Items.Item(PotentialParentItem.ParentKey))
    End Function

End Module
