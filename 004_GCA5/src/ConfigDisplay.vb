' Holds one set of display preferences (font, view mode, selected tabs/lists, border and column
' sizes, flow layout, touch and override flags) and moves them between the running program and a
' SettingsManager store. The constructor and property initializers give defaults, ReadSettings
' then overwrites the persisted values from a named section, SaveSettings writes them back under
' the same keys, and CopyTo clones the current values into another instance. Not every property
' takes part in persistence: the party flow settings and InTabletMode are only copied, and
' DisplayFont is saved only as a size and is not restored by ReadSettings.
Imports GCA5Engine

Public Class ConfigDisplay
    Public Property DisplayFont As System.Drawing.Font
    Public Property UserDisplayMode As DisplayModes
    Public Property CurrentClassicViewTraitTab As Integer
    Public Property CurrentSheetViewList As Integer
    Public Property CurrentUnifiedViewList As Integer
    Public Property TraitTabsAlignment As Integer
    ''' <summary>
    ''' These initializers run before the constructor body, so a fresh instance starts with 2, 400,
    ''' top-down wrapping flow, left-to-right wrapping party flow, both overrides off and a gutter
    ''' of 3.
    ''' </summary>
    Public Property BorderWidths As Integer = 2
    Public Property ColumnWidths As Integer = 400
    Public Property FlowDirection As System.Windows.Forms.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
    Public Property FlowWrap As Boolean = True
    Public Property PartyFlowDirection As System.Windows.Forms.FlowDirection = System.Windows.Forms.FlowDirection.LeftToRight
    Public Property PartyFlowWrap As Boolean = True
    Public Property InTouchMode As Boolean = False
    Public Property InTabletMode As Boolean = False
    Public Property VerticalFlowOverride As Boolean = False
    Public Property HorizontalFlowOverride As Boolean = False
    Public Property GutterWidth As Integer = 3

    ''' <summary>
    ''' Each Try block reports its own failure through both a message box and Notify, so a failure
    ''' creating the font does not stop the remaining defaults from being set.
    ''' </summary>
    Public Sub New()
        Try
            ' Takes the font family from frmMain's font at 8.25 points; if this throws,
            ' DisplayFont stays Nothing, and SaveSettings, which reads DisplayFont.Size, needs it
            ' set.
            DisplayFont = New System.Drawing.Font(frmMain.Font.FontFamily, 8.25F)
        Catch ex As Exception
            MsgBox("ConfigDisplay: " & Err.Number & ": " & ex.Message & vbNewLine & "Stack Trace: " & vbNewLine & ex.StackTrace)
            Notify("ConfigDisplay: " & Err.Number & ": " & ex.Message & vbNewLine & "Stack Trace: " & vbNewLine & ex.StackTrace, Priority.Critical)
        End Try

        Try
            UserDisplayMode = DisplayModes.Compact
            CurrentClassicViewTraitTab = 4
            CurrentSheetViewList = 4
            CurrentUnifiedViewList = 4
            TraitTabsAlignment = 0
        Catch ex As Exception
            MsgBox("ConfigDisplay: " & Err.Number & ": " & ex.Message & vbNewLine & "Stack Trace: " & vbNewLine & ex.StackTrace)
            Notify("ConfigDisplay: " & Err.Number & ": " & ex.Message & vbNewLine & "Stack Trace: " & vbNewLine & ex.StackTrace, Priority.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Copies every property to TargetCopy, which must not be Nothing; DisplayFont is a reference
    ''' type, so both instances end up pointing at the same Font object.
    ''' </summary>
    Public Sub CopyTo(ByVal TargetCopy As ConfigDisplay)

        TargetCopy.DisplayFont = Me.DisplayFont
        TargetCopy.UserDisplayMode = Me.UserDisplayMode
        TargetCopy.CurrentClassicViewTraitTab = Me.CurrentClassicViewTraitTab
        TargetCopy.CurrentSheetViewList = Me.CurrentSheetViewList
        TargetCopy.CurrentUnifiedViewList = Me.CurrentUnifiedViewList
        TargetCopy.TraitTabsAlignment = Me.TraitTabsAlignment
        TargetCopy.BorderWidths = Me.BorderWidths
        TargetCopy.ColumnWidths = Me.ColumnWidths
        TargetCopy.FlowDirection = Me.FlowDirection
        TargetCopy.FlowWrap = Me.FlowWrap
        TargetCopy.PartyFlowDirection = Me.PartyFlowDirection
        TargetCopy.PartyFlowWrap = Me.PartyFlowWrap
        TargetCopy.InTouchMode = Me.InTouchMode
        TargetCopy.InTabletMode = Me.InTabletMode

        TargetCopy.VerticalFlowOverride = Me.VerticalFlowOverride
        TargetCopy.HorizontalFlowOverride = Me.HorizontalFlowOverride
        TargetCopy.GutterWidth = Me.GutterWidth

    End Sub

    ''' <summary>
    ''' Every key is written under SectionName, and ReadSettings must use the same section and key
    ''' names for values to round-trip.
    ''' </summary>
    Public Sub SaveSettings(ByVal SectionName As String, ByVal MyUserSettings As SettingsManager)
        MyUserSettings.IntegerValue(SectionName, "UserDisplayMode") = UserDisplayMode
        MyUserSettings.IntegerValue(SectionName, "TraitTabsAlignment") = TraitTabsAlignment
        MyUserSettings.IntegerValue(SectionName, "CurrentClassicViewTraitTab") = CurrentClassicViewTraitTab
        MyUserSettings.IntegerValue(SectionName, "CurrentUnifiedViewList") = CurrentUnifiedViewList
        MyUserSettings.IntegerValue(SectionName, "CurrentSheetViewList") = CurrentSheetViewList
        MyUserSettings.IntegerValue(SectionName, "BorderWidths") = BorderWidths
        MyUserSettings.IntegerValue(SectionName, "ColumnWidths") = ColumnWidths
        ' The FlowDirection enum is stored as its integer value and converted back in
        ' ReadSettings.
        MyUserSettings.IntegerValue(SectionName, "FlowDirection") = FlowDirection
        MyUserSettings.BooleanValue(SectionName, "FlowWrap") = FlowWrap
        ' Only the font size is kept, not the family or style.
        MyUserSettings.SingleValue(SectionName, "DisplayFontSize") = DisplayFont.Size
        MyUserSettings.BooleanValue(SectionName, "InTouchMode") = InTouchMode

        MyUserSettings.BooleanValue(SectionName, "VerticalFlowOverride") = VerticalFlowOverride
        MyUserSettings.BooleanValue(SectionName, "HorizontalFlowOverride") = HorizontalFlowOverride
        MyUserSettings.IntegerValue(SectionName, "GutterWidth") = GutterWidth

    End Sub

    ''' <summary>
    ''' DisplayFont, PartyFlowDirection, PartyFlowWrap and InTabletMode are not assigned here, so
    ''' they keep their constructor defaults or earlier values.
    ''' </summary>
    Public Sub ReadSettings(ByVal SectionName As String, ByVal MyUserSettings As SettingsManager)
        TraitTabsAlignment = MyUserSettings.IntegerValue(SectionName, "TraitTabsAlignment")
        UserDisplayMode = MyUserSettings.IntegerValue(SectionName, "UserDisplayMode")
        CurrentClassicViewTraitTab = MyUserSettings.IntegerValue(SectionName, "CurrentClassicViewTraitTab")
        CurrentUnifiedViewList = MyUserSettings.IntegerValue(SectionName, "CurrentUnifiedViewList")
        CurrentSheetViewList = MyUserSettings.IntegerValue(SectionName, "CurrentSheetViewList")
        BorderWidths = MyUserSettings.IntegerValue(SectionName, "BorderWidths")
        ColumnWidths = MyUserSettings.IntegerValue(SectionName, "ColumnWidths")
        FlowDirection = MyUserSettings.IntegerValue(SectionName, "FlowDirection")
        FlowWrap = MyUserSettings.BooleanValue(SectionName, "FlowWrap")
        InTouchMode = MyUserSettings.BooleanValue(SectionName, "InTouchMode")
        VerticalFlowOverride = MyUserSettings.BooleanValue(SectionName, "VerticalFlowOverride")
        HorizontalFlowOverride = MyUserSettings.BooleanValue(SectionName, "HorizontalFlowOverride")
        ' The two overrides are treated as exclusive with vertical taking precedence: a stored
        ' pair of True and True is read back as vertical True and horizontal False.
        If VerticalFlowOverride AndAlso HorizontalFlowOverride Then
            HorizontalFlowOverride = False
        End If
        GutterWidth = MyUserSettings.IntegerValue(SectionName, "GutterWidth")
    End Sub

End Class
