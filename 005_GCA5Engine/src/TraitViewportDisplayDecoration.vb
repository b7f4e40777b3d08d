' Holds the colors and fonts used to paint a list of trait lines, and keeps beside most colors a
' matching SolidBrush or one-unit Pen that is rebuilt each time that color is set. The constructor
' builds every one of those drawing objects from the field defaults, and the parameterless getter
' functions hand the cached objects to whatever draws the list. CopyTo pushes every setting into
' another instance through its property setters, so the target builds its own brushes and pens
' instead of sharing these. GetOptions and GetOptionsSheet publish the settings as named
' SheetOption entries, and SetOptions reads the same names back, so the option names used by those
' methods must stay identical.
Imports System.ComponentModel
Imports System.Drawing

''' <summary>
''' Defines the fonts and colors used to draw a list of traits in a viewport
''' </summary>
<Serializable> Public Class TraitViewportDisplayDecoration

    ''' <summary>
    ''' Header colors. Each color field here is paired with a brush or pen below it, and the two are
    ''' kept in step only because the constructor and the matching property setter are the only
    ''' places that assign the drawing object.
    ''' </summary>
    Private pTitleShadeColor As Color = Color.DarkGray
    Private pTitleBorderColor As Color = Color.DarkGray
    Private pTitleTextColor As Color = Color.White
    ''' <summary>
    ''' Stays Nothing until the constructor body runs; from then on it is replaced, not edited,
    ''' whenever TitleShadeColor is set, so it always carries the current title shade.
    ''' </summary>
    Private pTitleDrawBrush As Brush
    Private pTitleDrawPen As Pen
    Private pTitleTextBrush As Brush
    ''' <summary>
    ''' The four fonts start with the same family and size but as four separate Font instances, so
    ''' replacing one through its property leaves the other three as they were.
    ''' </summary>
    Private pTitleFont As New Font("Microsoft Sans Serif", 8.25F)

    ''' <summary>
    ''' Subhead defaults match the title defaults except for the border, which is White here against
    ''' DarkGray for the title.
    ''' </summary>
    Private pSubheadShadeColor As Color = Color.DarkGray
    Private pSubheadBorderColor As Color = Color.White
    Private pSubheadTextColor As Color = Color.White
    Private pSubheadDrawBrush As Brush
    Private pSubheadDrawPen As Pen
    Private pSubheadTextBrush As Brush
    Private pSubheadFont As New Font("Microsoft Sans Serif", 8.25F)

    ''' <summary>
    ''' These are the only fonts the class holds; highlighted, alternate and selected lines are
    ''' distinguished here by color alone, with no font field of their own.
    ''' </summary>
    Private pTraitFont As New Font("Microsoft Sans Serif", 8.25F)
    Private pBonusedTraitFont As New Font("Microsoft Sans Serif", 8.25F)

    ''' <summary>
    ''' Regular trait-line set: shade feeds a fill brush, border feeds a pen, and text feeds a text
    ''' brush, the same three-way split used by every other line state below.
    ''' </summary>
    Private pTraitShadeColor As Color = Color.White
    Private pTraitBorderColor As Color = Color.White
    Private pTraitTextColor As Color = Color.Black
    Private pTraitDrawBrush As Brush
    Private pTraitDrawPen As Pen
    Private pTraitTextBrush As Brush
    ''' <summary>
    ''' Bonused lines get only a text color and text brush, with no shade or border of their own;
    ''' the Blue default sets bonused text apart from the Black regular text.
    ''' </summary>
    Private pBonusedTraitTextColor As Color = Color.Blue
    Private pBonusedTraitTextBrush As Brush

    ''' <summary>
    ''' Highlighted set, used for lines described as having Highlight set to True. It has no Alt
    ''' counterpart, unlike the regular and selected sets.
    ''' </summary>
    Private pHilitedTraitShadeColor As Color = Color.Yellow
    Private pHilitedTraitBorderColor As Color = Color.Yellow
    Private pHilitedTraitTextColor As Color = Color.Black
    Private pHilitedTraitDrawBrush As Brush
    Private pHilitedTraitDrawPen As Pen
    Private pHilitedTraitTextBrush As Brush

    ''' <summary>
    ''' With the defaults, alternate lines differ from regular lines only in shade and border,
    ''' WhiteSmoke against White, while the text stays Black.
    ''' </summary>
    Private pTraitShadeColorAlt As Color = Color.WhiteSmoke
    Private pTraitBorderColorAlt As Color = Color.WhiteSmoke
    Private pTraitTextColorAlt As Color = Color.Black
    ''' <summary>
    ''' Defaults to Black rather than the Blue of the non-alternate bonused color, so with default
    ''' settings bonused text on an alternate line looks like ordinary text.
    ''' </summary>
    Private pBonusedTraitTextColorAlt As Color = Color.Black
    Private pTraitDrawBrushAlt As Brush
    Private pTraitDrawPenAlt As Pen
    Private pTraitTextBrushAlt As Brush
    Private pBonusedTraitTextBrushAlt As Brush

    ''' <summary>
    ''' Selected set, ForestGreen shade and border with White text by default.
    ''' </summary>
    Private pSelectedTraitShadeColor As Color = Color.ForestGreen
    Private pSelectedTraitBorderColor As Color = Color.ForestGreen
    Private pSelectedTraitTextColor As Color = Color.White
    Private pSelectedTraitDrawBrush As Brush
    Private pSelectedTraitDrawPen As Pen
    Private pSelectedTraitTextBrush As Brush

    ''' <summary>
    ''' The alternate selected defaults equal the selected ones, so selected lines look identical on
    ''' both alternating rows until one of these colors is changed.
    ''' </summary>
    Private pSelectedTraitShadeColorAlt As Color = Color.ForestGreen
    Private pSelectedTraitBorderColorAlt As Color = Color.ForestGreen
    Private pSelectedTraitTextColorAlt As Color = Color.White
    Private pSelectedTraitDrawBrushAlt As Brush
    Private pSelectedTraitDrawPenAlt As Pen
    Private pSelectedTraitTextBrushAlt As Brush

    ''' <summary>
    ''' Defaults to Gray. Unlike the colors, this value has no derived drawing object.
    ''' </summary>
    Private pSortOrderMarker As SortOrderMarkerType = SortOrderMarkerType.Gray

