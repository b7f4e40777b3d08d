' Presents the option sheets of character-sheet plugins as editable profiles: the user picks a
' profile in cmbProfiles, edits its options through generated controls, and can reset, save under
' a new name, delete, export, import or apply presets. Setting Plugins builds the profile list
' from the prefs file, so PrefsFile has to be set first when a non-default file is wanted.
' Selecting a profile runs CurrentProfileChanged, which loads the sheet into MyPrinterSheets once
' per session, lists presets through SetPresets and rebuilds the panel in RefreshForm. curProfile
' and MyPrinterSheets are the shared state every toolbar action works on, and ordinary edits reach
' disk only when OK calls SaveOptionSheets.
Imports GCA5Engine
Imports GCA5.Interfaces

Public Class frmSheetOptions
#Region "Declares & Constructors"
    ''' <summary>
    ''' The sheet manager is created here because the PrefsFile setter writes straight into
    ''' MyPrinterSheets, so it has to exist before any property is assigned.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        MyPrinterSheets = New PrintSheetManager
    End Sub
#End Region
    ''' <summary>
    ''' File name of the profile settings; CreateMyProfiles and DeleteProfile prepend
    ''' EngineConfig.BaseAppDataFolder to it.
    ''' </summary>
    Private CurrentPrefsFile As String = "sheetoptions.prefs"

#Region "Public Properties"
    ''' <summary>
    ''' Keeps the form and MyPrinterSheets pointed at the same prefs file. Assign it before Plugins,
    ''' because the Plugins setter immediately reads profile names from the file named here.
    ''' </summary>
    Public Property PrefsFile() As String
        Get
            Return CurrentPrefsFile
        End Get
        Set(ByVal value As String)
            CurrentPrefsFile = value
            MyPrinterSheets.PrefsFile = CurrentPrefsFile
        End Set
    End Property
    ''' <summary>
    ''' Assigning the plugin collection rebuilds MyProfiles and the combo box at once. Its items are
    ''' read as PluginReference objects, using PluginName, PluginPath and PluginObject.
    ''' </summary>
    Friend Property Plugins() As Collection
        Get
            Return MyPlugins
        End Get
        Set(ByVal value As Collection)
            MyPlugins = value
            CreateMyProfiles()
        End Set
    End Property
#End Region

#Region "Declares & Default Settings"
    ''' <summary>
    ''' Starts True; only btnOK_Click sets it to False, so every other way of closing the form
    ''' leaves it True.
    ''' </summary>
    Private Canceled As Boolean = True
    ''' <summary>
    ''' Every known profile as a ProfileName object keyed by its FullName; it fills the combo box
    ''' and backs the duplicate-name check in SaveProfile.
    ''' </summary>
    Private MyProfiles As Collection
    Private MyPlugins As Collection
    ''' <summary>
    ''' Holds the option sheets loaded during this session, keyed by profile FullName. A profile is
    ''' read from disk only the first time it is selected; after that its in-memory values, unsaved
    ''' edits included, are reused until SaveOptionSheets clears the manager.
    ''' </summary>
    Private MyPrinterSheets As PrintSheetManager
    ''' <summary>
    ''' The profile currently shown. An empty FullName means nothing is selected, which keeps the
    ''' toolbar disabled and makes RefreshForm and ResizeEnd do nothing.
    ''' </summary>
    Private curProfile As New ProfileName
    ''' <summary>
    ''' Preset names for the current sheet, filled by SetPresets; each name is stored with itself as
    ''' the key.
    ''' </summary>
    Private curPresets As New Collection
    ''' <summary>
    ''' Full path of the current plugin's presets file. SetPresets records it even when the file
    ''' does not exist.
    ''' </summary>
    Private curPresetsPathAndFile As String
    ''' <summary>
    ''' File name that SetPresets looks for in the folder of the plugin matching the current sheet.
    ''' </summary>
    Private PresetsFile = "presets.prefs"
    ''' <summary>
    ''' Window size captured at ResizeBegin so ResizeEnd can tell whether the width really changed.
    ''' </summary>
    Private CurWinSize As Size
#End Region


#Region "Public Properties"
    ''' <summary>
    ''' FullName of the profile to select when the form loads; an empty value opens the form with
    ''' nothing selected.
    ''' </summary>
    Private _StartupProfile As String = ""
    Public Property StartupProfile() As String
        Get
            Return _StartupProfile
        End Get
        Set(ByVal value As String)
            _StartupProfile = value
        End Set
    End Property
#End Region

#Region "Form Control Events"
    ''' <summary>
    ''' Every selection change reloads and redraws the sheet, whether it comes from the user, from
    ''' Load applying StartupProfile, or from SaveProfile setting SelectedIndex.
    ''' </summary>
    Private Sub cmbProfiles_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbProfiles.SelectedIndexChanged
        CurrentProfileChanging(cmbProfiles.SelectedItem)
    End Sub
    ''' <summary>
    ''' In tablet mode the window follows the main form, so nothing is stored. Otherwise the window
    ''' state is always saved, but location and size only in Normal state, so a maximized or
    ''' minimized window does not overwrite the last restored bounds.
    ''' </summary>
    Private Sub frmSheetOptions_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If frmMain.DisplayConfig.InTabletMode Then

        Else
            frmMain.WindowsConfig.SheetOptionsState = Me.WindowState
            If Me.WindowState = FormWindowState.Normal Then
                frmMain.WindowsConfig.SheetOptionsLocation = Me.Location
                frmMain.WindowsConfig.SheetOptionsSize = Me.Size
            End If
        End If
    End Sub
    ''' <summary>
    ''' Tablet mode lays the form exactly over the main form. Otherwise the stored state is applied
    ''' after the stored bounds.
    ''' </summary>
    Private Sub frmSheetOptions_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If frmMain.DisplayConfig.InTabletMode Then
            Me.WindowState = FormWindowState.Normal
            Me.Location = frmMain.Location
            Me.Size = frmMain.Size
        Else
            ' Stored bounds are used only when both width and height are positive, so a first run
            ' with no saved size keeps the designer's size and location.
            If frmMain.WindowsConfig.SheetOptionsSize.Width > 0 Then
                If frmMain.WindowsConfig.SheetOptionsSize.Height > 0 Then
                    Me.Location = frmMain.WindowsConfig.SheetOptionsLocation
                    Me.Size = frmMain.WindowsConfig.SheetOptionsSize
                End If
            End If
            Me.WindowState = frmMain.WindowsConfig.SheetOptionsState
        End If

        ' curProfile is still empty at this point, so this call disables the toolbar until a
        ' profile is chosen.
        UpdateToolbar()

        If Me.StartupProfile = "" Then

        Else
            ' Setting the item raises SelectedIndexChanged, which loads and draws that profile.
            ' The string has to equal one of the FullName entries in the combo.
            Me.cmbProfiles.SelectedItem = Me.StartupProfile
        End If
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReset.Click
        Call ResetDefaults()
    End Sub
    ''' <summary>
    ''' Saving happens here and nowhere else on close, and it runs before Close. Cancel and the
    ''' window's close box skip SaveOptionSheets, so in-memory edits are not written.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.Canceled = False
        Call SaveOptionSheets()
        Me.Close()
    End Sub
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Canceled = True
        Me.Close()
    End Sub
    Private Sub frmSheetOptions_Resize(sender As Object, e As EventArgs) Handles Me.Resize
    End Sub
    Private Sub frmSheetOptions_ResizeBegin(sender As Object, e As EventArgs) Handles Me.ResizeBegin
        ' Remembers the size at the start of a drag so that ResizeEnd can compare against it.
        Me.CurWinSize = Me.Size
    End Sub
    Private Sub frmSheetOptions_ResizeEnd(sender As Object, e As EventArgs) Handles Me.ResizeEnd
        ' A move without resizing, or a drag that ends at its starting size, changes nothing.
        If Me.Size = Me.CurWinSize Then Exit Sub
        ' Only a width change rebuilds, because every control's width is derived from the panel
        ' width in RefreshForm; a height-only change leaves the controls as they are.
        ' CurrentProfileChanged is used because it also clears the old controls first. The sheet
        ' is already in MyPrinterSheets, so nothing is reread from disk.
        If Me.Size.Width <> Me.CurWinSize.Width Then
            If Me.curProfile.FullName = "" Then Exit Sub
            Call CurrentProfileChanged()
        End If
    End Sub

    Private Sub toolbitSave_Click(sender As Object, e As EventArgs) Handles toolbitSave.Click
        Call SaveProfile()
    End Sub

    Private Sub toolbitDelete_Click(sender As Object, e As EventArgs) Handles toolbitDelete.Click
        Call DeleteProfile()
    End Sub

    Private Sub toolbitExport_Click(sender As Object, e As EventArgs) Handles toolbitExport.Click
        Call ExportProfile()
    End Sub

    Private Sub toolbitImport_Click(sender As Object, e As EventArgs) Handles toolbitImport.Click
        Call ImportProfile()
    End Sub
