' Holds a copy of a MiserCheckBlock control's display and usage settings as plain auto-properties,
' so they can be stored, bound or edited apart from the control. A new instance starts from the
' defaults set in the constructor. SetFromControl reads each property off a live control,
' SetToControl writes them back, and CopyTo copies them into another settings object. All three
' copy methods walk the same 25 properties, so a property added here must be added to each of them
' or it is lost on a round trip. The attributes only steer designers, property grids and binding;
' they hold no logic.
Imports System.ComponentModel

''' <summary>
''' Two names differ between this class and the control. Caption maps to the control's Text, and
''' UsesPerSection maps to the control's Uses. NumberofSections here has a lower-case o, while the
''' control's property is NumberOfSections.
''' </summary>
Public Class MiserCheckBlockSettings

#Region " DEFAULTS "

    ''' <summary>
    ''' Only the constructor reads these defaults. Color is a structure, so they cannot be Const,
    ''' and they are per-instance fields. Changing one alters only what New assigns, not instances
    ''' already built.
    ''' </summary>
    Private DefaultCheckboxesBackColor As Color = Color.Transparent
    Private DefaultTextBoxesBackColor As Color = Color.Transparent
    ''' <summary>
    ''' SystemColors values follow the user's Windows color scheme, so these defaults are not fixed
    ''' RGB values the way Color.White or Color.Black are.
    ''' </summary>
    Private DefaultTextBoxesForeColor As Color = SystemColors.ControlText
    Private DefaultTickerBackColor As Color = Color.Transparent
    Private DefaultTickerForeColor As Color = SystemColors.ControlText
    Private DefaultCaptionBackColor As Color = Color.Transparent
    Private DefaultCaptionForeColor As Color = SystemColors.ControlText
    Private DefaultSelectionColor As Color = SystemColors.Highlight
    Private DefaultInsetNumberBackColor As Color = Color.White
    Private DefaultInsetNumberForeColor As Color = Color.Black
    Private DefaultSectionLineColor As Color = Color.Black

