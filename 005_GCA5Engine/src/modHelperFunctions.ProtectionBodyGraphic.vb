Imports System.Windows.Forms
Imports System.Xml
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Collections.Generic

Partial Public Module modHelperFunctions

    ''' <summary>
    ''' Turns a "|"-separated list into flags. Element 0 of the parsed array is skipped, and entry i
    ''' is stored at index i - 1. Only "true" in any letter case, or exactly "1", gives True.
    ''' Anything else gives False, including a value with surrounding spaces.
    ''' </summary>
    Public Function ReturnTrueFalseArrayFromString_ZeroBased(ByVal StringValues As String) As Boolean()
        Dim MyArray() As String = Nothing
        Dim ReturnedArray() As Boolean = Nothing
        ReDim MyArray(0)
        ReDim ReturnedArray(0)

        MyArray = ParseArray(StringValues, "|", ParserMatch.None)
        ' The result length equals the upper bound of the parsed array. An upper bound of 3 gives
        ' flags 0 to 2, and an upper bound of 0 gives an empty array.
        ReDim ReturnedArray(UBound(MyArray) - 1)

        Dim i As Integer
        For i = 1 To UBound(MyArray)
            If LCase(MyArray(i)) = "true" OrElse MyArray(i) = "1" Then
                ReturnedArray(i - 1) = True
            Else
                ReturnedArray(i - 1) = False
            End If
        Next i

        Return ReturnedArray

    End Function

    ''' <summary>
    ''' Performs a search for an image in the game bin and user bin. Returns Null if it does not exist in either location.
    ''' </summary>
    ''' <param name="FileToLoad"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetBitmapImage(ByVal FileToLoad As String) As Bitmap

        Dim BitmapFileName As String = ""
        Dim BitmapFilePath As String = ""
        Dim ImagesLocation As String = ""
        Dim MyBitmap As Bitmap

        ' The path is tried as given first. After that, only the file name is looked up, first in
        ' the user image folder and then in the system one, so a user copy takes precedence over
        ' the built-in one.
        MyBitmap = LoadBitmap(FileToLoad)
        If Not MyBitmap Is Nothing Then
            Return MyBitmap
        End If

        ReturnFileNameAndPath(FileToLoad, BitmapFileName, BitmapFilePath)

        ImagesLocation = EngineConfig.UserImageBin
        ' No separator is inserted between folder and file name, so the folder settings must
        ' already end with one.
        FileToLoad = ImagesLocation & BitmapFileName
        MyBitmap = LoadBitmap(FileToLoad)
        If Not MyBitmap Is Nothing Then
            Return MyBitmap
        End If

        ImagesLocation = EngineConfig.SystemImageBin
        FileToLoad = ImagesLocation & BitmapFileName
        MyBitmap = LoadBitmap(FileToLoad)
        If Not MyBitmap Is Nothing Then
            Return MyBitmap
        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' A missing file and a file GDI+ cannot load both give Nothing, so the search moves on to the
    ''' next folder instead of failing. A Bitmap created from a file keeps that file open until the
    ''' Bitmap is disposed.
    ''' </summary>
    Private Function LoadBitmap(ByVal FileToLoad As String) As Bitmap

        If FileExists(FileToLoad) Then
            Try
                Return New Bitmap(FileToLoad)
            Catch ex As Exception
                Return Nothing
            End Try
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Returns a copy of the built-in body image that the caller owns.
    ''' </summary>
    Private Function NewBodyLocationsImage() As Drawing.Bitmap
        Using ResourceImage As Drawing.Bitmap = My.Resources.image_body_locations_small
            Return New Drawing.Bitmap(ResourceImage)
        End Using
    End Function

    ''' <summary>
    ''' Adds a drawing object to a list whose entries are disposed later, and returns it.
    ''' </summary>
    Private Function KeepForDisposal(Of T As IDisposable)(ByVal Owned As List(Of IDisposable), ByVal Item As T) As T
        Owned.Add(Item)
        Return Item
    End Function

    ''' <summary>
    ''' Retrieves a scaled down graphic of the protection body with protection boxes
    ''' </summary>
    ''' <param name="Settings"></param>
    ''' <returns></returns>
    ''' <remarks>Body must have zero padding and padding within manifest is not exceeded by any protection location.</remarks>
    Public Function GetProtectionBodyGraphic(ByVal Settings As ProtectionBodyImageSettings) As Drawing.Bitmap

        Dim TextBrush As Drawing.Brush
        Dim TextPen As Pen
        Dim TextBackBrush As Drawing.Brush
        Dim TargetStringFormat As StringFormat
        Dim TargetFont As Font

        'Bitmap stuff
        Dim MyGraphics As Graphics
        Dim ImageScaleFactor As Double
        Dim MyTitleRect As Rectangle
        Dim MyTextRect As RectangleF
        Dim TextSize As SizeF
        Dim TextHeight As Integer
        Dim TargetColorSettings As BoxSettingsTraits
        Dim TargetLoadout As LoadOut
        Dim MyBodyImage As Drawing.Bitmap
        Dim BodyImageRect As Rectangle
        Dim TempPoint As Point
        Dim ProtectionMessage As String
        Dim TargetSize As Size
        Dim ProtectionMessageImage As Bitmap
        Dim BodyImageIsOwned As Boolean

        'Settings
        TargetStringFormat = New StringFormat
        TargetStringFormat.Alignment = StringAlignment.Near
        TargetStringFormat.LineAlignment = StringAlignment.Center
        TargetStringFormat.FormatFlags = StringFormatFlags.MeasureTrailingSpaces
        TextPen = Pens.Black
        TextBrush = Brushes.Black
        TextBackBrush = Brushes.Black
        TextHeight = 16
        TargetColorSettings = Settings.ColorSettings
        ' When no colours are given, the system trait colour set is used.
        ' DrawProtectionBodyLocationBox uses the same fallback.
        If TargetColorSettings Is Nothing Then TargetColorSettings = EngineConfig.SystemBoxColors.CharacterTraitColors(11)

        ImageScaleFactor = 1
        ' Without a character, the built-in body image is returned at its own size, with no
        ' scaling, boxes or message.
        MyBodyImage = NewBodyLocationsImage()
        TargetLoadout = New LoadOut
        If Settings.Character Is Nothing Then
            Return MyBodyImage
        End If
        ' A missing loadout is resolved and written back into Settings.LoadOut, so the caller's
        ' settings keep it for later calls.
        If Settings.LoadOut Is Nothing Then

            Dim UseLoadoutName As String

            UseLoadoutName = Settings.Character.CurrentLoadout
            ' A blank current loadout name means the unassigned items set.
            If UseLoadoutName = "" Then UseLoadoutName = AllUnassignedItemsText
            Settings.LoadOut = Settings.Character.LoadOuts(UseLoadoutName)

            ' If the lookup yields nothing, a loadout is built from the unassigned items that give
            ' protection. If that also yields nothing, the plain body image is returned.
            If Settings.LoadOut Is Nothing Then
                Settings.LoadOut = Settings.Character.LoadOuts.UnassignedItemsAsLoadoutWithProtection(Settings.Character)
            End If

            If Settings.LoadOut Is Nothing Then Return MyBodyImage

        End If

        ProtectionMessage = ""
        If Settings.IncludeStackingMessage Then
            If Settings.Character.Settings.AllowStackingDeflect Then ProtectionMessage &= "Deflect stacking is allowed. "
            If Settings.Character.Settings.AllowStackingFortify Then ProtectionMessage &= "Fortify stacking is allowed. "
            ' Trim drops the trailing space left by the last sentence.
            ProtectionMessage = ProtectionMessage.Trim
        End If

        'Do all the work within the selected loadout
        MyBodyImage.Dispose()
        BodyImageIsOwned = True
        TargetLoadout = Settings.LoadOut
        If Not TargetLoadout.BodyImage.Image Is Nothing Then
            Try
                ' A failure reading the embedded body image is reported, and the built-in image is
                ' used instead.
                MyBodyImage = TargetLoadout.BodyImage.Image
                BodyImageIsOwned = False
            Catch ex As Exception
                Notify("Bad Body Image embedded in character", Priority.Red)
                MyBodyImage = NewBodyLocationsImage()
            End Try
        Else
            MyBodyImage = NewBodyLocationsImage()
        End If
        ' A width of 0 means the body image's own width, and that value is written back into
        ' Settings.
        If Settings.DesiredWidthInPixels = 0 Then Settings.DesiredWidthInPixels = MyBodyImage.Width
        ' This is floating division. A body 200 px wide with 150 desired gives 0.75, so a 400 px
        ' height becomes 300.
        ImageScaleFactor = Settings.DesiredWidthInPixels / MyBodyImage.Width
        BodyImageRect = New Rectangle(New Point(0, 0), New Size(Settings.DesiredWidthInPixels, ImageScaleFactor * MyBodyImage.Height))
        TargetFont = Settings.TextFont

        TextHeight = 0
        If Not ProtectionMessage = "" Then
            ' The message is measured on a scratch bitmap with the body width as the wrap limit,
            ' so a long message takes several lines. The +1 px guards against rounding down.
            Dim TestBitmap As New Bitmap(BodyImageRect.Width, BodyImageRect.Height)
            Dim TestGraphics As Graphics = System.Drawing.Graphics.FromImage(TestBitmap)
            TextSize = TestGraphics.MeasureString(ProtectionMessage, TargetFont, BodyImageRect.Width, TargetStringFormat)
            TextHeight = Math.Round(TextSize.Height) + 1
            TestGraphics.Dispose()
            TestBitmap.Dispose()
        End If

        TempPoint = New Point(0, 0)
        ' The output is the scaled body plus a strip below it for the message. TextHeight stays 0
        ' when there is no message.
        TargetSize = New Size(BodyImageRect.Width, BodyImageRect.Height + TextHeight)
        MyTitleRect = New Rectangle(TempPoint, TargetSize)

        'Create a complete image with bodyparts and DR

        'Create the bitmap to be returned
        ProtectionMessageImage = New Bitmap(MyTitleRect.Width, MyTitleRect.Height)
        ' This graphics object is disposed at the end. The bitmap is returned and belongs to the
        ' caller.
        MyGraphics = System.Drawing.Graphics.FromImage(ProtectionMessageImage)

        ' The canvas is cleared first so transparent parts of the body image show the back colour.
        MyGraphics.Clear(TargetColorSettings.BackColor)
        MyGraphics.DrawImage(MyBodyImage, BodyImageRect)
        If BodyImageIsOwned Then MyBodyImage.Dispose()

        Dim i As Integer
        Dim myLocation As BodyItem
        ' Body is a one-based collection.
        For i = 1 To TargetLoadout.Body.Count
            myLocation = TargetLoadout.Body.Item(i)
            If myLocation.Display Then
                ' With DoNotShowDRZero, locations whose DR is empty or exactly "0" are skipped.
                ' Any other spelling of zero is still drawn.
                If Not Settings.DoNotShowDRZero OrElse (Settings.DoNotShowDRZero AndAlso Not myLocation.DR = "" AndAlso Not myLocation.DR = "0") Then
                    DrawProtectionBodyLocationBox(MyGraphics, ImageScaleFactor, Settings, myLocation)
                End If
            End If
        Next i

        'Draw the shield arcs
        If Settings.IncludeShieldArcs Then
            ' Arcs are drawn after the boxes so they lie on top.
            DrawProtectionShieldArcsInset(MyGraphics, TargetLoadout, BodyImageRect.Height, ImageScaleFactor, Settings)
        End If

        If Not ProtectionMessage = "" Then
            'Create the TitleRect
            TempPoint = New Point(MyTitleRect.Left, MyTitleRect.Bottom - TextHeight)
            ' The message fills the strip below the body and is centred.
            TargetSize = New Size(MyTitleRect.Width, TextHeight)
            MyTextRect = New RectangleF(TempPoint, TargetSize)

            'Draw the title
            TargetStringFormat.Alignment = StringAlignment.Center
            TextBrush = New SolidBrush(TargetColorSettings.TraitForeColor)
            MyGraphics.DrawString(ProtectionMessage, TargetFont, TextBrush, MyTextRect, TargetStringFormat)
        End If

        'Release the graphics object
        MyGraphics.Dispose()

        'Return the image
        Return ProtectionMessageImage

    End Function

    ''' <summary>
    ''' Calculates the rectangle of a protection location box at the given scale
    ''' </summary>
    ''' <param name="Settings"></param>
    ''' <returns></returns>
    ''' <remarks>Body must have zero padding and padding within manifest is not exceeded by any protection location.</remarks>
    Public Function GetProtectionBodyLocationBoxRect(ByVal g As System.Drawing.Graphics, ByVal ImageScaleFactor As Double, ByVal Settings As ProtectionBodyImageSettings, ByVal MyBodyPart As BodyItem) As Drawing.Rectangle

        Dim TargetStringFormat As StringFormat
        Dim TextHeight As Double
        Dim BoxHeight As Integer
        Dim MinContentBoxHeight As Integer
        Dim MinTitleBoxHeight As Integer
        Dim TargetFont As Font
        Dim PieceSize As Drawing.Size
        Dim DBBlockVisible As Boolean
        Dim TextSize As SizeF
        Dim TotalBlockCount As Integer
        Dim FullDRHeight As Integer
        Dim TainerRect As Drawing.Rectangle
        Dim PosX, PosY As Integer
        Dim PieceWidth As Integer
        Dim TextWidth As Integer

        'Make standard format
        TargetStringFormat = New StringFormat
        TargetStringFormat.Alignment = StringAlignment.Near
        TargetStringFormat.LineAlignment = StringAlignment.Center
        TargetStringFormat.FormatFlags = StringFormatFlags.MeasureTrailingSpaces

        'Define the height widths etc.
        MinTitleBoxHeight = 18
        MinContentBoxHeight = 16
        TotalBlockCount = 1
        FullDRHeight = 0

        'Decide if the DB block is visible
        DBBlockVisible = True
        If Settings.AlwaysShowDB = False Then
            If MyBodyPart.DB = "" OrElse MyBodyPart.DB = "0" Then
                DBBlockVisible = False
            End If
        End If

        'get height
        TargetFont = Settings.TextFont
        TextSize = g.MeasureString("X_", TargetFont, TextWidth, TargetStringFormat)
        TextHeight = TextSize.Height
        MinContentBoxHeight = TextHeight
        If MinContentBoxHeight < 16 Then MinContentBoxHeight = 16
        MinTitleBoxHeight = MinContentBoxHeight
        If MinTitleBoxHeight < 18 Then MinTitleBoxHeight = 18
        PieceSize = New Drawing.Size

        If DBBlockVisible Then TotalBlockCount = 2
        ' This follows the same sizing rules as DrawProtectionBodyLocationBox without its
        ' AllowGrowToFit pass, so the drawn box can differ in height when that setting is on. Keep
        ' the two in step. Example: 14.6 px text with DB shown gives 18 + 16 + 15 = 49.
        FullDRHeight = MinTitleBoxHeight + MinContentBoxHeight + CInt((TotalBlockCount - 1) * TextHeight)
        ' The default width is 75 px scaled. For example, a factor of 0.5 gives 37.5, and
        ' Math.Round rounds half to even, giving 38.
        PieceSize = New Drawing.Size(Math.Round(75 * ImageScaleFactor), FullDRHeight)

        'Get staring x,y from saved settings
        PosX = Math.Round(MyBodyPart.PosX * ImageScaleFactor)
        PosY = Math.Round(MyBodyPart.PosY * ImageScaleFactor)
        PieceWidth = 0

        ' A saved size replaces the default only when its width and height are both nonzero.
        If MyBodyPart.Width <> 0 AndAlso MyBodyPart.Height <> 0 Then
            'load size from saved settings
            PieceSize = New Drawing.Size(MyBodyPart.Width * ImageScaleFactor, MyBodyPart.Height * ImageScaleFactor)
        End If

        TextWidth = PieceSize.Width
        ' Only the height is raised to the minimum. The saved width is kept as it is.
        BoxHeight = (PieceSize.Height)

        'The saved size may be smaller than the required minimum, so stretch the box in this case
        If BoxHeight < FullDRHeight Then

            'The box is no smaller any longer than the required minimum size
            BoxHeight = FullDRHeight
            PieceSize.Height = BoxHeight

        End If

        'Create the box for the pice and DB
        TainerRect = New Rectangle(PosX, PosY, TextWidth, BoxHeight)

        Return TainerRect

    End Function

    ''' <summary>
    ''' Renders a location rect and detailed DB/DR onto a graphics object
    ''' </summary>
    ''' <param name="g">The graphics object to render to</param>
    ''' <param name="ImageScaleFactor">Desired size multiplier</param>
    ''' <param name="Settings">Repeating block settings</param>
    ''' <param name="MyBodyPart">Bodypart to use</param>
    ''' <remarks></remarks>
    Private Sub DrawProtectionBodyLocationBox(ByVal g As System.Drawing.Graphics, ByVal ImageScaleFactor As Double, ByVal Settings As ProtectionBodyImageSettings, ByVal MyBodyPart As BodyItem)

        Dim TextWidth As Integer
        Dim DBBlockHeight As Integer
        Dim DRBlockHeight As Integer
        Dim LocationBitmap As Drawing.Bitmap
        Dim PieceHeight As Integer
        Dim PosX, PosY As Integer
        Dim PieceSize As Drawing.Size
        Dim BackColorBrush As Brush
        Dim LineColorPen As Pen
        Dim BackBrush As Brush
        Dim SquarePen As Pen
        Dim TargetBlockPosition As Integer
        Dim TextBrush As Brush
        Dim HeaderStringFormat, WordbreakStringFormat As StringFormat
        Dim NotificationBrush As System.Drawing.SolidBrush
        Dim NotificationTextBrush As System.Drawing.SolidBrush
        Dim EllipsisWidth As Integer
        Dim TargetFont As Font
        Dim DiffHeight As Integer
        Dim IsStacked As Boolean
        Dim LocationBox As System.Drawing.RectangleF
        Dim BlockHeight As Integer
        Dim TextSize As SizeF
        Dim BoxHeight As Integer
        Dim MinContentBoxHeight As Integer
        Dim TotalBlockCount As Integer
        Dim MinTitleBoxHeight As Integer
        Dim TargetColorSettings As BoxSettingsTraits
        Dim TempString As String
        Dim TargetPoint As Drawing.Point
        Dim DifferenceCalculatedForm As Integer
        Dim DBBlockVisible As Boolean
        Dim FontExtendsBeyondContainingPanel As Boolean
        Dim BlockExtendsBeyondContainingPanel As Boolean
        Dim LayersBrush As System.Drawing.SolidBrush
        Dim AnonRect As System.Drawing.RectangleF
        Dim TextHeight As Double
        Dim TargetSize As Size
        Dim PieceWidth As Integer
        Dim LayersText As String
        Dim HasUnstackedItems As Boolean
        Dim IsStackedRemovables As Boolean
        Dim att As Drawing.Imaging.ImageAttributes
        Dim LayersMessageLeftBound As Integer
        Dim LayersTextWidth As Integer
        Dim OwnedGdiObjects As New List(Of IDisposable)

        'Make stringformat objects for drawing
        HeaderStringFormat = New StringFormat
        WordbreakStringFormat = New StringFormat
        HeaderStringFormat.Alignment = StringAlignment.Near
        HeaderStringFormat.LineAlignment = StringAlignment.Center
        HeaderStringFormat.FormatFlags = StringFormatFlags.MeasureTrailingSpaces
        WordbreakStringFormat.Alignment = StringAlignment.Near
        WordbreakStringFormat.LineAlignment = StringAlignment.Near
        WordbreakStringFormat.FormatFlags = StringFormatFlags.NoWrap

        'Sets the brush and pen for the individual block
        SquarePen = Pens.Black
        BackBrush = Brushes.Black
        TextBrush = Brushes.Black
        LocationBitmap = Nothing

        'Make the brushes for background
        LineColorPen = Pens.Black
        BackColorBrush = Brushes.Black
        PieceWidth = 0

        'Define the height widths etc.
        MinTitleBoxHeight = 18
        BlockHeight = 16
        MinContentBoxHeight = 16
        TotalBlockCount = 1
        BoxHeight = 0
        AnonRect = New RectangleF(0, 0, 0, 0)
        HasUnstackedItems = False
        LayersBrush = KeepForDisposal(OwnedGdiObjects, New SolidBrush(Color.Red))
        NotificationBrush = KeepForDisposal(OwnedGdiObjects, New SolidBrush(Color.Gray))
        NotificationTextBrush = KeepForDisposal(OwnedGdiObjects, New SolidBrush(Color.White))
        IsStacked = False

        'Decide on some settings
        TargetColorSettings = Settings.ColorSettings
        If TargetColorSettings Is Nothing Then
            TargetColorSettings = EngineConfig.SystemBoxColors.CharacterTraitColors(11)
        End If
        TargetFont = Settings.TextFont
        IsStackedRemovables = False
        If MyBodyPart.Layers > 1 Then IsStackedRemovables = True

        'Decide if the DB block is visible
        DBBlockVisible = True
        If Settings.AlwaysShowDB = False Then
            If MyBodyPart.DB = "" OrElse MyBodyPart.DB = "0" Then
                DBBlockVisible = False
            End If
        End If

        'Contains a deflect or fortify item
        If (MyBodyPart.ThereAreUnstackedDeflectItems AndAlso DBBlockVisible) OrElse MyBodyPart.ThereAreUnstackedFortifyItems Then
            ' Deflect items are marked inside the DB block, so they need the indicator column only
            ' when that block is shown. Fortify items are marked in the DR block, which is always
            ' drawn.
            HasUnstackedItems = True
        End If

        'get height
        TextSize = g.MeasureString("(X_)", TargetFont, TextWidth, HeaderStringFormat)
        TextHeight = TextSize.Height
        MinContentBoxHeight = TextHeight
        ' The minimum content height is the measured line height but at least 16 px. The title is
        ' at least that and at least 18 px.
        If MinContentBoxHeight < 16 Then MinContentBoxHeight = 16
        MinTitleBoxHeight = MinContentBoxHeight
        If MinTitleBoxHeight < 18 Then MinTitleBoxHeight = 18
        PieceSize = New Drawing.Size

        If DBBlockVisible Then TotalBlockCount = 2
        ' BoxHeight is the minimum box: title, one content line, and one more text line when the
        ' DB block is shown. Example: 14.6 px text with DB shown gives 18 + 16 + 15 = 49.
        BoxHeight = MinTitleBoxHeight + MinContentBoxHeight + CInt((TotalBlockCount - 1) * TextHeight)
        ' The default width is 75 px scaled. A saved size replaces it only when its width and
        ' height are both nonzero.
        PieceSize = New Drawing.Size(75 * ImageScaleFactor, BoxHeight)

        'Decide if we will use the default height/width or the saved setting height/width
        If MyBodyPart.Width <> 0 AndAlso MyBodyPart.Height <> 0 Then
            'load size from saved settings
            PieceSize = New Drawing.Size(MyBodyPart.Width * ImageScaleFactor, MyBodyPart.Height * ImageScaleFactor)
        End If

        TextWidth = PieceSize.Width
        PieceWidth = TextWidth

        'Ready the block to be drawn 
        DiffHeight = 0
        PosX = MyBodyPart.PosX * ImageScaleFactor
        PosY = MyBodyPart.PosY * ImageScaleFactor
        PieceHeight = PieceSize.Height

        ' With AllowGrowToFit the saved height is dropped and the height is rebuilt from the
        ' measured text: title, DR block, optional DB block and 2 px of padding, never below
        ' BoxHeight. Example: title 18, DR measured as 32, DB 16 gives 18 + 32 + 16 + 2 = 68.
        If Settings.AllowGrowToFit Then

            'Recalculate the box height depending on total height required
            PieceHeight = MinTitleBoxHeight
            If HasUnstackedItems Then
                ' Text is measured against the width left beside the 17 px indicator column that
                ' is drawn later.
                TextWidth = TextWidth - 17
            End If

            TempString = MyBodyPart.DR
            TextSize = g.MeasureString(TempString, TargetFont, TextWidth, HeaderStringFormat)
            BlockHeight = Math.Round(TextSize.Height) + 1
            If BlockHeight < MinContentBoxHeight Then BlockHeight = MinContentBoxHeight
            PieceHeight = PieceHeight + BlockHeight

            If DBBlockVisible Then
                TempString = "DB: " & MyBodyPart.DB
                TextSize = g.MeasureString(TempString, TargetFont, TextWidth, HeaderStringFormat)
                BlockHeight = Math.Round(TextSize.Height) + 1
                If BlockHeight < MinContentBoxHeight Then BlockHeight = MinContentBoxHeight
                PieceHeight = PieceHeight + BlockHeight
            End If
            PieceHeight = PieceHeight + 2 'Inside footprint padding
            ' This restores the full width, so the glow and later steps do not use the width
            ' narrowed for measuring.
            TextWidth = PieceWidth
        End If

        'Make sure the panel is at least as large as the minimum size
        If PieceHeight < BoxHeight Then PieceHeight = BoxHeight
        PieceSize.Height = PieceHeight

        'Draw the glow if this is desired on the bodypart
        If MyBodyPart.Glow Then

            ' The glow rectangle extends GlowBorderExtension past every side of the box. It is
            ' painted before the box fill, so only the part around the box stays visible.
            Dim MyPath As System.Drawing.Drawing2D.GraphicsPath
            Dim MainRectangle As Drawing.Rectangle
            Dim TargetColor As Drawing.Color
            Dim myPathGradientBrush As System.Drawing.Drawing2D.PathGradientBrush
            ' Define a rectangle to hold the gradient, extended by the glow border
            MainRectangle = New Rectangle(PosX - MyBodyPart.GlowBorderExtension, PosY - MyBodyPart.GlowBorderExtension, TextWidth + (MyBodyPart.GlowBorderExtension * 2 + 1), PieceHeight + (MyBodyPart.GlowBorderExtension * 2 + 1))
            MyPath = New System.Drawing.Drawing2D.GraphicsPath
            MyPath.AddRectangle(MainRectangle)
            myPathGradientBrush = New System.Drawing.Drawing2D.PathGradientBrush(MyPath)

            ' Set the color at the center of the path to the opaque glow color.
            TargetColor = MyBodyPart.GlowBorderColor
            ' The center is fully opaque, and the edges fade to GlowBorderMaxTransparency, which
            ' is used as the alpha value.
            myPathGradientBrush.CenterColor = System.Drawing.Color.FromArgb(255, TargetColor.R, TargetColor.G, TargetColor.B)

            ' Set the color along the entire boundary of the path to the glow color at its maximum transparency.
            Dim colors() As System.Drawing.Color = {System.Drawing.Color.FromArgb(MyBodyPart.GlowBorderMaxTransparency, TargetColor.R, TargetColor.G, TargetColor.B)}
            myPathGradientBrush.SurroundColors = colors

            'Fill the rectangle
            g.FillRectangle(myPathGradientBrush, MainRectangle)
            myPathGradientBrush.Dispose()
            MyPath.Dispose()
        End If

        BackColorBrush = KeepForDisposal(OwnedGdiObjects, New System.Drawing.SolidBrush(TargetColorSettings.BackColor))
        LineColorPen = KeepForDisposal(OwnedGdiObjects, New Pen(TargetColorSettings.BorderColor))
        ' Multiple layers get a red outer border when AllowRedForLayersIssues is set. That border
        ' is drawn last and is not inset, so it reaches one pixel beyond the fill on the right and
        ' bottom.
        If MyBodyPart.Layers > 1 AndAlso Settings.AllowRedForLayersIssues Then LineColorPen = KeepForDisposal(OwnedGdiObjects, New Pen(Color.Red))
        If IsStacked Then LineColorPen = KeepForDisposal(OwnedGdiObjects, New Pen(Color.Gold))

        'Draw the fillrect and square
        g.FillRectangle(BackColorBrush, PosX, PosY, PieceSize.Width, PieceSize.Height)

        'Compensate textwidth for the mini layers indicator
        If IsStackedRemovables Then
            ' This reserves 18 px for the 16 px layers icon plus a pixel either side, so the name
            ' and the layers count stop left of it.
            TextWidth = TextWidth - 18
        End If

        'Decide on their text
        LayersText = ""
        If IsStackedRemovables Then LayersText = "(" & MyBodyPart.Layers & ")"

        'Start setting up the DR title block
        TempString = MyBodyPart.Name
        BlockHeight = MinTitleBoxHeight
        ' A title colour that is empty or Transparent counts as unset, and the matching header
        ' colour is used instead. The border and fore colours below follow the same rule.
        If TargetColorSettings.TitleBackColor = Nothing OrElse TargetColorSettings.TitleBackColor = Color.Transparent Then
            'No title backback color specified
            BackBrush = KeepForDisposal(OwnedGdiObjects, New System.Drawing.SolidBrush(TargetColorSettings.HeaderBackColor))
        Else
            'Title backcolor was specified
            BackBrush = KeepForDisposal(OwnedGdiObjects, New System.Drawing.SolidBrush(TargetColorSettings.TitleBackColor))
        End If
        If TargetColorSettings.TitleBorderColor = Nothing OrElse TargetColorSettings.TitleBorderColor = Color.Transparent Then
            'No title bordercolor was specified
            SquarePen = KeepForDisposal(OwnedGdiObjects, New System.Drawing.Pen(TargetColorSettings.HeaderBorderColor))
        Else
            'Title bordercolor was specified
            SquarePen = KeepForDisposal(OwnedGdiObjects, New System.Drawing.Pen(TargetColorSettings.TitleBorderColor))
        End If
        If TargetColorSettings.TitleForeColor = Nothing OrElse TargetColorSettings.TitleForeColor = Color.Transparent Then
            'No title forecolor was specified
            TextBrush = KeepForDisposal(OwnedGdiObjects, New System.Drawing.SolidBrush(TargetColorSettings.HeaderForeColor))
        Else
            'Title forecolor was specified
            TextBrush = KeepForDisposal(OwnedGdiObjects, New System.Drawing.SolidBrush(TargetColorSettings.TitleForeColor))

        End If

        ' The layers icon background follows the title background unless the red layers warning
        ' replaces both.
        LayersBrush = BackBrush
        If MyBodyPart.Layers > 1 AndAlso Settings.AllowRedForLayersIssues Then
            'Make the color red because we have multiple layers of armor
            SquarePen = KeepForDisposal(OwnedGdiObjects, New System.Drawing.Pen(Color.Red))
            BackBrush = KeepForDisposal(OwnedGdiObjects, New System.Drawing.SolidBrush(Color.Red))
            TextBrush = KeepForDisposal(OwnedGdiObjects, New System.Drawing.SolidBrush(Color.White))
            LayersBrush = KeepForDisposal(OwnedGdiObjects, New System.Drawing.SolidBrush(Color.Red))
        End If
        TargetPoint = New Point(PosX, PosY + DiffHeight)
        TargetSize = New Size(PieceWidth, BlockHeight)
        LocationBox = New RectangleF(TargetPoint, TargetSize)
        g.FillRectangle(BackBrush, LocationBox)
        g.DrawRectangle(SquarePen, PosX, PosY + DiffHeight, TargetSize.Width, TargetSize.Height)
        g.DrawString(TempString, TargetFont, TextBrush, LocationBox, HeaderStringFormat)

        'We need to draw the LAYER/uniform indicator in the same block
        If IsStackedRemovables Then
            att = New System.Drawing.Imaging.ImageAttributes
            ' White pixels of the 16 px icons are keyed out so the filled background shows
            ' through.
            att.SetColorKey(Color.White, Color.White)
            TargetPoint = New Point(PosX + TextWidth + 1, PosY + DiffHeight + 1)
            TargetSize = New Size(16, BlockHeight - 2) 'We have a 1 px border all the way around it and when moving from top to baseline
            LocationBox = New RectangleF(TargetPoint, TargetSize)
            g.FillRectangle(LayersBrush, LocationBox)
            TargetPoint = New Point(PosX + TextWidth + 1, PosY + DiffHeight + ((BlockHeight - 16) \ 2))
            LocationBitmap = My.Resources.alpha_16_layers
            g.DrawImage(LocationBitmap, New Rectangle(TargetPoint.X, TargetPoint.Y, 16, 16), 0, 0, LocationBitmap.Width, LocationBitmap.Height, GraphicsUnit.Pixel, att)
            LocationBitmap.Dispose()
            att.Dispose()

            'Offset the text when drawing it horizontally
            TextSize = g.MeasureString(LayersText, TargetFont, TextWidth, HeaderStringFormat)
            LayersTextWidth = Math.Round(TextSize.Width)
            ' The count is right-aligned against the icon: its left edge is the narrowed text
            ' width minus the measured count width.
            LayersMessageLeftBound = PosX + TextWidth - LayersTextWidth
            TargetPoint = New Point(LayersMessageLeftBound, PosY + DiffHeight + 1)
            TargetSize = New Size(LayersTextWidth, BlockHeight - 2)
            LocationBox = New RectangleF(TargetPoint, TargetSize)
            ' The count is drawn over the title, so its area is filled first to hide any part of
            ' the name that runs underneath.
            g.FillRectangle(BackBrush, LocationBox)
            TargetPoint = New Point(LayersMessageLeftBound, PosY + DiffHeight)
            TargetSize = New Size(LayersTextWidth + 1, BlockHeight)
            LocationBox = New RectangleF(TargetPoint, TargetSize)
            g.DrawString(LayersText, TargetFont, TextBrush, LocationBox, HeaderStringFormat)
        End If

        ''''''''''''''''''''''''''''''''''''''''''''''
        'Handle the DR contents
        ''''''''''''''''''''''''''''''''''''''''''''''
        TextWidth = PieceSize.Width
        DiffHeight = DiffHeight + BlockHeight

        'Make room for the unstacked item indicators
        If HasUnstackedItems Then

            'Shrink the available space to draw the text
            TextWidth = TextWidth - 17

            'Decide on the background color of the indicator column
            If Settings.AllowRedForStackingIssues Then
                ' The fortify and deflect markers are filled with this brush. Both are drawn only
                ' when HasUnstackedItems is set, so this branch always runs before them.
                LayersBrush = Brushes.MistyRose
            Else
                LayersBrush = KeepForDisposal(OwnedGdiObjects, New System.Drawing.SolidBrush(TargetColorSettings.AltTraitBackColor))
            End If
            ' The column starts 17 px from the right edge but is 18 px wide, so it also covers the
            ' pixel where the outer border is drawn afterwards.
            AnonRect = New RectangleF(PosX + TextWidth, PosY + DiffHeight, 18, PieceHeight - DiffHeight)
            g.FillRectangle(LayersBrush, AnonRect)
        End If

        'Reset some variables
        BlockExtendsBeyondContainingPanel = False
        FontExtendsBeyondContainingPanel = False
        DifferenceCalculatedForm = 0
        ' This is the height left below the title for the DR and DB blocks.
        TargetBlockPosition = PieceHeight - DiffHeight

        'Set the DB block height if it is visible
        If DBBlockVisible Then
            'Add conditional DB block height
            TempString = "DB: " & MyBodyPart.DB
            TextSize = g.MeasureString(TempString, TargetFont, TextWidth, HeaderStringFormat)
            DBBlockHeight = Math.Round(TextSize.Height) + 1
            If DBBlockHeight < MinContentBoxHeight Then DBBlockHeight = MinContentBoxHeight
            ' One pixel of the free height is kept for the separator line above the DB block.
            TargetBlockPosition = TargetBlockPosition - 1
        Else
            DBBlockHeight = 0
        End If

        'Get the min height of the DR block
        TempString = MyBodyPart.DR
        TextSize = g.MeasureString(TempString, TargetFont, TextWidth, HeaderStringFormat)
        DRBlockHeight = Math.Round(TextSize.Height) + 1
        ' If the DR and DB blocks together overflow the space below the title, the DB block is cut
        ' to the minimum first and marked for an ellipsis. Example: with 40 px free, DB 24, DR 20
        ' and minimum 16, the DB becomes 16 and 8 px are freed. Then 16 + 20 fits, so the DR keeps
        ' its 20.
        If DRBlockHeight < MinContentBoxHeight Then DRBlockHeight = MinContentBoxHeight

        'Make the blocks smaller if they are taller than the available space
        If (DBBlockHeight + DRBlockHeight) > TargetBlockPosition Then
            'The block is too big, try to squeeze it
            If DBBlockHeight > MinContentBoxHeight Then
                'We can squeeze by compressing the DB block
                DifferenceCalculatedForm = DBBlockHeight - MinContentBoxHeight
                DBBlockHeight = MinContentBoxHeight
                FontExtendsBeyondContainingPanel = True
            End If
            If (DBBlockHeight + DRBlockHeight) >= TargetBlockPosition Then
                'Give the DR block the space taken from the DB block
                DRBlockHeight = DRBlockHeight + DifferenceCalculatedForm
                ' Only when the DR block still does not fit is it cut to the space left. It is
                ' then measured again with LineLimit, so its height covers whole lines only, and
                ' it gets an ellipsis.
                If (DBBlockHeight + DRBlockHeight) >= TargetBlockPosition Then
                    'Make the DR block smaller
                    DRBlockHeight = TargetBlockPosition - DBBlockHeight

                    'Set the formatting to clipped text
                    HeaderStringFormat.FormatFlags = StringFormatFlags.LineLimit
                    TargetSize = New Drawing.Size(TextWidth, DRBlockHeight)
                    TextSize = g.MeasureString(TempString, TargetFont, TargetSize, HeaderStringFormat)
                    DRBlockHeight = Math.Round(TextSize.Height) + 1
                    BlockExtendsBeyondContainingPanel = True

                    ' HeaderStringFormat is shared by every later DrawString in this method, so
                    ' the flags are put back after the clipped measurement.
                    HeaderStringFormat.FormatFlags = StringFormatFlags.MeasureTrailingSpaces
                End If
            End If
        End If

        'Set the block name
        TempString = MyBodyPart.DR

        'We will always have at least one block present which is our DR block (and not the DB)
        BlockHeight = DRBlockHeight
        If BlockExtendsBeyondContainingPanel Then
            HeaderStringFormat.FormatFlags = StringFormatFlags.LineLimit
        Else
            HeaderStringFormat.FormatFlags = StringFormatFlags.MeasureTrailingSpaces
        End If

        'Draw the DR line
        BackBrush = KeepForDisposal(OwnedGdiObjects, New System.Drawing.SolidBrush(TargetColorSettings.TraitBackColor))
        SquarePen = KeepForDisposal(OwnedGdiObjects, New System.Drawing.Pen(TargetColorSettings.TraitBorderColor))
        TextBrush = KeepForDisposal(OwnedGdiObjects, New System.Drawing.SolidBrush(TargetColorSettings.TraitForeColor))
        TargetPoint = New Point(PosX, PosY + DiffHeight)
        TargetSize = New Size(TextWidth, BlockHeight)
        LocationBox = New RectangleF(TargetPoint, TargetSize)
        g.FillRectangle(BackBrush, LocationBox)
        ' The border is inset by the pen width because DrawRectangle covers one pixel more than
        ' the given width and height, and the inset keeps it inside the filled block.
        g.DrawRectangle(SquarePen, PosX, PosY + DiffHeight, TargetSize.Width - SquarePen.Width, TargetSize.Height - SquarePen.Width)
        g.DrawString(TempString, TargetFont, TextBrush, LocationBox, HeaderStringFormat)

        'At this point we may have to add ellipses if the DR was clipped.
        If BlockExtendsBeyondContainingPanel Then
            'Text was clipped at rendering
            TextSize = g.MeasureString("...", TargetFont, TextWidth, WordbreakStringFormat)
            EllipsisWidth = Math.Round(TextSize.Width) + 1
            ' The ellipsis sits in the bottom-right corner of the clipped block and is one minimum
            ' line high. By default it is gray with white text, or it uses the block's own colours
            ' when NoSpecialEllipses is set.
            TargetPoint = New Point(PosX + TextWidth - EllipsisWidth, PosY + DiffHeight + BlockHeight - MinContentBoxHeight)
            TargetSize = New Size(EllipsisWidth, MinContentBoxHeight)
            LocationBox = New RectangleF(TargetPoint, TargetSize)
            If Settings.NoSpecialEllipses Then
                NotificationBrush = BackBrush
                NotificationTextBrush = TextBrush
            End If
            g.FillRectangle(NotificationBrush, LocationBox)
            g.DrawString("...", TargetFont, NotificationTextBrush, LocationBox, WordbreakStringFormat)
        End If

        'Mark unstacked fortify items
        If MyBodyPart.ThereAreUnstackedFortifyItems Then
            att = New Drawing.Imaging.ImageAttributes
            att.SetColorKey(Color.White, Color.White)
            ' The marker is vertically centered in the block using integer division. For example,
            ' a 21 px block puts the 16 px icon 2 px down.
            TargetPoint = New Point(PosX + TextWidth, PosY + DiffHeight + ((BlockHeight - 16) \ 2))
            TargetSize = New Size(16, 16)
            LocationBox = New RectangleF(TargetPoint, TargetSize)
            g.FillRectangle(LayersBrush, LocationBox)
            LocationBitmap = My.Resources.alpha_16_physical
            g.DrawImage(LocationBitmap, New Rectangle(TargetPoint.X, TargetPoint.Y, 16, 16), 0, 0, LocationBitmap.Width, LocationBitmap.Height, GraphicsUnit.Pixel, att)
            LocationBitmap.Dispose()
            att.Dispose()

        End If

        DiffHeight = DiffHeight + BlockHeight

        ''''''''''''''''''''''''''''''''''''''''''''''
        'Handle DB
        ''''''''''''''''''''''''''''''''''''''''''''''
        If DBBlockVisible Then

            'Define the height widths etc.
            TempString = "DB: " & MyBodyPart.DB
            ' The DB block is anchored to the bottom of the box, not placed directly under the DR
            ' block, so any spare height stays between the two. The extra 1 px is for the
            ' separator line drawn just above it.
            BlockHeight = DBBlockHeight

            'Set the DB block position
            DiffHeight = PieceHeight - BlockHeight - 1
            If FontExtendsBeyondContainingPanel Then
                HeaderStringFormat.FormatFlags = StringFormatFlags.LineLimit
            Else
                HeaderStringFormat.FormatFlags = StringFormatFlags.MeasureTrailingSpaces
            End If

            'Draw the DB line
            SquarePen = KeepForDisposal(OwnedGdiObjects, New System.Drawing.Pen(TargetColorSettings.BorderColor))
            g.DrawLine(SquarePen, PosX, PosY + DiffHeight, PosX + PieceSize.Width, PosY + DiffHeight)
            DiffHeight = DiffHeight + 1
            BackBrush = KeepForDisposal(OwnedGdiObjects, New System.Drawing.SolidBrush(TargetColorSettings.AltTraitBackColor))
            SquarePen = KeepForDisposal(OwnedGdiObjects, New System.Drawing.Pen(TargetColorSettings.AltTraitBorderColor))
            TextBrush = KeepForDisposal(OwnedGdiObjects, New System.Drawing.SolidBrush(TargetColorSettings.AltTraitForeColor))
            TargetPoint = New Point(PosX, PosY + DiffHeight)
            TargetSize = New Size(TextWidth, BlockHeight)
            LocationBox = New RectangleF(TargetPoint, TargetSize)
            g.FillRectangle(BackBrush, LocationBox)
            g.DrawRectangle(SquarePen, PosX, PosY + DiffHeight, TargetSize.Width - SquarePen.Width, TargetSize.Height - SquarePen.Width)
            g.DrawString(TempString, TargetFont, TextBrush, LocationBox, HeaderStringFormat)

            'At this point we may have to add ellipses if the text was clipped.
            If FontExtendsBeyondContainingPanel Then
                TextSize = g.MeasureString("...", TargetFont, TextWidth, WordbreakStringFormat)
                EllipsisWidth = Math.Round(TextSize.Width) + 1
                TargetPoint = New Point(PosX + TextWidth - EllipsisWidth, PosY + DiffHeight + BlockHeight - MinContentBoxHeight)
                TargetSize = New Size(EllipsisWidth, MinContentBoxHeight)
                LocationBox = New RectangleF(TargetPoint, TargetSize)
                If Settings.NoSpecialEllipses Then
                    NotificationBrush = BackBrush
                    NotificationTextBrush = TextBrush
                End If
                g.FillRectangle(NotificationBrush, LocationBox)
                g.DrawString("...", TargetFont, NotificationTextBrush, LocationBox, WordbreakStringFormat)
            End If

            'Mark unstacked deflect items
            If MyBodyPart.ThereAreUnstackedDeflectItems Then
                att = New Drawing.Imaging.ImageAttributes
                att.SetColorKey(Color.White, Color.White)
                TargetPoint = New Point(PosX + TextWidth, PosY + DiffHeight + ((BlockHeight - 16) \ 2))
                TargetSize = New Size(16, 16)
                LocationBox = New RectangleF(TargetPoint, TargetSize)
                g.FillRectangle(LayersBrush, LocationBox)

                LocationBitmap = My.Resources.alpha_16_deflect
                g.DrawImage(LocationBitmap, New Rectangle(TargetPoint.X, TargetPoint.Y, 16, 16), 0, 0, LocationBitmap.Width, LocationBitmap.Height, GraphicsUnit.Pixel, att)
                LocationBitmap.Dispose()
                att.Dispose()
            End If

            DiffHeight = DiffHeight + BlockHeight

        End If

        'Draw the outer border
        g.DrawRectangle(LineColorPen, PosX, PosY, PieceSize.Width, PieceSize.Height)

        For Each OwnedObject As IDisposable In OwnedGdiObjects
            OwnedObject.Dispose()
        Next

    End Sub

End Module
