''' <summary>
''' A user control that wraps the owner-drawn combo box cmbColors so the user can pick one of a
''' fixed list of named System.Drawing colors, each drawn as a swatch beside its name. The
''' constructor fills MyColors and then loads those entries into the combo, selecting the entry
''' whose name matches the current MyColor. Setting the Color property maps a Color to a list entry
''' and selects it with the Loading flag raised, so ColorChanged fires only for selections that come
''' from the combo itself. Three resize handlers keep the control's height equal to the combo's
''' height.
''' </summary>
Public Class MiserColorPickerDropDown

    ''' <summary>
    ''' Pairs a display name with a Color. The only constructor sets both, so the "It's Pink" and
    ''' Pink defaults are always overwritten before any instance is used.
    ''' </summary>
    Private Class clsColorRef
        Private _Name As String = "It's Pink"
        Public Property Name() As String
            Get
                Return _Name
            End Get
            Set(ByVal value As String)
                _Name = value
            End Set
        End Property

        Private _Color As Color = System.Drawing.Color.Pink
        Public Property Color() As Color
            Get
                Return _Color
            End Get
            Set(ByVal value As Color)
                _Color = value
            End Set
        End Property

        Sub New(ByVal NewName As String, ByVal NewColor As Color)
            Name = NewName
            Color = NewColor
        End Sub

        ''' <summary>
        ''' Returning Name gives the combo a readable text for each item; the owner-draw code reads
        ''' Name directly.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class

    ''' <summary>
    ''' ColorChanged is raised only from the combo's SelectedIndexChanged handler while Loading is
    ''' False; setting the Color property never raises it.
    ''' </summary>
    Public Delegate Sub ColorChangedEventHandler(ByVal NewColor As Color)
    Public Event ColorChanged As ColorChangedEventHandler
    ''' <summary>
    ''' True while code changes the combo's selection, so SelectedIndexChanged ignores those changes
    ''' instead of overwriting MyColor and raising ColorChanged.
    ''' </summary>
    Private Loading As Boolean = False

    ''' <summary>
    ''' Holds clsColorRef entries in the order CreateColorsList adds them; that order is the combo's
    ''' item order and breaks ties in the lookups.
    ''' </summary>
    Private MyColors As New Collection

    ''' <summary>
    ''' The starting value is a separate Black instance, not the one held in MyColors. BuildCombo
    ''' matches entries by name, so the listed Black entry, at index 7, is selected at startup.
    ''' </summary>
    Private MyColor As New clsColorRef("Black", Color.Black)

    ''' <summary>
    ''' Reads the current entry's color. A color that has no listed match is replaced by a new Black
    ''' entry, so the getter then returns Black instead of the value that was assigned.
    ''' </summary>
    Public Property Color() As Color
        Get
            Return MyColor.Color
        End Get
        Set(ByVal value As Color)
            MyColor = GetclsColorRefFromColor(value)
            UpdateCombo()
        End Set
    End Property

    ''' <summary>
    ''' Sets the control's client height to the combo's height and keeps its width, so no empty
    ''' strip shows below the combo when the font changes its height.
    ''' </summary>
    Private Sub cmbColors_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbColors.FontChanged
        Me.ClientSize = New Size(Me.Width, cmbColors.Height)
    End Sub

    Private Sub cmbColors_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbColors.SizeChanged
        Me.ClientSize = New Size(Me.Width, cmbColors.Height)
    End Sub

    ''' <summary>
    ''' Resizing the control snaps its height back to the combo's height. The nested SizeChanged
    ''' this causes finds the height already equal, so the resizing stops there.
    ''' </summary>
    Private Sub usrColorPickerDropDown_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        Me.ClientSize = New Size(Me.Width, cmbColors.Height)
    End Sub

    Private Sub usrColorPickerDropDown_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
    End Sub

    ''' <summary>
    ''' Runs for user selections and for code-driven ones, which the Loading check filters out. The
    ''' selected item is the instance held in MyColors, so MyColor then refers to a list entry.
    ''' </summary>
    Private Sub cmbColors_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbColors.SelectedIndexChanged

        If Loading Then
            Exit Sub
        End If

        MyColor = cmbColors.SelectedItem

        RaiseEvent ColorChanged(MyColor.Color)

    End Sub

    ''' <summary>
    ''' Draws one combo item: the standard background, the entry's name starting 24 pixels in, a
    ''' 20-pixel color swatch at the left edge, and the focus rectangle.
    ''' </summary>
    Private Sub cmbColors_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles cmbColors.DrawItem
        Dim x As Integer
        Dim y As Integer
        Dim width As Integer
        Dim height As Integer

        Dim strf As New StringFormat()
        Dim i As Bitmap = Nothing


        ' set geometry
        x = e.Bounds.Left
        y = e.Bounds.Top
        width = e.Bounds.Width
        height = e.Bounds.Height

        strf.Alignment = StringAlignment.Near
        strf.LineAlignment = StringAlignment.Center
        strf.FormatFlags = StringFormatFlags.NoWrap

        ' need this to avoid bad things happening at design time
        If e.Index < 0 Then Exit Sub

        Dim g As Graphics = e.Graphics

        Dim rectF As RectangleF
        Dim rect As Rectangle
        Dim point As Point
        Dim size As SizeF
        Dim itemText As String
        Dim mySolidBrush As Brush
        Dim myClr As clsColorRef
        Dim myPen As Pen
        Dim myFillBrush As Brush

        ' Paints the highlight background when the item is selected, so the text brush chosen
        ' below must contrast with it.
        e.DrawBackground()

        ' set coordinates for image
        point = New Point(0, y)
        size = New SizeF(width, height)

        ' A selected item uses the shared system highlight-text brush, which must not be disposed.
        ' Other items get a new brush in the item's fore color, and only that brush is disposed
        ' after the text is drawn.
        If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
            mySolidBrush = SystemBrushes.HighlightText
        Else
            mySolidBrush = New SolidBrush(e.ForeColor)
        End If

        myClr = cmbColors.Items(e.Index)

        ' The text is offset 24 pixels: 2 pixels of margin, the 20-pixel swatch, then a 2-pixel
        ' gap. NoWrap keeps a long name on one line.
        point = New Point(x + 24, y)

        size = New SizeF(width, height)
        rectF = New RectangleF(point, size)
        g.DrawString(myClr.Name, Me.Font, mySolidBrush, rectF, strf)
        If (e.State And DrawItemState.Selected) <> DrawItemState.Selected Then
            mySolidBrush.Dispose()
        End If

        myFillBrush = New SolidBrush(myClr.Color)
        myPen = New Pen(myFillBrush)


        point = New Point(x + 2, y)

        ' The height is one less than the bounds, so the swatch stays inside the item. For a
        ' 16-pixel item, the swatch is 20 by 15 at (x+2, y).
        rect = New Rectangle(point, New Size(20, height - 1))

        g.FillRectangle(myFillBrush, rect)
        ' These GDI objects are created on every draw, so each one is disposed here rather than
        ' left for finalization.
        myPen.Dispose()
        myFillBrush.Dispose()
        strf.Dispose()

        e.DrawFocusRectangle()
    End Sub

    ''' <summary>
    ''' InitializeComponent must run first to create cmbColors, and CreateColorsList must run before
    ''' BuildCombo, which loads the combo from MyColors.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        CreateColorsList()
        BuildCombo()

    End Sub

    ''' <summary>
    ''' Makes two passes. The first compares Color.ToString, which matches known colors by name:
    ''' Color.Red gives "Color [Red]" and finds the Red entry. The second compares ARGB values, so
    ''' Color.FromArgb(255, 0, 0) also finds Red. Colors that share an ARGB value resolve to the
    ''' first listed entry, so Cyan's value alone returns Aqua and Magenta's returns Fuchsia. The
    ''' loop variable is a local that hides the MyColor field, so the field does not change here. If
    ''' nothing matches, the function returns a new Black entry that is not part of the list.
    ''' </summary>
    Private Function GetclsColorRefFromColor(ByVal value As Color) As clsColorRef
        For Each MyColor As clsColorRef In MyColors
            If MyColor.Color.ToString = value.ToString Then
                Return MyColor
            End If
        Next
        For Each MyColor As clsColorRef In MyColors
            If MyColor.Color.ToArgb.ToString = value.ToArgb.ToString Then
                Return MyColor
            End If
        Next
        ' return black
        Return New clsColorRef("Black", Color.Black)
    End Function

    ''' <summary>
    ''' Compares names without regard to case and with their spaces, so "dark blue" finds "Dark
    ''' Blue" but "DarkBlue" finds nothing and returns a new Black entry.
    ''' </summary>
    Private Function GetclsColorRefFromName(ByVal value As String) As clsColorRef
        For Each MyColor As clsColorRef In MyColors
            If MyColor.Name.ToLower = value.ToLower Then
                Return MyColor
            End If
        Next
        ' return black
        Return New clsColorRef("Black", Color.Black)
    End Function

    ''' <summary>
    ''' Selects the current entry with Loading set, so the combo's change handler neither replaces
    ''' MyColor nor raises ColorChanged.
    ''' </summary>
    Private Sub UpdateCombo()
        Loading = True
        cmbColors.SelectedItem = MyColor
        Loading = False
    End Sub

    ''' <summary>
    ''' Clears and refills the combo from MyColors and selects the entry whose name exactly matches
    ''' the MyColor field. The local MyColor hides that field, so the field is reached as
    ''' Me.MyColor. If no name matches, idx stays 0 and the first entry, Alice Blue, is selected.
    ''' BeginUpdate and EndUpdate prevent a repaint on each Add. Setting SelectedIndex raises
    ''' SelectedIndexChanged, which Loading makes the handler ignore.
    ''' </summary>
    Private Sub BuildCombo()
        Loading = True
        Dim MyColor As clsColorRef
        Dim idx As Integer
        Dim NewIdx As Integer

        idx = 0
        cmbColors.BeginUpdate()
        cmbColors.Items.Clear()
        For Each MyColor In MyColors
            NewIdx = cmbColors.Items.Add(MyColor)
            If MyColor.Name = Me.MyColor.Name Then
                idx = NewIdx
            End If
        Next
        cmbColors.SelectedIndex = idx
        cmbColors.EndUpdate()
        Loading = False
    End Sub

    ''' <summary>
    ''' Appends the fixed palette in alphabetical order with spaced display names. The entries have
    ''' no keys, so calling this a second time would add every color again.
    ''' </summary>
    Private Sub CreateColorsList()
        MyColors.Add(New clsColorRef("Alice Blue", Color.AliceBlue))
        MyColors.Add(New clsColorRef("Antique White", Color.AntiqueWhite))
        MyColors.Add(New clsColorRef("Aqua", Color.Aqua))
        MyColors.Add(New clsColorRef("Aquamarine", Color.Aquamarine))
        MyColors.Add(New clsColorRef("Azure", Color.Azure))
        MyColors.Add(New clsColorRef("Beige", Color.Beige))
        MyColors.Add(New clsColorRef("Bisque", Color.Bisque))
        MyColors.Add(New clsColorRef("Black", Color.Black))
        MyColors.Add(New clsColorRef("Blanched Almond", Color.BlanchedAlmond))
        MyColors.Add(New clsColorRef("Blue", Color.Blue))
        MyColors.Add(New clsColorRef("Blue Violet", Color.BlueViolet))
        MyColors.Add(New clsColorRef("Brown", Color.Brown))
        MyColors.Add(New clsColorRef("Burly Wood", Color.BurlyWood))
        MyColors.Add(New clsColorRef("Cadet Blue", Color.CadetBlue))
        MyColors.Add(New clsColorRef("Chartreuse", Color.Chartreuse))
        MyColors.Add(New clsColorRef("Chocolate", Color.Chocolate))
        MyColors.Add(New clsColorRef("Coral", Color.Coral))
        MyColors.Add(New clsColorRef("Cornflower Blue", Color.CornflowerBlue))
        MyColors.Add(New clsColorRef("Cornsilk", Color.Cornsilk))
        MyColors.Add(New clsColorRef("Crimson", Color.Crimson))
        MyColors.Add(New clsColorRef("Cyan", Color.Cyan))
        MyColors.Add(New clsColorRef("Dark Blue", Color.DarkBlue))
        MyColors.Add(New clsColorRef("Dark Cyan", Color.DarkCyan))
        MyColors.Add(New clsColorRef("Dark Goldenrod", Color.DarkGoldenrod))
        MyColors.Add(New clsColorRef("Dark Gray", Color.DarkGray))
        MyColors.Add(New clsColorRef("Dark Green", Color.DarkGreen))
        MyColors.Add(New clsColorRef("Dark Khaki", Color.DarkKhaki))
        MyColors.Add(New clsColorRef("Dark Magenta", Color.DarkMagenta))
        MyColors.Add(New clsColorRef("Dark Olive Green", Color.DarkOliveGreen))
        MyColors.Add(New clsColorRef("Dark Orange", Color.DarkOrange))
        MyColors.Add(New clsColorRef("Dark Orchid", Color.DarkOrchid))
        MyColors.Add(New clsColorRef("Dark Red", Color.DarkRed))
        MyColors.Add(New clsColorRef("Dark Salmon", Color.DarkSalmon))
        MyColors.Add(New clsColorRef("Dark Sea Green", Color.DarkSeaGreen))
        MyColors.Add(New clsColorRef("Dark Slate Blue", Color.DarkSlateBlue))
        MyColors.Add(New clsColorRef("Dark Slate Gray", Color.DarkSlateGray))
        MyColors.Add(New clsColorRef("Dark Turquoise", Color.DarkTurquoise))
        MyColors.Add(New clsColorRef("Dark Violet", Color.DarkViolet))
        MyColors.Add(New clsColorRef("Deep Pink", Color.DeepPink))
        MyColors.Add(New clsColorRef("Deep Sky Blue", Color.DeepSkyBlue))
        MyColors.Add(New clsColorRef("Dim Gray", Color.DimGray))
        MyColors.Add(New clsColorRef("Dodger Blue", Color.DodgerBlue))
        MyColors.Add(New clsColorRef("Firebrick", Color.Firebrick))
        MyColors.Add(New clsColorRef("Floral White", Color.FloralWhite))
        MyColors.Add(New clsColorRef("Forest Green", Color.ForestGreen))
        MyColors.Add(New clsColorRef("Fuchsia", Color.Fuchsia))
        MyColors.Add(New clsColorRef("Gainsboro", Color.Gainsboro))
        MyColors.Add(New clsColorRef("Ghost White", Color.GhostWhite))
        MyColors.Add(New clsColorRef("Gold", Color.Gold))
        MyColors.Add(New clsColorRef("Goldenrod", Color.Goldenrod))
        MyColors.Add(New clsColorRef("Gray", Color.Gray))
        MyColors.Add(New clsColorRef("Green", Color.Green))
        MyColors.Add(New clsColorRef("Green Yellow", Color.GreenYellow))
        MyColors.Add(New clsColorRef("Honeydew", Color.Honeydew))
        MyColors.Add(New clsColorRef("Hot Pink", Color.HotPink))
        MyColors.Add(New clsColorRef("Indian Red", Color.IndianRed))
        MyColors.Add(New clsColorRef("Indigo", Color.Indigo))
        MyColors.Add(New clsColorRef("Ivory", Color.Ivory))
        MyColors.Add(New clsColorRef("Khaki", Color.Khaki))
        MyColors.Add(New clsColorRef("Lavender", Color.Lavender))
        MyColors.Add(New clsColorRef("Lavender Blush", Color.LavenderBlush))
        MyColors.Add(New clsColorRef("Lawn Green", Color.LawnGreen))
        MyColors.Add(New clsColorRef("Lemon Chiffon", Color.LemonChiffon))
        MyColors.Add(New clsColorRef("Light Blue", Color.LightBlue))
        MyColors.Add(New clsColorRef("Light Coral", Color.LightCoral))
        MyColors.Add(New clsColorRef("Light Cyan", Color.LightCyan))
        MyColors.Add(New clsColorRef("Light Goldenrod Yellow", Color.LightGoldenrodYellow))
        MyColors.Add(New clsColorRef("Light Gray", Color.LightGray))
        MyColors.Add(New clsColorRef("Light Green", Color.LightGreen))
        MyColors.Add(New clsColorRef("Light Pink", Color.LightPink))
        MyColors.Add(New clsColorRef("Light Salmon", Color.LightSalmon))
        MyColors.Add(New clsColorRef("Light Sea Green", Color.LightSeaGreen))
        MyColors.Add(New clsColorRef("Light Sky Blue", Color.LightSkyBlue))
        MyColors.Add(New clsColorRef("Light Slate Gray", Color.LightSlateGray))
        MyColors.Add(New clsColorRef("Light Steel Blue", Color.LightSteelBlue))
        MyColors.Add(New clsColorRef("Light Yellow", Color.LightYellow))
        MyColors.Add(New clsColorRef("Lime", Color.Lime))
        MyColors.Add(New clsColorRef("Lime Green", Color.LimeGreen))
        MyColors.Add(New clsColorRef("Linen", Color.Linen))
        MyColors.Add(New clsColorRef("Magenta", Color.Magenta))
        MyColors.Add(New clsColorRef("Maroon", Color.Maroon))
        MyColors.Add(New clsColorRef("Medium Aquamarine", Color.MediumAquamarine))
        MyColors.Add(New clsColorRef("Medium Blue", Color.MediumBlue))
        MyColors.Add(New clsColorRef("Medium Orchid", Color.MediumOrchid))
        MyColors.Add(New clsColorRef("Medium Purple", Color.MediumPurple))
        MyColors.Add(New clsColorRef("Medium Sea Green", Color.MediumSeaGreen))
        MyColors.Add(New clsColorRef("Medium Slate Blue", Color.MediumSlateBlue))
        MyColors.Add(New clsColorRef("Medium Spring Green", Color.MediumSpringGreen))
        MyColors.Add(New clsColorRef("Medium Turquoise", Color.MediumTurquoise))
        MyColors.Add(New clsColorRef("Medium Violet Red", Color.MediumVioletRed))
        MyColors.Add(New clsColorRef("Midnight Blue", Color.MidnightBlue))
        MyColors.Add(New clsColorRef("Mint Cream", Color.MintCream))
        MyColors.Add(New clsColorRef("Misty Rose", Color.MistyRose))
        MyColors.Add(New clsColorRef("Moccasin", Color.Moccasin))
        MyColors.Add(New clsColorRef("Navajo White", Color.NavajoWhite))
        MyColors.Add(New clsColorRef("Navy", Color.Navy))
        MyColors.Add(New clsColorRef("Old Lace", Color.OldLace))
        MyColors.Add(New clsColorRef("Olive", Color.Olive))
        MyColors.Add(New clsColorRef("Olive Drab", Color.OliveDrab))
        MyColors.Add(New clsColorRef("Orange", Color.Orange))
        MyColors.Add(New clsColorRef("Orange Red", Color.OrangeRed))
        MyColors.Add(New clsColorRef("Orchid", Color.Orchid))
        MyColors.Add(New clsColorRef("Pale Goldenrod", Color.PaleGoldenrod))
        MyColors.Add(New clsColorRef("Pale Green", Color.PaleGreen))
        MyColors.Add(New clsColorRef("Pale Turquoise", Color.PaleTurquoise))
        MyColors.Add(New clsColorRef("Pale Violet Red", Color.PaleVioletRed))
        MyColors.Add(New clsColorRef("Papaya Whip", Color.PapayaWhip))
        MyColors.Add(New clsColorRef("Peach Puff", Color.PeachPuff))
        MyColors.Add(New clsColorRef("Peru", Color.Peru))
        MyColors.Add(New clsColorRef("Pink", Color.Pink))
        MyColors.Add(New clsColorRef("Plum", Color.Plum))
        MyColors.Add(New clsColorRef("Powder Blue", Color.PowderBlue))
        MyColors.Add(New clsColorRef("Purple", Color.Purple))
        MyColors.Add(New clsColorRef("Red", Color.Red))
        MyColors.Add(New clsColorRef("Rosy Brown", Color.RosyBrown))
        MyColors.Add(New clsColorRef("Royal Blue", Color.RoyalBlue))
        MyColors.Add(New clsColorRef("Saddle Brown", Color.SaddleBrown))
        MyColors.Add(New clsColorRef("Salmon", Color.Salmon))
        MyColors.Add(New clsColorRef("Sandy Brown", Color.SandyBrown))
        MyColors.Add(New clsColorRef("Sea Green", Color.SeaGreen))
        MyColors.Add(New clsColorRef("Sea Shell", Color.SeaShell))
        MyColors.Add(New clsColorRef("Sienna", Color.Sienna))
        MyColors.Add(New clsColorRef("Silver", Color.Silver))
        MyColors.Add(New clsColorRef("Sky Blue", Color.SkyBlue))
        MyColors.Add(New clsColorRef("Slate Blue", Color.SlateBlue))
        MyColors.Add(New clsColorRef("Slate Gray", Color.SlateGray))
        MyColors.Add(New clsColorRef("Snow", Color.Snow))
        MyColors.Add(New clsColorRef("Spring Green", Color.SpringGreen))
        MyColors.Add(New clsColorRef("Steel Blue", Color.SteelBlue))
        MyColors.Add(New clsColorRef("Tan", Color.Tan))
        MyColors.Add(New clsColorRef("Teal", Color.Teal))
        MyColors.Add(New clsColorRef("Thistle", Color.Thistle))
        MyColors.Add(New clsColorRef("Tomato", Color.Tomato))
        MyColors.Add(New clsColorRef("Turquoise", Color.Turquoise))
        MyColors.Add(New clsColorRef("Violet", Color.Violet))
        MyColors.Add(New clsColorRef("Wheat", Color.Wheat))
        MyColors.Add(New clsColorRef("White", Color.White))
        MyColors.Add(New clsColorRef("White Smoke", Color.WhiteSmoke))
        MyColors.Add(New clsColorRef("Yellow", Color.Yellow))
        MyColors.Add(New clsColorRef("Yellow Green", Color.YellowGreen))
    End Sub

End Class
