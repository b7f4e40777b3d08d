' Builds plugin boxes into the form's unified flow panel, reacts to the events they raise, runs
' the toolbar and menu commands on the traits they report as selected, and sorts plugins found in
' a folder into the form's plugin collections. To set up a box, the code creates it from its
' plugin class and gives it its sheet options, the current character and an instance key. It then
' sizes the box from its column count, adds it to the panel and hooks it to the handlers below.
' Those handlers keep the current and previous active box, the selected traits and their list type
' in form fields, and the commands act on those fields. A box's options sheet in ControlSheets is
' keyed by the active control's name, the same string that becomes the box's InstanceKey.
Imports GCA5Engine
Imports System.Text
Imports GCA5.Interfaces


Partial Public Class frmMain
    Inherits System.Windows.Forms.Form
    Implements GCA5Engine.INotify


    Private rtbText As RichTextBox

#Region "Final Events"

    ''' <summary>
    ''' Turns one active plugin entry into a live box in the unified view. If the plugin class can't
    ''' be instantiated, an error naming the plugin is reported and the method returns before
    ''' anything is assigned, added or hooked.
    ''' </summary>
    Private Sub AddActiveControlToUnified(ByVal activecontrol As ActivePluginControl)
        Dim pluginnamehold As PluginReference = activecontrol.Plugin
        Dim pluginref As AvailablePlugin = pluginnamehold.PluginClassInfo
        Dim plugininst As Control
        Dim pluginmakecontrol As IUnifiedViewBox
        Try
            ' The bare Catch covers both creating the instance and converting it to
            ' IUnifiedViewBox.
            pluginmakecontrol = CreateBuiltInInstance(pluginref)
        Catch
            Notify("Bad plugin, not created: " & pluginnamehold.PluginName, Priority.Error)
            Exit Sub
        End Try
        ' From here the same object is used both as a Windows Forms control and through the box
        ' interface.
        plugininst = pluginmakecontrol
        ' The box's windows are made and put in their parents before its options and character are set.
        plugininst.CreateControl()
        ReattachWindows(plugininst)
        ' add the plugin to the collection 
        activecontrol.Instance = plugininst
        ' An empty StartupModeSetting skips the call, so the box keeps whatever startup mode it
        ' begins with.
        If activecontrol.Settings.StartupModeSetting <> "" Then
            pluginmakecontrol.StartupMode(activecontrol.Settings.StartupModeSetting)
        End If
        ' SetPluginControlSheetOptions reads the box back from activecontrol.Instance, so it must
        ' run after Instance is assigned. It also runs before the character is given to the box.
        SetPluginControlSheetOptions(activecontrol)

        pluginmakecontrol.Character = Sys.CurChar


        ' The Enter, ShowOptions and SpanChange handlers find a box's entry by comparing this key
        ' with each active control's box.
        pluginmakecontrol.InstanceKey = activecontrol.ControlName
        plugininst.Margin = New Padding(DisplayConfig.GutterWidth)
        ' Gutters between adjacent columns are counted, but the outer margins are not. With
        ' Columns = 2, ColumnWidths = 200 and a gutter of 5, the width is 2*200 + 1*(5+5) = 410.
        ' With Columns = 1 it is just ColumnWidths.
        plugininst.Width = (activecontrol.Settings.Columns * DisplayConfig.ColumnWidths) + ((activecontrol.Settings.Columns - 1) * (plugininst.Margin.Right + plugininst.Margin.Left))
        flowUnified.Controls.Add(plugininst)


        ' The handlers are attached only after setup, so events the box raises during StartupMode,
        ' SetOptions or the Character assignment reach none of these handlers.
        AddHandler pluginmakecontrol.CharacterChanged, AddressOf HandlePluginBox_CharacterChanged
        AddHandler pluginmakecontrol.ListChanged, AddressOf HandlePluginBox_ListChanged
        AddHandler pluginmakecontrol.TraitsSelected, AddressOf HandlePluginBox_TraitsSelected
        AddHandler pluginmakecontrol.SpanChange, AddressOf HandlePluginBox_SpanChange
        AddHandler pluginmakecontrol.ShowOptions, AddressOf HandlePluginBox_ShowOptions
        ' Enter comes from Control; the other five events come from the box interface.
        AddHandler plugininst.Enter, AddressOf HandlePluginBox_Enter

    End Sub

    ''' <summary>
    ''' Applies stored sheet options to a box that is already created. If a sheet was added for its
    ''' key, the home folder is set and the stored options are upgraded against the box. The sheet
    ''' is then loaded, its preferences are read, and it is handed to the box. Each step has its own
    ''' Try, so a failure is reported as an error, with details at debug priority, and the later
    ''' steps still run.
    ''' </summary>
    Private Sub SetPluginControlSheetOptions(ByVal activecontrol As ActivePluginControl)

        Dim pluginmakecontrol As IUnifiedViewBox = activecontrol.Instance
        Dim pluginnamehold As PluginReference = activecontrol.Plugin
        Dim pluginref As AvailablePlugin = pluginnamehold.PluginClassInfo
        Dim strInstanceKey As String = activecontrol.ControlName
        '' Add the plugin to the prefmanager
        Try
            If ControlSheets.SheetOptionsAdded(strInstanceKey) Then

                Try
                    ' ControlPlugins is keyed by class name, as KeepOrNotFoundPlugins fills it. A
                    ' failed lookup lands in the inner Catch, which skips only the home folder;
                    ' the upgrade still runs.
                    Dim pluginfound As PluginReference = ControlPlugins(activecontrol.Plugin.PluginClassInfo.ClassName)
                    ControlSheets.OptionsSheet(strInstanceKey).PluginHomeFolder = pluginfound.PluginPath
                Catch ex As Exception
                    ' bad home, we done hacked it.
                    Notify(strInstanceKey & ": Bad 'Home' attempt.", Priority.Error)
                    ' Err.Number is the Visual Basic error number for the exception just caught;
                    ' the message and stack trace follow on separate lines.
                    Notify(strInstanceKey & ":" & Err.Number & ": " & ex.Message & vbCrLf & "Stack Trace: " & vbCrLf & ex.StackTrace, Priority.Debug)
                End Try
                ' This one doesn't load into the plugin...
                '' Do I need to drag this position-specific code up one level?
                ControlSheets.SheetOptionsUpgrade(strInstanceKey, pluginmakecontrol)
            End If
        Catch ex As Exception
            Notify(strInstanceKey & ": Bad 'SheetOptionsUpgrade' attempt.", Priority.Error)
            Notify(strInstanceKey & ":" & Err.Number & ": " & ex.Message & vbCrLf & "Stack Trace: " & vbCrLf & ex.StackTrace, Priority.Debug)
        End Try

        Try
            ' Unlike the upgrade, this step runs whether or not a sheet was already added for the
            ' key.
            ControlSheets.SheetOptionsLoad(strInstanceKey, pluginmakecontrol)
        Catch ex As Exception
            Notify(strInstanceKey & ": Bad 'SheetOptionsLoad' attempt.", Priority.Error)
            Notify(strInstanceKey & ":" & Err.Number & ": " & ex.Message & vbCrLf & "Stack Trace: " & vbCrLf & ex.StackTrace, Priority.Debug)
        End Try
        ' We should probablly disable the options before we can let them set prefs, then enable them when we're done.

        Try
            ' HandlePluginBox_ShowOptions makes this same call when setting up a new sheet, and
            ' again when the options dialog is cancelled.
            ControlSheets.SheetOptionsGetPrefs(strInstanceKey, "", "", "")
        Catch ex As Exception
            Notify(strInstanceKey & ": Bad 'SheetOptionsGetPrefs' attempt.", Priority.Error)
            Notify(strInstanceKey & ":" & Err.Number & ": " & ex.Message & vbCrLf & "Stack Trace: " & vbCrLf & ex.StackTrace, Priority.Debug)
        End Try
        Try
            ' Last step: the box receives the options sheet held under its key.
            pluginmakecontrol.SetOptions(ControlSheets.OptionsSheet(strInstanceKey))
        Catch ex As Exception
            Notify(strInstanceKey & ": Bad 'SheetOptionsGetPrefs' attempt.", Priority.Error)
            Notify(strInstanceKey & ":" & Err.Number & ": " & ex.Message & vbCrLf & "Stack Trace: " & vbCrLf & ex.StackTrace, Priority.Debug)
        End Try

    End Sub

    ''' <summary>
    ''' Tracks focus moving between boxes. First Enter into box A: current and previous both become
    ''' A, the keys match, and the method exits without clearing anything. Entering B next makes
    ''' previous A and current B. Because the keys differ, the form's selections and every box's
    ''' selection are cleared, the list type comes from B, and B's selected traits become current.
    ''' After two different boxes have been entered, previous and current never match again, so any
    ''' later Enter runs the clearing path, even into the box that is already current.
    ''' </summary>
    Private Sub HandlePluginBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim pluginmaking As IUnifiedViewBox = sender
        Dim plugininst As Control
        Dim pluginmakecontrol As IUnifiedViewBox

        Dim activecontrol As IUnifiedViewBox = sender

        If MyCurrentActiveBox Is Nothing Then  ' Nothing was active
            MyCurrentActiveBox = sender
        Else ' a different item is/was active
            ' Entering the box that is already current leaves both fields unchanged.
            If MyCurrentActiveBox.InstanceKey <> activecontrol.InstanceKey Then
                MyPreviousActiveBox = MyCurrentActiveBox
                MyCurrentActiveBox = activecontrol
            End If
        End If

        If MyPreviousActiveBox Is Nothing Then
            MyPreviousActiveBox = MyCurrentActiveBox
        End If

        If MyCurrentActiveBox.InstanceKey = MyPreviousActiveBox.InstanceKey Then Exit Sub

        ClearMySelections()
        MyCurrentListType = pluginmaking.TraitType

        ' Every box is cleared, including the one just entered. The traits read afterwards are
        ' whatever that box reports after ClearSelection.
        For Each activepanel As KeyValuePair(Of String, ActivePluginControl) In ActiveControlPlugins
            plugininst = activepanel.Value.Instance
            pluginmakecontrol = plugininst
            pluginmakecontrol.ClearSelection()
        Next

        If MyCurrentActiveBox Is Nothing Then Exit Sub

        MyCurrentlySelectedItems = MyCurrentActiveBox.GetSelectedTraits()

    End Sub

    ''' <summary>
    ''' Opens the options dialog for the active entry whose box has the sender's key; if no entry
    ''' matches, nothing happens. A key with no sheet in ControlSheets first gets one, set up with
    ''' the same add, home folder, upgrade, load and get-preferences steps as
    ''' SetPluginControlSheetOptions, each in its own Try. After the modal dialog closes,
    ''' preferences are saved and the sheet is passed to the box.
    ''' </summary>
    Private Sub HandlePluginBox_ShowOptions(ByVal sender As IUnifiedViewBox)
        Dim pluginmaking As IUnifiedViewBox
        Dim plugininst As Control
        Dim pluginmakecontrol As IUnifiedViewBox
        Dim strInstanceKey As String
        For Each activepanel As KeyValuePair(Of String, ActivePluginControl) In ActiveControlPlugins
            plugininst = activepanel.Value.Instance
            pluginmaking = plugininst
            If sender.InstanceKey = pluginmaking.InstanceKey Then
                pluginmakecontrol = plugininst
                ' Check to see if it's in the list first
                strInstanceKey = sender.InstanceKey
                Dim pluginfound As PluginReference = activepanel.Value.Plugin
                Dim PluginClassInfo As AvailablePlugin = pluginfound.PluginClassInfo
                ' A sheet that already exists is used as it stands, with no upgrade or reload.
                If ControlSheets.Contains(strInstanceKey) Then
                Else
                    Try
                        ControlSheets.SheetOptionsAdd(strInstanceKey, True)
                    Catch ex As Exception
                        Notify(strInstanceKey & ": Bad 'SheetOptionsAdd' attempt.", Priority.Error)
                        Notify(strInstanceKey & ":" & Err.Number & ": " & ex.Message & vbCrLf & "Stack Trace: " & vbCrLf & ex.StackTrace, Priority.Debug)
                    End Try
                    Try
                        ' The folder comes from this entry's own plugin reference, not from a
                        ' lookup in ControlPlugins as in SetPluginControlSheetOptions.
                        ControlSheets.OptionsSheet(strInstanceKey).PluginHomeFolder = pluginfound.PluginPath
                    Catch ex As Exception
                        ' bad home, we done hacked it.
                        Notify(strInstanceKey & ": Bad 'Home' attempt.", Priority.Error)
                        Notify(strInstanceKey & ":" & Err.Number & ": " & ex.Message & vbCrLf & "Stack Trace: " & vbCrLf & ex.StackTrace, Priority.Debug)
                    End Try
                    ' This one doesn't load into the plugin...
                    Try
                        '' Do I need to drag this position-specific code up one level?
                        ControlSheets.SheetOptionsUpgrade(strInstanceKey, pluginmakecontrol)
                    Catch ex As Exception
                        Notify(strInstanceKey & ": Bad 'SheetOptionsUpgrade' attempt.", Priority.Error)
                        Notify(strInstanceKey & ":" & Err.Number & ": " & ex.Message & vbCrLf & "Stack Trace: " & vbCrLf & ex.StackTrace, Priority.Debug)
                    End Try
                    Try
                        ControlSheets.SheetOptionsLoad(strInstanceKey, pluginmakecontrol)
                    Catch ex As Exception
                        Notify(strInstanceKey & ": Bad 'SheetOptionsLoad' attempt.", Priority.Error)
                        Notify(strInstanceKey & ":" & Err.Number & ": " & ex.Message & vbCrLf & "Stack Trace: " & vbCrLf & ex.StackTrace, Priority.Debug)
                    End Try
                    ' We should probablly disable the options before we can let them set prefs, then enable them when we're done.

                    Try
                        ControlSheets.SheetOptionsGetPrefs(strInstanceKey, "", "", "")
                    Catch ex As Exception
                        Notify(strInstanceKey & ": Bad 'SheetOptionsGetPrefs' attempt.", Priority.Error)
                        Notify(strInstanceKey & ":" & Err.Number & ": " & ex.Message & vbCrLf & "Stack Trace: " & vbCrLf & ex.StackTrace, Priority.Debug)
                    End Try
                End If

                ' Now we "really" show it.'
                Dim optionsform As New frmSimpleSheetOptions
                ' In tablet mode the dialog can't be maximized.
                If DisplayConfig.InTabletMode Then
                    optionsform.MaximizeBox = False
                End If
                optionsform.Font = DisplayConfig.DisplayFont
                optionsform.Title = strInstanceKey & " Options"
                optionsform.Caption = "Please set your preferences here."
                optionsform.AlwaysStartWithDefaultSettings = False
                optionsform.Plugin = sender
                optionsform.SheetOptions = ControlSheets.OptionsSheet(strInstanceKey)
                ' ShowDialog blocks here until the user closes the dialog.
                optionsform.ShowDialog(Me)
                ' SetPrefs below runs after both OK and Cancel. On Cancel it is preceded by the
                ' same GetPrefs call used to fill the sheet before the dialog.
                If optionsform.Canceled Then
                    ControlSheets.SheetOptionsGetPrefs(strInstanceKey, "", "", "")
                End If
                optionsform.Dispose()
                ControlSheets.SheetOptionsSetPrefs(strInstanceKey, "", "", "")

                ' The box gets the sheet only after the dialog closes and SetPrefs runs.
                pluginmakecontrol.SetOptions(ControlSheets.OptionsSheet(strInstanceKey))
                ' Only the first entry with a matching key is handled.
                Exit Sub

            End If
        Next


    End Sub

    ''' <summary>
    ''' Stores a box's new column count and resizes it, unless the vertical flow override is on, in
    ''' which case the request is dropped and Settings.Columns keeps its old value. The width uses
    ''' the same formula as AddActiveControlToUnified and the margin set there. For example, 3
    ''' columns of 200 with a gutter of 5 give 3*200 + 2*10 = 620.
    ''' </summary>
    Private Sub HandlePluginBox_SpanChange(ByVal columns As Integer, ByVal sender As IUnifiedViewBox)
        If DisplayConfig.VerticalFlowOverride Then
            Exit Sub
        End If
        Dim pluginmaking As IUnifiedViewBox
        Dim plugininst As Control
        For Each activepanel As KeyValuePair(Of String, ActivePluginControl) In ActiveControlPlugins
            plugininst = activepanel.Value.Instance
            pluginmaking = plugininst
            If sender.InstanceKey = pluginmaking.InstanceKey Then
                ' Writing to the entry's Settings, not just the control, keeps the count for later
                ' width calculations.
                activepanel.Value.Settings.Columns = columns
                plugininst.Width = (activepanel.Value.Settings.Columns * DisplayConfig.ColumnWidths) + ((activepanel.Value.Settings.Columns - 1) * (plugininst.Margin.Right + plugininst.Margin.Left))
                Exit Sub
            End If
        Next


    End Sub

    Private Sub HandlePluginBox_CharacterChanged(ByVal sender As IUnifiedViewBox)

    End Sub

    ''' <summary>
    ''' Neither the trait type nor the sender is used; every list change goes through ListsChanged.
    ''' </summary>
    Private Sub HandlePluginBox_ListChanged(ByVal TraitType As TraitTypes, ByVal sender As IUnifiedViewBox)
        ListsChanged(False)

    End Sub

    ''' <summary>
    ''' Makes the sender's selection and list type current, without changing MyCurrentActiveBox. It
    ''' then sets the five toolbar buttons. For example, selecting two stats enables Edit,
    ''' Modifiers, Decrement and Increment, leaves Delete disabled, and passes both traits to
    ''' InfoPrint.
    ''' </summary>
    Private Sub HandlePluginBox_TraitsSelected(ByVal sender As IUnifiedViewBox)
        Dim response As New StringBuilder()
        MyCurrentlySelectedItems = sender.GetSelectedTraits()
        MyCurrentListType = sender.TraitType

        ' Disabling all five first means a Nothing or empty selection leaves every button off, and
        ' InfoPrint is not called.
        toolbitEdit.Enabled = False
        toolbitModifiers.Enabled = False
        toolbitDecrement.Enabled = False
        toolbitIncrement.Enabled = False
        toolbitDelete.Enabled = False

        If MyCurrentlySelectedItems Is Nothing Then Exit Sub
        If MyCurrentlySelectedItems.Count() <= 0 Then Exit Sub
        toolbitEdit.Enabled = True
        toolbitModifiers.Enabled = True
        toolbitDecrement.Enabled = True
        toolbitIncrement.Enabled = True
        toolbitDelete.Enabled = True

        ' Only the toolbar button is turned off; the Delete menu items wired to
        ' CurrentlySelected_DeleteTraits are not changed here.
        If sender.TraitType = TraitTypes.Stats Then
            toolbitDelete.Enabled = False
        End If

        InfoPrint(MyCurrentlySelectedItems)

    End Sub


