' Displays a character's reaction modifiers in three sub-boxes: appearance, status and other
' reactions. The host registers the plugin's options with CreateOptions, hands over the shared
' options manager through SetOptions, and then assigns Character, which loads the color profile,
' sizes the control, sets up the border and calls Rebuild. Rebuild looks up four named traits and
' writes each sub-box's title and text. Every refresh or update entry point ends in that same
' Rebuild. AdjustLayout caches the control width that the caption painter uses, and it runs on
' every resize of the control or its sub-boxes. The options menu flips the line-by-line
' preference, writes it back into the shared options manager and rebuilds.
Imports GCA5.Interfaces
Imports GCA5Engine
Imports System.ComponentModel

'''<summary>
''' Handles the display of reactions.
'''</summary>
Partial Public Class BoxReactions_Plugin
    Implements GCA5.Interfaces.IUnifiedViewBox

    'required value for Character
    Private MyChar As GCACharacter = Nothing

    ''' <summary>
    ''' Starts as a default profile so AdjustLayout, SetBorder and the caption painter have colors
    ''' to read before Character or RefreshColors loads the engine's profile.
    ''' </summary>
    Private MyColorProfile As GCA5Engine.BoxSettingsForm = New GCA5Engine.BoxSettingsForm

    ''' <summary>
    ''' Padding in pixels on every side of pnlSurface. AdjustLayout counts it twice, once for the
    ''' top and once for the bottom, when it computes the control height.
    ''' </summary>
    Private MyBorderWidth As Integer = 5

    ''' <summary>
    ''' Held so the menu toggle can write the preference back. It stays Nothing until SetOptions
    ''' runs.
    ''' </summary>
    Private MyOptions As SheetOptionsManager

    ''' <summary>
    ''' Chooses between the item-per-line text layout and the single paragraph layout in Rebuild. It
    ''' stays False until SetOptions reads the stored option, even though that option defaults to
    ''' True.
    ''' </summary>
    Private ShowBonusesByLine As Boolean = False

    ''' <summary>
    ''' Height in pixels of the caption header row, and also of the options button that SetBorder
    ''' sizes to match it.
    ''' </summary>
    Private LineHeight As Integer = 16

    ''' <summary>
    ''' Cached by AdjustLayout from the control's width. The caption painter uses it to size the
    ''' header rectangle and the title area.
    ''' </summary>
    Private maxWidth As Integer = 0
    ''' <summary>
    ''' Cached by AdjustLayout as content height plus top panel height plus the border on both
    ''' sides, and also applied as the control's height.
    ''' </summary>
    Private maxHeight As Integer = 0

    Public Property Title As String = "Reaction Modifiers"

#Region "Events for ISystemBox"
    Public Event CharacterChanged(ByVal sender As GCA5.Interfaces.IUnifiedViewBox) Implements GCA5.Interfaces.IUnifiedViewBox.CharacterChanged
    Public Event ListChanged(ByVal TraitType As TraitTypes, ByVal sender As GCA5.Interfaces.IUnifiedViewBox) Implements GCA5.Interfaces.IUnifiedViewBox.ListChanged
    Public Event TraitsSelected(ByVal sender As GCA5.Interfaces.IUnifiedViewBox) Implements GCA5.Interfaces.IUnifiedViewBox.TraitsSelected
    Public Event SpanChange(ByVal columns As Integer, ByVal sender As GCA5.Interfaces.IUnifiedViewBox) Implements GCA5.Interfaces.IUnifiedViewBox.SpanChange
    Public Event ShowOptions(ByVal sender As GCA5.Interfaces.IUnifiedViewBox) Implements GCA5.Interfaces.IUnifiedViewBox.ShowOptions