#End Region

#Region "Form Control Functions"
    ''' <summary>
    ''' Builds MyProfiles from the section names of the prefs file. A section is kept only when its
    ''' SheetName matches the name of a loaded plugin, so sections for other sheets never appear.
    ''' Each plugin that has no entry keyed by its bare name is then added as well, so every plugin
    ''' shows up at least once even without saved settings. The combo box is refilled at the end.
    ''' </summary>
    Private Sub CreateMyProfiles()
        MyProfiles = New Collection
        Dim prsManager As New SettingsManager(EngineConfig.BaseAppDataFolder & Me.CurrentPrefsFile)
        Dim SectionNames As Collection = prsManager.AllSectionNames
        Dim SheetProfileName As String
        Dim tmpProfile As ProfileName

        Dim thisPlugin As PluginReference

        For Each SheetProfileName In SectionNames
            tmpProfile = New ProfileName
            tmpProfile.FullName = SheetProfileName
            For Each thisPlugin In MyPlugins
                If thisPlugin.PluginName = tmpProfile.SheetName Then
                    MyProfiles.Add(tmpProfile, tmpProfile.FullName)
                    Exit For
                End If
            Next
        Next

        'Add any profileless plugins to the list
        For Each thisPlugin In MyPlugins
            ' The test is by key. A plugin is skipped only when a profile whose FullName equals
            ' the plugin name already exists. For example, with plugins A and B and one section
            ' named A, B still gets its own entry because no key B exists.
            If MyProfiles.Contains(thisPlugin.PluginName) Then
                Continue For
            End If
            tmpProfile = New ProfileName
            tmpProfile.FullName = thisPlugin.PluginName
            MyProfiles.Add(tmpProfile, tmpProfile.FullName)
        Next
        Call RefreshProfilesCombo()
    End Sub
    ''' <summary>
    ''' Refills the combo from MyProfiles in collection order. BeginUpdate and EndUpdate keep the
    ''' list from redrawing once for each added item.
    ''' </summary>
    Private Sub RefreshProfilesCombo()
        Me.cmbProfiles.BeginUpdate()
        Me.cmbProfiles.Items.Clear()
        Dim thisProfile As ProfileName
        For Each thisProfile In MyProfiles
            Me.cmbProfiles.Items.Add(thisProfile.FullName)
        Next
        Me.cmbProfiles.EndUpdate()
    End Sub
    ''' <summary>
    ''' Only stores the new name; CurrentProfileChanged does the loading and drawing. The combo's
    ''' SelectedItem arrives here converted to a String.
    ''' </summary>
    Private Sub CurrentProfileChanging(ByVal newProfile As String)
        curProfile.FullName = newProfile
        Call CurrentProfileChanged()
    End Sub
    ''' <summary>
    ''' Clears the panel, shows a red loading message and makes sure the sheet for curProfile is in
    ''' MyPrinterSheets, loading it only when it is absent. Then it reports the option count,
    ''' refreshes the presets and rebuilds the controls. SetPresets has to run before RefreshForm,
    ''' because RefreshForm shows or hides the presets button based on curPresets.
    ''' </summary>
    Private Sub CurrentProfileChanged()
        Dim i As Integer
        Dim PluginIndex As Integer = -1
        Dim FoundInCollection As Boolean = False

        Call HideSheet()

        Me.lblLoading.Text = "Loading options, please wait..."
        Me.lblLoading.ForeColor = Color.Red
        ' Refresh paints the label immediately; otherwise the message would not appear until the
        ' load below had finished on the UI thread.
        Me.lblLoading.Refresh()
        ' Checked before loading, so a profile that is already loaded keeps its in-memory values.
        ' This is what lets edits and ResetDefaults survive a redraw.
        If MyPrinterSheets.Contains(Me.curProfile.FullName) Then FoundInCollection = True

        'find plugin index
        If Not MyPlugins Is Nothing Then
            ' The Collection is 1-based. PluginIndex stays -1 when no plugin name matches the
            ' profile's SheetName, and the method then stops with a notice.
            For i = 1 To MyPlugins.Count
                If MyPlugins(i).PluginName = Me.curProfile.SheetName Then
                    PluginIndex = i
                    Exit For
                End If
            Next
        End If
        If PluginIndex < 1 Then
            Call Notify("Plugin not actually found, unable to change profiles.", Priority.High)
            Exit Sub
        End If
        ' First load of this profile in the session. The steps run in order: add the sheet, give
        ' it the plugin's folder, run SheetOptionsUpgrade and SheetOptionsLoad with the plugin
        ' object, then read saved values with SheetOptionsGetPrefs. Each step has its own Try, so
        ' a failure is reported through Notify and the next step still runs.
        If Not FoundInCollection Then
            Dim myPlugin As IBasicPlugin
            'if we don't already have it in this instance of the program,
            'make sure to create a new instance of it.
            myPlugin = MyPlugins(PluginIndex).PluginObject
            Try
                MyPrinterSheets.SheetOptionsAdd(Me.curProfile.FullName, True)
            Catch ex As Exception
                Call Notify(Me.curProfile.FullName & ": Bad 'SheetOptionsAdd' attempt.", Priority.High)
                Call Notify(Me.curProfile.FullName & ":" & Err.Number & ": " & ex.Message & vbNewLine & "Stack Trace: " & vbNewLine & ex.StackTrace, Priority.Normal)
            End Try
            Try
                Dim curRef As PluginReference
                curRef = MyPlugins(PluginIndex)
                MyPrinterSheets.OptionsSheet(Me.curProfile.FullName).PluginHomeFolder = curRef.PluginPath
            Catch ex As Exception
                Call Notify(Me.curProfile.FullName & ": Bad 'Home' attempt.", Priority.High)
                Call Notify(Me.curProfile.FullName & ":" & Err.Number & ": " & ex.Message & vbNewLine & "Stack Trace: " & vbNewLine & ex.StackTrace, Priority.Normal)
            End Try
            Try
                MyPrinterSheets.SheetOptionsUpgrade(Me.curProfile.FullName, myPlugin)
            Catch ex As Exception
                Call Notify(Me.curProfile.FullName & ": Bad 'SheetOptionsUpgrade' attempt.", Priority.High)
                Call Notify(Me.curProfile.FullName & ":" & Err.Number & ": " & ex.Message & vbNewLine & "Stack Trace: " & vbNewLine & ex.StackTrace, Priority.Normal)
            End Try
            Try
                MyPrinterSheets.SheetOptionsLoad(Me.curProfile.FullName, myPlugin)
            Catch ex As Exception
                Call Notify(Me.curProfile.FullName & ": Bad 'SheetOptionsLoad' attempt.", Priority.High)
                Call Notify(Me.curProfile.FullName & ":" & Err.Number & ": " & ex.Message & vbNewLine & "Stack Trace: " & vbNewLine & ex.StackTrace, Priority.Normal)
            End Try
            Try
                MyPrinterSheets.SheetOptionsGetPrefs(Me.curProfile.FullName, "", "", "")
            Catch ex As Exception
                Call Notify(Me.curProfile.FullName & ": Bad 'SheetOptionsGetPrefs' attempt.", Priority.High)
                Call Notify(Me.curProfile.FullName & ":" & Err.Number & ": " & ex.Message & vbNewLine & "Stack Trace: " & vbNewLine & ex.StackTrace, Priority.Normal)
            End Try
        End If
        ' The label goes back to the normal text color and then shows how many options the sheet
        ' holds.
        Me.lblLoading.ForeColor = SystemColors.WindowText
        If MyPrinterSheets.OptionsSheet(Me.curProfile.FullName).OptionCount = 0 Then
            Me.lblLoading.Text = "No options are available."
        Else
            Me.lblLoading.Text = MyPrinterSheets.OptionsSheet(Me.curProfile.FullName).OptionCount & " options available."
        End If

        Call SetPresets()

        Call RefreshForm()

    End Sub
    ''' <summary>
    ''' Creates one user control for each option, stacked from top to bottom in pnlOptions, and
    ''' finally updates the toolbar and the presets button. With no profile selected it returns
    ''' before touching anything.
    ''' </summary>
    Private Sub RefreshForm()
        If Me.curProfile.FullName = "" Then Exit Sub
        Dim SheetWidth As Integer
        Dim prevBlock As MiserOptionsBlock
        ' Ratio of the form font to the default 8.25pt. At 8.25pt it is 1. A 9.75pt font gives
        ' about 1.18, which moves the width limits below to roughly 414 and 709.
        Dim FontScaling As Double = Me.Font.SizeInPoints / 8.25
        prevBlock = Nothing

        Dim curSheet As SheetOptionsManager
        Dim VisOffset As Integer = 0
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer

        j = 1
        k = MyPrinterSheets.OptionsSheet(Me.curProfile.FullName).OptionCount
        ' The available width is the panel's client width minus its left and right padding and a
        ' fixed 30, clamped to between 350 and 600 times FontScaling. At scale 1, a panel 800 wide
        ' with no padding gives 770, which is cut to 600. A panel 300 wide gives 270, which is
        ' raised to 350.
        SheetWidth = Me.pnlOptions.ClientSize.Width - Me.pnlOptions.Padding.Left - Me.pnlOptions.Padding.Right - (3) - (3) - 24
        If SheetWidth > 600 * FontScaling Then SheetWidth = 600 * FontScaling
        If SheetWidth < 350 * FontScaling Then SheetWidth = 350 * FontScaling

        ' ChildClientW keeps the panel-level width for blocks, while SheetWidth is later replaced
        ' by a block's suggested child width.
        Dim ChildClientW As Integer = SheetWidth

        curSheet = MyPrinterSheets.OptionsSheet(Me.curProfile.FullName)

        Me.Cursor = Cursors.WaitCursor
        Me.pnlOptions.SuspendLayout()

        ' VisOffset is the Top position for the next control. Each non-block control adds its own
        ' height after it is placed.
        VisOffset = 0
        ' Options are numbered from 1 to OptionCount. A sheet with zero options runs no iterations
        ' and leaves the panel empty.
        For i = j To k
            ' Each case follows the same pattern: set Font and SheetOption, place the control at
            ' VisOffset and the panel's left padding, size it to SheetWidth, then add it to the
            ' most recent block if one exists, or to the panel otherwise.
            Select Case curSheet.Type(i)
                Case OptionType.oCaption
                    ' Captions pick their control by a case-insensitive prefix of UserPrompt. A
                    ' prefix of "[image" gives an image caption, "[bb]" or "[bbcode]" gives a
                    ' BBCode caption, and anything else gives a plain caption.
                    If curSheet.SheetOption(i).UserPrompt.ToLower.StartsWith("[image") Then
                        Dim ctlCaptionImage As New usrSheetOptionImageCaption
                        ctlCaptionImage.Font = Me.Font
                        ctlCaptionImage.SheetOption = curSheet.SheetOption(i)
                        ctlCaptionImage.Top = VisOffset
                        ctlCaptionImage.Left = Me.pnlOptions.Padding.Left
                        ctlCaptionImage.Width = SheetWidth
                        ctlCaptionImage.Visible = True
                        If prevBlock Is Nothing Then
                            Me.pnlOptions.Controls.Add(ctlCaptionImage)
                        Else
                            prevBlock.Controls.Add(ctlCaptionImage)
                        End If
                        VisOffset = VisOffset + ctlCaptionImage.Height
                    ElseIf curSheet.SheetOption(i).UserPrompt.ToLower.StartsWith("[bb]") OrElse
                         curSheet.SheetOption(i).UserPrompt.ToLower.StartsWith("[bbcode]") Then
                        Dim ctlCaptionBbCode As New usrSheetOptionCaptionBBcode
                        ctlCaptionBbCode.Font = Me.Font
                        ctlCaptionBbCode.SheetOption = curSheet.SheetOption(i)
                        ctlCaptionBbCode.Top = VisOffset
                        ctlCaptionBbCode.Left = Me.pnlOptions.Padding.Left
                        ctlCaptionBbCode.Width = SheetWidth
                        ctlCaptionBbCode.Visible = True
                        If prevBlock Is Nothing Then
                            Me.pnlOptions.Controls.Add(ctlCaptionBbCode)
                        Else
                            prevBlock.Controls.Add(ctlCaptionBbCode)
                        End If
                        VisOffset = VisOffset + ctlCaptionBbCode.Height
                    Else
                        Dim ctlCaption As New usrSheetOptionCaption
                        ctlCaption.Font = Me.Font
                        ctlCaption.SheetOption = curSheet.SheetOption(i)
                        ctlCaption.Top = VisOffset
                        ctlCaption.Left = Me.pnlOptions.Padding.Left
                        ctlCaption.Width = SheetWidth
                        ctlCaption.Visible = True
                        If prevBlock Is Nothing Then
                            Me.pnlOptions.Controls.Add(ctlCaption)
                        Else
                            prevBlock.Controls.Add(ctlCaption)
                        End If
                        VisOffset = VisOffset + ctlCaption.Height
                    End If
                ' A block is always added directly to the panel and becomes the container for
                ' every later non-block option until the next block appears; nothing after the
                ' first block goes back to panel level. The block itself does not advance
                ' VisOffset, so its children keep the running offset as their Top inside it.
                Case OptionType.oBlock
                    Dim cBlock As SheetOption
                    cBlock = curSheet.SheetOption(i)
                    prevBlock = New MiserOptionsBlock
                    Me.pnlOptions.Controls.Add(prevBlock)
                    Dim TitleText As String = ""

                    ' A Nothing value leaves the title empty. A value whose ToString returns the
                    ' bare type name of Object is also treated as having no title.
                    If cBlock.Value Is Nothing Then
                    Else
                        TitleText = cBlock.Value.ToString
                        If TitleText.ToLower = "system.object" Then
                            TitleText = ""
                        End If
                    End If

                    prevBlock.Title = TitleText
                    prevBlock.Prompt = cBlock.UserPrompt
                    prevBlock.Top = VisOffset
                    prevBlock.Left = Me.pnlOptions.Padding.Left
                    prevBlock.Width = ChildClientW
                    prevBlock.Visible = True
                    ' The frame and title use the option's display back color, while the content
                    ' area is always white.
                    prevBlock.BoxColor = cBlock.DisplayFormat.BackColor
                    prevBlock.ContentBackColor = Color.White
                    prevBlock.TitleBackColor = cBlock.DisplayFormat.BackColor
                    prevBlock.TitleForeColor = cBlock.DisplayFormat.ForeColor
                    prevBlock.PromptForeColor = cBlock.DisplayFormat.BoxDescriptionForeColor
                    prevBlock.PromptBackColor = cBlock.DisplayFormat.BoxDescriptionBackColor
                    ' From here on, child controls use the width the block suggests instead of the
                    ' panel-derived width.
                    SheetWidth = prevBlock.SuggestedChildObjectWidth
                Case OptionType.oHeader
                    Dim ctlHeader As New usrSheetOptionHeader
                    ctlHeader.Font = Me.Font
                    ctlHeader.SheetOption = curSheet.SheetOption(i)
                    ctlHeader.Top = VisOffset
                    ctlHeader.Left = Me.pnlOptions.Padding.Left
                    ctlHeader.Width = SheetWidth
                    ctlHeader.Visible = True
                    If prevBlock Is Nothing Then
                        Me.pnlOptions.Controls.Add(ctlHeader)
                    Else
                        prevBlock.Controls.Add(ctlHeader)
                    End If
                    VisOffset = VisOffset + ctlHeader.Height
                Case OptionType.oColor
                    Dim ctlColor As New usrSheetOptionColor
                    ctlColor.Font = Me.Font
                    ctlColor.SheetOption = curSheet.SheetOption(i)
                    ctlColor.Top = VisOffset
                    ctlColor.Left = Me.pnlOptions.Padding.Left
                    ctlColor.Width = SheetWidth
                    ctlColor.Visible = True
                    If prevBlock Is Nothing Then
                        Me.pnlOptions.Controls.Add(ctlColor)
                    Else
                        prevBlock.Controls.Add(ctlColor)
                    End If
                    VisOffset = VisOffset + ctlColor.Height
                Case OptionType.oFont
                    Dim ctlFont As New usrSheetOptionFont
                    ctlFont.Font = Me.Font
                    ctlFont.SheetOption = curSheet.SheetOption(i)
                    ctlFont.Top = VisOffset
                    ctlFont.Left = Me.pnlOptions.Padding.Left
                    ctlFont.Width = SheetWidth
                    ctlFont.Visible = True
                    If prevBlock Is Nothing Then
                        Me.pnlOptions.Controls.Add(ctlFont)
                    Else
                        prevBlock.Controls.Add(ctlFont)
                    End If
                    VisOffset = VisOffset + ctlFont.Height
                Case OptionType.oText
                    Dim ctlText As New usrSheetOptionText
                    ctlText.Font = Me.Font
                    ctlText.SheetOption = curSheet.SheetOption(i)
                    ctlText.Top = VisOffset
                    ctlText.Left = Me.pnlOptions.Padding.Left
                    ctlText.Width = SheetWidth
                    ctlText.Visible = True
                    If prevBlock Is Nothing Then
                        Me.pnlOptions.Controls.Add(ctlText)
                    Else
                        prevBlock.Controls.Add(ctlText)
                    End If
                    VisOffset = VisOffset + ctlText.Height
                ' Uses the same control as oCheckbox. In this case AsYesNo is set before
                ' SheetOption is assigned and before the control is added.
                Case OptionType.oTrueFalse 'boolean as yes/no
                    Dim ctlTrueFalse As New usrSheetOptionTrueFalse
                    ctlTrueFalse.Font = Me.Font
                    ctlTrueFalse.AsYesNo = True
                    ctlTrueFalse.SheetOption = curSheet.SheetOption(i)
                    ctlTrueFalse.Top = VisOffset
                    ctlTrueFalse.Left = Me.pnlOptions.Padding.Left
                    ctlTrueFalse.Width = SheetWidth
                    ctlTrueFalse.Visible = True
                    If prevBlock Is Nothing Then
                        Me.pnlOptions.Controls.Add(ctlTrueFalse)
                    Else
                        prevBlock.Controls.Add(ctlTrueFalse)
                    End If
                    VisOffset = VisOffset + ctlTrueFalse.Height
                Case OptionType.oCheckbox 'boolean as checkbox
                    Dim ctlCheckbox As New usrSheetOptionTrueFalse
                    ctlCheckbox.Font = Me.Font
                    ctlCheckbox.SheetOption = curSheet.SheetOption(i)
                    ctlCheckbox.Top = VisOffset
                    ctlCheckbox.Left = Me.pnlOptions.Padding.Left
                    ctlCheckbox.Width = SheetWidth
                    ctlCheckbox.Visible = True
                    If prevBlock Is Nothing Then
                        Me.pnlOptions.Controls.Add(ctlCheckbox)
                    Else
                        prevBlock.Controls.Add(ctlCheckbox)
                    End If
                    ctlCheckbox.AsYesNo = False 'put after add or it won't process in the ctlTrue; the add causes it to load
                    VisOffset = VisOffset + ctlCheckbox.Height

                Case OptionType.oList 'list
                    Dim ctlList As New usrSheetOptionList
                    ctlList.Font = Me.Font
                    ctlList.SheetOption = curSheet.SheetOption(i)
                    ctlList.Top = VisOffset
                    ctlList.Left = Me.pnlOptions.Padding.Left
                    ctlList.Width = SheetWidth
                    ctlList.Visible = True
                    If prevBlock Is Nothing Then
                        Me.pnlOptions.Controls.Add(ctlList)
                    Else
                        prevBlock.Controls.Add(ctlList)
                    End If
                    VisOffset = VisOffset + ctlList.Height
                ' Reuses the list control, with AsListNumber set before SheetOption is assigned.
                Case OptionType.oListNumber 'number spinner
                    Dim ctlListNumber As New usrSheetOptionList
                    ctlListNumber.Font = Me.Font
                    ctlListNumber.AsListNumber = True
                    ctlListNumber.SheetOption = curSheet.SheetOption(i)
                    ctlListNumber.Top = VisOffset
                    ctlListNumber.Left = Me.pnlOptions.Padding.Left
                    ctlListNumber.Width = SheetWidth
                    ctlListNumber.Visible = True
                    If prevBlock Is Nothing Then
                        Me.pnlOptions.Controls.Add(ctlListNumber)
                    Else
                        prevBlock.Controls.Add(ctlListNumber)
                    End If
                    VisOffset = VisOffset + ctlListNumber.Height
                Case OptionType.oListFlag 'multidropdown
                    Dim ctlListFlag As New usrSheetOptionListFlag
                    ctlListFlag.Font = Me.Font
                    ctlListFlag.SheetOption = curSheet.SheetOption(i)
                    ctlListFlag.Top = VisOffset
                    ctlListFlag.Left = Me.pnlOptions.Padding.Left
                    ctlListFlag.Width = SheetWidth
                    ctlListFlag.Visible = True
                    If prevBlock Is Nothing Then
                        Me.pnlOptions.Controls.Add(ctlListFlag)
                    Else
                        prevBlock.Controls.Add(ctlListFlag)
                    End If
                    VisOffset = VisOffset + ctlListFlag.Height
                Case OptionType.oListArray
                    Dim ctlListArray As New usrSheetOptionListArray
                    ctlListArray.Font = Me.Font
                    ctlListArray.SheetOption = curSheet.SheetOption(i)
                    ctlListArray.Top = VisOffset
                    ctlListArray.Left = Me.pnlOptions.Padding.Left
                    ctlListArray.Width = SheetWidth
                    ctlListArray.Visible = True
                    If prevBlock Is Nothing Then
                        Me.pnlOptions.Controls.Add(ctlListArray)
                    Else
                        prevBlock.Controls.Add(ctlListArray)
                    End If
                    VisOffset = VisOffset + ctlListArray.Height
                Case OptionType.oListOrdered
                    Dim ctlListOrdered As New usrSheetOptionListOrdered
                    ctlListOrdered.Font = Me.Font
                    ctlListOrdered.SheetOption = curSheet.SheetOption(i)
                    ctlListOrdered.Top = VisOffset
                    ctlListOrdered.Left = Me.pnlOptions.Padding.Left
                    ctlListOrdered.Width = SheetWidth
                    ctlListOrdered.Visible = True
                    If prevBlock Is Nothing Then
                        Me.pnlOptions.Controls.Add(ctlListOrdered)
                    Else
                        prevBlock.Controls.Add(ctlListOrdered)
                    End If
                    VisOffset = VisOffset + ctlListOrdered.Height
                Case OptionType.oListSelectedOrdered
                    Dim ctlListSelectedOrdered As New usrSheetOptionListSelectedOrdered
                    ctlListSelectedOrdered.Font = Me.Font
                    ctlListSelectedOrdered.SheetOption = curSheet.SheetOption(i)
                    ctlListSelectedOrdered.Top = VisOffset
                    ctlListSelectedOrdered.Left = Me.pnlOptions.Padding.Left
                    ctlListSelectedOrdered.Width = SheetWidth
                    ctlListSelectedOrdered.Visible = True
                    If prevBlock Is Nothing Then
                        Me.pnlOptions.Controls.Add(ctlListSelectedOrdered)
                    Else
                        prevBlock.Controls.Add(ctlListSelectedOrdered)
                    End If
                    VisOffset = VisOffset + ctlListSelectedOrdered.Height
            End Select
        Next
        ' Layout resumes once, after all controls are added, instead of once for every control.
        Me.pnlOptions.ResumeLayout()
        Me.Cursor = Cursors.Default


        UpdateToolbar()
        ' The presets button appears only when SetPresets found at least one preset for this
        ' sheet.
        If Me.curPresets.Count = 0 Then
            btnPresets.Enabled = False
            btnPresets.Visible = False
        Else
            btnPresets.Enabled = True
            btnPresets.Visible = True
        End If
    End Sub
    ''' <summary>
    ''' Disposes every control in the panel from last to first. Disposing a child removes it from
    ''' its parent's Controls, so walking backward keeps the remaining indexes valid. Controls
    ''' inside a block are disposed along with the block. The final Clear empties the collection.
    ''' </summary>
    Private Sub HideSheet()
        For i As Integer = Me.pnlOptions.Controls.Count - 1 To 0 Step -1
            Me.pnlOptions.Controls(i).Dispose()
        Next
        Me.pnlOptions.Controls.Clear()
    End Sub
    ''' <summary>
    ''' All four toolbar buttons share one enabled state, which is off when forced or when no
    ''' profile is selected. DeleteProfile forces them off while it works, and its later normal call
    ''' still leaves them off because curProfile is empty by then.
    ''' </summary>
    Private Sub UpdateToolbar(Optional ByVal ForceDisabled As Boolean = False)
        If ForceDisabled OrElse Me.curProfile.FullName = "" Then
            Me.toolbitSave.Enabled = False
            Me.toolbitDelete.Enabled = False
            Me.toolbitImport.Enabled = False
            Me.toolbitExport.Enabled = False
        Else
            Me.toolbitSave.Enabled = True
            Me.toolbitDelete.Enabled = True
            Me.toolbitImport.Enabled = True
            Me.toolbitExport.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Only an explicit Yes continues; No and Cancel both return. Block and caption entries are
    ''' skipped, and every other type, including any type not listed, is set to its DefaultValue.
    ''' The reset happens only in memory. CurrentProfileChanged then finds the sheet already loaded,
    ''' so it redraws from these values without rereading the file.
    ''' </summary>
    Private Sub ResetDefaults()
        Dim retVal As MsgBoxResult
        Dim j As Integer
        Dim curSheet As SheetOptionsManager
        retVal = MsgBox("Are you sure you want to reset all options to their default values?", vbExclamation + vbYesNoCancel)
        If retVal <> MsgBoxResult.Yes Then Exit Sub
        Call HideSheet()
        curSheet = MyPrinterSheets.OptionsSheet(Me.curProfile.FullName)
        With curSheet
            For j = 1 To .OptionCount
                Select Case .Type(j)
                    Case OptionType.oBlock
                    Case OptionType.oCaption
                    Case OptionType.oCheckbox
                        .Value(j) = .DefaultValue(j)
                    Case OptionType.oColor
                        .Value(j) = .DefaultValue(j)
                    Case OptionType.oFont
                        .Value(j) = .DefaultValue(j)
                    Case OptionType.oList
                        .Value(j) = .DefaultValue(j)
                    Case OptionType.oListArray
                        .Value(j) = .DefaultValue(j)
                    Case OptionType.oListFlag
                        .Value(j) = .DefaultValue(j)
                    Case OptionType.oListNumber
                        .Value(j) = .DefaultValue(j)
                    Case OptionType.oListOrdered
                        .Value(j) = .DefaultValue(j)
                    Case OptionType.oListSelectedOrdered
                        .Value(j) = .DefaultValue(j)
                    Case OptionType.oText
                        .Value(j) = .DefaultValue(j)
                    Case OptionType.oTrueFalse
                        .Value(j) = .DefaultValue(j)
                    Case Else
                        .Value(j) = .DefaultValue(j)
                End Select
            Next
        End With
        Call CurrentProfileChanged()
    End Sub
    ''' <summary>
    ''' Writes every sheet loaded during this session, not just the visible one, passing empty name,
    ''' path and file arguments. It then empties the manager so no loaded sheet is kept after the
    ''' form closes.
    ''' </summary>
    Private Sub SaveOptionSheets()
        Dim thisSheetName As String

        For Each thisSheetName In MyPrinterSheets.AllSheetNames
            MyPrinterSheets.SheetOptionsSetPrefs(thisSheetName, "", "", "")
        Next
        MyPrinterSheets.Clear()

    End Sub
    ''' <summary>
    ''' Asks for a name until one is accepted or the user cancels. For an empty name, or a name this
    ''' sheet already uses, Yes accepts it, Cancel quits and No asks again. The current values are
    ''' then written under the new FullName, and the new profile becomes the selection.
    ''' </summary>
    Private Sub SaveProfile()
        Dim newProfile = "My Profile"
        Dim newProfileName = New ProfileName
        Dim ReadyToSave As Boolean = True
        Dim stillAsking As Boolean = True
        Dim iBox As frmInputBox

        Do While stillAsking
            iBox = New frmInputBox
            iBox.Title = "Profile Name"
            iBox.Value = newProfile
            iBox.Prompt = "Please specify the name for the new profile. Please do not use any of these characters: \/:[]"
            iBox.ShowDialog(frmMain)
            If iBox.Canceled = True Then Exit Sub
            newProfile = iBox.Value
            iBox.Dispose()

            ReadyToSave = True
            ' Each of the characters \ / : [ ] makes the name unusable, and the prompt repeats
            ' with the rejected text still filled in.
            If InStr(newProfile, "\") > 0 Then ReadyToSave = False
            If InStr(newProfile, "/") > 0 Then ReadyToSave = False
            If InStr(newProfile, ":") > 0 Then ReadyToSave = False
            If InStr(newProfile, "[") > 0 Then ReadyToSave = False
            If InStr(newProfile, "]") > 0 Then ReadyToSave = False
            If ReadyToSave = False Then
                MsgBox("Please try another profile name, that does not use any of these characters: \/:[]", vbOKOnly, "Illegal Characters")
                Continue Do
            End If

            ' An empty name stands for the sheet's default profile, whose FullName is the bare
            ' SheetName.
            If newProfile = "" Then
                Select Case MsgBox("Specifying no profile name will overwrite the existing default profile. Is that what you wish to do?", MsgBoxStyle.YesNoCancel)
                    Case MsgBoxResult.Yes
                        Exit Do
                    Case MsgBoxResult.Cancel
                        Exit Sub
                End Select
                Continue Do
            End If
            ' Example: with SheetName "Classic" and the input "Dark", the FullName is
            ' "Classic:Dark".
            newProfileName.FullName = curProfile.SheetName & ":" & newProfile
            If MyProfiles.Contains(newProfileName.FullName) Then
                Select Case MsgBox("The profile name you have specified '" & newProfile & "' already exists for this sheet. Do you want to overwrite it?", MsgBoxStyle.YesNoCancel)
                    Case MsgBoxResult.Yes
                        Exit Do
                    Case MsgBoxResult.Cancel
                        Exit Sub
                End Select
                Continue Do
            End If
            Exit Do
        Loop
        ' The name is built again here because the empty-name path leaves the loop before the line
        ' above sets it.
        If newProfile <> "" Then
            newProfileName.FullName = curProfile.SheetName & ":" & newProfile
        Else
            newProfileName.FullName = curProfile.SheetName
        End If
        ' Writes the current profile's in-memory values to the prefs file under the new FullName.
        MyPrinterSheets.SheetOptionsSetPrefs(curProfile.FullName, newProfileName.FullName, "", "")
        Call HideSheet()
        ' Removing both names makes the next selection load the new profile from the file rather
        ' than reuse a cached sheet. The source profile is also reread from disk the next time it
        ' is picked.
        MyPrinterSheets.SheetOptionsRemove(curProfile.FullName)
        MyPrinterSheets.SheetOptionsRemove(newProfileName.FullName)
        If MyProfiles.Contains(newProfileName.FullName) Then
            'ignore
        Else
            MyProfiles.Add(newProfileName, newProfileName.FullName)
            Me.cmbProfiles.Items.Add(newProfileName.FullName)
        End If
        ' When the new name is already the selected item, as when overwriting the current profile,
        ' setting SelectedIndex would raise no change event, so the profile is reloaded directly.
        ' Otherwise changing the selection triggers the reload.
        If Me.cmbProfiles.Items.IndexOf(newProfileName.FullName) = Me.cmbProfiles.SelectedIndex Then
            curProfile = newProfileName
            Call CurrentProfileChanged()
        Else
            Me.cmbProfiles.SelectedIndex = Me.cmbProfiles.Items.IndexOf(newProfileName.FullName)
        End If
    End Sub
    ''' <summary>
    ''' Only Yes deletes. The profile is dropped from the session cache and from the prefs file,
    ''' which is saved right away, and then removed from MyProfiles and the combo. A plugin's bare
    ''' entry deleted here comes back the next time CreateMyProfiles runs, because plugins without
    ''' an entry are added again there.
    ''' </summary>
    Private Sub DeleteProfile()
        Dim prsManager As SettingsManager
        Dim retVal As MsgBoxResult

        retVal = MsgBox("Are you sure you want to delete this profile: " & vbLf & vbLf & curProfile.FullName, MsgBoxStyle.YesNoCancel)

        Select Case retVal
            Case MsgBoxResult.Yes
                UpdateToolbar(True)
                MyPrinterSheets.SheetOptionsRemove(curProfile.FullName)
                prsManager = New SettingsManager(EngineConfig.BaseAppDataFolder & Me.CurrentPrefsFile)
                prsManager.DeleteSection(curProfile.FullName)
                prsManager.Save()
                MyProfiles.Remove(curProfile.FullName)
                ' An empty ProfileName marks that nothing is selected, so the toolbar call below
                ' leaves the buttons disabled.
                curProfile = New ProfileName
                Call HideSheet()
                RefreshProfilesCombo()
                UpdateToolbar(False)
            Case MsgBoxResult.No
            Case MsgBoxResult.Cancel
        End Select
    End Sub
    ''' <summary>
    ''' Writes the current profile's values to a file chosen by the user. The dialog's own overwrite
    ''' prompt is turned off and replaced by a message that warns about files not already holding
    ''' prefs data; only Yes continues.
    ''' </summary>
    Private Sub ExportProfile()
        Dim sDlg As New SaveFileDialog
        Dim SaveToPath As String = ""
        Dim SaveToFile As String = ""
        Dim AppendPath As String = ""
        Dim AppendFile As String = ""
        Dim retVal As MsgBoxResult
        Dim ProfileLessName As String

        SaveToPath = ""
        SaveToFile = ""
        AppendPath = ""
        AppendFile = ""

        ProfileLessName = curProfile.SheetName
        ' The suggested file name is SheetName, followed by "-" and v when v is not empty.
        If curProfile.v <> "" Then
            ProfileLessName = ProfileLessName & "-" & curProfile.v
        End If

        sDlg.OverwritePrompt = False 'we give our own prompt to confirm overwriting
        sDlg.CheckPathExists = True
        sDlg.Title = "Export Profile"
        sDlg.Filter = "Preferences files (*.prefs)|*.prefs|INI files (*.ini)|*.ini|All files (*.*)|*.*"
        sDlg.FileName = ProfileLessName
        sDlg.AddExtension = True
        sDlg.DefaultExt = "prefs"
        sDlg.InitialDirectory = EngineConfig.BaseMyDocsFolder
        sDlg.RestoreDirectory = True
        If sDlg.ShowDialog(frmMain) = DialogResult.OK Then
            SaveToFile = sDlg.FileName
            If FileExists(SaveToFile) Then
                retVal = MsgBox("Are you sure you want to save to this file?" & vbLf & _
                                vbLf & _
                                "If this is not a .prefs file already saved or managed by GCA, it will probably lose the data it already contains.", _
                                vbExclamation + vbYesNoCancel, "Save to File")
                If retVal <> MsgBoxResult.Yes Then Exit Sub
            End If
            ' Splits the chosen path into its file name and folder. SheetOptionsSetPrefs takes the
            ' folder before the file.
            Call ReturnFileNameAndPath(SaveToFile, AppendFile, AppendPath)

            ' The profile's own FullName is passed as both source and target, so the section keeps
            ' its name inside the exported file.
            MyPrinterSheets.SheetOptionsSetPrefs(Me.curProfile.FullName, curProfile.FullName, AppendPath, AppendFile)
        End If
    End Sub
    ''' <summary>
    ''' Loads one profile section from a user-chosen file into the current sheet. The file is copied
    ''' to a unique .tmp file in the app data folder. The sheet is pointed at that copy and the
    ''' chosen section, upgraded and read. Then the temp file is deleted and the sheet's original
    ''' section name and file location are restored, so later saves still go to the normal prefs
    ''' file. The imported values stay in memory until OK saves them.
    ''' </summary>
    Private Sub ImportProfile()
        Dim sDlg As New OpenFileDialog
        Dim LoadFromPath As String = ""
        Dim LoadFromFile As String = ""

        ' Captured before anything changes, so the sheet's own file settings can be put back after
        ' the import.
        Dim SaveSheetName As String = MyPrinterSheets.OptionsSheet(Me.curProfile.FullName).SheetName
        Dim SaveFileName As String = MyPrinterSheets.OptionsSheet(Me.curProfile.FullName).SettingsFileName
        Dim SaveFilePath As String = MyPrinterSheets.OptionsSheet(Me.curProfile.FullName).SettingsFilePath


        sDlg.Title = "Import Profile Settings"
        sDlg.InitialDirectory = EngineConfig.BaseMyDocsFolder
        sDlg.Filter = "Preferences files (*.prefs)|*.prefs|INI files (*.ini)|*.ini|All files (*.*)|*.*"
        sDlg.RestoreDirectory = True

        If sDlg.ShowDialog(frmMain) <> DialogResult.OK Then Exit Sub

        LoadFromFile = sDlg.FileName

        Dim ThisFile As New SettingsManager(LoadFromFile)

        Dim ProfileNames As Collection = ThisFile.AllSectionNames

        ' A file with no sections has nothing to import.
        If ProfileNames.Count <= 0 Then
            Exit Sub
        End If

        'ask which profile to import.
        Dim frmImport As New frmChoose
        Dim optImport As New DialogOptions_Choose
        optImport.FormTitle = "Import Which Profile?"
        optImport.FormExplainer = "Please select the character sheet profile you wish to import. Incompatible sheets and profiles may result in odd behavior."
        ' Exactly one profile has to be chosen.
        optImport.MaxNumber = 1
        optImport.MinNumber = 1

        Dim nItems As New Collection
        Dim tmpItem As ChooseListItem
        Dim i As Integer

        For i = 1 To ProfileNames.Count
            tmpItem = New ChooseListItem
            tmpItem.DisplayName = ProfileNames(i)
            tmpItem.Name = ProfileNames(i)
            tmpItem.SourceIndex = i
            tmpItem.SourceObject = ProfileNames(i)
            nItems.Add(tmpItem)
        Next
        optImport.ListItems = nItems
        frmImport.Options = optImport
        frmImport.Font = Me.Font
        frmImport.ShowDialog(frmMain)
        optImport = frmImport.Options
        frmImport.Close()
        frmImport.Dispose()

        If optImport.WasCanceled Then Exit Sub
        Dim ImportProfileName As String = ""
        ' The first selected item is used; if none is selected, the import stops below.
        For Each tmpItem In optImport.ListItems
            If tmpItem.Selected Then
                ImportProfileName = tmpItem.Name
                Exit For
            End If
        Next
        If ImportProfileName = "" Then Exit Sub

        Dim PluginIndex As Integer = 0
        'find plugin index
        If Not MyPlugins Is Nothing Then
            For i = 1 To MyPlugins.Count
                If MyPlugins(i).PluginName = Me.curProfile.SheetName Then
                    PluginIndex = i
                    Exit For
                End If
            Next
        End If
        If PluginIndex < 1 Then
            Exit Sub
        End If
        Dim myPlugin As IBasicPlugin
        myPlugin = MyPlugins(PluginIndex).PluginObject

        Dim mName As String = ""
        Dim mPath As String = ""
        Dim fSeparate As String = ""

        ' The import reads from this temporary copy, not from the chosen file itself.
        fSeparate = UniqueFilename(EngineConfig.BaseAppDataFolder, ".tmp")
        Call ReturnFileNameAndPath(fSeparate, mName, mPath)
        Dim newText As String = ""

        newText = My.Computer.FileSystem.ReadAllText(LoadFromFile)
        Try
            My.Computer.FileSystem.WriteAllText(fSeparate, newText, False)
        Catch ex As Exception
            MsgBox("SheetOptions.ImportProfile: " & Err.Number & ": " & ex.Message & vbNewLine & "Stack Trace: " & vbNewLine & ex.StackTrace)
            Notify("SheetOptions.ImportProfile: " & Err.Number & ": " & ex.Message & vbNewLine & "Stack Trace: " & vbNewLine & ex.StackTrace, Priority.Normal)
        End Try

        ' The section name is used exactly as it appears in the chosen file, unlike presets, which
        ' are prefixed with the sheet name.
        MyPrinterSheets.OptionsSheet(curProfile.FullName).ChangeFileSettings(ImportProfileName, mName, mPath)

        ' The upgrade runs before reading the values, in the same order as the first load in
        ' CurrentProfileChanged.
        MyPrinterSheets.SheetOptionsUpgrade(curProfile.FullName, myPlugin)
        MyPrinterSheets.SheetOptionsGetPrefs(curProfile.FullName, ImportProfileName, mPath, mName)

        Kill(fSeparate)

        ' Restores the saved section name, file name and folder so the profile keeps saving to its
        ' usual place.
        MyPrinterSheets.OptionsSheet(curProfile.FullName).ChangeFileSettings(SaveSheetName, SaveFileName, SaveFilePath)

        ' The sheet is still in MyPrinterSheets, so the redraw shows the imported values instead
        ' of rereading the prefs file.
        Call HideSheet()
        Call CurrentProfileChanged()

    End Sub
    ''' <summary>
    ''' Follows the same flow as ImportProfile, but the source is the plugin's presets file and the
    ''' list comes from curPresets. It does nothing when curPresets is empty, which matches the
    ''' button being hidden in that case.
    ''' </summary>
    Private Sub btnPresets_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPresets.Click
        Dim SaveSheetName As String = MyPrinterSheets.OptionsSheet(Me.curProfile.FullName).SheetName
        Dim SaveFileName As String = MyPrinterSheets.OptionsSheet(Me.curProfile.FullName).SettingsFileName
        Dim SaveFilePath As String = MyPrinterSheets.OptionsSheet(Me.curProfile.FullName).SettingsFilePath

        If Me.curPresets.Count > 0 Then
            Dim frmImport As New frmChoose
            Dim optImport As New DialogOptions_Choose
            optImport.FormTitle = "Set to which preset?"
            optImport.FormExplainer = "Please select the preset options selections that you would like to use for this profile."
            optImport.MaxNumber = 1
            optImport.MinNumber = 1

            Dim nItems As New Collection
            Dim tmpItem As ChooseListItem

            Dim i As Integer
            For i = 1 To Me.curPresets.Count
                tmpItem = New ChooseListItem
                tmpItem.DisplayName = Me.curPresets(i)
                tmpItem.Name = Me.curPresets(i)
                tmpItem.SourceIndex = i
                tmpItem.SourceObject = Me.curPresets(i)
                nItems.Add(tmpItem)
            Next
            optImport.ListItems = nItems
            frmImport.Options = optImport
            frmImport.Font = Me.Font
            frmImport.ShowDialog(frmMain)
            optImport = frmImport.Options
            frmImport.Close()
            frmImport.Dispose()

            If optImport.WasCanceled Then Exit Sub
            Dim ImportProfileName As String = ""
            For Each tmpItem In optImport.ListItems
                If tmpItem.Selected Then
                    ImportProfileName = tmpItem.Name
                    Exit For
                End If
            Next
            If ImportProfileName = "" Then Exit Sub

            Dim PluginIndex As Integer = 0
            'are we there, yet?.
            If Not FileExists(Me.curPresetsPathAndFile) Then
                Exit Sub
            End If

            ' The listed names carry no sheet prefix, so the section name is built again: the
            ' preset "Compact" for sheet "Classic" reads the section "Classic:Compact".
            ImportProfileName = Me.curProfile.SheetName & ":" & ImportProfileName

            'find plugin index
            If Not MyPlugins Is Nothing Then
                For i = 1 To MyPlugins.Count
                    If MyPlugins(i).PluginName = Me.curProfile.SheetName Then
                        PluginIndex = i
                        Exit For
                    End If
                Next
            End If
            If PluginIndex < 1 Then
                Exit Sub
            End If
            Dim myPlugin As IBasicPlugin
            myPlugin = MyPlugins(PluginIndex).PluginObject

            Dim mName As String = ""
            Dim mPath As String = ""
            Dim fSeparate As String = ""

            fSeparate = UniqueFilename(EngineConfig.BaseAppDataFolder, ".tmp")
            Call ReturnFileNameAndPath(fSeparate, mName, mPath)
            Dim newText As String = ""

            newText = My.Computer.FileSystem.ReadAllText(Me.curPresetsPathAndFile)
            Try
                My.Computer.FileSystem.WriteAllText(fSeparate, newText, False)
            Catch ex As Exception
                MsgBox("SheetOptions.ImportProfile: " & Err.Number & ": " & ex.Message & vbNewLine & "Stack Trace: " & vbNewLine & ex.StackTrace)
                Notify("SheetOptions.ImportProfile: " & Err.Number & ": " & ex.Message & vbNewLine & "Stack Trace: " & vbNewLine & ex.StackTrace, Priority.Normal)
            End Try

            MyPrinterSheets.OptionsSheet(curProfile.FullName).ChangeFileSettings(ImportProfileName, mName, mPath)

            MyPrinterSheets.SheetOptionsUpgrade(curProfile.FullName, myPlugin)
            MyPrinterSheets.SheetOptionsGetPrefs(curProfile.FullName, ImportProfileName, mPath, mName)

            Kill(fSeparate)

            MyPrinterSheets.OptionsSheet(curProfile.FullName).ChangeFileSettings(SaveSheetName, SaveFileName, SaveFilePath)

            Call HideSheet()
            Call CurrentProfileChanged()
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds curPresets for the current sheet from presets.prefs in the matching plugin's
    ''' folder. The list stays empty when no plugin matches, the file is missing or it has no
    ''' sections.
    ''' </summary>
    Private Sub SetPresets()
        Dim PluginIndex As Integer = -1
        Dim j As Integer
        Dim PrsMgr As SettingsManager
        Dim pList As Collection
        Dim sName As String
        Dim tPro As New ProfileName

        curPresets.Clear()
        curPresetsPathAndFile = ""
        'find plugin index
        If Not MyPlugins Is Nothing Then
            For j = 1 To MyPlugins.Count
                If MyPlugins(j).PluginName = Me.curProfile.SheetName Then
                    PluginIndex = j
                    Exit For
                End If
            Next
        End If
        If PluginIndex < 1 Then
            Exit Sub
        End If
        Dim curRef As PluginReference
        curRef = MyPlugins(PluginIndex)
        sName = curRef.PluginPath
        ' The backslash is appended only when it is missing, so the folder and the file name are
        ' joined by exactly one separator.
        If Not sName.EndsWith("\") Then
            sName &= "\"
        End If
        curPresetsPathAndFile = sName & Me.PresetsFile
        If Not FileExists(curPresetsPathAndFile) Then Exit Sub

        PrsMgr = New SettingsManager(curPresetsPathAndFile)
        pList = PrsMgr.AllSectionNames

        If pList.Count = 0 Then Exit Sub

        ' Sections for other sheets are skipped. The remaining v values are stored with themselves
        ' as keys. Collection keys ignore case, so names that differ only in case keep just the
        ' first one found.
        For j = 1 To pList.Count
            tPro.FullName = pList(j)
            If tPro.SheetName = Me.curProfile.SheetName Then
                If curPresets.Contains(tPro.v) Then
                    Continue For
                End If
                curPresets.Add(tPro.v, tPro.v)
            End If
        Next
    End Sub
#End Region


End Class
