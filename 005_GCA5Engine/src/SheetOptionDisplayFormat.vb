' Holds the colors, border style and caption spacing that a sheet option panel is drawn with, as
' one serializable settings object. The parameterless constructor fills in system window colors
' and neutral defaults. The copy constructor and CopyTo move each of the eight values one at a
' time, so a format can be cloned or written into an existing instance. Both copy routines go
' through the public properties. A property added later must be added to the constructors and
' CopyTo for it to be carried along.
Imports System.Drawing
Imports System.Windows.Forms

<Serializable()> _
Public Class SheetOptionDisplayFormat
    Private _BackColor As Color              'GUI BACK COLOR FOR WINDOW
    Private _ForeColor As Color              'GUI FORE COLOR USED IN GUI
    Private _BorderStyle As BorderStyle    ''GUI BORDER STYLE
    Private _CaptionLeadSpace As Integer     'GUI LABEL LEADSPACE
    Private _CaptionFollowSpace As Integer   'GUI LABEL FOLLOWSPACE
    Private _CaptionLocalBackColor As Color  'GUI LABEL COLOR USED IN GUI WHEN LOCAL DIFFERS FROM GENERAL FORMAT
    ''' <summary>
    ''' Colors for the description box area. Unlike the window colors, these start as fixed named
    ''' colors rather than system colors.
    ''' </summary>
    Private _BoxDescriptionBackColor As Color
    Private _BoxDescriptionForeColor As Color

    Public Property BackColor() As Color
        Get
            Return _BackColor
        End Get
        Set(ByVal value As Color)
            _BackColor = value
        End Set
    End Property
    Public Property ForeColor() As Color
        Get
            Return _ForeColor
        End Get
        Set(ByVal value As Color)
            _ForeColor = value
        End Set
    End Property
    Public Property BorderStyle() As BorderStyle
        Get
            Return _BorderStyle
        End Get
        Set(ByVal value As BorderStyle)
            _BorderStyle = value
        End Set
    End Property
    Public Property CaptionLeadSpace() As Integer
        Get
            Return _CaptionLeadSpace
        End Get
        Set(ByVal value As Integer)
            _CaptionLeadSpace = value
        End Set
    End Property
    Public Property CaptionFollowSpace() As Integer
        Get
            Return _CaptionFollowSpace
        End Get
        Set(ByVal value As Integer)
            _CaptionFollowSpace = value
        End Set
    End Property
    Public Property CaptionLocalBackColor() As Color
        Get
            Return _CaptionLocalBackColor
        End Get
        Set(ByVal value As Color)
            _CaptionLocalBackColor = value
        End Set
    End Property

    Public Property BoxDescriptionBackColor() As Color
        Get
            Return _BoxDescriptionBackColor
        End Get
        Set(ByVal value As Color)
            _BoxDescriptionBackColor = value
        End Set
    End Property

    Public Property BoxDescriptionForeColor() As Color
        Get
            Return _BoxDescriptionForeColor
        End Get
        Set(ByVal value As Color)
            _BoxDescriptionForeColor = value
        End Set
    End Property


    ''' <summary>
    ''' Defaults are the window and window-text system colors, no border, zero caption spacing and a
    ''' transparent local caption color, so the local color adds no visible tint until it is set.
    ''' </summary>
    Public Sub New()
        BackColor = SystemColors.Window
        ForeColor = SystemColors.WindowText
        BorderStyle = BorderStyle.None
        CaptionLeadSpace = 0
        CaptionFollowSpace = 0
        CaptionLocalBackColor = Color.Transparent
        BoxDescriptionBackColor = Color.WhiteSmoke
        BoxDescriptionForeColor = Color.Black
    End Sub
    ''' <summary>
    ''' Builds an independent copy of Source. Color and BorderStyle are value types and the spacings
    ''' are integers, so no state stays shared with Source afterwards.
    ''' </summary>
    Public Sub New(ByVal Source As SheetOptionDisplayFormat)
        BackColor = Source.BackColor
        ForeColor = Source.ForeColor
        BorderStyle = Source.BorderStyle
        CaptionLeadSpace = Source.CaptionLeadSpace
        CaptionFollowSpace = Source.CaptionFollowSpace
        CaptionLocalBackColor = Source.CaptionLocalBackColor
        BoxDescriptionBackColor = Source.BoxDescriptionBackColor
        BoxDescriptionForeColor = Source.BoxDescriptionForeColor
    End Sub
    ''' <summary>
    ''' Does the reverse of the copy constructor: it overwrites all eight values of an existing
    ''' Target, so other code that already holds a reference to Target sees the change.
    ''' </summary>
    Public Sub CopyTo(ByVal Target As SheetOptionDisplayFormat)
        Target.BackColor = BackColor
        Target.ForeColor = ForeColor
        Target.BorderStyle = BorderStyle
        Target.CaptionLeadSpace = CaptionLeadSpace
        Target.CaptionFollowSpace = CaptionFollowSpace
        Target.CaptionLocalBackColor = CaptionLocalBackColor
        Target.BoxDescriptionBackColor = BoxDescriptionBackColor
        Target.BoxDescriptionForeColor = BoxDescriptionForeColor
    End Sub
End Class