#End Region

    Public Function PluginName() As String Implements Interfaces.IPlugin.PluginName
        Return "Reaction Bonuses Box"
    End Function

    Public Function PluginDescription() As String Implements Interfaces.IPlugin.PluginDescription
        Return "Displays reaction bonuses and conditionals."
    End Function

   
    Public Function PluginVersion() As String Implements Interfaces.IPlugin.PluginVersion
        Return "1.0"
    End Function

   
    Public Sub UpgradeOptions(Options As GCA5Engine.SheetOptionsManager) Implements Interfaces.IPlugin.UpgradeOptions

    End Sub

   
    ''' <summary>
    ''' Registers three options in a fixed order: a description header showing name and version,
    ''' such as "Reaction Bonuses Box 1.0"; a "Miscellaneous Options" header; and the YesNo
    ''' preference that SetOptions later reads by name. The two display formats give the two headers
    ''' different color schemes.
    ''' </summary>
    Public Sub CreateOptions(Options As GCA5Engine.SheetOptionsManager) Implements Interfaces.IPlugin.CreateOptions
        Dim myformat As New GCA5Engine.SheetOptionDisplayFormat

        With myformat
            .BackColor = Color.Gold
            .ForeColor = Color.Black
            .BoxDescriptionForeColor = Color.Black
            .BoxDescriptionBackColor = Color.LightGoldenrodYellow
        End With

        Dim myformat2 As New GCA5Engine.SheetOptionDisplayFormat

        myformat2.ForeColor = Color.White
        myformat2.BackColor = Color.Gray
        myformat2.BoxDescriptionForeColor = Color.Black
        myformat2.BoxDescriptionBackColor = Color.LightGray

        Dim theoption As New SheetOption

        With theoption
            .Name = "Box_Description"
            .Type = OptionType.PlugIn
            .Value = PluginName() & " " & PluginVersion()
            .UserPrompt = PluginDescription()
            .DisplayFormat = myformat
        End With

        Dim success As Boolean = Options.AddOption(theoption)

        theoption = New SheetOption
        With theoption
            .Name = "Box_Misc"
            .Type = OptionType.PlugIn
            .Value = "Miscellaneous Options"
            .DisplayFormat = myformat2
        End With

        success = Options.AddOption(theoption)

        theoption = New SheetOption
        With theoption
            .Name = "ShowBonusesByLine"
            .Type = OptionType.YesNo
            .UserPrompt = "Would you like to show bonuses line by line, instead of as paragraphs?"
            ' New sheets start in line-by-line mode. The in-memory field only follows this once
            ' SetOptions has run.
            .DefaultValue = True
        End With

        success = Options.AddOption(theoption)

    End Sub

   
    ''' <summary>
    ''' Keeps the options manager for later write-back and converts the stored value to Boolean.
    ''' This depends on CreateOptions having registered "ShowBonusesByLine" under exactly that name.
    ''' </summary>
    Public Sub SetOptions(Options As GCA5Engine.SheetOptionsManager) Implements Interfaces.IPlugin.SetOptions
        MyOptions = Options

        ShowBonusesByLine = CBool(MyOptions.SheetOption("ShowBonusesByLine").Value)
    End Sub

    Public Property InstanceKey As String Implements Interfaces.IUnifiedViewBox.InstanceKey

    Public Sub RebuildDisplay() Implements Interfaces.IUnifiedViewBox.RebuildDisplay
        Call Rebuild()
    End Sub

    ''' <summary>
    ''' This and the two updater methods below all route to a full Rebuild, because the box keeps no
    ''' per-trait dirty state of its own.
    ''' </summary>
    Public Sub RefreshDisplay() Implements Interfaces.IUnifiedViewBox.RefreshDisplay
        Call UpdateYourDirtyItems()
    End Sub

    Public Sub UpdateDirtyItems() Implements Interfaces.IDisplayUpdater.UpdateDirtyItems
        Call UpdateYourDirtyItems()
    End Sub

    Public Sub UpdateChangedLists() Implements Interfaces.IDisplayUpdater.UpdateChangedLists
        Call UpdateYourDirtyItems()
    End Sub

    ''' <summary>
    ''' Reloads the engine's character colors and applies them in order: sub-box colors and height
    ''' first, then the border panel and button, then Invalidate so the caption is repainted with
    ''' the new profile.
    ''' </summary>
    Public Sub RefreshColors() Implements Interfaces.IDisplayUpdater.RefreshColors
        MyColorProfile = EngineConfig.SystemBoxColors.CharacterFormColors
        AdjustLayout()
        SetBorder()

        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' The setter does more than store the value. It loads the color profile, re-lays out the
    ''' control, sets up the border and rebuilds the text. Assigning Nothing still clears the
    ''' sub-box titles through Rebuild's early exit.
    ''' </summary>
    Public Property [Character] As GCACharacter Implements Interfaces.ISystemBox.Character
        Get
            Return MyChar
        End Get
        Set(ByVal value As GCACharacter)
            MyChar = value
            MyColorProfile = EngineConfig.SystemBoxColors.CharacterFormColors
            AdjustLayout()
            SetBorder()
            Call Rebuild()
        End Set
    End Property

    ''' <summary>
    ''' The getter always reports Other, and values assigned to the setter are ignored.
    ''' </summary>
    Public Property TraitType As GCA5Engine.TraitTypes Implements Interfaces.ISystemBox.TraitType
        Get
            Return TraitTypes.Other
        End Get
        Set(ByVal value As GCA5Engine.TraitTypes)

        End Set
    End Property

    Public Sub ClearSelection() Implements Interfaces.ISystemBox.ClearSelection

    End Sub

    ''' <summary>
    ''' This box offers no trait selection, so callers receive Nothing rather than an empty
    ''' collection.
    ''' </summary>
    Public Function GetSelectedTraits() As GCA5Engine.SortedTraitCollection Implements Interfaces.ISystemBox.GetSelectedTraits
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns Nothing, so a caller enumerating startup modes must check for it first.
    ''' </summary>
    Public Function StartupModes() As String() Implements Interfaces.ISystemBox.StartupModes
        Return Nothing
    End Function

    Public Sub StartupMode(value As String) Implements Interfaces.ISystemBox.StartupMode

    End Sub
    Public Function StartupModeValue(value As String) As String Implements Interfaces.ISystemBox.StartupModeValue
        Return ""
    End Function

    ''' <summary>
    ''' Changing the width updates the surface padding and then re-runs AdjustLayout, because the
    ''' control's height includes twice this width.
    ''' </summary>
    Public Property BorderWidth As Integer Implements Interfaces.ISystemBox.BorderWidth
        Get
            Return MyBorderWidth
        End Get
        Set(ByVal value As Integer)
            MyBorderWidth = value
            pnlSurface.Padding = New Padding(MyBorderWidth)
            AdjustLayout()
        End Set
    End Property

    ''' <summary>
    ''' Defaults to one column. Nothing in this file changes it.
    ''' </summary>
    Public Property ColumnSpan As Integer = 1 Implements Interfaces.ISystemBox.ColumnSpan

    Private Sub lblCaption_Click(sender As Object, e As EventArgs) Handles lblCaption.Click
        Me.Focus()
    End Sub


    ''' <summary>
    ''' Accepts only data in the "GCA5.SystemTrait" format. The dropped array is copied into a VB
    ''' Collection, so the items appear there at indices 1 to n. The main form then adds them to the
    ''' character.
    ''' </summary>
    Private Sub lblCaption_DragDrop(sender As Object, e As DragEventArgs) Handles lblCaption.DragDrop
        If e.Data.GetDataPresent("GCA5.SystemTrait") Then
            Dim mydata() As SystemTrait = CType(e.Data.GetData("GCA5.SystemTrait"), SystemTrait())
            Dim traitcollection As New Collection

            Dim i As Integer = 0

            ' UBound gives the last index, so an array of three traits copies elements 0 to 2.
            For i = 0 To UBound(mydata)
                traitcollection.Add(mydata(i))
            Next

            frmMain.AddLibraryItemsToCharacter(traitcollection, False)

        End If
    End Sub

    ''' <summary>
    ''' Offers Move only for trait data, so any other drag shows the no-drop cursor and DragDrop is
    ''' never reached with foreign data.
    ''' </summary>
    Private Sub lblCaption_DragOver(sender As Object, e As DragEventArgs) Handles lblCaption.DragOver
        If e.Data.GetDataPresent("GCA5.SystemTrait") Then
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

   
    Private Sub BoxReactions_Plugin_Load(sender As Object, e As EventArgs) Handles Me.Load
        Call AdjustLayout()
    End Sub

    ''' <summary>
    ''' The control itself, its content panel and each of the three sub-boxes all trigger
    ''' AdjustLayout, so a sub-box that grows when its text changes makes the outer control grow
    ''' with it.
    ''' </summary>
    Private Sub BoxReactions_Plugin_SizeChanged(sender As Object, e As EventArgs) Handles Me.SizeChanged
        Call AdjustLayout()
    End Sub

    Private Sub pnlContent_Resize(sender As Object, e As EventArgs) Handles pnlContent.Resize
        Call AdjustLayout()
    End Sub


    Private Sub boxAppearance_SizeChanged(sender As Object, e As EventArgs) Handles boxAppearance.SizeChanged
        Call AdjustLayout()
    End Sub

    Private Sub boxStatus_SizeChanged(sender As Object, e As EventArgs) Handles boxStatus.SizeChanged
        Call AdjustLayout()
    End Sub

    Private Sub boxOther_SizeChanged(sender As Object, e As EventArgs) Handles boxOther.SizeChanged
        Call AdjustLayout()
    End Sub


    ''' <summary>
    ''' Draws the caption by hand: it clears to the title color, fills and outlines a header strip
    ''' LineHeight pixels tall, then draws Title in bold one point larger than the control font. It
    ''' relies on maxWidth from AdjustLayout. For example, with maxWidth 200 and 3 pixels of padding
    ''' on each side, the strip is 194 by 16 at x = 3.
    ''' </summary>
    Private Sub lblCaption_Paint(sender As Object, e As PaintEventArgs) Handles lblCaption.Paint
        Dim sf As New StringFormat
        Dim padtop, padleft, padright, padbottom, nexttop As Integer
        Dim boxbrush As Brush
        Dim borderpen As Pen
        Dim drawbounds As RectangleF
        Dim originpoint As Point
        Dim boxsize As SizeF
        Dim mytitlefont As Font
        Dim mypainter As Graphics

        padtop = lblCaption.Padding.Top
        padleft = lblCaption.Padding.Left
        padright = lblCaption.Padding.Right
        padbottom = lblCaption.Padding.Bottom

        nexttop = 0

        sf.Alignment = StringAlignment.Near
        sf.LineAlignment = StringAlignment.Center
        sf.FormatFlags = StringFormatFlags.NoWrap

        ' Guards against a profile set to Nothing elsewhere, so painting never dereferences a null
        ' profile.
        If MyColorProfile Is Nothing Then
            MyColorProfile = New GCA5Engine.BoxSettingsForm()
        End If

        mypainter = e.Graphics

        mypainter.Clear(MyColorProfile.TitleBackColor)
        ' An empty or transparent title color means "not set", so the header color is used
        ' instead. SetBorder applies the same rule to the button background so the two match.
        If MyColorProfile.TitleBackColor = Color.Empty OrElse MyColorProfile.TitleBackColor = Color.Transparent Then
            mypainter.Clear(MyColorProfile.HeaderBackColor)
        End If

        nexttop = padtop

        'Draw header
        boxbrush = New SolidBrush(MyColorProfile.TitleBackColor)
        If MyColorProfile.TitleBackColor = Color.Empty OrElse MyColorProfile.TitleBackColor = Color.Transparent Then
            boxbrush.Dispose()
            boxbrush = New SolidBrush(MyColorProfile.HeaderBackColor)
        End If

        borderpen = New Pen(MyColorProfile.TitleBorderColor)
        ' The border color falls back to the header border color under the same
        ' empty-or-transparent rule as the background.
        If MyColorProfile.TitleBorderColor = Color.Empty OrElse MyColorProfile.TitleBorderColor = Color.Transparent Then
            borderpen.Dispose()
            borderpen = New Pen(MyColorProfile.HeaderBorderColor)
        End If

        originpoint = New Point(padleft, nexttop)
        boxsize = New SizeF(maxWidth - padleft - padright, LineHeight)
        drawbounds = New RectangleF(originpoint, boxsize)

        mypainter.FillRectangle(boxbrush, drawbounds)
        ' DrawRectangle takes the same origin and size as the fill, so the outline sits on the
        ' filled strip's edges.
        mypainter.DrawRectangle(borderpen, padleft, nexttop, boxsize.Width, boxsize.Height)
        boxbrush.Dispose()
        borderpen.Dispose()

        'Draw the title
        originpoint = New Point(padleft, nexttop)
        ' The title area subtracts only the left padding, so it is wider than the strip. The
        ' NoWrap format keeps the title on one line and centers it vertically within the
        ' LineHeight.
        boxsize = New SizeF(maxWidth - padleft, LineHeight)
        drawbounds = New RectangleF(originpoint, boxsize)

        boxbrush = New SolidBrush(MyColorProfile.TitleForeColor)
        mytitlefont = New Font(Me.Font.FontFamily, Me.Font.Size + 1, FontStyle.Bold)

        mypainter.DrawString(Title, mytitlefont, boxbrush, drawbounds, sf)
        boxbrush.Dispose()
        mytitlefont.Dispose()
        sf.Dispose()
    End Sub

    ''' <summary>
    ''' Converts the button's location to screen coordinates and opens the menu just below it by
    ''' adding the button height to Y.
    ''' </summary>
    Private Sub btnOptions_Click(sender As Object, e As EventArgs) Handles btnOptions.Click
        Dim p As Point = Me.PointToScreen(btnOptions.Location)

        ContextMenuStrip1.Show(p.X, p.Y + btnOptions.Height)
    End Sub

    ''' <summary>
    ''' Before each opening, the old check image is disposed and a fresh Bitmap is built from the
    ''' resource. The tick is therefore drawn only while ShowBonusesByLine is True, and no more than
    ''' one image is alive at a time.
    ''' </summary>
    Private Sub ContextMenuStrip1_Opening(sender As Object, e As CancelEventArgs) Handles ContextMenuStrip1.Opening
        If BonusesByLineToolStripMenuItem.Image IsNot Nothing Then BonusesByLineToolStripMenuItem.Image.Dispose()
        If ShowBonusesByLine Then
            BonusesByLineToolStripMenuItem.Image = New Bitmap(My.Resources.alpha_24_tick)
        Else
            BonusesByLineToolStripMenuItem.Image = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Inverts the preference, stores it back into the shared options manager so it persists with
    ''' the sheet's options, and rebuilds the text immediately. It requires SetOptions to have
    ''' supplied MyOptions first.
    ''' </summary>
    Private Sub BonusesByLineToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles BonusesByLineToolStripMenuItem.Click
        If ShowBonusesByLine Then
            ShowBonusesByLine = False
        Else
            ShowBonusesByLine = True
        End If

        MyOptions.SheetOption("ShowBonusesByLine").Value = ShowBonusesByLine

        Rebuild()
    End Sub

    ''' <summary>
    ''' Applies the profile colors to the content panel, the spacer labels and all three sub-boxes.
    ''' It then recomputes the control height. For example, content 120 plus top panel 16 plus 2 × 5
    ''' border gives a height of 146.
    ''' </summary>
    Private Sub AdjustLayout()
        pnlContent.BackColor = MyColorProfile.BackColor
        lblSpacer1.BackColor = MyColorProfile.BackColor
        lblSpacer2.BackColor = MyColorProfile.BackColor
        lblSpacer1.Text = ""
        lblSpacer2.Text = ""

        boxAppearance.BoxColor = MyColorProfile.SubHeaderBorderColor
        boxAppearance.TitleBackColor = MyColorProfile.SubHeaderBackColor
        boxAppearance.TitleForeColor = MyColorProfile.SubHeaderForeColor
        boxAppearance.ContentBackColor = MyColorProfile.BackColor

        boxStatus.BoxColor = MyColorProfile.SubHeaderBorderColor
        boxStatus.TitleBackColor = MyColorProfile.SubHeaderBackColor
        boxStatus.TitleForeColor = MyColorProfile.SubHeaderForeColor
        boxStatus.ContentBackColor = MyColorProfile.BackColor

        boxOther.BoxColor = MyColorProfile.SubHeaderBorderColor
        boxOther.TitleBackColor = MyColorProfile.SubHeaderBackColor
        boxOther.TitleForeColor = MyColorProfile.SubHeaderForeColor
        boxOther.ContentBackColor = MyColorProfile.BackColor

        ' maxWidth is refreshed here on every layout pass, so the caption painter always works
        ' from the current width.
        maxWidth = Me.Width
        maxHeight = pnlContent.Height + pnlTop.Height + (MyBorderWidth * 2)

        Me.Height = maxHeight
    End Sub
    ''' <summary>
    ''' After the designer builds the controls, all three text controls get the GDI+ generic default
    ''' StringFormat.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        Dim sf As New StringFormat

        sf = StringFormat.GenericDefault

        bblAppearanceText.StringFormat = sf
        bblOtherText.StringFormat = sf
        bblStatusText.StringFormat = sf
    End Sub

    Public Sub UpdateYourDirtyItems()

        Call Rebuild()

    End Sub

    ''' <summary>
    ''' Rebuilds all three sub-boxes from four traits: Unappealing and Appealing feed the appearance
    ''' box, Status feeds the status box, and Reaction feeds the other box. Each one follows the
    ''' same steps: format a signed level, un-subdue the title when the level is nonzero, and build
    ''' bonus and conditional text in either line or paragraph style. A missing trait shows "N/A"
    ''' and contributes no text.
    ''' </summary>
    Public Sub Rebuild()
        Dim aname As String = ""
        Dim abonuses As String = ""
        Dim aconditionals As String
        Dim bname As String = ""
        Dim bbonuses As String = ""
        Dim bconditionals As String
        Dim sname As String = ""
        Dim sbonuses As String = ""
        Dim sconditionals As String
        Dim oname As String = ""
        Dim obonuses As String = ""
        Dim oconditionals As String

        Dim aninteger As Integer
        Dim amytrait As GCATrait
        Dim myname, mytext As String
        Dim i As Integer

        ' Titles are reset to their bare, subdued state before the null-character exit, so a box
        ' with no character still shows plain headings. Each section below only un-subdues its
        ' title when it finds a nonzero level.
        boxAppearance.SubduedTitle = True
        boxAppearance.Title = "Appearance"
        boxAppearance.Prompt = ""
        boxStatus.SubduedTitle = True
        boxStatus.Title = "Status"
        boxStatus.Prompt = ""
        boxOther.SubduedTitle = True
        boxOther.Title = "Other"
        boxOther.Prompt = ""

        If MyChar Is Nothing Then Exit Sub

        'Handle Appearance bonuses
        'Start with Unappealing
        myname = "Unappealing"
        ' Appearance traits report their level through the "syslevels" tag. Status and Reaction
        ' below use "score" instead.
        amytrait = MyChar.ItemByNameAndExt(myname, 1, 0)
        If Not amytrait Is Nothing Then
            aninteger = amytrait.TagItem("syslevels")

            ' Zero and positive values get an explicit plus sign, so 0 becomes "+0", 2 becomes
            ' "+2" and -2 stays "-2".
            If aninteger >= 0 Then
                aname = "+" & aninteger.ToString
            Else
                aname = aninteger.ToString
            End If

            If aninteger <> 0 Then
                boxAppearance.SubduedTitle = False
            End If

            ' Line mode joins the 1-based bonus items with "[line][tab]" between them but not
            ' after the last one. For example, bonuses A and B with conditional C give
            ' "[tab]A[line][tab]B[p][tab]Conditional:[p] [tab]C".
            If ShowBonusesByLine Then
                If amytrait.BonusListItemsCount > 0 Then
                    abonuses = "[tab]"
                    For i = 1 To amytrait.BonusListItemsCount
                        abonuses &= amytrait.BonusListItems(i)
                        If i <> amytrait.BonusListItemsCount Then
                            abonuses &= "[line][tab]"
                        End If
                    Next
                End If

                'Add conditionals here
                aconditionals = ""
                If amytrait.ConditionalListItemsCount > 0 Then
                    aconditionals = "[tab]Conditional:[p] [tab]"
                    For i = 1 To amytrait.ConditionalListItemsCount
                        aconditionals &= amytrait.ConditionalListItems(i)
                        If i <> amytrait.ConditionalListItemsCount Then
                            aconditionals &= "[line][tab]"
                        End If
                    Next
                End If

                'Now, if either of them are <> "", assemble them and add them to description
                If aconditionals <> "" Then
                    ' When there are no bonuses the conditionals stand alone, which avoids a
                    ' leading "[p]" separator.
                    If abonuses = "" Then
                        abonuses = aconditionals
                    Else
                        abonuses &= "[p]" & aconditionals
                    End If
                End If
            Else
                'Handle all this on one line the old way.
                'Separate Bonuses and Conditionals
                abonuses = amytrait.TagItem("bonuslist")

                If abonuses <> "" Then
                    abonuses = "[tab]Includes: " & abonuses & ". "
                End If

                'Add conditionals here		
                aconditionals = amytrait.TagItem("conditionallist")

                If aconditionals <> "" Then
                    aconditionals = "[tab]Conditional: " & aconditionals & ". "
                End If

                'Now, if either of them are <> "", assemble them and add them to description
                If aconditionals <> "" Then
                    If abonuses = "" Then
                        abonuses = aconditionals
                    Else
                        abonuses &= "[p]" & aconditionals
                    End If
                End If
            End If
        Else
            ' A character without this trait shows "N/A". Its bonus text stays empty, so only the
            ' name line appears in the appearance text.
            aname = "N/A"
        End If

        'Now the positive version
        myname = "Appealing"
        ' Same steps as Unappealing, writing into the b* variables. Both appearance traits
        ' un-subdue the same Appearance title.
        amytrait = MyChar.ItemByNameAndExt(myname, 1, 0)
        If Not amytrait Is Nothing Then
            aninteger = amytrait.TagItem("syslevels")

            If aninteger >= 0 Then
                bname = "+" & aninteger.ToString
            Else
                bname = aninteger.ToString
            End If

            If aninteger <> 0 Then
                boxAppearance.SubduedTitle = False
            End If

            'Separate Bonuses and Conditionals
            If ShowBonusesByLine Then
                'add the new way of handling all this item by item
                If amytrait.BonusListItemsCount > 0 Then
                    bbonuses = "[tab]"
                    For i = 1 To amytrait.BonusListItemsCount
                        bbonuses &= amytrait.BonusListItems(i)
                        If i <> amytrait.BonusListItemsCount Then
                            bbonuses &= "[line][tab]"
                        End If
                    Next
                End If

                'Add conditionals here
                bconditionals = ""
                If amytrait.ConditionalListItemsCount > 0 Then
                    bconditionals = "[tab]Conditional:[p] [tab]"
                    For i = 1 To amytrait.ConditionalListItemsCount
                        bconditionals &= amytrait.ConditionalListItems(i)
                        If i <> amytrait.ConditionalListItemsCount Then
                            bconditionals &= "[line][tab]"
                        End If
                    Next
                End If

                'Now, if either of them are <> "", assemble them and add them to description
                If bconditionals <> "" Then
                    If bbonuses = "" Then
                        bbonuses = bconditionals
                    Else
                        bbonuses &= "[p]" & bconditionals
                    End If
                End If
            Else
                'Handle all this on one line the old way.
                'Separate Bonuses and Conditionals
                bbonuses = amytrait.TagItem("bonuslist")

                If bbonuses <> "" Then
                    bbonuses = "[tab]Includes: " & bbonuses & ". "
                End If

                'Add conditionals here		
                bconditionals = amytrait.TagItem("conditionallist")

                If bconditionals <> "" Then
                    bconditionals = "[tab]Conditional: " & bconditionals & ". "
                End If

                'Now, if either of them are <> "", assemble them and add them to description
                If bconditionals <> "" Then
                    If bbonuses = "" Then
                        bbonuses = bconditionals
                    Else
                        bbonuses &= "[p]" & bconditionals
                    End If
                End If
            End If

        Else
            bname = "N/A"
        End If

        ' Equal values are shown once. Two missing traits give "Appearance: N/A", while -1 and +2
        ' give "Appearance: -1/+2".
        If aname <> bname Then
            boxAppearance.Title = "Appearance: " & aname & "/" & bname
        Else
            boxAppearance.Title = "Appearance: " & aname
        End If

        'Now make the appearance text
        mytext = "Unappealing: " & aname
        If abonuses <> "" Then
            mytext &= "[p]" & abonuses
        End If

        mytext &= "[p]Appealing: " & bname

        If bbonuses <> "" Then
            mytext &= "[p]" & bbonuses
        End If

        bblAppearanceText.Text = mytext

        'Now handle the socialstatus
        myname = "Status"
        ' Status follows the same steps but reads "score". Its text holds only the bonus block,
        ' because the value already appears in the title.
        amytrait = MyChar.ItemByNameAndExt(myname, 1, 0)

        If Not amytrait Is Nothing Then
            aninteger = amytrait.TagItem("score")

            If aninteger >= 0 Then
                sname = "+" & aninteger.ToString
            Else
                sname = aninteger.ToString
            End If

            If aninteger <> 0 Then
                boxStatus.SubduedTitle = False
            End If

            'Separate Bonuses and Conditionals
            If ShowBonusesByLine Then
                'add the new way of handling all this item by item
                If amytrait.BonusListItemsCount > 0 Then
                    sbonuses = "[tab]"
                    For i = 1 To amytrait.BonusListItemsCount
                        sbonuses &= amytrait.BonusListItems(i)
                        If i <> amytrait.BonusListItemsCount Then
                            sbonuses &= "[line][tab]"
                        End If
                    Next
                End If

                'Add conditionals here
                sconditionals = ""
                If amytrait.ConditionalListItemsCount > 0 Then
                    sconditionals = "[tab]Conditional:[p] [tab]"
                    For i = 1 To amytrait.ConditionalListItemsCount
                        sconditionals &= amytrait.ConditionalListItems(i)
                        If i <> amytrait.ConditionalListItemsCount Then
                            sconditionals &= "[line][tab]"
                        End If
                    Next
                End If

                'Now, if either of them are <> "", assemble them and add them to description
                If sconditionals <> "" Then
                    If sbonuses = "" Then
                        sbonuses = sconditionals
                    Else
                        sbonuses &= "[p]" & sconditionals
                    End If
                End If
            Else
                'Handle all this on one line the old way.
                'Separate Bonuses and Conditionals
                sbonuses = amytrait.TagItem("bonuslist")

                If sbonuses <> "" Then
                    sbonuses = "[tab]Includes: " & sbonuses & ". "
                End If

                'Add conditionals here		
                sconditionals = amytrait.TagItem("conditionallist")

                If sconditionals <> "" Then
                    sconditionals = "[tab]Conditional: " & sconditionals & ". "
                End If

                'Now, if either of them are <> "", assemble them and add them to description
                If sconditionals <> "" Then
                    If sbonuses = "" Then
                        sbonuses = sconditionals
                    Else
                        sbonuses &= "[p]" & sconditionals
                    End If
                End If
            End If
        Else
            sname = "N/A"
        End If

        boxStatus.Title = "Status: " & sname

        'Now display the social status text
        mytext = ""
        ' With no bonuses or conditionals, the status text is set to an empty string, which clears
        ' any text left from an earlier rebuild.
        If sbonuses <> "" Then
            mytext &= sbonuses
        End If

        bblStatusText.Text = mytext


        'Now handle the other reaction modifiers
        myname = "Reaction"
        ' The general Reaction trait fills the Other box using the same steps and the "score" tag
        ' as Status.
        amytrait = MyChar.ItemByNameAndExt(myname, 1, 0)

        If Not amytrait Is Nothing Then
            aninteger = amytrait.TagItem("score")

            If aninteger >= 0 Then
                oname = "+" & aninteger.ToString
            Else
                oname = aninteger.ToString
            End If

            If aninteger <> 0 Then
                boxOther.SubduedTitle = False
            End If

            'Separate Bonuses and Conditionals
            If ShowBonusesByLine Then
                'add the new way of handling all this item by item
                If amytrait.BonusListItemsCount > 0 Then
                    obonuses = "[tab]"
                    For i = 1 To amytrait.BonusListItemsCount
                        obonuses &= amytrait.BonusListItems(i)
                        If i <> amytrait.BonusListItemsCount Then
                            obonuses &= "[line][tab]"
                        End If
                    Next
                End If

                'Add conditionals here
                oconditionals = ""
                If amytrait.ConditionalListItemsCount > 0 Then
                    oconditionals = "[tab]Conditional:[p] [tab]"
                    For i = 1 To amytrait.ConditionalListItemsCount
                        oconditionals &= amytrait.ConditionalListItems(i)
                        If i <> amytrait.ConditionalListItemsCount Then
                            oconditionals &= "[line][tab]"
                        End If
                    Next
                End If

                'Now, if either of them are <> "", assemble them and add them to description
                If oconditionals <> "" Then
                    If obonuses = "" Then
                        obonuses = oconditionals
                    Else
                        obonuses &= "[p]" & oconditionals
                    End If
                End If
            Else
                'Handle all this on one line the old way.
                'Separate Bonuses and Conditionals
                obonuses = amytrait.TagItem("bonuslist")

                If obonuses <> "" Then
                    obonuses = "[tab]Includes: " & obonuses & ". "
                End If

                'Add conditionals here		
                oconditionals = amytrait.TagItem("conditionallist")

                If oconditionals <> "" Then
                    oconditionals = "[tab]Conditional: " & oconditionals & ". "
                End If

                'Now, if either of them are <> "", assemble them and add them to description
                If oconditionals <> "" Then
                    If obonuses = "" Then
                        obonuses = oconditionals
                    Else
                        obonuses &= "[p]" & oconditionals
                    End If
                End If
            End If
        Else
            oname = "N/A"
        End If

        ' As with Status, the value appears only in the title, and the body holds just the
        ' assembled bonus and conditional text.
        boxOther.Title = "Other: " & oname

        mytext = ""
        If obonuses <> "" Then
            mytext &= obonuses
        End If

        bblOtherText.Text = mytext

    End Sub

    ''' <summary>
    ''' Colors the border panel, sizes the options button to 16 by LineHeight, and pins it to the
    ''' right edge of pnlTop, level with the caption. It should run after layout changes so that
    ''' pnlTop.Width is current.
    ''' </summary>
    Public Sub SetBorder()
        pnlSurface.BackColor = MyColorProfile.BorderColor
        btnOptions.Size = New Size(16, LineHeight)

        btnOptions.Location = New Point(pnlTop.Width - 16, lblCaption.Top)

        ' Same empty-or-transparent fallback as the caption painter, so the button blends into the
        ' painted header strip.
        If MyColorProfile.TitleBackColor = Color.Empty OrElse MyColorProfile.TitleBackColor = Color.Transparent Then
            btnOptions.BackColor = MyColorProfile.HeaderBackColor
        Else
            btnOptions.BackColor = MyColorProfile.TitleBackColor
        End If
    End Sub


End Class
