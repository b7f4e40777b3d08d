' Shows a trait's limited uses as a grid of check boxes, optionally split into sections, with a
' caption, Max/Used text boxes and a ticker label above and below. Counts live in MyUsed and the
' 1-based MyUsedBySection array. Mouse handlers on lblCheckBoxes turn clicks and drags into count
' changes, raise CountsChanged, refresh the text boxes and invalidate the box area; its Paint
' handler calls CreateMyBoxes and then draws every box. AdjustDisplay lays out the header and ends
' by computing DesiredHeight. Settings round-trip through a comma-separated tag string and a
' property-grid dialog. SuspendRefresh and ResumeRefresh bracket batches of changes, because
' NoRefresh makes RefreshText, AdjustDisplay, RefreshMyBoxes and PaintMyBoxes return at once.
Option Explicit On

Imports System.ComponentModel
Imports GCA5Engine

''' <summary>
''' Arrays of boxes and per-section counts are used from index 1 upward, and index 0 is never read,
''' so every loop here starts at 1.
''' </summary>
Public Class MiserCheckBlock

    ''' <summary>
    ''' A named drawing style for one box. ShadeColor fills the whole box cell, FillColor fills the
    ''' padded inner square, BoxColor outlines that square, and TickStyle picks the bitmap drawn on
    ''' checked boxes. RecalcAltBoxes looks styles up by name in BoxStyles.
    ''' </summary>
    Private Class BoxFieldStyle
        ''' <summary>
        ''' Chooses the resource bitmap PaintMyBoxes draws on a checked box. Any value other than
        ''' Cross or CrossGray, including Tick, draws the plain tick.
        ''' </summary>
        Public Enum TickMarkType
            Tick = 0
            Cross = 10
            CrossGray = 11
        End Enum
        Private MyPixelPadding As Integer = 1
        Public Property Name As String = ""
        Public Property ShadeColor As Color = Color.Transparent
        Public Property FillColor As Color = Color.Transparent
        Public Property BoxColor As Color = Color.Black
        Public Property TickStyle As TickMarkType = TickMarkType.Tick
        ''' <summary>
        ''' Clamped to 0..5 on set, so 9 stores 5 and -2 stores 0. PaintMyBoxes insets the outlined
        ''' inner square by this many pixels on each side.
        ''' </summary>
        Public Property PixelPadding As Integer
            Get
                Return MyPixelPadding
            End Get
            Set(ByVal value As Integer)
                MyPixelPadding = value
                If MyPixelPadding < 0 Then MyPixelPadding = 0
                If MyPixelPadding > 5 Then MyPixelPadding = 5
            End Set
        End Property
        ''' <summary>
        ''' Writes the backing field directly, skipping the setter. The Source getter returns a
        ''' value its own setter already clamped, so the 0..5 range still holds.
        ''' </summary>
        Public Sub CopyFrom(ByVal Source As BoxFieldStyle)
            Name = Source.Name
            ShadeColor = Source.ShadeColor
            FillColor = Source.FillColor
            BoxColor = Source.BoxColor
            MyPixelPadding = Source.PixelPadding
            TickStyle = Source.TickStyle
        End Sub
    End Class
    ''' <summary>
    ''' One drawn check box inside lblCheckBoxes, with pixel location and size, its 1-based section
    ''' number and its drag state. Right and Bottom are Left+Width and Top+Height, and the mouse hit
    ''' tests use inclusive comparisons. A point on the shared edge of two adjacent boxes therefore
    ''' hits the lower-numbered box, because each scan exits at its first match.
    ''' </summary>
    Private Class BoxField
        Public Property Location As New Point(0, 0)
        Public Property Size As New Size(16, 16)
        Public Property Checked As Boolean = False
        Public Property Section As Integer = 1
        ''' <summary>
        ''' PaintMyBoxes fills boxes that have DragChecked set with the selection color. It draws
        ''' DragNumber in an oval at the box's top-left corner.
        ''' </summary>
        Public Property DragChecked As Boolean = False
        Public Property DragNumber As Integer = 0
        Public Property BoxStyle As New BoxFieldStyle
        Public ReadOnly Property Right As Integer
            Get
                Return Location.X + Size.Width
            End Get
        End Property
        Public ReadOnly Property Bottom As Integer
            Get
                Return Location.Y + Size.Height
            End Get
        End Property
        Public ReadOnly Property Left As Integer
            Get
                Return Location.X
            End Get
        End Property
        Public ReadOnly Property Top As Integer
            Get
                Return Location.Y
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Styles keyed by name. RecalcAltBoxes reads the "red" entry by indexer as soon as any alt-box
    ''' rule exists, so that key must be present or the Dictionary throws KeyNotFoundException.
    ''' </summary>
    Private BoxStyles As Dictionary(Of String, BoxFieldStyle)
    ''' <summary>
    ''' The Default* colors are the reference values for GetSettingsTags, which writes a color tag
    ''' only when the current color differs from its default here.
    ''' </summary>
    Private DefaultCheckboxesBackColor As Color
    Private DefaultTextBoxesBackColor As Color
    Private DefaultTextBoxesForeColor As Color
    Private DefaultTickerBackColor As Color
    Private DefaultTickerForeColor As Color
    Private DefaultCaptionBackColor As Color
    Private DefaultCaptionForeColor As Color
    Private DefaultSelectionColor As Color
    Private DefaultInsetNumberBackColor As Color
    Private DefaultInsetNumberForeColor As Color
    Private DefaultSectionLineColor As Color
    ''' <summary>
    ''' Re-entrancy guard for PaintMyBoxes. It is true only while a paint pass is running, and a
    ''' nested call returns without drawing.
    ''' </summary>
    Private Loading As Boolean
    ''' <summary>
    ''' When true, every text, layout and repaint routine returns at once. ResumeRefresh clears it
    ''' and redoes all three.
    ''' </summary>
    Private NoRefresh As Boolean
    ''' <summary>
    ''' Computed by GetDesiredHeight. MyDesiredCheckBoxesHeight is raised there to at least one box
    ''' height whenever check boxes are shown.
    ''' </summary>
    Private MyDesiredHeight As Integer
    Private MyDesiredCheckBoxesHeight As Integer
    ''' <summary>
    ''' MyMax is boxes per section times sections, for example 5 × 2 = 10. MyUsed is the total
    ''' checked across all sections.
    ''' </summary>
    Private MyMax As Integer
    Private MyUsed As Integer
    Private MyCaption As String
    Private MyAutoSize As Boolean
    Private MyInvertFillOrder As Boolean
    Private MyShowTextBoxes As Boolean
    Private MyShowCheckBoxes As Boolean
    Private MyShowCaption As Boolean
    Private MyOuterCheckboxDrawingPadding As Padding
    Private MyCheckboxesBackColor As Color
    Private MyTickerBackColor As Color
    Private MyTextBoxesBackColor As Color
    Private MyCaptionBackColor As Color
    Private MyTickerForeColor As Color
    Private MyTextBoxesForeColor As Color
    Private MyCaptionForeColor As Color
    Private MySelectionColor As Color
    Private MyInsetNumberBackColor As Color
    Private MyInsetNumberForeColor As Color
    Private MySectionLineColor As Color
    Private MyStandardBoxSpacing As Integer
    Private MyGroupBySpacing As Integer
    Private MyGroupBy As Integer
    Private MyUseLargerBoxes As Boolean
    Private MyBoxSize As Size
    Private MyDisplaySections As Integer
    Private MyBoxesPerSection As Integer
    Private MyTrackUsesBySection As Boolean
    ''' <summary>
    ''' Y coordinates of the lines PaintMyBoxes draws between sections. Indices 1 through sections-1
    ''' are read.
    ''' </summary>
    Private MySectionBreaks() As Integer
    ''' <summary>
    ''' Checked count per section, indexed 1..MyDisplaySections. When uses are not tracked by
    ''' section, only index 1 carries the count.
    ''' </summary>
    Private MyUsedBySection() As Integer
    ''' <summary>
    ''' Two-dimensional box table; nothing in this class reads it, so its layout is set elsewhere.
    ''' </summary>
    Private MyBoxesBySection(,) As BoxField
    Private MyShowTicker As Boolean
    Private MyCompactHeader As Boolean
    Private MyBoxes() As BoxField
    ''' <summary>
    ''' Maps the number computed by each alt-box rule to the style chosen for it. RecalcAltBoxes
    ''' rebuilds it from the two parallel collections below.
    ''' </summary>
    Private MyAltBoxes As Dictionary(Of Integer, BoxFieldStyle)
    Private MyAltBoxNames As Collection
    Private MyAltBoxRules As Collection
    ''' <summary>
    ''' Drag state. m_MouseBoxStart is the box under the pointer at left-button down and
    ''' m_MouseBoxEnd is the last box hovered. m_MouseBoxCurrent is the box under the pointer now,
    ''' and 0 means none.
    ''' </summary>
    Private m_MouseDown As Boolean
    Private m_MouseBoxStart As Integer
    Private m_MouseBoxEnd As Integer
    Private m_MouseBoxCurrent As Integer
    ''' <summary>
    ''' Box indices chosen by the current drag, each keyed by its own string form. m_DragForward
    ''' records whether the drag ran toward higher indices.
    ''' </summary>
    Private m_DragBoxes As Collection
    Private m_DragForward As Boolean
    Private MySolverTrait As GCA5Engine.GCATrait
    Private WithEvents dialog As frmPropertyGrid

    ''' <summary>
    ''' Raised after a user click or drag changes counts. SetUsedBySections also raises it when,
    ''' while tracking by section, the list it receives has a different length than the section
    ''' count.
    ''' </summary>
    Public Event CountsChanged(sender As Control)
    Public Event TickerChanged(sender As Control, TickerText As String) 'Triggers on usage di/check.
    Public Event SettingsChanged(sender As Control)

    ''' <summary>
    ''' InitializeComponent runs first so the child controls exist before settings touch them. The
    ''' Clear call then needs m_DragBoxes to exist; it is declared without New, so it must be
    ''' created by the time ResetSettingsToDefaults returns.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        ResetSettingsToDefaults()
        m_DragBoxes.Clear()

    End Sub

    <Category("Data"), Description("The GCATrait that owns the Uses being shown here."),
   EditorBrowsable(System.ComponentModel.EditorBrowsableState.Always),
   Browsable(True), SettingsBindable(True), Bindable(True),
   DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Property SolverTrait As GCA5Engine.GCATrait
        Get
            Return MySolverTrait
        End Get
        Set(ByVal value As GCA5Engine.GCATrait)
            MySolverTrait = value
        End Set
    End Property

    <Category("Data"), Description("The maximum number of uses (per section) to display or allow."),
     EditorBrowsable(System.ComponentModel.EditorBrowsableState.Always),
     Browsable(True), SettingsBindable(True), Bindable(True),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Property Uses As Integer
        Get
            Return MyBoxesPerSection
        End Get
        Set(ByVal value As Integer)
            MyBoxesPerSection = value
            If MyBoxesPerSection < 1 Then MyBoxesPerSection = 1
            If MyDisplaySections < 1 Then MyDisplaySections = 1
            MyMax = Me.Uses * MyDisplaySections
            RefreshText()
            RefreshMyBoxes()
        End Set
    End Property

    <Category("Data"), Description("The Used value, which is a plus-delimited string of Used values for each section: X+Y+Z. If not tracking by section, all uses are section 1."),
     EditorBrowsable(System.ComponentModel.EditorBrowsableState.Always),
     Browsable(True), SettingsBindable(True), Bindable(True),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Property Used As String
        Get
            Return GetUsedBySections()
        End Get
        Set(ByVal value As String)
            SetUsedBySections(value)
        End Set
    End Property

    <Category("Data"), Description("The string representing the style names and formulas for showing alternate boxes."),
     EditorBrowsable(System.ComponentModel.EditorBrowsableState.Always),
     Browsable(True), SettingsBindable(True), Bindable(True),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Property AlternateBoxes As String
        Get
            Return GetAltBoxSettingsString()
        End Get
        Set(ByVal value As String)
            SetAltBoxSettingsFromString(value)
            RefreshMyBoxes()
        End Set
    End Property

    <Category("Appearance"), Description("Shows the last operations in a label at the bottom."),
     EditorBrowsable(System.ComponentModel.EditorBrowsableState.Always),
     Browsable(True), SettingsBindable(True), Bindable(True),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Property ShowTicker As Boolean
        Get
            Return MyShowTicker
        End Get
        Set(ByVal value As Boolean)
            MyShowTicker = value
            AdjustDisplay()
        End Set
    End Property

    <Category("Appearance"), Description("Shows the available uses before the consumed ones instead of after."),
     EditorBrowsable(System.ComponentModel.EditorBrowsableState.Always),
     Browsable(True), SettingsBindable(True), Bindable(True),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Property InvertFillOrder As Boolean
        Get
            Return MyInvertFillOrder
        End Get
        Set(ByVal value As Boolean)
            MyInvertFillOrder = value
            RefreshMyBoxes()
        End Set
    End Property

    <Category("Appearance"), Description("Display the check boxes in groups of this number."),
     EditorBrowsable(System.ComponentModel.EditorBrowsableState.Always),
     Browsable(True), SettingsBindable(True), Bindable(True),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Property GroupBy As Integer
        Get
            Return MyGroupBy
        End Get
        Set(ByVal value As Integer)
            MyGroupBy = value
            If MyGroupBy < 0 Then MyGroupBy = 0
            RefreshMyBoxes()
            AdjustDisplay()
        End Set
    End Property

    <Category("Appearance"), Description("Allows for using 24x24 pixel check boxes instead of 16x16."),
     EditorBrowsable(System.ComponentModel.EditorBrowsableState.Always),
     Browsable(True), SettingsBindable(True), Bindable(True),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Property UseLargerBoxes As Boolean
        Get
            Return MyUseLargerBoxes
        End Get
        Set(ByVal value As Boolean)
            MyUseLargerBoxes = value
            RefreshMyBoxes()
            AdjustDisplay()
        End Set
    End Property


    <Category("Appearance"), Description("The background color of just the checkboxes region of the component."),
     EditorBrowsable(System.ComponentModel.EditorBrowsableState.Always),
     Browsable(True), SettingsBindable(True), Bindable(True),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Property CheckBoxesBackColor As Color
        Get
            Return MyCheckboxesBackColor
        End Get
        Set(ByVal value As Color)
            MyCheckboxesBackColor = value
            RefreshMyBoxes()
        End Set
    End Property


    <Category("Appearance"), Description("The background color of just the ticker region of the component."),
     EditorBrowsable(System.ComponentModel.EditorBrowsableState.Always),
     Browsable(True), SettingsBindable(True), Bindable(True),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Property TickerBackColor As Color
        Get
            Return MyTickerBackColor
        End Get
        Set(ByVal value As Color)
            MyTickerBackColor = value
            AdjustDisplay()
        End Set
    End Property

    <Category("Appearance"), Description("The foreground color of just the ticker region of the component."),
     EditorBrowsable(System.ComponentModel.EditorBrowsableState.Always),
     Browsable(True), SettingsBindable(True), Bindable(True),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Property TickerForeColor As Color
        Get
            Return MyTickerForeColor
        End Get
        Set(ByVal value As Color)
            MyTickerForeColor = value
            AdjustDisplay()
        End Set
    End Property

    <Category("Appearance"), Description("The background color of just the top caption region of the component."),
     EditorBrowsable(System.ComponentModel.EditorBrowsableState.Always),
     Browsable(True), SettingsBindable(True), Bindable(True),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Property CaptionBackColor As Color
        Get
            Return MyCaptionBackColor
        End Get
        Set(ByVal value As Color)
            MyCaptionBackColor = value
            AdjustDisplay()
        End Set
    End Property

    <Category("Appearance"), Description("The foreground color of just the top caption region of the component."),
     EditorBrowsable(System.ComponentModel.EditorBrowsableState.Always),
     Browsable(True), SettingsBindable(True), Bindable(True),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Property CaptionForeColor As Color
        Get
            Return MyCaptionForeColor
        End Get
        Set(ByVal value As Color)
            MyCaptionForeColor = value
            AdjustDisplay()
        End Set
    End Property

    <Category("Appearance"), Description("The background color of just the text boxes panel."),
     EditorBrowsable(System.ComponentModel.EditorBrowsableState.Always),
     Browsable(True), SettingsBindable(True), Bindable(True),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Property TextBoxesBackColor As Color
        Get
            Return MyTextBoxesBackColor
        End Get
        Set(ByVal value As Color)
            MyTextBoxesBackColor = value
            AdjustDisplay()
        End Set
    End Property

    <Category("Appearance"), Description("The foreground color of just the text boxes panel."),
     EditorBrowsable(System.ComponentModel.EditorBrowsableState.Always),
     Browsable(True), SettingsBindable(True), Bindable(True),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Property TextBoxesForeColor As Color
        Get
            Return MyTextBoxesForeColor
        End Get
        Set(ByVal value As Color)
            MyTextBoxesForeColor = value
            AdjustDisplay()
        End Set
    End Property

    <Category("Appearance"), Description("The background color of currently selected check boxes."), 
     EditorBrowsable(System.ComponentModel.EditorBrowsableState.Always),
     Browsable(True), SettingsBindable(True), Bindable(True),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Property SelectionColor As Color
        Get
            Return MySelectionColor
        End Get
        Set(ByVal value As Color)
            MySelectionColor = value
        End Set
    End Property

    <Category("Appearance"), Description("The background color for the oval behind the selection number when drag-selecting check boxes."),
         EditorBrowsable(System.ComponentModel.EditorBrowsableState.Always),
         Browsable(True), SettingsBindable(True), Bindable(True),
         DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Property InsetNumberBackColor As Color
        Get
            Return MyInsetNumberBackColor
        End Get
        Set(ByVal value As Color)
            MyInsetNumberBackColor = value
        End Set
    End Property

    <Category("Appearance"), Description("The text color for the number drawn on the oval when drag-selecting check boxes."),
         EditorBrowsable(System.ComponentModel.EditorBrowsableState.Always),
         Browsable(True), SettingsBindable(True), Bindable(True),
         DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Property InsetNumberForeColor As Color
        Get
            Return MyInsetNumberForeColor
        End Get
        Set(ByVal value As Color)
            MyInsetNumberForeColor = value
        End Set
    End Property

    <Category("Appearance"), Description("The color of the line separating the sections."),
         EditorBrowsable(System.ComponentModel.EditorBrowsableState.Always),
         Browsable(True), SettingsBindable(True), Bindable(True),
         DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Property SectionLineColor As Color
        Get
            Return MySectionLineColor
        End Get
        Set(ByVal value As Color)
            MySectionLineColor = value
        End Set
    End Property

    <Category("Appearance"), Description("Show the check boxes section of the control."),
    EditorBrowsable(System.ComponentModel.EditorBrowsableState.Always),
    Browsable(True), SettingsBindable(True), Bindable(True),
    DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Property ShowCheckBoxes As Boolean
        Get
            Return MyShowCheckBoxes
        End Get
        Set(ByVal value As Boolean)
            MyShowCheckBoxes = value
            AdjustDisplay()
        End Set
    End Property
    <Category("Appearance"), Description("The text associated with the control."), 
     EditorBrowsable(System.ComponentModel.EditorBrowsableState.Always),
     Browsable(True), SettingsBindable(True), Bindable(True),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Overrides Property Text As String
        Get
            Return MyCaption
        End Get
        Set(ByVal value As String)
            MyCaption = value
            RefreshText()
        End Set
    End Property

    <Category("Appearance"), Description("Shows the text entry boxes."),
     EditorBrowsable(System.ComponentModel.EditorBrowsableState.Always),
     Browsable(True), SettingsBindable(True), Bindable(True),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Property ShowTextBoxes As Boolean
        Get
            Return MyShowTextBoxes
        End Get
        Set(ByVal value As Boolean)
            MyShowTextBoxes = value
            AdjustDisplay()
        End Set
    End Property
    <Category("Appearance"), Description("Shows the text property of the control as a caption at the top."),
     EditorBrowsable(System.ComponentModel.EditorBrowsableState.Always),
     Browsable(True), SettingsBindable(True), Bindable(True),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Property ShowCaption As Boolean
        Get
            Return MyShowCaption
        End Get
        Set(ByVal value As Boolean)
            MyShowCaption = value
            AdjustDisplay()
        End Set
    End Property

    <Category("Appearance"), Description("Shows the header block (caption and text boxes) in a more compact format."),                                                       
     EditorBrowsable(System.ComponentModel.EditorBrowsableState.Always),
     Browsable(True), SettingsBindable(True), Bindable(True),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Property CompactHeader As Boolean
        Get
            Return MyCompactHeader
        End Get
        Set(ByVal value As Boolean)
            MyCompactHeader = value
            AdjustDisplay()
        End Set
    End Property

    <Category("Layout"), Description("Specifies whether the control will automatically size itself to fit its contents (only adjusts height)."),
     EditorBrowsable(System.ComponentModel.EditorBrowsableState.Always),
     Browsable(True), SettingsBindable(True), Bindable(True),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Overrides Property AutoSize() As Boolean
        Get
            Return MyAutoSize
        End Get
        Set(ByVal value As Boolean)
            MyAutoSize = value
            RefreshMyBoxes()
            AdjustDisplay()
        End Set
    End Property

    <Category("Layout"), Description("Specifies the number of 'sections' the total number of check boxes will be divided into."),
       EditorBrowsable(System.ComponentModel.EditorBrowsableState.Always),
       Browsable(True), SettingsBindable(True), Bindable(True),
       DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Property NumberOfSections As Integer
        Get
            Return MyDisplaySections
        End Get
        Set(ByVal value As Integer)
            MyDisplaySections = value
            If MyDisplaySections < 1 Then MyDisplaySections = 1
            ReDim MyUsedBySection(MyDisplaySections)
            If MyBoxesPerSection < 1 Then MyBoxesPerSection = 1
            MyMax = MyBoxesPerSection * MyDisplaySections
            RefreshMyBoxes()
            AdjustDisplay()
        End Set
    End Property

    <Category("Data"), Description("Specifies whether uses checked off stay within that section and are not grouped together within the entire block."),
     EditorBrowsable(System.ComponentModel.EditorBrowsableState.Always),
     Browsable(True), SettingsBindable(True), Bindable(True),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Property TrackUsesBySection As Boolean
        Get
            Return MyTrackUsesBySection
        End Get
        Set(ByVal value As Boolean)
            MyTrackUsesBySection = value
            RecalcUsedForUsedBySection()
            RefreshMyBoxes()
            AdjustDisplay()
        End Set
    End Property

    ''' <summary>
    ''' Same text as AlternateBoxes without the repaint, and it carries no designer attributes.
    ''' </summary>
    Public Property AltBoxSettingsString As String
        Get
            Return GetAltBoxSettingsString()
        End Get
        Set(ByVal value As String)
            SetAltBoxSettingsFromString(value)
        End Set
    End Property

    Public ReadOnly Property DesiredHeight As Integer
        Get
            Return MyDesiredHeight
        End Get
    End Property

    ''' <summary>
    ''' Use around batches of property changes. While suspended, no layout, text update or repaint
    ''' happens at all.
    ''' </summary>
    Public Sub SuspendRefresh()
        NoRefresh = True
    End Sub

    ''' <summary>
    ''' Clears the flag and then redoes repaint, layout and text together, since any of them may
    ''' have been skipped.
    ''' </summary>
    Public Sub ResumeRefresh()
        NoRefresh = False
        RefreshMyBoxes()
        AdjustDisplay()
        RefreshText()
    End Sub

    ''' <summary>
    ''' Finds the box under the pointer. If none is there, start stays 0, and MouseMove will never
    ''' build a drag set for this press because it requires a nonzero start.
    ''' </summary>
    Private Sub lblCheckBoxes_MouseDown(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles lblCheckBoxes.MouseDown
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            m_MouseDown = True
            m_MouseBoxStart = 0
            m_MouseBoxEnd = 0
            m_MouseBoxCurrent = 0
            For I = 1 To UBound(MyBoxes)
                With MyBoxes(I)
                    If .Left <= e.X AndAlso .Right >= e.X AndAlso .Top <= e.Y AndAlso .Bottom >= e.Y Then
                        m_MouseBoxStart = I
                        m_MouseBoxEnd = I
                        m_MouseBoxCurrent = I
                        Exit For
                    End If
                End With
            Next
            RefreshMyBoxes()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds m_DragBoxes from scratch on every move while the left button is held. Leaving all
    ''' boxes sets current to 0 but keeps the last hovered end, so the range persists.
    ''' </summary>
    Private Sub lblCheckBoxes_MouseMove(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles lblCheckBoxes.MouseMove
        If Not m_MouseDown Then Exit Sub
        m_MouseBoxCurrent = 0
        For I = 1 To UBound(MyBoxes)
            With MyBoxes(I)
                If .Left <= e.X AndAlso .Right >= e.X AndAlso .Top <= e.Y AndAlso .Bottom >= e.Y Then
                    m_MouseBoxEnd = I
                    m_MouseBoxCurrent = I
                    Exit For
                End If
            End With
        Next
        ' A drag set is built only when both endpoints are checked (clearing) or both unchecked
        ' (checking); mixed endpoints leave it empty. When tracking by section, endpoints in
        ' different sections also leave it empty. Start 6 and end 3, both unchecked, gives keys
        ' "3" to "6" with m_DragForward False.
        If m_MouseBoxStart <> 0 AndAlso m_MouseBoxEnd <> 0 Then
            m_DragBoxes.Clear()
            If MyBoxes(m_MouseBoxStart).Section <> MyBoxes(m_MouseBoxEnd).Section AndAlso MyTrackUsesBySection Then
                'Don't do nuthin!
            Else
                If MyBoxes(m_MouseBoxStart).Checked AndAlso MyBoxes(m_MouseBoxEnd).Checked Then 'Clearing boxes
                    If m_MouseBoxStart <= m_MouseBoxEnd Then
                        m_DragForward = True
                        For J = m_MouseBoxStart To m_MouseBoxEnd
                            m_DragBoxes.Add(J, J.ToString)
                        Next
                    Else
                        m_DragForward = False
                        For J = m_MouseBoxEnd To m_MouseBoxStart
                            m_DragBoxes.Add(J, J.ToString)
                        Next
                    End If
                ElseIf Not MyBoxes(m_MouseBoxStart).Checked AndAlso Not MyBoxes(m_MouseBoxEnd).Checked Then 'Checking boxes
                    If m_MouseBoxStart <= m_MouseBoxEnd Then
                        m_DragForward = True
                        For J = m_MouseBoxStart To m_MouseBoxEnd
                            m_DragBoxes.Add(J, J.ToString)
                        Next
                    Else
                        m_DragForward = False
                        For J = m_MouseBoxEnd To m_MouseBoxStart
                            m_DragBoxes.Add(J, J.ToString)
                        Next
                    End If
                End If
            End If
        End If
        RefreshMyBoxes()
    End Sub

    ''' <summary>
    ''' Right button opens the popup menu at the pointer's screen position. Left button ends the
    ''' press: release outside every box cancels any drag, release on the start box counts as a
    ''' single click, and otherwise a non-empty drag set is applied.
    ''' </summary>
    Private Sub lblCheckBoxes_MouseUp(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles lblCheckBoxes.MouseUp
        Dim P As Point
        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            P = CType(sender, Control).PointToScreen(e.Location)
            mnuPopUp.Show(P)
        End If
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            m_MouseDown = False
            m_MouseBoxCurrent = 0
            For I = 1 To UBound(MyBoxes)
                With MyBoxes(I)
                    If .Left <= e.X AndAlso .Right >= e.X AndAlso .Top <= e.Y AndAlso .Bottom >= e.Y Then
                        m_MouseBoxEnd = I
                        m_MouseBoxCurrent = I
                        Exit For
                    End If
                End With
            Next
            If m_MouseBoxCurrent = 0 Then
                m_DragBoxes.Clear()
                m_MouseBoxEnd = 0
                RefreshMyBoxes()
                Exit Sub
            End If
            If m_MouseBoxEnd = m_MouseBoxStart AndAlso m_MouseBoxEnd <> 0 Then
                ClickedOnBox(MyBoxes(m_MouseBoxEnd))
            ElseIf m_DragBoxes.Count > 0 Then
                DragSelectBoxes()
            Else
                m_DragBoxes.Clear()
                m_MouseBoxEnd = 0
                m_MouseBoxCurrent = 0
                RefreshMyBoxes()
            End If
        End If
    End Sub

    ''' <summary>
    ''' All drawing of the box area goes through PaintMyBoxes, so invalidating lblCheckBoxes is how
    ''' every other routine asks for a redraw.
    ''' </summary>
    Private Sub lblCheckBoxes_Paint(sender As System.Object, e As System.Windows.Forms.PaintEventArgs) Handles lblCheckBoxes.Paint
        PaintMyBoxes(e.Graphics)
    End Sub

    ''' <summary>
    ''' This handler and the other MouseUp handlers below share one purpose: a right-click anywhere
    ''' in the header, ticker or box area opens the same popup menu at the pointer.
    ''' </summary>
    Private Sub lblTicker_MouseUp(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles lblTicker.MouseUp
        Dim P As Point
        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            P = CType(sender, Control).PointToScreen(e.Location)
            mnuPopUp.Show(P)
        End If
    End Sub
    Private Sub lblCaption_MouseUp(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles lblCaption.MouseUp
        Dim P As Point
        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            P = CType(sender, Control).PointToScreen(e.Location)
            mnuPopUp.Show(P)
        End If
    End Sub

    Private Sub pnlTopBlock_MouseUp(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles pnlTopBlock.MouseUp
        Dim P As Point
        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            P = CType(sender, Control).PointToScreen(e.Location)
            mnuPopUp.Show(P)
        End If
    End Sub
    Private Sub pnlUses_MouseUp(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles pnlUses.MouseUp
        Dim P As Point
        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            P = CType(sender, Control).PointToScreen(e.Location)
            mnuPopUp.Show(P)
        End If
    End Sub

    Private Sub lblMax_MouseUp(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles lblMax.MouseUp
        Dim P As Point
        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            P = CType(sender, Control).PointToScreen(e.Location)
            mnuPopUp.Show(P)
        End If
    End Sub
    Private Sub lblUsed_MouseUp(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles lblUsed.MouseUp
        Dim P As Point
        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            P = CType(sender, Control).PointToScreen(e.Location)
            mnuPopUp.Show(P)
        End If
    End Sub

    ''' <summary>
    ''' Flips the field directly and lays out again. This bypasses the ShowCaption setter, and no
    ''' SettingsChanged event is raised; the text-box and ticker toggles below work the same way.
    ''' </summary>
    Private Sub mnuCaption_Click(sender As System.Object, e As System.EventArgs) Handles mnuCaption.Click
        If MyShowCaption Then
            MyShowCaption = False
        Else
            MyShowCaption = True
        End If
        AdjustDisplay()
    End Sub

    Private Sub mnuTextBoxes_Click(sender As System.Object, e As System.EventArgs) Handles mnuTextBoxes.Click
        If MyShowTextBoxes Then
            MyShowTextBoxes = False
        Else
            MyShowTextBoxes = True
        End If
        AdjustDisplay()
    End Sub

    Private Sub mnuTicker_Click(sender As System.Object, e As System.EventArgs) Handles mnuTicker.Click
        If MyShowTicker Then
            MyShowTicker = False
        Else
            MyShowTicker = True
        End If
        AdjustDisplay()
    End Sub

    Private Sub mnuSettings_Click(sender As System.Object, e As System.EventArgs) Handles mnuSettings.Click
        DoChangeSettings()
    End Sub

    ''' <summary>
    ''' Syncs each menu item's check mark with the current flag just before the menu appears,
    ''' because the flags can also change through properties and tags.
    ''' </summary>
    Private Sub mnuPopUp_Opening(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles mnuPopUp.Opening
        If MyShowCaption Then
            mnuCaption.Checked = True
        Else
            mnuCaption.Checked = False
        End If
        If MyShowTextBoxes Then
            mnuTextBoxes.Checked = True
        Else
            mnuTextBoxes.Checked = False
        End If
        If MyShowTicker Then
            mnuTicker.Checked = True
        Else
            mnuTicker.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Declared without a Handles clause, so it runs only when attached with AddHandler.
    ''' </summary>
    Private Sub CheckBlock_SizeChanged(sender As System.Object, e As System.EventArgs)
        AdjustDisplay()
    End Sub


    ''' <summary>
    ''' Joins indices 1..UBound with "+". For example, three sections holding 2, 0 and 4 give
    ''' "2+0+4". The array must have at least index 1.
    ''' </summary>
    Public Function GetUsedBySections() As String
        Dim result As String
        result = MyUsedBySection(1).ToString
        For I = 2 To UBound(MyUsedBySection)
            result = result & "+" & MyUsedBySection(I).ToString
        Next
        Return result
    End Function

    ''' <summary>
    ''' Section numbers outside 1..NumberOfSections return 0 instead of throwing.
    ''' </summary>
    Public Function GetUsedBySection(ByVal Section As Integer) As Integer
        If Section > MyDisplaySections Then Return 0
        If Section < 1 Then Return 0
        Return MyUsedBySection(Section)
    End Function

    ''' <summary>
    ''' Splits on "+" into Temp, which is 1-based to match MyUsedBySection. Blank text counts as
    ''' "0", and a non-numeric piece makes CInt throw InvalidCastException. When tracking by
    ''' section, values past the last section are dropped and sections not listed keep their earlier
    ''' counts. Otherwise every value is summed into section 1, so "2+3" gives 5.
    ''' </summary>
    Public Sub SetUsedBySections(ByVal UsedBySectionsText As String)
        Dim I As Integer
        Dim N As Integer
        Dim TNA() As String
        Dim Temp(0) As Integer
        Dim Total As Integer
        If UsedBySectionsText.Trim = "" Then UsedBySectionsText = "0"
        ReDim TNA(0)
        TNA = Split(UsedBySectionsText, "+")
        ReDim Temp(UBound(TNA) + 1)
        For I = 0 To UBound(TNA)
            Temp(I + 1) = CInt(TNA(I))
            Total = Total + Temp(I + 1)
        Next
        If UBound(MyUsedBySection) <> MyDisplaySections Then
            ReDim MyUsedBySection(MyDisplaySections)
        End If
        If TrackUsesBySection Then
            N = UBound(Temp)
            If N > UBound(MyUsedBySection) Then N = UBound(MyUsedBySection)
            For I = 1 To N
                MyUsedBySection(I) = Temp(I)
            Next
        Else
            MyUsed = Total
            MyUsedBySection(1) = MyUsed
        End If
        ' Applies the per-section caps and carry-over, and recomputes MyUsed when tracking by
        ' section.
        RecalcUsedForUsedBySection()
        RefreshMyBoxes()
        ' For example, "2+3" with three sections raises the event so the owner can store the
        ' normalized three-part string.
        If TrackUsesBySection AndAlso UBound(Temp) <> MyDisplaySections Then
            RaiseEvent CountsChanged(Me)
        End If
    End Sub

    ''' <summary>
    ''' Grows the array, keeping existing counts, when Section is beyond it. Caps and totals are
    ''' then recomputed. No lower bound is checked.
    ''' </summary>
    Public Sub SetUsedBySection(ByVal Section As Integer, ByVal UsedBoxes As Integer)
        If Section > UBound(MyUsedBySection) Then
            ReDim Preserve MyUsedBySection(Section)
        End If
        MyUsedBySection(Section) = UsedBoxes
        RecalcUsedForUsedBySection()
        RefreshMyBoxes()
    End Sub

    ''' <summary>
    ''' Reallocation zeroes every section. MyUsed is recomputed from them only when tracking by
    ''' section.
    ''' </summary>
    Public Sub ClearAllUsedBySections()
        ReDim MyUsedBySection(MyDisplaySections)
        RecalcUsedForUsedBySection()
        RefreshMyBoxes()
    End Sub

    ''' <summary>
    ''' Copies the caption and the Max and Used totals into the header controls. It does nothing
    ''' while refresh is suspended.
    ''' </summary>
    Public Sub RefreshText()
        If NoRefresh Then Exit Sub
        lblCaption.Text = MyCaption
        txtMax.Text = MyMax.ToString
        txtUsed.Text = MyUsed.ToString
    End Sub

    ''' <summary>
    ''' The start box's checked state decides whether the whole drag set is cleared or checked. The
    ''' change equals the number of keys: dragging over 4 unchecked boxes in section 2 adds 4 to
    ''' MyUsed and to MyUsedBySection(2) and shows "Checked 4 boxes in section 2.". Without section
    ''' tracking, the change goes to section 1.
    ''' </summary>
    Private Sub DragSelectBoxes()
        Dim Section As Integer = 0
        m_MouseBoxCurrent = 0
        If m_DragBoxes.Count = 0 Then Exit Sub

        If MyTrackUsesBySection Then
            Section = MyBoxes(m_MouseBoxStart).Section
            If MyBoxes(m_MouseBoxStart).Checked Then 'Clearing boxes by section
                MyUsed = MyUsed - m_DragBoxes.Count
                MyUsedBySection(Section) = MyUsedBySection(Section) - m_DragBoxes.Count
                If m_DragBoxes.Count > 1 Then
                    Ticker("Cleared " & m_DragBoxes.Count & " boxes in section " & Section.ToString & ".")
                Else
                    Ticker("Cleared 1 box in section " & Section.ToString & ".")
                End If
            ElseIf Not MyBoxes(m_MouseBoxStart).Checked Then 'Checking boxes by section
                MyUsed = MyUsed + m_DragBoxes.Count
                MyUsedBySection(Section) = MyUsedBySection(Section) + m_DragBoxes.Count
                If m_DragBoxes.Count > 1 Then
                    Ticker("Checked " & m_DragBoxes.Count & " boxes in section " & Section.ToString & ".")
                Else
                    Ticker("Checked 1 box in section " & Section.ToString & ".")
                End If
            End If
        Else
            If MyBoxes(m_MouseBoxStart).Checked Then 'Clearing boxes not tracked by section
                MyUsed = MyUsed - m_DragBoxes.Count
                MyUsedBySection(1) = MyUsedBySection(1) - m_DragBoxes.Count
                If m_DragBoxes.Count > 1 Then
                    Ticker("Cleared " & m_DragBoxes.Count & " boxes.")
                Else
                    Ticker("Cleared 1 box.")
                End If
            ElseIf Not MyBoxes(m_MouseBoxStart).Checked Then 'Checking boxes not tracked by section
                MyUsed = MyUsed + m_DragBoxes.Count
                MyUsedBySection(1) = MyUsedBySection(1) + m_DragBoxes.Count
                If m_DragBoxes.Count > 1 Then
                    Ticker("Checked " & m_DragBoxes.Count & " boxes.")
                Else
                    Ticker("Checked 1 box.")
                End If
            End If

        End If
        ' The event fires before the text boxes and box area are refreshed. Handlers already see
        ' the new counts, but the display still shows the old state.
        RaiseEvent CountsChanged(Me)
        m_DragBoxes.Clear()
        RefreshText()
        RefreshMyBoxes()
    End Sub

    ''' <summary>
    ''' Same bookkeeping as DragSelectBoxes with a count of one. The box's checked state decides
    ''' whether one use is removed or added.
    ''' </summary>
    Private Sub ClickedOnBox(ByVal BoxClicked As BoxField)
        Dim Section As Integer = 0
        If MyTrackUsesBySection Then
            Section = BoxClicked.Section
            If BoxClicked.Checked Then 'Clearing boxes by section
                MyUsed = MyUsed - 1
                MyUsedBySection(Section) = MyUsedBySection(Section) - 1
                Ticker("Cleared 1 box in section " & Section.ToString & ".")
            ElseIf Not MyBoxes(m_MouseBoxStart).Checked Then 'Checking boxes by section
                MyUsed = MyUsed + 1
                MyUsedBySection(Section) = MyUsedBySection(Section) + 1
                Ticker("Checked 1 box in section " & Section.ToString & ".")
            End If
        Else
            If BoxClicked.Checked Then 'Clearing boxes not tracked by section
                MyUsed = MyUsed - 1
                MyUsedBySection(1) = MyUsedBySection(1) - 1
                Ticker("Cleared 1 box.")
            Else 'Checking boxes not tracked by section
                MyUsed = MyUsed + 1
                MyUsedBySection(1) = MyUsedBySection(1) + 1
                Ticker("Checked 1 box.")
            End If
        End If
        RaiseEvent CountsChanged(Me)
        m_MouseBoxCurrent = 0
        m_DragBoxes.Clear()
        RefreshText()
        RefreshMyBoxes()
    End Sub

    ''' <summary>
    ''' Lays out the header from the top: caption row, then the Max/Used text-box row, then the
    ''' check-box area filling the rest. It ends with GetDesiredHeight.
    ''' </summary>
    Private Sub AdjustDisplay()
        Dim T As Integer
        Dim W As Integer
        Dim Moved As Boolean = False
        If NoRefresh Then Exit Sub

        ' An empty or transparent caption back color falls back to the control's own BackColor for
        ' the whole top block.
        If MyCaptionBackColor = Color.Empty OrElse MyCaptionBackColor = Color.Transparent Then
            pnlTopBlock.BackColor = Me.BackColor
        Else
            pnlTopBlock.BackColor = MyCaptionBackColor
        End If

        ' W starts as the full header width and loses the caption's preferred width below. What is
        ' left decides whether the two label/text-box pairs fit on one row.
        W = pnlTopBlock.Width

        lblCaption.Location = New Point(0, 0)
        lblCaption.Size = New Size(pnlTopBlock.Width, 23)

        pnlUses.Location = New Point(0, lblCaption.Bottom + 1)
        pnlUses.Size = New Size(pnlTopBlock.Width, 23)
        pnlUses.BringToFront()
        lblMax.Height = txtMax.Height
        lblUsed.Height = txtUsed.Height

        'Size as necessary
        lblMax.Width = lblMax.PreferredWidth + 5
        lblUsed.Width = lblUsed.PreferredWidth + 5
        If lblUsed.Width > lblMax.Width Then
            lblMax.Width = lblUsed.Width
        End If
        If lblMax.Width > lblUsed.Width Then
            lblUsed.Width = lblMax.Width
        End If

        'Now check each control to see if we can show it
        'First, the caption:
        If MyShowCaption Then
            lblCaption.Visible = True
            lblCaption.BackColor = MyCaptionBackColor
            lblCaption.ForeColor = MyCaptionForeColor
            W = W - lblCaption.PreferredWidth
        Else
            lblCaption.Visible = False
        End If

        T = 0 'find the width of the three text boxes
        T = txtMax.Width + txtUsed.Width + lblUsed.Width + lblMax.Width
        ' For example, a 200-pixel header with a 120-pixel caption leaves W = 80. If the four
        ' widths add to 150, the pairs are stacked on two rows, and T becomes one row's width for
        ' the compact right-alignment below.
        If T > W Then 'Then show in stacked format
            Moved = True
            Dim L As Integer = 3
            Dim X As Integer = 0
            lblMax.Location = New Point(X, L)
            X = X + lblMax.Width
            txtMax.Location = New Point(X, L)
            L = L + txtMax.Height + txtMax.Margin.Bottom

            X = 0
            lblUsed.Location = New Point(X, L)
            X = X + lblUsed.Width
            txtUsed.Location = New Point(X, L)
            T = txtUsed.Width + lblUsed.Width
        Else
            Moved = False
            Dim L As Integer = 3
            Dim X As Integer = 0
            lblMax.Location = New Point(X, L)
            X = X + lblMax.Width
            txtMax.Location = New Point(X, L)
            X = X + txtMax.Width
            lblUsed.Location = New Point(X, L)
            X = X + lblUsed.Width
            txtUsed.Location = New Point(X, L)
        End If
        ' The panel height ends at the lower text box plus its bottom margin, so it covers one row
        ' or two depending on the branch taken.
        pnlUses.Height = txtUsed.Top + txtUsed.Height + txtUsed.Margin.Bottom

        ' A compact header, or a hidden caption, puts the text boxes on the top row. The caption
        ' shrinks to the panel's height, and with a caption shown the panel is right-aligned at
        ' header width minus T.
        If MyCompactHeader OrElse Not MyShowCaption Then
            lblCaption.Height = pnlUses.Height
            If MyShowCaption Then
                pnlUses.Width = T
                pnlUses.Left = pnlTopBlock.Width - T
            Else
                pnlUses.Left = 0
            End If
            pnlUses.Top = 0
        End If

        ' Right-aligned labels hug their text boxes when the labels sit beside the caption or
        ' stack in a column. Left alignment is kept for the plain single row.
        If MyCompactHeader OrElse Moved Then
            lblUsed.TextAlign = ContentAlignment.MiddleRight
            lblMax.TextAlign = ContentAlignment.MiddleRight
        Else
            lblUsed.TextAlign = ContentAlignment.MiddleLeft
            lblMax.TextAlign = ContentAlignment.MiddleLeft
        End If

        If MyShowTextBoxes Then
            pnlUses.Visible = True
            ' An empty or transparent text-box back color falls back to the caption back color so
            ' the two header parts blend.
            If MyTextBoxesBackColor = Color.Empty OrElse MyTextBoxesBackColor = Color.Transparent Then
                pnlUses.BackColor = MyCaptionBackColor
            Else
                pnlUses.BackColor = MyTextBoxesBackColor
            End If
            pnlUses.ForeColor = MyTextBoxesForeColor
            pnlTopBlock.Height = pnlUses.Top + pnlUses.Height
        Else
            pnlUses.Visible = False
            If MyShowCaption Then
                pnlUses.Top = lblCaption.Height
            End If
            pnlTopBlock.Height = pnlUses.Top
        End If

        If MyShowCaption AndAlso MyShowTextBoxes AndAlso MyCompactHeader Then
            pnlUses.Width = lblUsed.Left + lblUsed.Width + txtUsed.Width
        End If


        'Set the CheckBoxes area up.
        T = pnlTopBlock.Bottom + pnlTopBlock.Margin.Bottom + lblCheckBoxes.Margin.Top
        If Not MyShowCaption AndAlso Not MyShowTextBoxes Then T = 0
        If MyShowCheckBoxes Then
            ' The check-box area keeps its current top-left corner and stretches to the
            ' bottom-right of the client area.
            lblCheckBoxes.Size = New Size(Me.ClientSize.Width - lblCheckBoxes.Left, Me.ClientSize.Height - lblCheckBoxes.Top)
            lblCheckBoxes.Visible = True
        Else
            lblCheckBoxes.Visible = False
        End If

        If MyShowTicker Then
            lblTicker.Visible = True
            lblTicker.BackColor = MyTickerBackColor
            lblTicker.ForeColor = MyTickerForeColor
        Else
            lblTicker.Visible = False
        End If

        GetDesiredHeight()
    End Sub

    ''' <summary>
    ''' Sums the height the control needs. For example, box area at top 50 with desired boxes height
    ''' 40 gives 90; a 20-pixel ticker with margins 3 and 3 plus a box-area bottom margin of 3 gives
    ''' 119.
    ''' </summary>
    Private Sub GetDesiredHeight()
        If Me.ShowCheckBoxes Then
            If MyDesiredCheckBoxesHeight < MyBoxSize.Height Then
                MyDesiredCheckBoxesHeight = MyBoxSize.Height
            End If
            MyDesiredHeight = lblCheckBoxes.Top + MyDesiredCheckBoxesHeight
        Else
            MyDesiredHeight = lblCheckBoxes.Top
        End If
        If MyShowTicker Then
            MyDesiredHeight = MyDesiredHeight + lblTicker.Height + lblTicker.Margin.Top + lblTicker.Margin.Bottom
            If ShowCheckBoxes Then MyDesiredHeight = MyDesiredHeight + lblCheckBoxes.Margin.Bottom
        End If
        If MyAutoSize Then
            Me.Height = MyDesiredHeight
        End If
    End Sub

    ''' <summary>
    ''' Redraws the whole box area each time. It clears the background, calls CreateMyBoxes for the
    ''' current width, draws section lines, then for each box draws selection, shade, fill, outline,
    ''' tick bitmap and drag number.
    ''' </summary>
    Private Sub PaintMyBoxes(ByVal g As Graphics)
        Dim c As SolidBrush
        Dim R As Rectangle
        Dim RS As Rectangle
        Dim P As Pen
        Dim I As Integer
        Dim DrawSelected As Boolean = False
        Dim DragNumberBackgroundBrush As SolidBrush
        Dim DragNumberTextBrush As SolidBrush
        Dim DragSelectionBackgroundBrush As SolidBrush
        Dim TextBox As Rectangle
        Dim DragNumber As String
        Dim TextSize As SizeF
        Dim TextFormat As StringFormat
        Dim Bmp As Bitmap
        Dim W As Single

        If NoRefresh Then Exit Sub
        If Loading Then Exit Sub

        ' Set before any drawing so a paint triggered during this pass returns at once; it is
        ' cleared at the end.
        Loading = True

        ' An initial bitmap is created so that the first Dispose inside the loop, and the final
        ' Dispose after it, always have an object to release.
        Bmp = CopyResourceBitmap(My.Resources.alpha_16_checkbox_ticked)

        TextFormat = New StringFormat
        TextFormat.Alignment = StringAlignment.Near
        TextFormat.LineAlignment = StringAlignment.Near
        TextFormat.FormatFlags = StringFormatFlags.FitBlackBox Or StringFormatFlags.NoWrap

        ' Boxes are laid out for the full width of the check box area.
        W = lblCheckBoxes.ClientSize.Width
        If MyCheckboxesBackColor = Color.Empty OrElse MyCheckboxesBackColor = Color.Transparent Then
            g.Clear(Me.BackColor)
        Else
            g.Clear(MyCheckboxesBackColor)
        End If
        ' When more uses are recorded than boxes exist, the background turns MistyRose and MyMax
        ' is raised to MyUsed. The boxes laid out next then include every used one, but the Max
        ' text box keeps its old value until RefreshText runs.
        If MyMax < MyUsed Then
            g.Clear(Color.MistyRose)
            MyMax = MyUsed
        End If

        ' Must run before MyBoxes and MySectionBreaks are read below, and it receives the full
        ' client width, so the box positions match the control's current size.
        CreateMyBoxes(CInt(W))
        If MyDisplaySections > 1 Then
            For I = 1 To MyDisplaySections - 1
                P = New Pen(MySectionLineColor)
                g.DrawLine(P, New Point(0, MySectionBreaks(I)), New Point(CInt(W), MySectionBreaks(I)))
                P.Dispose()
            Next
        End If
        For I = 1 To UBound(MyBoxes)
            DrawSelected = False
            If MyBoxes(I).DragChecked OrElse m_MouseBoxCurrent = I Then
                DrawSelected = True
            End If

            If DrawSelected Then
                DragSelectionBackgroundBrush = New SolidBrush(MySelectionColor)
                g.FillRectangle(DragSelectionBackgroundBrush, New Rectangle(MyBoxes(I).Location, MyBoxes(I).Size))
                DragSelectionBackgroundBrush.Dispose()
            End If

            'Draw the unfilled area:
            RS = New Rectangle(MyBoxes(I).Location, MyBoxes(I).Size)
            R = New Rectangle(MyBoxes(I).Left + MyBoxes(I).BoxStyle.PixelPadding, MyBoxes(I).Top + MyBoxes(I).BoxStyle.PixelPadding, _
                              MyBoxes(I).Size.Width - (MyBoxes(I).BoxStyle.PixelPadding * 2 + 1), _
                              MyBoxes(I).Size.Height - (MyBoxes(I).BoxStyle.PixelPadding * 2 + 1))
            P = New Pen(MyBoxes(I).BoxStyle.BoxColor)
            If Not DrawSelected Then
                c = New SolidBrush(MyBoxes(I).BoxStyle.ShadeColor)
                g.FillRectangle(c, RS)
                c.Dispose()
                c = New SolidBrush(MyBoxes(I).BoxStyle.FillColor)
                g.FillRectangle(c, R)
                c.Dispose()
            End If
            g.DrawRectangle(P, R)
            P.Dispose()

            ' Each checked box gets a fresh copy of the bitmap matching its style and box size,
            ' drawn unscaled at the box's top-left. The previous copy is disposed first.
            If MyBoxes(I).Checked Then
                Bmp.Dispose()
                If MyUseLargerBoxes Then
                    Select Case MyBoxes(I).BoxStyle.TickStyle
                        Case BoxFieldStyle.TickMarkType.Cross
                            Bmp = CopyResourceBitmap(My.Resources.alpha_24_cross)
                        Case BoxFieldStyle.TickMarkType.CrossGray
                            Bmp = CopyResourceBitmap(My.Resources.alpha_24_cross_disabled)
                        Case Else
                            Bmp = CopyResourceBitmap(My.Resources.alpha_24_tick)
                    End Select
                Else
                    Select Case MyBoxes(I).BoxStyle.TickStyle
                        Case BoxFieldStyle.TickMarkType.Cross
                            Bmp = CopyResourceBitmap(My.Resources.alpha_16_cross)
                        Case BoxFieldStyle.TickMarkType.CrossGray
                            Bmp = CopyResourceBitmap(My.Resources.alpha_16_cross_disabled)
                        Case Else
                            Bmp = CopyResourceBitmap(My.Resources.alpha_16_tick)
                    End Select
                End If
                g.DrawImage(Bmp, MyBoxes(I).Location)
            End If

            ' The oval is sized to the measured text of the number and anchored at the box's
            ' top-left, so wider numbers give wider ovals.
            If MyBoxes(I).DragChecked Then
                DragNumberBackgroundBrush = New SolidBrush(MyInsetNumberBackColor)
                DragNumberTextBrush = New SolidBrush(MyInsetNumberForeColor)
                DragNumber = MyBoxes(I).DragNumber.ToString.Trim
                TextSize = g.MeasureString(DragNumber, Me.Font)
                TextBox = New Rectangle(New Point(MyBoxes(I).Left, MyBoxes(I).Top), TextSize.ToSize)
                g.FillEllipse(DragNumberBackgroundBrush, TextBox)
                g.DrawString(DragNumber, Me.Font, DragNumberTextBrush, TextBox.Location, TextFormat)
                DragNumberBackgroundBrush.Dispose()
                DragNumberTextBrush.Dispose()
            End If


        Next

        Bmp.Dispose()
        TextFormat.Dispose()
        Loading = False
    End Sub

    ''' <summary>
    ''' Returns an independent copy and disposes the Source passed in. Callers own only the copy and
    ''' must dispose it, as PaintMyBoxes does.
    ''' </summary>
    Private Function CopyResourceBitmap(ByVal Source As Bitmap) As Bitmap
        Using Source
            Return New Bitmap(Source)
        End Using
    End Function

    ''' <summary>
    ''' Only invalidates. The actual drawing happens later in the Paint handler, so several calls in
    ''' a row still paint once.
    ''' </summary>
    Private Sub RefreshMyBoxes()
        If NoRefresh Then Exit Sub
        lblCheckBoxes.Invalidate()
    End Sub

    ''' <summary>
    ''' When tracking by section, excess in a section carries into the next. With 3 per section,
    ''' counts 5,0,1 become 3,2,1 and MyUsed becomes 6. Excess past the last section is lost: 3,3,5
    ''' become 3,3,3. The second loop caps again and sums. Without tracking, only the text
    ''' refreshes.
    ''' </summary>
    Private Sub RecalcUsedForUsedBySection()
        Dim I As Integer
        Dim Remainder As Integer = 0
        If MyTrackUsesBySection Then
            For I = 1 To MyDisplaySections
                If Remainder > 0 Then
                    MyUsedBySection(I) = MyUsedBySection(I) + Remainder
                    Remainder = 0
                End If
                If MyUsedBySection(I) > MyBoxesPerSection Then
                    Remainder = MyUsedBySection(I) - MyBoxesPerSection
                    MyUsedBySection(I) = MyBoxesPerSection
                End If
            Next
            MyUsed = 0
            For I = 1 To MyDisplaySections
                If MyUsedBySection(I) > MyBoxesPerSection Then MyUsedBySection(I) = MyBoxesPerSection
                MyUsed = MyUsed + MyUsedBySection(I)
            Next

        End If
        RefreshText()
    End Sub

    ''' <summary>
    ''' Shows the message in the ticker label and passes the same text to TickerChanged listeners.
    ''' </summary>
    Private Sub Ticker(Text As String)
        lblTicker.Text = Text
        RaiseEvent TickerChanged(Me, Text)
    End Sub

    ''' <summary>
    ''' Builds lowercase "name(value)" tags joined by commas, holding only settings that differ from
    ''' their defaults. Colors are compared with the Default* fields; GroupBy's default is 5, the
    ''' show flags and section tracking default to True, and the rest to False. GroupBy 10 with the
    ''' ticker hidden gives "groupby(10),showticker(False)".
    ''' </summary>
    Public Function GetSettingsTags() As String
        Dim Result As String = ""
        Dim AltBoxString As String

        If Me.BackColor <> SystemColors.Control Then Result = Result & _
           "backcolor(".ToLower & GetColorToHexOrName(Me.BackColor) & "),"
        If Me.ForeColor <> SystemColors.ControlText Then Result = Result & _
           "forecolor(".ToLower & GetColorToHexOrName(Me.ForeColor) & "),"
        If MyCheckboxesBackColor <> DefaultCheckboxesBackColor Then Result = Result & _
           "CheckBoxesBackColor(".ToLower & GetColorToHexOrName(MyCheckboxesBackColor) & "),"
        If MyTickerBackColor <> DefaultTickerBackColor Then Result = Result & _
           "TickerBackColor(".ToLower & GetColorToHexOrName(MyTickerBackColor) & "),"
        If MyTickerForeColor <> DefaultTickerForeColor Then Result = Result & _
           "TickerForeColor(".ToLower & GetColorToHexOrName(MyTickerForeColor) & "),"
        If MyCaptionBackColor <> DefaultCaptionBackColor Then Result = Result & _
           "CaptionBackColor(".ToLower & GetColorToHexOrName(MyCaptionBackColor) & "),"
        If MyCaptionForeColor <> DefaultCaptionForeColor Then Result = Result & _
           "CaptionForeColor(".ToLower & GetColorToHexOrName(MyCaptionForeColor) & "),"
        If MySelectionColor <> DefaultSelectionColor Then Result = Result & _
           "SelectionColor(".ToLower & GetColorToHexOrName(MySelectionColor) & "),"

        If MyTextBoxesBackColor <> DefaultTextBoxesBackColor Then Result = Result & _
           "TextBoxesBackColor(".ToLower & GetColorToHexOrName(MyTextBoxesBackColor) & "),"
        If MyTextBoxesForeColor <> DefaultTextBoxesForeColor Then Result = Result & _
           "TextBoxesForeColor(".ToLower & GetColorToHexOrName(MyTextBoxesForeColor) & "),"
        If MyInsetNumberBackColor <> DefaultInsetNumberBackColor Then Result = Result & _
            "InsetNumberBackColor(".ToLower & GetColorToHexOrName(MyInsetNumberBackColor) & "),"
        If MyInsetNumberForeColor <> DefaultInsetNumberForeColor Then Result = Result & _
            "InsetNumberForeColor(".ToLower & GetColorToHexOrName(MyInsetNumberForeColor) & "),"
        If MySectionLineColor <> DefaultSectionLineColor Then Result = Result & _
            "SectionLineColor(".ToLower & GetColorToHexOrName(MySectionLineColor) & "),"


        If MyGroupBy <> 5 Then Result = Result & _
           "GroupBy(".ToLower & MyGroupBy.ToString & "),"
        If Not MyTrackUsesBySection Then Result = Result & _
           "TrackUsesBySection(".ToLower & MyTrackUsesBySection.ToString & "),"
        If MyUseLargerBoxes Then Result = Result & _
           "UseLargerBoxes(".ToLower & MyUseLargerBoxes.ToString & "),"
        If Not MyShowCaption Then Result = Result & _
           "ShowCaption(".ToLower() & MyShowCaption.ToString & "),"
        If Not MyShowTextBoxes Then Result = Result & _
           "ShowTextBoxes(".ToLower() & MyShowTextBoxes.ToString & "),"
        If Not MyShowTicker Then Result = Result & _
           "ShowTicker(".ToLower() & MyShowTicker.ToString & "),"
        If MyInvertFillOrder Then Result = Result & _
           "InvertFillOrder(".ToLower & MyInvertFillOrder.ToString & "),"
        If MyCompactHeader Then Result = Result & _
           "CompactHeader(".ToLower() & MyCompactHeader.ToString & "),"
        ' Alt-box rules are nested whole inside one altbox(...) tag, keeping their own inner
        ' commas.
        AltBoxString = GetAltBoxSettingsString()
        If AltBoxString <> "" Then Result = Result & _
            "altbox(" & AltBoxString & "),"

        ' Each tag was appended with a trailing comma, so the last one is trimmed before
        ' returning.
        If Result.EndsWith(",") Then Result = RemoveFromEnd(Result, ",", True)
        Return Result
    End Function

    ''' <summary>
    ''' Clears the alt-box rules first, so a tag list with no altbox tag drops any earlier rules.
    ''' Keys are compared in lowercase, and unknown tags are ignored. Fields are written directly
    ''' without their property setters, and one AdjustDisplay and repaint run at the end.
    ''' </summary>
    Public Sub SetSettingsFromTags(ByVal SettingsTagList As String)
        Dim D As Dictionary(Of String, String)
        Dim N As String
        MyAltBoxNames.Clear()
        MyAltBoxRules.Clear()
        If SettingsTagList.Trim = "" Then
            AdjustDisplay()
            RefreshMyBoxes()
            Exit Sub
        End If
        D = ReturnTagDictionary(SettingsTagList)

        For Each item As KeyValuePair(Of String, String) In D
            N = item.Key.ToLower
            If N = "altbox".ToLower Then
                SetAltBoxSettingsFromString(item.Value)
            ElseIf N = "BackColor".ToLower Then
                Try
                    Me.BackColor = GetColor(item.Value)
                Catch ex As Exception
                    Notify("Bad setting option for the Uses check block: tag: '" & item.Key & _
                           "', value: '" & item.Value & "'", Priority.Red)
                End Try
            ElseIf N = "ForeColor".ToLower Then
                Try
                    Me.ForeColor = GetColor(item.Value)
                Catch ex As Exception
                    Notify("Bad setting option for the Uses check block: tag: '" & item.Key & _
                           "', value: '" & item.Value & "'", Priority.Red)
                End Try
            ElseIf N = "SelectionColor".ToLower Then
                Try
                    MySelectionColor = GetColor(item.Value)
                Catch ex As Exception
                    Notify("Bad setting option for the Uses check block: tag: '" & item.Key & _
                           "', value: '" & item.Value & "'", Priority.Red)
                End Try
            ElseIf N = "CheckBoxesBackColor".ToLower Then
                Try
                    MyCheckboxesBackColor = GetColor(item.Value)
                Catch ex As Exception
                    Notify("Bad setting option for the Uses check block: tag: '" & item.Key & _
                           "', value: '" & item.Value & "'", Priority.Red)
                End Try
            ElseIf N = "TickerBackColor".ToLower Then
                Try
                    MyTickerBackColor = GetColor(item.Value)
                Catch ex As Exception
                    Notify("Bad setting option for the Uses check block: tag: '" & item.Key & _
                           "', value: '" & item.Value & "'", Priority.Red)
                End Try
            ElseIf N = "TickerForeColor".ToLower Then
                Try
                    MyTickerForeColor = GetColor(item.Value)
                Catch ex As Exception
                    Notify("Bad setting option for the Uses check block: tag: '" & item.Key & _
                           "', value: '" & item.Value & "'", Priority.Red)
                End Try
            ElseIf N = "CaptionBackColor".ToLower Then
                Try
                    MyCaptionBackColor = GetColor(item.Value)
                Catch ex As Exception
                    Notify("Bad setting option for the Uses check block: tag: '" & item.Key & _
                           "', value: '" & item.Value & "'", Priority.Red)
                End Try
            ElseIf N = "CaptionForeColor".ToLower Then
                Try
                    MyCaptionForeColor = GetColor(item.Value)
                Catch ex As Exception
                    Notify("Bad setting option for the Uses check block: tag: '" & item.Key & _
                            "', value: '" & item.Value & "'", Priority.Red)
                End Try
            ElseIf N = "TextBoxesBackColor".ToLower Then
                Try
                    MyTextBoxesBackColor = GetColor(item.Value)
                Catch ex As Exception
                    Notify("Bad setting option for the Uses check block: tag: '" & item.Key & _
                           "', value: '" & item.Value & "'", Priority.Red)
                End Try
            ElseIf N = "TextBoxesForeColor".ToLower Then
                Try
                    MyTextBoxesForeColor = GetColor(item.Value)
                Catch ex As Exception
                    Notify("Bad setting option for the Uses check block: tag: '" & item.Key & _
                           "', value: '" & item.Value & "'", Priority.Red)
                End Try
            ElseIf N = "InsetNumberBackColor".ToLower Then
                Try
                    MyInsetNumberBackColor = GetColor(item.Value)
                Catch ex As Exception
                    Notify("Bad setting option for the Uses check block: tag: '" & item.Key & _
                           "', value: '" & item.Value & "'", Priority.Red)
                End Try
            ElseIf N = "InsetNumberForeColor".ToLower Then
                Try
                    MyInsetNumberForeColor = GetColor(item.Value)
                Catch ex As Exception
                    Notify("Bad setting option for the Uses check block: tag: '" & item.Key & _
                           "', value: '" & item.Value & "'", Priority.Red)
                End Try
            ElseIf N = "SectionLineColor".ToLower Then
                Try
                    MySectionLineColor = GetColor(item.Value)
                Catch ex As Exception
                    Notify("Bad setting option for the Uses check block: tag: '" & item.Key & _
                           "', value: '" & item.Value & "'", Priority.Red)
                End Try
            ElseIf N = "GroupBy".ToLower Then
                Try
                    ' Assigned directly, so the GroupBy setter's clamp at zero is not applied
                    ' here.
                    MyGroupBy = CInt(item.Value)
                Catch ex As Exception
                    Notify("Bad setting option for the Uses check block: tag: '" & item.Key & _
                           "', value: '" & item.Value & "'", Priority.Red)
                End Try
            ElseIf N = "TrackUsesBySection".ToLower Then
                ' Values are lowercased, so "true", "yes" and "-1" in any letter case mean True.
                ' Anything else, including "False" as written by GetSettingsTags, means False.
                Select Case item.Value.ToLower
                    Case "true", "yes", "-1"
                        MyTrackUsesBySection = True
                    Case Else
                        MyTrackUsesBySection = False
                End Select
            ElseIf N = "UseLargerBoxes".ToLower Then
                Select Case item.Value.ToLower
                    Case "true", "yes", "-1"
                        MyUseLargerBoxes = True
                    Case Else
                        MyUseLargerBoxes = False
                End Select
            ElseIf N = "ShowCaption".ToLower Then
                Select Case item.Value.ToLower
                    Case "true", "yes", "-1"
                        MyShowCaption = True
                    Case Else
                        MyShowCaption = False
                End Select
            ElseIf N = "ShowTextBoxes".ToLower Then
                Select Case item.Value.ToLower
                    Case "true", "yes", "-1"
                        MyShowTextBoxes = True
                    Case Else
                        MyShowTextBoxes = False
                End Select
            ElseIf N = "ShowTicker".ToLower Then
                Select Case item.Value.ToLower
                    Case "true", "yes", "-1"
                        MyShowTicker = True
                    Case Else
                        MyShowTicker = False
                End Select
            ElseIf N = "InvertFillOrder".ToLower Then
                Select Case item.Value.ToLower
                    Case "true", "yes", "-1"
                        MyInvertFillOrder = True
                    Case Else
                        MyInvertFillOrder = False
                End Select
            ElseIf N = "CompactHeader".ToLower Then
                Select Case item.Value.ToLower
                    Case "true", "yes", "-1"
                        MyCompactHeader = True
                    Case Else
                        MyCompactHeader = False
                End Select
            End If
        Next
        AdjustDisplay()
        RefreshMyBoxes()
    End Sub

    ''' <summary>
    ''' Interleaves the parallel lists as name,rule pairs: names red and blue with rules count and 3
    ''' give "red,count,blue,3".
    ''' </summary>
    Private Function GetAltBoxSettingsString() As String
        Dim I As Integer
        Dim Result As String = ""
        For I = 1 To MyAltBoxNames.Count
            If Result = "" Then
                Result = Result & MyAltBoxNames(I) & "," & MyAltBoxRules(I)
            Else
                Result = Result & "," & MyAltBoxNames(I) & "," & MyAltBoxRules(I)
            End If
        Next
        Return Result
    End Function

    ''' <summary>
    ''' Both lists are emptied before parsing. Pairs are read from index 1 in steps of two, so an
    ''' even upper bound is required. Upper bound 4 gives the pairs (1,2) and (3,4); an odd one is
    ''' reported through Notify and leaves the lists empty. Names are trimmed and lowercased so they
    ''' match the lowercase style keys.
    ''' </summary>
    Private Sub SetAltBoxSettingsFromString(ByVal value As String)
        Dim I As Integer = 0
        Dim AltBoxParse() As String
        Dim TagName As String
        Dim TagData As String

        TagName = ""
        TagData = ""
        MyAltBoxNames.Clear()
        MyAltBoxRules.Clear()
        AltBoxParse = GCA5Engine.modTools.ParseArray(value, ",", ParserMatch.Standard)
        If UBound(AltBoxParse) Mod 2 = 0 Then
            For I = 1 To UBound(AltBoxParse) Step 2
                TagName = AltBoxParse(I).Trim.ToLower
                TagData = AltBoxParse(I + 1).Trim
                MyAltBoxNames.Add(TagName)
                MyAltBoxRules.Add(TagData)
            Next
        Else
            Notify("Bad setting option for the Uses check block: tag: 'altbox', value: '" & value & "'", Priority.Red)
        End If
    End Sub

    ''' <summary>
    ''' Turns each rule into a number and maps it to a style. A leading "=" marks a raw formula for
    ''' the solver. Without a trait, "count" and "sections" are replaced by boxes per section and
    ''' the section count, and the result is evaluated: with 10 per section, "count-2" gives 8. With
    ''' a trait, a non-raw rule naming either word is substituted and then solved.
    ''' </summary>
    Private Sub RecalcAltBoxes()
        Dim I As Integer
        Dim TagName As String = ""
        Dim TagStyle As BoxFieldStyle
        Dim TagVal As Integer = 0
        Dim TagData As String = ""
        Dim UseRawFormula As Boolean
        MyAltBoxes.Clear()
        If MyAltBoxNames.Count = 0 Then Exit Sub
        TagStyle = BoxStyles("red")
        For I = 1 To MyAltBoxNames.Count
            UseRawFormula = False
            TagName = CStr(MyAltBoxNames(I))
            TagData = CStr(MyAltBoxRules(I))
            If TagData.StartsWith("=") Then
                TagData = Mid(TagData, 2)
                UseRawFormula = True
            End If
            If MySolverTrait Is Nothing Then
                GCA5Engine.ReplaceAll(TagData, "count", MyBoxesPerSection.ToString)
                GCA5Engine.ReplaceAll(TagData, "sections", Me.NumberOfSections.ToString)
                TagVal = CInt(GCA5Engine.modEval.Evaluate(TagData))
                UseRawFormula = False
            Else
                If Not UseRawFormula AndAlso (TagData.Contains("count") Or TagData.Contains("sections")) Then
                    GCA5Engine.ReplaceAll(TagData, "count", MyBoxesPerSection.ToString)
                    GCA5Engine.ReplaceAll(TagData, "sections", Me.NumberOfSections.ToString)
                    UseRawFormula = True
                End If
            End If
            If UseRawFormula Then
                TagVal = CInt(GCA5Engine.modSolver.Solver(TagData, MySolverTrait))
            Else
                TagVal = CInt(GCA5Engine.modEval.Evaluate(TagData))
            End If
            ' An unknown style name falls back to "red". Negative results are skipped, and a later
            ' rule producing the same number replaces the earlier entry.
            If BoxStyles.ContainsKey(TagName) Then TagStyle = BoxStyles.Item(TagName) Else TagStyle = BoxStyles("red")
            If TagVal >= 0 AndAlso Not TagStyle Is Nothing Then
                If MyAltBoxes.ContainsKey(TagVal) Then MyAltBoxes.Remove(TagVal)
                MyAltBoxes.Add(TagVal, TagStyle)
            End If

        Next

    End Sub

    ''' <summary>
    ''' Snapshots the control's settings, then shows a grid bound to a copy of them. Each grid edit
    ''' is applied live through GridPropertyChanged. Cancel writes the snapshot back, and OK raises
    ''' SettingsChanged. The handler is detached and the dialog disposed in both cases.
    ''' </summary>
    Private Sub DoChangeSettings()
        dialog = New frmPropertyGrid
        AddHandler dialog.ValueChanged, AddressOf GridPropertyChanged
        Dim CurrentSettings As New MiserCheckBlockSettings
        Dim CancelSettings As MiserCheckBlockSettings
        CurrentSettings.SetFromControl(Me)
        CancelSettings = New MiserCheckBlockSettings
        CurrentSettings.CopyTo(CancelSettings)
        dialog.PropertyGrid.SelectedObject = CancelSettings
        dialog.ShowDialog(My.Forms.frmMain)
        If dialog.Canceled Then
            CurrentSettings.SetToControl(Me)
        Else
            RaiseEvent SettingsChanged(Me)
        End If
        RemoveHandler dialog.ValueChanged, AddressOf GridPropertyChanged
        dialog.Dispose()
    End Sub

    ''' <summary>
    ''' The grid passes back the settings object it edits. Any other type makes CType throw
    ''' InvalidCastException.
    ''' </summary>
    Private Sub GridPropertyChanged(ByVal GridObject As Object)
        Dim MyObject As MiserCheckBlockSettings
        MyObject = CType(GridObject, MiserCheckBlockSettings)
        MyObject.SetToControl(Me)
    End Sub

End Class