#Region " Decorational Properties "

    ''' <summary>
    ''' Auto-implemented with no brush or pen behind it, so code that paints with this color has to
    ''' build its own drawing object from it.
    ''' </summary>
    <Category("Containing Box")>
    <Description("The color of the area around the outside edge of the box.")>
    Public Property OutsideBorderColor As Color = Color.DarkGray

    ''' <summary>
    ''' Also a plain auto-property; CopyTo and the option sheet methods handle it alongside
    ''' OutsideBorderColor as the two settings for the containing box.
    ''' </summary>
    <Category("Containing Box")>
    <Description("The background color of the area inside the box, if it isn't drawn on by anything else.")>
    Public Property InteriorBackgroundColor As Color = Color.White

    ''' <summary>
    ''' Every color property in this class that has a brush or pen follows this pattern: store the
    ''' color, then replace the matching drawing object so the getter function returns the new
    ''' color.
    ''' </summary>
    <Category("Header Area")>
    <Description("The background color of the header area.")>
    Public Property TitleShadeColor As Color
        Get
            Return pTitleShadeColor
        End Get
        Set(ByVal value As Color)
            pTitleShadeColor = value
            ' A fresh SolidBrush is built on every set. For example, setting Color.Navy makes the
            ' next TitleDrawBrush() call return a Navy brush, while a brush a caller fetched
            ' earlier is a different object and keeps its old color.
            pTitleDrawBrush = New SolidBrush(value)
        End Set
    End Property

    <Category("Header Area")>
    <Description("The color of the border around the header area.")>
    Public Property TitleBorderColor As Color
        Get
            Return pTitleBorderColor
        End Get
        Set(ByVal value As Color)
            pTitleBorderColor = value
            ' Pens are always created one unit wide; only their color can be configured through
            ' this class.
            pTitleDrawPen = New Pen(value, 1)
        End Set
    End Property

    <Category("Header Area")>
    <Description("The color of the text for the title.")>
    Public Property TitleTextColor As Color
        Get
            Return pTitleTextColor
        End Get
        Set(ByVal value As Color)
            pTitleTextColor = value
            pTitleTextBrush = New SolidBrush(value)
        End Set
    End Property

    ''' <summary>
    ''' Fonts have no cached drawing object to refresh, so the setter only stores the reference it
    ''' is given and shares that Font with the caller.
    ''' </summary>
    <Category("Header Area")>
    <Description("The font for the title text.")>
    Public Property TitleFont As Font
        Get
            Return pTitleFont
        End Get
        Set(value As Font)
            pTitleFont = value
        End Set
    End Property

    <Category("Header Area")>
    <Description("The background color of the sub-headers area of the box.")>
    Public Property SubheadShadeColor As Color
        Get
            Return pSubheadShadeColor
        End Get
        Set(ByVal value As Color)
            pSubheadShadeColor = value
            pSubheadDrawBrush = New SolidBrush(value)
        End Set
    End Property

    <Category("Header Area")>
    <Description("The color of the border around the sub-headers area.")>
    Public Property SubheadBorderColor As Color
        Get
            Return pSubheadBorderColor
        End Get
        Set(ByVal value As Color)
            pSubheadBorderColor = value
            pSubheadDrawPen = New Pen(value, 1)
        End Set
    End Property

    <Category("Header Area")>
    <Description("The color of the text for the subheads.")>
    Public Property SubheadTextColor As Color
        Get
            Return pSubheadTextColor
        End Get
        Set(ByVal value As Color)
            pSubheadTextColor = value
            pSubheadTextBrush = New SolidBrush(value)
        End Set
    End Property

    <Category("Header Area")>
    <Description("The font for the sub-heads.")>
    Public Property SubheadFont As Font
        Get
            Return pSubheadFont
        End Get
        Set(value As Font)
            pSubheadFont = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as given with no side effects. It is copied by CopyTo but is not among the entries
    ''' GetOptions adds or SetOptions reads.
    ''' </summary>
    <Category("Header Area")>
    <Description("The color of the sort direction marker when ordering items by column headers.")>
    Public Property SortOrderMarker As SortOrderMarkerType
        Get
            Return pSortOrderMarker
        End Get
        Set(value As SortOrderMarkerType)
            pSortOrderMarker = value
        End Set
    End Property

    ''' <summary>
    ''' Applies to regular trait lines; the bonused variant has its own font property directly
    ''' below.
    ''' </summary>
    <Category("Trait Lines")>
    <Description("The font for the traits.")>
    Public Property TraitFont As Font
        Get
            Return pTraitFont
        End Get
        Set(value As Font)
            pTraitFont = value
        End Set
    End Property

    ''' <summary>
    ''' Paired with BonusedTraitTextColor and BonusedTraitTextColorAlt, which give bonused lines
    ''' their text colors.
    ''' </summary>
    <Category("Trait Lines")>
    <Description("The font for the traits when receiving bonuses.")>
    Public Property BonusedTraitFont As Font
        Get
            Return pBonusedTraitFont
        End Get
        Set(value As Font)
            pBonusedTraitFont = value
        End Set
    End Property


    <Category("Trait Lines")>
    <Description("The background color behind regular lines of trait information.")>
    Public Property TraitShadeColor As Color
        Get
            Return pTraitShadeColor
        End Get
        Set(ByVal value As Color)
            pTraitShadeColor = value
            ' Feeds TraitDrawBrush(); replacing the brush here is what makes a new shade visible
            ' to callers that fetch the brush after the change.
            pTraitDrawBrush = New SolidBrush(value)
        End Set
    End Property

    <Category("Trait Lines")>
    <Description("The color of the border around regular lines of trait information.")>
    Public Property TraitBorderColor As Color
        Get
            Return pTraitBorderColor
        End Get
        Set(ByVal value As Color)
            pTraitBorderColor = value
            ' Feeds TraitDrawPen(), again one unit wide.
            pTraitDrawPen = New Pen(value, 1)
        End Set
    End Property

    <Category("Trait Lines")>
    <Description("The color of the text used for regular lines of trait information.")>
    Public Property TraitTextColor As Color
        Get
            Return pTraitTextColor
        End Get
        Set(ByVal value As Color)
            pTraitTextColor = value
            pTraitTextBrush = New SolidBrush(value)
        End Set
    End Property

    ''' <summary>
    ''' Bonused text has two colors, this one and BonusedTraitTextColorAlt, but shares the single
    ''' BonusedTraitFont for both.
    ''' </summary>
    <Category("Trait Lines")>
    <Description("The color of the text used for regular lines of trait information when receiving bonuses.")>
    Public Property BonusedTraitTextColor As Color
        Get
            Return pBonusedTraitTextColor
        End Get
        Set(ByVal value As Color)
            pBonusedTraitTextColor = value
            ' Only a text brush is rebuilt, since bonused lines have no shade or border brush of
            ' their own in this class.
            pBonusedTraitTextBrush = New SolidBrush(value)
        End Set
    End Property

    ''' <summary>
    ''' The three Hilited properties share one pattern and feed the HilitedTrait getter functions;
    ''' there is no Alt variant of this set.
    ''' </summary>
    <Category("Trait Lines")>
    <Description("The background color behind regular lines of trait information when Highlight is True.")>
    Public Property HilitedTraitShadeColor As Color
        Get
            Return pHilitedTraitShadeColor
        End Get
        Set(ByVal value As Color)
            pHilitedTraitShadeColor = value
            pHilitedTraitDrawBrush = New SolidBrush(value)
        End Set
    End Property

    <Category("Trait Lines")>
    <Description("The color of the border around regular lines of trait information when Highlight is True..")>
    Public Property HilitedTraitBorderColor As Color
        Get
            Return pHilitedTraitBorderColor
        End Get
        Set(ByVal value As Color)
            pHilitedTraitBorderColor = value
            pHilitedTraitDrawPen = New Pen(value, 1)
        End Set
    End Property

    <Category("Trait Lines")>
    <Description("The color of the text used for regular lines of trait information when Highlight is True..")>
    Public Property HilitedTraitTextColor As Color
        Get
            Return pHilitedTraitTextColor
        End Get
        Set(ByVal value As Color)
            pHilitedTraitTextColor = value
            pHilitedTraitTextBrush = New SolidBrush(value)
        End Set
    End Property

    ''' <summary>
    ''' The Alt properties mirror the regular trait-line properties one for one and rebuild their
    ''' own separate brushes and pens, so changing a regular color never alters an alternate one.
    ''' </summary>
    <Category("Trait Lines")>
    <Description("The background color behind alternate lines of trait information.")>
    Public Property TraitShadeColorAlt As Color
        Get
            Return pTraitShadeColorAlt
        End Get
        Set(ByVal value As Color)
            pTraitShadeColorAlt = value
            pTraitDrawBrushAlt = New SolidBrush(value)
        End Set
    End Property

    <Category("Trait Lines")>
    <Description("The color of the border around alternate lines of trait information.")>
    Public Property TraitBorderColorAlt As Color
        Get
            Return pTraitBorderColorAlt
        End Get
        Set(ByVal value As Color)
            pTraitBorderColorAlt = value
            pTraitDrawPenAlt = New Pen(value, 1)
        End Set
    End Property

    <Category("Trait Lines")>
    <Description("The color of the text used for alternate lines of trait information.")>
    Public Property TraitTextColorAlt As Color
        Get
            Return pTraitTextColorAlt
        End Get
        Set(ByVal value As Color)
            pTraitTextColorAlt = value
            pTraitTextBrushAlt = New SolidBrush(value)
        End Set
    End Property

    <Category("Trait Lines")>
    <Description("The color of the text used for alternate lines of trait information when receiving bonuses.")>
    Public Property BonusedTraitTextColorAlt As Color
        Get
            Return pBonusedTraitTextColorAlt
        End Get
        Set(ByVal value As Color)
            pBonusedTraitTextColorAlt = value
            ' Rebuilds BonusedTraitTextBrushAlt only; BonusedTraitTextBrush for non-alternate
            ' lines is untouched.
            pBonusedTraitTextBrushAlt = New SolidBrush(value)
        End Set
    End Property

    ''' <summary>
    ''' Selected-line colors; these feed the SelectedTrait getter functions and follow the same
    ''' store-then-rebuild pattern.
    ''' </summary>
    <Category("Selected Trait Lines")>
    <Description("The background color behind selected lines of trait information.")>
    Public Property SelectedTraitShadeColor As Color
        Get
            Return pSelectedTraitShadeColor
        End Get
        Set(ByVal value As Color)
            pSelectedTraitShadeColor = value
            pSelectedTraitDrawBrush = New SolidBrush(value)
        End Set
    End Property

    <Category("Selected Trait Lines")>
    <Description("The color of the border around selected lines of trait information.")>
    Public Property SelectedTraitBorderColor As Color
        Get
            Return pSelectedTraitBorderColor
        End Get
        Set(ByVal value As Color)
            pSelectedTraitBorderColor = value
            pSelectedTraitDrawPen = New Pen(value, 1)
        End Set
    End Property

    <Category("Selected Trait Lines")>
    <Description("The color of the text used for selected lines of trait information.")>
    Public Property SelectedTraitTextColor As Color
        Get
            Return pSelectedTraitTextColor
        End Get
        Set(ByVal value As Color)
            pSelectedTraitTextColor = value
            pSelectedTraitTextBrush = New SolidBrush(value)
        End Set
    End Property

    ''' <summary>
    ''' Alternate selected colors are independent of the plain selected ones, so each must be set
    ''' separately to restyle both rows of a selection.
    ''' </summary>
    <Category("Selected Trait Lines")>
    <Description("The background color behind alternate selected lines of trait information.")>
    Public Property SelectedTraitShadeColorAlt As Color
        Get
            Return pSelectedTraitShadeColorAlt
        End Get
        Set(ByVal value As Color)
            pSelectedTraitShadeColorAlt = value
            pSelectedTraitDrawBrushAlt = New SolidBrush(value)
        End Set
    End Property

    <Category("Selected Trait Lines")>
    <Description("The color of the border around alternate selected lines of trait information.")>
    Public Property SelectedTraitBorderColorAlt As Color
        Get
            Return pSelectedTraitBorderColorAlt
        End Get
        Set(ByVal value As Color)
            pSelectedTraitBorderColorAlt = value
            pSelectedTraitDrawPenAlt = New Pen(value, 1)
        End Set
    End Property

    <Category("Selected Trait Lines")>
    <Description("The color of the text used for alternate selected lines of trait information.")>
    Public Property SelectedTraitTextColorAlt As Color
        Get
            Return pSelectedTraitTextColorAlt
        End Get
        Set(ByVal value As Color)
            pSelectedTraitTextColorAlt = value
            pSelectedTraitTextBrushAlt = New SolidBrush(value)
        End Set
    End Property

#End Region

    ''' <summary>
    ''' VB runs the field initializers before this body, so every brush and pen below is built from
    ''' the default colors declared above. The property setters are not used here, so each drawing
    ''' object has to be created explicitly; one left out would stay Nothing until its color
    ''' property was set.
    ''' </summary>
    Public Sub New()
        pTitleDrawBrush = New SolidBrush(pTitleShadeColor)
        pTitleDrawPen = New Pen(pTitleBorderColor, 1)
        pTitleTextBrush = New SolidBrush(pTitleTextColor)

        pSubheadDrawBrush = New SolidBrush(pSubheadShadeColor)
        pSubheadDrawPen = New Pen(pSubheadBorderColor, 1)
        pSubheadTextBrush = New SolidBrush(pSubheadTextColor)

        pTraitDrawBrush = New SolidBrush(pTraitShadeColor)
        pTraitDrawPen = New Pen(pTraitBorderColor, 1)
        pTraitTextBrush = New SolidBrush(pTraitTextColor)
        ' The bonused text brush is built with the regular set, since it has no shade or border
        ' partner.
        pBonusedTraitTextBrush = New SolidBrush(pBonusedTraitTextColor)

        pHilitedTraitDrawBrush = New SolidBrush(pHilitedTraitShadeColor)
        pHilitedTraitDrawPen = New Pen(pHilitedTraitBorderColor, 1)
        pHilitedTraitTextBrush = New SolidBrush(pHilitedTraitTextColor)

        pTraitDrawBrushAlt = New SolidBrush(pTraitShadeColorAlt)
        pTraitDrawPenAlt = New Pen(pTraitBorderColorAlt, 1)
        pTraitTextBrushAlt = New SolidBrush(pTraitTextColorAlt)
        ' Same for the alternate bonused text brush, built from its own Black default.
        pBonusedTraitTextBrushAlt = New SolidBrush(pBonusedTraitTextColorAlt)

        pSelectedTraitDrawBrush = New SolidBrush(pSelectedTraitShadeColor)
        pSelectedTraitDrawPen = New Pen(pSelectedTraitBorderColor, 1)
        pSelectedTraitTextBrush = New SolidBrush(pSelectedTraitTextColor)

        pSelectedTraitDrawBrushAlt = New SolidBrush(pSelectedTraitShadeColorAlt)
        pSelectedTraitDrawPenAlt = New Pen(pSelectedTraitBorderColorAlt, 1)
        pSelectedTraitTextBrushAlt = New SolidBrush(pSelectedTraitTextColorAlt)
    End Sub

    ''' <summary>
    ''' Returns the cached brush without creating one, so repeated calls hand back the same object
    ''' until TitleShadeColor is set again.
    ''' </summary>
    Public Function TitleDrawBrush() As Brush
        Return pTitleDrawBrush
    End Function

    ''' <summary>
    ''' The getters are functions rather than properties, which keeps them apart from the color and
    ''' font properties that carry Category and Description attributes.
    ''' </summary>
    Public Function TitleDrawPen() As Pen
        Return pTitleDrawPen
    End Function

    Public Function TitleTextBrush() As Brush
        Return pTitleTextBrush
    End Function

    Public Function SubheadDrawBrush() As Brush
        Return pSubheadDrawBrush
    End Function

    Public Function SubheadDrawPen() As Pen
        Return pSubheadDrawPen
    End Function

    Public Function SubheadTextBrush() As Brush
        Return pSubheadTextBrush
    End Function

    ''' <summary>
    ''' Trait-line getters come in regular, highlighted and selected families, with Alt versions for
    ''' regular and selected lines; choosing which family fits a given line is left to the caller.
    ''' </summary>
    Public Function TraitDrawBrush() As Brush
        Return pTraitDrawBrush
    End Function

    Public Function TraitDrawPen() As Pen
        Return pTraitDrawPen
    End Function

    Public Function TraitTextBrush() As Brush
        Return pTraitTextBrush
    End Function

    ''' <summary>
    ''' Returns only a text brush; a bonused line's fill and border have to come from one of the
    ''' other getter families.
    ''' </summary>
    Public Function BonusedTraitTextBrush() As Brush
        Return pBonusedTraitTextBrush
    End Function

    ''' <summary>
    ''' Reflects HilitedTraitShadeColor, Yellow unless changed.
    ''' </summary>
    Public Function HilitedTraitDrawBrush() As Brush
        Return pHilitedTraitDrawBrush
    End Function

    Public Function HilitedTraitDrawPen() As Pen
        Return pHilitedTraitDrawPen
    End Function

    Public Function HilitedTraitTextBrush() As Brush
        Return pHilitedTraitTextBrush
    End Function

    ''' <summary>
    ''' Built from the Alt colors, which CopyTo, GetOptions and SetOptions each handle separately
    ''' from the regular colors.
    ''' </summary>
    Public Function TraitDrawBrushAlt() As Brush
        Return pTraitDrawBrushAlt
    End Function

    Public Function TraitDrawPenAlt() As Pen
        Return pTraitDrawPenAlt
    End Function

    Public Function TraitTextBrushAlt() As Brush
        Return pTraitTextBrushAlt
    End Function

    ''' <summary>
    ''' The alternate bonused text brush, Black unless BonusedTraitTextColorAlt is changed.
    ''' </summary>
    Public Function BonusedTraitTextBrushAlt() As Brush
        Return pBonusedTraitTextBrushAlt
    End Function


    ''' <summary>
    ''' Reflects SelectedTraitShadeColor, ForestGreen unless changed.
    ''' </summary>
    Public Function SelectedTraitDrawBrush() As Brush
        Return pSelectedTraitDrawBrush
    End Function

    Public Function SelectedTraitDrawPen() As Pen
        Return pSelectedTraitDrawPen
    End Function

    Public Function SelectedTraitTextBrush() As Brush
        Return pSelectedTraitTextBrush
    End Function

    ''' <summary>
    ''' Returns a distinct object from SelectedTraitDrawBrush() even while both colors are equal,
    ''' because the constructor and each setter build their own brush.
    ''' </summary>
    Public Function SelectedTraitDrawBrushAlt() As Brush
        Return pSelectedTraitDrawBrushAlt
    End Function

    Public Function SelectedTraitDrawPenAlt() As Pen
        Return pSelectedTraitDrawPenAlt
    End Function

    Public Function SelectedTraitTextBrushAlt() As Brush
        Return pSelectedTraitTextBrushAlt
    End Function

    ''' <summary>
    ''' Copy all settings to Target
    ''' </summary>
    Public Sub CopyTo(ByVal TargetCopy As TraitViewportDisplayDecoration)
        ' Assigns through the target's properties rather than its fields, so each color setter on
        ' the target rebuilds that target's own brush or pen from the copied color instead of
        ' sharing this instance's objects.
        With TargetCopy
            .OutsideBorderColor = OutsideBorderColor
            .InteriorBackgroundColor = InteriorBackgroundColor

            .TitleShadeColor = TitleShadeColor
            .TitleBorderColor = TitleBorderColor
            .TitleTextColor = TitleTextColor

            ' Colors are copied group by group; each setter touches only its own field and drawing
            ' object, so the order of these assignments does not affect the result.
            .SubheadShadeColor = SubheadShadeColor

            .SubheadBorderColor = SubheadBorderColor
            .SubheadTextColor = SubheadTextColor

            .TraitShadeColor = TraitShadeColor
            .TraitBorderColor = TraitBorderColor
            .TraitTextColor = TraitTextColor
            .BonusedTraitTextColor = BonusedTraitTextColor

            .HilitedTraitShadeColor = HilitedTraitShadeColor
            .HilitedTraitBorderColor = HilitedTraitBorderColor
            .HilitedTraitTextColor = HilitedTraitTextColor

            .TraitShadeColorAlt = TraitShadeColorAlt
            .TraitBorderColorAlt = TraitBorderColorAlt
            .TraitTextColorAlt = TraitTextColorAlt
            .BonusedTraitTextColorAlt = BonusedTraitTextColorAlt

            .SelectedTraitShadeColor = SelectedTraitShadeColor
            .SelectedTraitBorderColor = SelectedTraitBorderColor
            .SelectedTraitTextColor = SelectedTraitTextColor

            .SelectedTraitShadeColorAlt = SelectedTraitShadeColorAlt
            .SelectedTraitBorderColorAlt = SelectedTraitBorderColorAlt
            .SelectedTraitTextColorAlt = SelectedTraitTextColorAlt

            ' SortOrderMarker is carried over here, although the option sheet methods below do not
            ' include it.
            .SortOrderMarker = SortOrderMarker

            ' Fonts are reference types, so after copying both instances hold the very same Font
            ' objects rather than copies.
            .TitleFont = TitleFont
            .SubheadFont = SubheadFont
            .TraitFont = TraitFont
            .BonusedTraitFont = BonusedTraitFont
        End With
    End Sub

    ''' <summary>
    ''' Save decoration settings to OptionSheet
    ''' </summary>
    ''' <param name="Options">OptionSheet that will store this decoration expression</param>
    Public Sub GetOptions(ByVal Options As SheetOptionsManager)

        ' Holds the display format handed to the Box-type entries added below.
        Dim formatInfo As SheetOptionDisplayFormat

        formatInfo = New SheetOptionDisplayFormat With {
            .BackColor = SystemColors.Info,
            .CaptionLocalBackColor = SystemColors.Info
        }

        ' This format, white text on dim gray with black on light gray for the box description, is
        ' the one attached to every Box entry below; the setting entries carry no DisplayFormat.
        formatInfo = New SheetOptionDisplayFormat With {
            .ForeColor = Color.White,
            .BackColor = Color.DimGray,
            .BoxDescriptionForeColor = Color.Black,
            .BoxDescriptionBackColor = Color.LightGray
        }

        ' Box entries carry a caption prompt and a group label in Value but no DefaultValue, and
        ' SetOptions never reads them, so they hold no setting that comes back into this object.
        Dim _temp As Boolean = Options.AddOption(New SheetOption With {
                                                 .Name = "Decoration_Box_Box",
                                                 .Type = OptionType.Box,
                                                 .UserPrompt = "Settings affecting the surrounding box.",
                                                 .Value = "Box",
                                                 .DisplayFormat = formatInfo})

        ' DefaultValue and Value are both taken from the current property, so the sheet's default
        ' is whatever this instance holds at the time of the call, not the field initializers.
        _temp = Options.AddOption(New SheetOption With {
                               .Name = "Decoration_OutsideBorderColor",
                               .Type = OptionType.Color,
                               .UserPrompt = "Outside Border Color",
                               .DefaultValue = OutsideBorderColor,
                               .Value = OutsideBorderColor})
        _temp = Options.AddOption(New SheetOption With {
                               .Name = "Decoration_InteriorBackgroundColor",
                               .Type = OptionType.Color,
                               .UserPrompt = "Interior Background Color",
                               .DefaultValue = InteriorBackgroundColor,
                               .Value = InteriorBackgroundColor})
        ' Opens the title group, which is followed by its font and then its text, shade and border
        ' colors.
        _temp = Options.AddOption(New SheetOption With {
                                                 .Name = "Decoration_Title_Box",
                                                 .Type = OptionType.Box,
                                                 .UserPrompt = "Settings affecting the title area of the box.",
                                                 .Value = "Title",
                                                 .DisplayFormat = formatInfo})
        ' Font entries store the Font object itself; SetOptions later casts the value back with
        ' CType, so the Value must still hold a Font when it is read.
        _temp = Options.AddOption(New SheetOption With {
                               .Name = "Decoration_TitleFont",
                               .Type = OptionType.Font,
                               .UserPrompt = "Title Font",
                               .DefaultValue = TitleFont,
                               .Value = TitleFont})
        _temp = Options.AddOption(New SheetOption With {
                               .Name = "Decoration_TitleTextColor",
                               .Type = OptionType.Color,
                               .UserPrompt = "Title Text Color",
                               .DefaultValue = TitleTextColor,
                               .Value = TitleTextColor})
        _temp = Options.AddOption(New SheetOption With {
                               .Name = "Decoration_TitleShadeColor",
                               .Type = OptionType.Color,
                               .UserPrompt = "Title Shade Color",
                               .DefaultValue = TitleShadeColor,
                               .Value = TitleShadeColor})
        _temp = Options.AddOption(New SheetOption With {
                               .Name = "Decoration_TitleBorderColor",
                               .Type = OptionType.Color,
                               .UserPrompt = "Title Border Color",
                               .DefaultValue = TitleBorderColor,
                               .Value = TitleBorderColor})
        ' Opens the subhead group, laid out the same way as the title group.
        _temp = Options.AddOption(New SheetOption With {
                                                          .Name = "Decoration_Subhead_Box",
                                                          .Type = OptionType.Box,
                                                          .UserPrompt = "Settings affecting the subheads area of the box.",
                                                          .Value = "Subhead",
                                                          .DisplayFormat = formatInfo})
        ' The subhead font, added first in its group like the title font.
        _temp = Options.AddOption(New SheetOption With {
                               .Name = "Decoration_SubheadFont",
                               .Type = OptionType.Font,
                               .UserPrompt = "Subhead Font",
                               .DefaultValue = SubheadFont,
                               .Value = SubheadFont})
        _temp = Options.AddOption(New SheetOption With {
                               .Name = "Decoration_SubheadTextColor",
                               .Type = OptionType.Color,
                               .UserPrompt = "Subhead Text Color",
                               .DefaultValue = SubheadTextColor,
                               .Value = SubheadTextColor})
        _temp = Options.AddOption(New SheetOption With {
                               .Name = "Decoration_SubheadShadeColor",
                               .Type = OptionType.Color,
                               .UserPrompt = "Subhead Shade Color",
                               .DefaultValue = SubheadShadeColor,
                               .Value = SubheadShadeColor})
        _temp = Options.AddOption(New SheetOption With {
                               .Name = "Decoration_SubheadBorderColor",
                               .Type = OptionType.Color,
                               .UserPrompt = "Subhead Border Color",
                               .DefaultValue = SubheadBorderColor,
                               .Value = SubheadBorderColor})
        ' This single Traits box precedes every regular, bonused, highlighted, alternate and
        ' selected trait entry; no further Box entry is added after it.
        _temp = Options.AddOption(New SheetOption With {
                                                 .Name = "Decoration_Traits_Box",
                                                 .Type = OptionType.Box,
                                                 .UserPrompt = "Settings affecting the traits list area of the box.",
                                                 .Value = "Traits",
                                                 .DisplayFormat = formatInfo})
        ' Regular trait font, followed by the regular text, shade and border colors.
        _temp = Options.AddOption(New SheetOption With {
                               .Name = "Decoration_TraitFont",
                               .Type = OptionType.Font,
                               .UserPrompt = "Trait Font",
                               .DefaultValue = TraitFont,
                               .Value = TraitFont})
        _temp = Options.AddOption(New SheetOption With {
                               .Name = "Decoration_TraitTextColor",
                               .Type = OptionType.Color,
                               .UserPrompt = "Trait Text Color",
                               .DefaultValue = TraitTextColor,
                               .Value = TraitTextColor})
        _temp = Options.AddOption(New SheetOption With {
                               .Name = "Decoration_TraitShadeColor",
                               .Type = OptionType.Color,
                               .UserPrompt = "Trait Shade Color",
                               .DefaultValue = TraitShadeColor,
                               .Value = TraitShadeColor})
        _temp = Options.AddOption(New SheetOption With {
                               .Name = "Decoration_TraitBorderColor",
                               .Type = OptionType.Color,
                               .UserPrompt = "Trait Border Color",
                               .DefaultValue = TraitBorderColor,
                               .Value = TraitBorderColor})
        ' The bonused font is added after the regular colors; this order only sets the order in
        ' which entries are added, since SetOptions looks each one up by name.
        _temp = Options.AddOption(New SheetOption With {
                               .Name = "Decoration_BonusedTraitFont",
                               .Type = OptionType.Font,
                               .UserPrompt = "Bonused Trait Font",
                               .DefaultValue = BonusedTraitFont,
                               .Value = BonusedTraitFont})
        ' Only the non-alternate bonused text color is added here; its alternate partner is added
        ' with the other Alt entries further down.
        _temp = Options.AddOption(New SheetOption With {
                               .Name = "Decoration_BonusedTraitTextColor",
                               .Type = OptionType.Color,
                               .UserPrompt = "Bonused Trait Text Color",
                               .DefaultValue = BonusedTraitTextColor,
                               .Value = BonusedTraitTextColor})
        ' The prompts spell out Highlighted, while the option names keep the Hilited spelling that
        ' SetOptions looks up, so renaming one side alone would break the lookup.
        _temp = Options.AddOption(New SheetOption With {
                               .Name = "Decoration_HilitedTraitTextColor",
                               .Type = OptionType.Color,
                               .UserPrompt = "Highlighted Trait Text Color",
                               .DefaultValue = HilitedTraitTextColor,
                               .Value = HilitedTraitTextColor})
        _temp = Options.AddOption(New SheetOption With {
                               .Name = "Decoration_HilitedTraitShadeColor",
                               .Type = OptionType.Color,
                               .UserPrompt = "Highlighted Trait Shade Color",
                               .DefaultValue = HilitedTraitShadeColor,
                               .Value = HilitedTraitShadeColor})
        _temp = Options.AddOption(New SheetOption With {
                               .Name = "Decoration_HilitedTraitBorderColor",
                               .Type = OptionType.Color,
                               .UserPrompt = "Highlighted Trait Border Color",
                               .DefaultValue = HilitedTraitBorderColor,
                               .Value = HilitedTraitBorderColor})
        ' Alternate-line entries mirror the regular ones with an Alt suffix on both the name and
        ' the prompt.
        _temp = Options.AddOption(New SheetOption With {
                               .Name = "Decoration_TraitTextColorAlt",
                               .Type = OptionType.Color,
                               .UserPrompt = "Trait Text Color Alt",
                               .DefaultValue = TraitTextColorAlt,
                               .Value = TraitTextColorAlt})
        _temp = Options.AddOption(New SheetOption With {
                               .Name = "Decoration_TraitShadeColorAlt",
                               .Type = OptionType.Color,
                               .UserPrompt = "Trait Shade Color Alt",
                               .DefaultValue = TraitShadeColorAlt,
                               .Value = TraitShadeColorAlt})
        _temp = Options.AddOption(New SheetOption With {
                               .Name = "Decoration_TraitBorderColorAlt",
                               .Type = OptionType.Color,
                               .UserPrompt = "Trait Border Color Alt",
                               .DefaultValue = TraitBorderColorAlt,
                               .Value = TraitBorderColorAlt})
        ' Added after the alternate border entry, it ends the alternate group.
        _temp = Options.AddOption(New SheetOption With {
                               .Name = "Decoration_BonusedTraitTextColorAlt",
                               .Type = OptionType.Color,
                               .UserPrompt = "Bonused Trait Text Color Alt",
                               .DefaultValue = BonusedTraitTextColorAlt,
                               .Value = BonusedTraitTextColorAlt})
        ' Selected entries are added in text, shade, border order, matching the order SetOptions
        ' reads them.
        _temp = Options.AddOption(New SheetOption With {
                               .Name = "Decoration_SelectedTraitTextColor",
                               .Type = OptionType.Color,
                               .UserPrompt = "Selected Trait Text Color",
                               .DefaultValue = SelectedTraitTextColor,
                               .Value = SelectedTraitTextColor})
        _temp = Options.AddOption(New SheetOption With {
                               .Name = "Decoration_SelectedTraitShadeColor",
                               .Type = OptionType.Color,
                               .UserPrompt = "Selected Trait Shade Color",
                               .DefaultValue = SelectedTraitShadeColor,
                               .Value = SelectedTraitShadeColor})
        _temp = Options.AddOption(New SheetOption With {
                               .Name = "Decoration_SelectedTraitBorderColor",
                               .Type = OptionType.Color,
                               .UserPrompt = "Selected Trait Border Color",
                               .DefaultValue = SelectedTraitBorderColor,
                               .Value = SelectedTraitBorderColor})
        ' The alternate selected entries close the sheet.
        _temp = Options.AddOption(New SheetOption With {
                               .Name = "Decoration_SelectedTraitTextColorAlt",
                               .Type = OptionType.Color,
                               .UserPrompt = "Selected Trait Text Color Alt",
                               .DefaultValue = SelectedTraitTextColorAlt,
                               .Value = SelectedTraitTextColorAlt})
        _temp = Options.AddOption(New SheetOption With {
                               .Name = "Decoration_SelectedTraitShadeColorAlt",
                               .Type = OptionType.Color,
                               .UserPrompt = "Selected Trait Shade Color Alt",
                               .DefaultValue = SelectedTraitShadeColorAlt,
                               .Value = SelectedTraitShadeColorAlt})
        ' The last entry; SetOptions expects an entry under each of these setting names.
        _temp = Options.AddOption(New SheetOption With {
                               .Name = "Decoration_SelectedTraitBorderColorAlt",
                               .Type = OptionType.Color,
                               .UserPrompt = "Selected Trait Border Color Alt",
                               .DefaultValue = SelectedTraitBorderColorAlt,
                               .Value = SelectedTraitBorderColorAlt})

    End Sub

    ''' <summary>
    ''' Wraps GetOptions with a new manager named Decoration, giving a standalone sheet whose
    ''' entries SetOptions can later read back into this or another instance.
    ''' </summary>
    Public Function GetOptionsSheet() As SheetOptionsManager

        Dim Options As New SheetOptionsManager("Decoration")
        GetOptions(Options)
        Return Options

    End Function

    ''' <summary>
    ''' Reads each setting back by the exact name GetOptions used and assigns it through the
    ''' matching property, so every color setter rebuilds its brush or pen along the way. Box
    ''' entries and SortOrderMarker are not read.
    ''' </summary>
    Public Sub SetOptions(ByVal Options As SheetOptionsManager)

        Dim _TempSheetOption As SheetOption

        ' Each entry's Value is held as an Object, and CType converts it back to Color; the Value
        ' has to hold a Color for this to succeed.
        _TempSheetOption = Options.SheetOption("Decoration_OutsideBorderColor")
        OutsideBorderColor = CType(_TempSheetOption.Value, Color)
        _TempSheetOption = Options.SheetOption("Decoration_InteriorBackgroundColor")
        InteriorBackgroundColor = CType(_TempSheetOption.Value, Color)

        ' Fonts are read first in each group, as they were added; because each setter affects only
        ' its own field and drawing object, reordering these assignments would not change the
        ' result.
        _TempSheetOption = Options.SheetOption("Decoration_TitleFont")
        TitleFont = CType(_TempSheetOption.Value, Font)
        _TempSheetOption = Options.SheetOption("Decoration_TitleTextColor")
        TitleTextColor = CType(_TempSheetOption.Value, Color)
        _TempSheetOption = Options.SheetOption("Decoration_TitleShadeColor")
        TitleShadeColor = CType(_TempSheetOption.Value, Color)
        _TempSheetOption = Options.SheetOption("Decoration_TitleBorderColor")
        TitleBorderColor = CType(_TempSheetOption.Value, Color)

        _TempSheetOption = Options.SheetOption("Decoration_SubheadFont")
        ' As with TitleFont, the Font object from the sheet is stored by reference, not copied.
        SubheadFont = CType(_TempSheetOption.Value, Font)
        _TempSheetOption = Options.SheetOption("Decoration_SubheadTextColor")
        SubheadTextColor = CType(_TempSheetOption.Value, Color)
        _TempSheetOption = Options.SheetOption("Decoration_SubheadShadeColor")
        SubheadShadeColor = CType(_TempSheetOption.Value, Color)
        _TempSheetOption = Options.SheetOption("Decoration_SubheadBorderColor")
        SubheadBorderColor = CType(_TempSheetOption.Value, Color)

        _TempSheetOption = Options.SheetOption("Decoration_TraitFont")
        TraitFont = CType(_TempSheetOption.Value, Font)
        _TempSheetOption = Options.SheetOption("Decoration_TraitTextColor")
        TraitTextColor = CType(_TempSheetOption.Value, Color)
        _TempSheetOption = Options.SheetOption("Decoration_TraitShadeColor")
        TraitShadeColor = CType(_TempSheetOption.Value, Color)
        _TempSheetOption = Options.SheetOption("Decoration_TraitBorderColor")
        TraitBorderColor = CType(_TempSheetOption.Value, Color)
        ' The bonused font and text color are read right after the regular trait entries, as
        ' GetOptions added them.
        _TempSheetOption = Options.SheetOption("Decoration_BonusedTraitFont")
        BonusedTraitFont = CType(_TempSheetOption.Value, Font)
        _TempSheetOption = Options.SheetOption("Decoration_BonusedTraitTextColor")
        BonusedTraitTextColor = CType(_TempSheetOption.Value, Color)

        ' The highlighted settings rebuild the three Hilited drawing objects.
        _TempSheetOption = Options.SheetOption("Decoration_HilitedTraitTextColor")
        HilitedTraitTextColor = CType(_TempSheetOption.Value, Color)
        _TempSheetOption = Options.SheetOption("Decoration_HilitedTraitShadeColor")
        HilitedTraitShadeColor = CType(_TempSheetOption.Value, Color)
        _TempSheetOption = Options.SheetOption("Decoration_HilitedTraitBorderColor")
        HilitedTraitBorderColor = CType(_TempSheetOption.Value, Color)

        ' Alternate colors are read into the Alt properties, including the alternate bonused text
        ' color.
        _TempSheetOption = Options.SheetOption("Decoration_TraitTextColorAlt")
        TraitTextColorAlt = CType(_TempSheetOption.Value, Color)
        _TempSheetOption = Options.SheetOption("Decoration_TraitShadeColorAlt")
        TraitShadeColorAlt = CType(_TempSheetOption.Value, Color)
        _TempSheetOption = Options.SheetOption("Decoration_TraitBorderColorAlt")
        TraitBorderColorAlt = CType(_TempSheetOption.Value, Color)
        _TempSheetOption = Options.SheetOption("Decoration_BonusedTraitTextColorAlt")
        BonusedTraitTextColorAlt = CType(_TempSheetOption.Value, Color)

        ' Selected colors are read in text, shade, border order.
        _TempSheetOption = Options.SheetOption("Decoration_SelectedTraitTextColor")
        SelectedTraitTextColor = CType(_TempSheetOption.Value, Color)
        _TempSheetOption = Options.SheetOption("Decoration_SelectedTraitShadeColor")
        SelectedTraitShadeColor = CType(_TempSheetOption.Value, Color)
        _TempSheetOption = Options.SheetOption("Decoration_SelectedTraitBorderColor")
        SelectedTraitBorderColor = CType(_TempSheetOption.Value, Color)

        ' The alternate selected colors are the last read; once they are set, every brush and pen
        ' reflects the sheet's values.
        _TempSheetOption = Options.SheetOption("Decoration_SelectedTraitTextColorAlt")
        SelectedTraitTextColorAlt = CType(_TempSheetOption.Value, Color)
        _TempSheetOption = Options.SheetOption("Decoration_SelectedTraitShadeColorAlt")
        SelectedTraitShadeColorAlt = CType(_TempSheetOption.Value, Color)
        _TempSheetOption = Options.SheetOption("Decoration_SelectedTraitBorderColorAlt")
        SelectedTraitBorderColorAlt = CType(_TempSheetOption.Value, Color)

    End Sub

End Class