#End Region

#Region "Selected Item Sub Menu Items"

    ''' <summary>
    ''' Increments each selected trait in turn, with a progress step per trait sized by the
    ''' selection count, then refreshes the character display once at the end. An empty selection
    ''' still starts and ends progress and refreshes the display. WaitOnEvents is True only while
    ''' the loop runs.
    ''' </summary>
    Public Sub CurrentlySelected_IncrementTraits() Handles toolbitIncrement.Click
        If MyCurrentlySelectedItems Is Nothing Then Exit Sub
        WaitOnEvents = True
        EngineConfig.WorkingStart("toolIncrement", MyCurrentlySelectedItems.Count, "Incrementing...")
        For Each incrementing As GCATrait In MyCurrentlySelectedItems
            incrementing.Increment()
            EngineConfig.WorkingNextStep()
        Next
        EngineConfig.WorkingEnd()
        WaitOnEvents = False
        RefreshCharDisplay()
    End Sub

    ''' <summary>
    ''' Mirror of CurrentlySelected_IncrementTraits, calling Decrement on each selected trait.
    ''' </summary>
    Public Sub CurrentlySelected_DecrementTraits() Handles toolbitDecrement.Click
        If MyCurrentlySelectedItems Is Nothing Then Exit Sub
        WaitOnEvents = True
        EngineConfig.WorkingStart("toolDecrement", MyCurrentlySelectedItems.Count, "Decrementing...")

        For Each decrementing As GCATrait In MyCurrentlySelectedItems
            decrementing.Decrement()
            EngineConfig.WorkingNextStep()
        Next
        EngineConfig.WorkingEnd()
        WaitOnEvents = False
        RefreshCharDisplay()
    End Sub

    ''' <summary>
    ''' EditItems gets no arguments, so any selection it uses comes from the form's own state, as
    ''' with DeleteSelectedTraits below.
    ''' </summary>
    Public Sub CurrentlySelected_EditTraits() Handles mnuTraitsEdit.Click, mnuRightClickEdit.Click, toolbitEdit.Click
        EditItems()
    End Sub

    Public Sub CurrentlySelected_DeleteTraits() Handles mnuTraitsDelete.Click, mnurightclickDelete.Click, toolbitDelete.Click
        DeleteSelectedTraits()
    End Sub

    ''' <summary>
    ''' Copies nothing when the selection is Nothing or empty.
    ''' </summary>
    Public Sub CurrentlySelected_CopyTraits() Handles mnuTraitsCopyTraits.Click, mnuRightClickCopyTraits.Click
        If MyCurrentlySelectedItems Is Nothing Then Exit Sub
        If MyCurrentlySelectedItems.Count() = 0 Then Exit Sub
        WaitOnEvents = True
        If MyCurrentlySelectedItems Is Nothing Then
            WaitOnEvents = False
            Exit Sub
        End If
        CopySelectedTraitsToClipboard(MyCurrentlySelectedItems)

        WaitOnEvents = False

    End Sub

    ''' <summary>
    ''' Unlike CurrentlySelected_CopyTraits, an empty selection is still passed on; only Nothing
    ''' returns early.
    ''' </summary>
    Public Sub CurrentlySelected_CopyMods() Handles mnuTraitsCopyMods.Click, mnuRightClickCopyMods.Click
        WaitOnEvents = True
        If MyCurrentlySelectedItems Is Nothing Then
            WaitOnEvents = False
            Exit Sub
        End If
        CopyModifiersFromSelectedTraitsToClipboard(MyCurrentlySelectedItems)
        WaitOnEvents = False

    End Sub

    ''' <summary>
    ''' Converts each selected template trait to a parent on the current character, skipping traits
    ''' whose IDKey is 0. A wait cursor and the working form stay up for the whole loop. No display
    ''' refresh is made here.
    ''' </summary>
    Public Sub CurrentlySelected_ConvertTemplatesToParents() Handles mnuTraitsConvertTemplate.Click, mnuRightClickConvertTemplate.Click
        If MyCurrentlySelectedItems Is Nothing Then Exit Sub

        Me.Cursor = Cursors.WaitCursor
        frmWorking.Visible = False

        frmWorking.Font = Me.Font
        ' Show with the form as owner keeps the working window modeless, so the loop below runs
        ' while it is on screen.
        frmWorking.Show(Me)

        For Each converttotrue As GCATrait In MyCurrentlySelectedItems
            If converttotrue.IDKey <> 0 Then
                Sys.CurChar.ConvertTemplateToParent(converttotrue)
            End If
        Next
        frmWorking.Close()
        Me.Cursor = Cursors.Default

    End Sub

#End Region

#Region "File Subs"
    ''' <summary>
    ''' Registers found plugin classes by class name. Disabled classes are skipped, and a class that
    ''' fails to instantiate is skipped with an error. Unified view boxes go into ControlPlugins and
    ''' Plugins. Other plugins go into SheetPlugins if they are print sheets, ExportPlugins if they
    ''' are export sheets (possibly both), and always into Plugins. A class name already present in
    ''' a target collection is reported together with both folders and is not added, so the plugin
    ''' registered first is kept.
    ''' </summary>
    Private Sub KeepOrNotFoundPlugins(ByVal FoundPlugins() As AvailablePlugin,
                               ByVal PluginFolder As String,
                               Optional ByVal IsVirtual As Boolean = False)

        Dim newplugin As IBasicPlugin

        Dim newpluginref As PluginReference
        Dim pluginname As String = ""

        ' Returning before PushIndent keeps PushIndent and PopIndent paired.
        If FoundPlugins Is Nothing Then Exit Sub
        PushIndent()
        For pluginnumber As Integer = 0 To FoundPlugins.Count - 1
            LogPrint(modHelperFunctions.Indent() & "Found: " & FoundPlugins(pluginnumber).ClassName, Priority.Debug)
            If DisabledPlugins.Contains(FoundPlugins(pluginnumber).ClassName) Then
                LogPrint(modHelperFunctions.Indent() & "Disabled; not loaded.", Priority.Debug)
            Else

                ' Yes we can handle this output better but this dev stage is simplest.
                Try
                    ' The error doesn't name the class; the preceding "Found" log line does.
                    newplugin = CreateInstance(FoundPlugins(pluginnumber))
                Catch
                    Notify("Bad plugin, not loaded.", Priority.Error)
                    Continue For
                End Try

                newpluginref = New PluginReference
                newpluginref.PluginClassInfo = FoundPlugins(pluginnumber)

                newpluginref.PluginPath = PluginFolder
                ' A trailing backslash lets file names be appended straight to the folder:
                ' "Plugins\Sheets" becomes "Plugins\Sheets\".
                If Not newpluginref.PluginPath.EndsWith("\") Then
                    newpluginref.PluginPath &= "\"
                End If

                pluginname = newplugin.PluginName()
                ReplaceAll(pluginname, ":", "--")
                newpluginref.PluginName = pluginname
                newpluginref.PluginDescription = newplugin.PluginDescription()
                newpluginref.PluginVersion = newplugin.PluginVersion()
                ' The plugin object, if needed
                newpluginref.PlugInObject = newplugin
                newpluginref.IsVirtual = IsVirtual

                ' The box test comes first, so a box plugin is never registered as a print or
                ' export sheet, even if it implements those interfaces.
                If TypeOf (newplugin) Is IUnifiedViewBox Then
                    ' This should be a control to put into the unifiedview
                    newpluginref.IsControl = True

                    ' Both collections are checked because a box is always added to both together.
                    If ControlPlugins.Contains(newpluginref.PluginClassInfo.ClassName) OrElse Plugins.Contains(newpluginref.PluginClassInfo.ClassName) Then
                        ' shared class name already has found this control plugin...
                        Notify("The plugin Class '" & newpluginref.PluginClassInfo.ClassName & "' is a duplicate, and can't be included.", Priority.Error)
                        Notify("The plugin is in this folder:", Priority.Debug)
                        Notify(newpluginref.PluginPath, Priority.Low)
                        Notify("And it is in conflict with the plugin in this folder:", Priority.Debug)
                        Notify(Plugins.Item(newpluginref.PluginClassInfo.ClassName).PluginPath, Priority.Low)
                    Else
                        ControlPlugins.Add(newpluginref, newpluginref.PluginClassInfo.ClassName)
                        Plugins.Add(newpluginref, newpluginref.PluginClassInfo.ClassName)
                        LogPrint(modHelperFunctions.Indent() & "Loaded as: " & newpluginref.PluginName, Priority.Debug)
                    End If
                Else
                    ' The print-sheet and export-sheet tests are independent Ifs. A duplicate in
                    ' one collection doesn't stop registration in the other or in Plugins.
                    If TypeOf (newplugin) Is IPrinterSheet Then
                        newpluginref.IsPrintSheet = True
                        If SheetPlugins.Contains(newpluginref.PluginClassInfo.ClassName) Then
                            Notify("The plugin Class '" & newpluginref.PluginClassInfo.ClassName & "' is a duplicate, and can't be included.", Priority.Error)
                            Notify("The plugin is in this folder: ", Priority.Debug)
                            Notify(newpluginref.PluginPath, Priority.Low)
                            Notify("And it is in conflict with the plugin in this folder:", Priority.Debug)
                            Notify(SheetPlugins.Item(newpluginref.PluginClassInfo.ClassName).PluginPath, Priority.Low)
                        Else
                            SheetPlugins.Add(newpluginref, newpluginref.PluginClassInfo.ClassName)
                        End If
                    End If
                    If TypeOf (newplugin) Is IExportSheet Then
                        newpluginref.IsExportSheet = True
                        If ExportPlugins.Contains(newpluginref.PluginClassInfo.ClassName) Then
                            Notify("The plugin Class '" & newpluginref.PluginClassInfo.ClassName & "' is a duplicate, and can't be included.", Priority.Error)
                            Notify("The plugin is in this folder: ", Priority.Debug)
                            Notify(newpluginref.PluginPath, Priority.Low)
                            Notify("And it is in conflict with the plugin in this folder:", Priority.Debug)
                            Notify(ExportPlugins.Item(newpluginref.PluginClassInfo.ClassName).PluginPath, Priority.Low)
                        Else
                            ExportPlugins.Add(newpluginref, newpluginref.PluginClassInfo.ClassName)
                        End If
                    End If
                    '' For now we should display these next two in the "unknown' section.
                    If Plugins.Contains(newpluginref.PluginClassInfo.ClassName) Then
                        ' Plugins ends up holding every created, non-disabled plugin whose class
                        ' name was new to it, boxes included.
                        Notify("The plugin Class '" & newpluginref.PluginClassInfo.ClassName & "' is a duplicate, and can't be included.", Priority.Error)
                        Notify("The plugin is in this folder: ", Priority.Debug)
                        Notify(newpluginref.PluginPath, Priority.Low)
                        Notify("And it is in conflict with the plugin in this folder:", Priority.Debug)
                        Notify(Plugins.Item(newpluginref.PluginClassInfo.ClassName).PluginPath, Priority.Low)
                    Else
                        Plugins.Add(newpluginref, newpluginref.PluginClassInfo.ClassName)
                        LogPrint(modHelperFunctions.Indent() & "Loaded as: " & newpluginref.PluginName, Priority.Debug)
                    End If
                End If
            End If
        Next
        ' Restores the indent level pushed before the loop.
        PopIndent()

    End Sub

#End Region


End Class