#End Region

    ''' <summary>
    ''' Each public property is an auto-property with no validation, so any value is stored as
    ''' given, including Nothing for strings or a zero or negative GroupBy. The attributes place
    ''' each property in the property grid under its Category, serialize it into designer code, and
    ''' mark it for data and settings binding.
    ''' </summary>
    <SettingsBindable(True), EditorBrowsable(EditorBrowsableState.Always), Browsable(True),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
     Description("Shows the header block (caption and text boxes) in a more compact format."),
     Category("Header"), Bindable(True)>
    Public Property CompactHeader As Boolean

    <Category("Header"), Description("Shows the text property of the control as a caption at the top."),
     SettingsBindable(True), Bindable(True),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
     Browsable(True), EditorBrowsable(EditorBrowsableState.Always)>
    Public Property ShowCaption As Boolean

    ''' <summary>
    ''' Caption starts as an empty string rather than Nothing. SetFromControl fills it from the
    ''' control's Text, not from a property named Caption.
    ''' </summary>
    <Category("Header"), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
     Description("The caption forthe control."), Bindable(True), SettingsBindable(True),
     Browsable(True), EditorBrowsable(EditorBrowsableState.Always)>
    Public Property Caption As String

    <Category("Header"), SettingsBindable(True), Bindable(True),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
     Browsable(True), EditorBrowsable(EditorBrowsableState.Always),
     Description("The background color of just the top caption region of the component.")>
    Public Property CaptionBackColor As Color

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
     EditorBrowsable(EditorBrowsableState.Always), SettingsBindable(True), Browsable(True),
     Category("Header"), Description("The foreground color of just the top caption region of the component."),
     Bindable(True)>
    Public Property CaptionForeColor As Color

    <Category("Header"), EditorBrowsable(EditorBrowsableState.Always), SettingsBindable(True),
     Bindable(True), Description("Shows the text value boxes."),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), Browsable(True)>
    Public Property ShowTextBoxes As Boolean

    <EditorBrowsable(EditorBrowsableState.Always), Category("Header"),
     Description("The background color of just the text boxes panel."), SettingsBindable(True),
     Bindable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
     Browsable(True)>
    Public Property TextBoxesBackColor As Color

    <EditorBrowsable(EditorBrowsableState.Always), Category("Header"),
     Description("The foreground color of just the text boxes panel."), SettingsBindable(True),
     Bindable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
     Browsable(True)>
    Public Property TextBoxesForeColor As Color

    ''' <summary>
    ''' The constructor does not set ShowTicker, so a new instance has it False, the Boolean
    ''' default, until a control's value is copied in.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
     EditorBrowsable(EditorBrowsableState.Always), Category("Ticker"),
     Description("Shows the last operation in a label at the bottom."), SettingsBindable(True),
     Bindable(True), Browsable(True)>
    Public Property ShowTicker As Boolean

    <Browsable(True), EditorBrowsable(EditorBrowsableState.Always), Category("Ticker"),
     Description("The background color of just the ticker region of the component."),
     SettingsBindable(True), Bindable(True),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Property TickerBackColor As Color

    <SettingsBindable(True), Browsable(True), EditorBrowsable(EditorBrowsableState.Always),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), Category("Ticker"),
     Description("The foreground color of just the ticker region of the component."), Bindable(True)>
    Public Property TickerForeColor As Color

    <Browsable(True), EditorBrowsable(EditorBrowsableState.Always), Category("CheckBoxes"),
     Description("Show the check boxes section of the control."), SettingsBindable(True),
     Bindable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Property ShowCheckBoxes As Boolean

    <Category("CheckBoxes"), EditorBrowsable(EditorBrowsableState.Always),
     Description("Allows for using 24x24 pixel check boxes instead of 16x16."), SettingsBindable(True),
     Bindable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
     Browsable(True)>
    Public Property UseLargerBoxes As Boolean

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
     EditorBrowsable(EditorBrowsableState.Always), Category("CheckBoxes"),
     Description("The background color of just the checkboxes region of the component."),
     SettingsBindable(True), Bindable(True), Browsable(True)>
    Public Property CheckBoxesBackColor As Color

    ''' <summary>
    ''' The constructor sets 5, so with default settings the boxes are shown in groups of five.
    ''' Nothing here checks the value before it is handed to the control.
    ''' </summary>
    <SettingsBindable(True), Bindable(True),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), Browsable(True),
     EditorBrowsable(EditorBrowsableState.Always), Category("CheckBoxes"),
     Description("Display the check boxes in groups of this number.")>
    Public Property GroupBy As Integer

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), Browsable(True),
     EditorBrowsable(EditorBrowsableState.Always), Category("CheckBoxes"),
     Description("Specifies whether uses checked off stay within that section and are not grouped together within the entire block."),
     SettingsBindable(True), Bindable(True)>
    Public Property TrackUsesBySection As Boolean

    <SettingsBindable(True), Description("The color of the line separating the sections."),
     Browsable(True), EditorBrowsable(EditorBrowsableState.Always), Category("CheckBoxes"),
     Bindable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Property SectionLineColor As Color

    ''' <summary>
    ''' Like ShowTicker, InvertFillOrder is not assigned in the constructor, so a fresh instance has
    ''' it False.
    ''' </summary>
    <Bindable(True), Description("Shows the consumed uses at the end of the section instead of at the start."),
     SettingsBindable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
     Browsable(True), EditorBrowsable(EditorBrowsableState.Always), Category("CheckBoxes")>
    Public Property InvertFillOrder As Boolean

    <EditorBrowsable(EditorBrowsableState.Always), Browsable(True), Bindable(True),
     Category("CheckBoxes"), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
     Description("The background color of currently selected check boxes."), SettingsBindable(True)>
    Public Property SelectionColor As Color

    <Category("CheckBoxes"), EditorBrowsable(EditorBrowsableState.Always), Browsable(True),
     Description("The background color for the oval behind the selection number when drag-selecting check boxes."),
     SettingsBindable(True), Bindable(True),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Property InsetNumberBackColor As Color

    <EditorBrowsable(EditorBrowsableState.Always), Browsable(True),
     Description("The text color for the number drawn on the oval when drag-selecting check boxes."),
     SettingsBindable(True), Bindable(True), Category("CheckBoxes"),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Property InsetNumberForeColor As Color

    ''' <summary>
    ''' The four properties in the Private category carry Browsable(False). That hides them from the
    ''' property grid while still letting them serialize and bind. They hold the counts and used
    ''' values rather than appearance. UsesPerSection is copied to and from the control's Uses
    ''' property.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Always), Description("The maximum number of uses (per section) available."),
     Browsable(False), Category("Private"), SettingsBindable(True), Bindable(True),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Property UsesPerSection As Integer

    ''' <summary>
    ''' The description gives each section UsesPerSection boxes, so the total box count is the
    ''' product of the two. For example, 3 sections of 10 uses gives 30 boxes, and the constructor's
    ''' 1 and 1 gives a single box.
    ''' </summary>
    <Browsable(False), Category("Private"),
     Description("Specifies the number of 'sections,' each of which will have consumable boxes equal to UsesPerSection."),
     EditorBrowsable(EditorBrowsableState.Always),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
     SettingsBindable(True), Bindable(True)>
    Public Property NumberofSections As Integer

    ''' <summary>
    ''' Used is held as text, not a number, so it can carry one count per section joined by plus
    ''' signs, for example 2+0+5 for three sections. The constructor's "0" is the single-section
    ''' form, matching NumberofSections = 1. No parsing happens in this class; the string passes to
    ''' and from the control unchanged.
    ''' </summary>
    <Category("Private"), EditorBrowsable(EditorBrowsableState.Always),
     Description("The Used value, which is a plus-delimited string of Used values for each section: X+Y+Z. If not tracking by section, all uses are section 1."),
     SettingsBindable(True), Bindable(True),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), Browsable(False)>
    Public Property Used As String

    ''' <summary>
    ''' This class never reads the content of AltBoxSettingsString. It starts empty and is only
    ''' copied between settings objects and the control.
    ''' </summary>
    <SettingsBindable(True), Bindable(True),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
     Description("A string representative of our alt box settings"),
     EditorBrowsable(EditorBrowsableState.Always), Browsable(False), Category("Private")>
    Public Property AltBoxSettingsString As String

    ''' <summary>
    ''' Assigns 23 of the 25 properties. ShowTicker and InvertFillOrder are left at False.
    ''' </summary>
    Public Sub New()
        CompactHeader = False
        ShowCaption = True
        Caption = ""
        CaptionBackColor = DefaultCaptionBackColor
        CaptionForeColor = DefaultCaptionForeColor
        ShowTextBoxes = True
        TextBoxesBackColor = DefaultTextBoxesBackColor
        TextBoxesForeColor = DefaultTextBoxesForeColor
        TickerBackColor = DefaultTickerBackColor
        TickerForeColor = DefaultTickerForeColor
        ShowCheckBoxes = True
        UseLargerBoxes = False
        CheckBoxesBackColor = DefaultCheckboxesBackColor
        GroupBy = 5
        TrackUsesBySection = True
        SectionLineColor = DefaultSectionLineColor
        SelectionColor = DefaultSelectionColor
        InsetNumberBackColor = DefaultInsetNumberBackColor
        InsetNumberForeColor = DefaultInsetNumberForeColor
        ' These three are set together, so a fresh instance describes one section holding one box
        ' with none used.
        UsesPerSection = 1
        NumberofSections = 1
        Used = "0"
        AltBoxSettingsString = ""
    End Sub

    ''' <summary>
    ''' Reads each of the 25 properties off the control. Control must not be Nothing, or the first
    ''' read throws NullReferenceException. Colors are structures copied by value and strings are
    ''' immutable. Later changes to the control therefore do not reach this object unless this
    ''' method is called again.
    ''' </summary>
    Public Sub SetFromControl(Control As MiserCheckBlock)

        Me.ShowTicker = Control.ShowTicker
        Me.InvertFillOrder = Control.InvertFillOrder
        Me.GroupBy = Control.GroupBy
        Me.UseLargerBoxes = Control.UseLargerBoxes
        Me.CheckBoxesBackColor = Control.CheckBoxesBackColor
        Me.TickerBackColor = Control.TickerBackColor
        Me.TickerForeColor = Control.TickerForeColor
        Me.CaptionBackColor = Control.CaptionBackColor
        Me.CaptionForeColor = Control.CaptionForeColor
        Me.TextBoxesBackColor = Control.TextBoxesBackColor
        Me.TextBoxesForeColor = Control.TextBoxesForeColor
        Me.SelectionColor = Control.SelectionColor
        Me.InsetNumberBackColor = Control.InsetNumberBackColor
        Me.InsetNumberForeColor = Control.InsetNumberForeColor
        Me.SectionLineColor = Control.SectionLineColor
        Me.ShowCheckBoxes = Control.ShowCheckBoxes
        ' The control keeps its caption in Text, so that is the source here.
        Me.Caption = Control.Text
        Me.ShowTextBoxes = Control.ShowTextBoxes
        Me.ShowCaption = Control.ShowCaption
        Me.CompactHeader = Control.CompactHeader
        Me.AltBoxSettingsString = Control.AltBoxSettingsString
        Me.NumberofSections = Control.NumberOfSections
        Me.TrackUsesBySection = Control.TrackUsesBySection
        ' The control's Uses is the per-section maximum, stored here under the clearer name
        ' UsesPerSection.
        Me.UsesPerSection = Control.Uses
        Me.Used = Control.Used

    End Sub

    ''' <summary>
    ''' Writes each property back to the control in the same order SetFromControl reads them. Each
    ''' assignment goes through the control's own property setter, so whatever those setters do runs
    ''' once per line. Reading from a control and then writing back to it leaves the 25 properties
    ''' as they were, provided its setters store what they receive.
    ''' </summary>
    Public Sub SetToControl(Control As MiserCheckBlock)


        Control.ShowTicker = Me.ShowTicker
        Control.InvertFillOrder = Me.InvertFillOrder
        Control.GroupBy = Me.GroupBy
        Control.UseLargerBoxes = Me.UseLargerBoxes
        Control.CheckBoxesBackColor = Me.CheckBoxesBackColor
        Control.TickerBackColor = Me.TickerBackColor
        Control.TickerForeColor = Me.TickerForeColor
        Control.CaptionBackColor = Me.CaptionBackColor
        Control.CaptionForeColor = Me.CaptionForeColor
        Control.TextBoxesBackColor = Me.TextBoxesBackColor
        Control.TextBoxesForeColor = Me.TextBoxesForeColor
        Control.SelectionColor = Me.SelectionColor
        Control.InsetNumberBackColor = Me.InsetNumberBackColor
        Control.InsetNumberForeColor = Me.InsetNumberForeColor
        Control.SectionLineColor = Me.SectionLineColor
        Control.ShowCheckBoxes = Me.ShowCheckBoxes
        ' The caption goes into the control's Text, mirroring how SetFromControl reads it.
        Control.Text = Me.Caption
        Control.ShowTextBoxes = Me.ShowTextBoxes
        Control.ShowCaption = Me.ShowCaption
        Control.CompactHeader = Me.CompactHeader
        Control.AltBoxSettingsString = Me.AltBoxSettingsString
        ' The section count, tracking mode and per-section uses are written before Used. The
        ' control therefore already has its new layout when the Used string arrives.
        Control.NumberOfSections = Me.NumberofSections
        Control.TrackUsesBySection = Me.TrackUsesBySection
        Control.Uses = Me.UsesPerSection
        Control.Used = Me.Used

    End Sub

    ''' <summary>
    ''' Copies all 25 properties into an existing settings object rather than returning a new one.
    ''' Code that already holds a reference to Target sees the new values. Every property is a
    ''' Boolean, Integer, Color or String, so the copy shares nothing mutable with the source.
    ''' Passing Me as Target leaves every value unchanged.
    ''' </summary>
    Public Sub CopyTo(Target As MiserCheckBlockSettings)

        Target.ShowTicker = Me.ShowTicker
        Target.InvertFillOrder = Me.InvertFillOrder
        Target.GroupBy = Me.GroupBy
        Target.UseLargerBoxes = Me.UseLargerBoxes
        Target.CheckBoxesBackColor = Me.CheckBoxesBackColor
        Target.TickerBackColor = Me.TickerBackColor
        Target.TickerForeColor = Me.TickerForeColor
        Target.CaptionBackColor = Me.CaptionBackColor
        Target.CaptionForeColor = Me.CaptionForeColor
        Target.TextBoxesBackColor = Me.TextBoxesBackColor
        Target.TextBoxesForeColor = Me.TextBoxesForeColor
        Target.SelectionColor = Me.SelectionColor
        Target.InsetNumberBackColor = Me.InsetNumberBackColor
        Target.InsetNumberForeColor = Me.InsetNumberForeColor
        Target.SectionLineColor = Me.SectionLineColor
        Target.ShowCheckBoxes = Me.ShowCheckBoxes
        ' Here both sides use the name Caption, since no control is involved.
        Target.Caption = Me.Caption
        Target.ShowTextBoxes = Me.ShowTextBoxes
        Target.ShowCaption = Me.ShowCaption
        Target.CompactHeader = Me.CompactHeader
        Target.AltBoxSettingsString = Me.AltBoxSettingsString
        Target.NumberofSections = Me.NumberofSections
        Target.TrackUsesBySection = Me.TrackUsesBySection
        ' UsesPerSection, NumberofSections, TrackUsesBySection and Used travel together, so
        ' Target's Used string keeps matching its own section count.
        Target.UsesPerSection = Me.UsesPerSection
        Target.Used = Me.Used

    End Sub


End Class
