#Region "Imports"

Imports System.Collections.ObjectModel
Imports System.Drawing.Printing
Imports C1.Win.C1Input
Imports C1.Win.C1Command
Imports System.Runtime.InteropServices


Imports GCA5.GCA5Settings

Imports GCA5Engine
Imports GCA5Engine.XMLConfig
Imports GCA5Engine.XMLHelpFiles

Imports GCA5.Interfaces

Imports System.Drawing.Text
Imports System.Linq
Imports C1.Win.C1SuperTooltip

#End Region

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form
    Implements INotify

#Region "Global Configs and Settings"

#End Region

#Region "Global Startup Variables"

#End Region

#Region "Menu Handling Stuff"

    ' Plugin Handling

#End Region

#Region "Controls"

#End Region

    ''' <summary>
    ''' Rebuilds every plugin list from the dialog's result. Every list is keyed by
    ''' PluginClassInfo.ClassName, and VB Collection.Add throws on a duplicate key. So one class
    ''' name must never be both loaded and disabled, and never appear twice.
    ''' </summary>
    Private Sub ShowPlugins() Handles menuToolsPlugins.Click

        Dim PluginList As Microsoft.VisualBasic.Collection
        Dim NewList As Microsoft.VisualBasic.Collection
        Dim newplugin As PluginReference
        Dim tempPlugin As IBasicPlugin

        ' Held True while the dialog is open and the lists are rebuilt. Both the cancel path and
        ' the normal end set it back to False.
        TooBusyForLoadingCharacters = True

        Dim NewForm As New frmPlugins

        If DisplayConfig.InTabletMode Then
            ' Hide some windowing behavior - the Plugin dialog is normally a modal dialog 
            ' with one of the standard borders and windowing gadgets. Turn them off
            ' if we're running a tablet to make it easier on the user.

            NewForm.MaximizeBox = False

            ' We don't turn MinimizeBox off, because we'd like to be able to push GCA5 windows
            ' out of our way in tablet mode.

        End If

        ' Hide as quickly as possible.
        NewForm.Hide()

        NewForm.Font = DisplayConfig.DisplayFont

        ' First, prepare by cramming all plugins into one object that can be handled in a uniform manner

        Dim OldPluginList As Microsoft.VisualBasic.Collection
        ' A single combined list lets the dialog show enabled and disabled plugins alike. The
        ' IsDisabled flag, not the source collection, then tells them apart.
        OldPluginList = New Collection

        For Each newplugin In Plugins
            OldPluginList.Add(newplugin, newplugin.PluginClassInfo.ClassName)
        Next

        For Each newplugin In DisabledPlugins
            OldPluginList.Add(newplugin, newplugin.PluginClassInfo.ClassName)
            newplugin.IsDisabled = True
        Next

        ' Then give NewForm the plugin list. 
        NewForm.Plugins = OldPluginList

        ' So we're ready to display.
        NewForm.ShowDialog(Me)

        ' Catch if we've just gotten a cancel request from NewForm.
        If NewForm.Canceled = True Then
            ' Right, then! refresh the UI.
            TooBusyForLoadingCharacters = False
            Return
        End If

        ' Now, if NOT canceled, time to start doing the plugins stuff again.

        NewList = NewForm.Plugins

        ' Clear and start again.
        DisabledPlugins = New Collection
        ' New collections are built rather than cleared. The dialog's list (NewList) is the only
        ' source from here on.
        DisabledPluginPaths = New Collection

        Plugins = New Collection
        ExportPlugins = New Collection
        SheetPlugins = New Collection
        ControlPlugins = New Collection

        ' Plugin controls are cleared before any plugin is re-activated. ActivatePluginControls
        ' later rebuilds them from ControlPlugins.
        ClearPluginControls(NewList)

        ' Set up our defaults
        For Each newplugin In NewList

            ' If IsDisabled, it is placed in that list.
            ' If not, tries to activate.
            ' If it fails to activate, it is marked as disabled.
            ' If successful, then it is added to the list, both total and appropriate sheet sub-lists as needed.


            If newplugin.IsDisabled Then

                ' put into disabled collection
                DisabledPlugins.Add(newplugin, newplugin.PluginClassInfo.ClassName)

            Else

                ' Try to activate it.

                If newplugin.PlugInObject Is Nothing Then

                    ' try to get class.
                    tempPlugin = Nothing

                    ' Virtual plugins come from GetVirtualPlugin. Real ones are created from their
                    ' class info. Both must produce an IBasicPlugin.
                    If newplugin.IsVirtual Then

                        ' Virtual plugins handled here.
                        Try
                            ' If this throws, tempPlugin stays Nothing, so the check below runs as
                            ' well.
                            tempPlugin = DirectCast(GetVirtualPlugin(newplugin), IBasicPlugin)
                        Catch
                            ' If there's an error, it's probably a renamed/deleted/missing class.
                            Notify("Bad plugin, not loaded: " + newplugin.PluginName, Priority.Critical)
                        End Try

                        ' Set the info about the plugin.

                        If tempPlugin Is Nothing Then

                            Notify("Bad plugin, not loaded: " + newplugin.PluginName, Priority.Critical)

                        Else

                            ' The reference takes its name, description and version from the live
                            ' object. Those may differ from the values the dialog showed.
                            newplugin.PlugInObject = tempPlugin
                            newplugin.PluginName = tempPlugin.PluginName
                            newplugin.PluginDescription = tempPlugin.PluginDescription
                            newplugin.PluginVersion = tempPlugin.PluginVersion

                        End If

                    Else

                        ' Real plugins handled here. 
                        Try
                            tempPlugin = DirectCast(CreateInstance(newplugin.PluginClassInfo), IBasicPlugin)
                        Catch
                            ' If there's an error, it's probably a renamed/deleted/missing class.
                            Notify("Bad plugin, not loaded: " + newplugin.PluginName, Priority.Critical)
                        End Try


                        ' Set the info about the plugin.

                        If tempPlugin Is Nothing Then
                            Notify("Bad plugin, not loaded: " + newplugin.PluginName, Priority.Critical)
                        Else
                            newplugin.PlugInObject = tempPlugin
                            newplugin.PluginName = tempPlugin.PluginName
                            newplugin.PluginDescription = tempPlugin.PluginDescription
                            newplugin.PluginVersion = tempPlugin.PluginVersion
                        End If

                    End If


                End If

                ' If we got here and still haven't got a plugin, then we move on, so that we can still get an error message.
                If newplugin.PlugInObject Is Nothing Then

                    ' The plugin is flagged disabled but not added to DisabledPlugins in this
                    ' pass. It ends up in neither Plugins nor any disabled list.
                    Notify("Unable to activate plugin: " + newplugin.PluginName, Priority.Critical)
                    newplugin.IsDisabled = True

                Else ' If we activated successfully, then we do something with the plugin

                    ' Only plugins that activated reach Plugins and the sub-lists below.
                    Plugins.Add(newplugin, newplugin.PluginClassInfo.ClassName)

                    ' A unified view box is a control plugin; anything else may be a sheet.

                    If TypeOf (newplugin.PlugInObject) Is IUnifiedViewBox Then

                        newplugin.IsControl = True

                    Else

                        ' Sort out what kind of plugin we have.
                        ' If it's a printer sheet, note that fact.
                        If TypeOf (newplugin.PlugInObject) Is IPrinterSheet Then
                            newplugin.IsPrintSheet = True
                        End If

                        ' If it's an export sheet, note that fact.
                        If TypeOf (newplugin.PlugInObject) Is IExportSheet Then
                            newplugin.IsExportSheet = True
                        End If
                    End If

                    ' Now put the sheet and export plugins into the relevant collections

                    If newplugin.IsPrintSheet Then
                        SheetPlugins.Add(newplugin, newplugin.PluginClassInfo.ClassName)
                    End If

                    If newplugin.IsExportSheet Then
                        ExportPlugins.Add(newplugin, newplugin.PluginClassInfo.ClassName)
                    End If

                    If newplugin.IsControl Then

                        ControlPlugins.Add(newplugin, newplugin.PluginClassInfo.ClassName)

                    End If


                End If

            End If

        Next

        ' Now go through and disable plugins as requested.
        For Each newplugin In DisabledPlugins
            ' Mostly this is handling some bookkeeping for disabled plugin paths
            DisablePlugin(newplugin)

            ' Handle for plugins
            If Not newplugin.IsBuiltIn Then
                ' Keyed by the lower-cased path, so two paths that differ only in case collide and
                ' Add throws.
                DisabledPluginPaths.Add(newplugin.PluginPath.ToLower, newplugin.PluginPath.ToLower)
            End If
        Next

        ' Handle control plugins.
        ActivatePluginControls()

        ' Set for all profiles.
        InitSheetProfiles()

        UpdateUI()

        ' Handle the various sheet plugins in the character tabs too.
        ' We want to refresh these both at startup AND at this point.
        RefreshCharDisplay()

        ' Save the disabled plugin info.
        SaveDisabledPluginInfo()

        TooBusyForLoadingCharacters = False

    End Sub

    Private Sub ShowExport() Handles menuFileExport.Click, toolbitExport.ButtonClick

        Dim NewPlugin As PluginReference
        ' Set before the dialog and cleared on every path that returns.
        TooBusyForLoadingCharacters = True

        ' Let's show the export dialog. 
        Dim NewForm As New frmSelectExport

        If DisplayConfig.InTabletMode Then
            ' Hide some windowing behavior - the Export dialog is normally a modal dialog 
            ' with one of the standard borders and windowing gadgets. Turn them off
            ' if we're running a tablet to make it easier on the user.
            NewForm.MaximizeBox = False

            ' We don't turn MinimizeBox off, because we'd like to be able to push GCA5 windows
            ' out of our way in tablet mode.

        End If

        ' Hide as quickly as possible.
        NewForm.Hide()

        NewForm.Font = DisplayConfig.DisplayFont
        NewForm.Plugins = Plugins

        ' So we're ready to display.
        NewForm.ShowDialog(Me)

        ' Catch if we've just gotten a cancel request from NewForm.
        If NewForm.Canceled = True Then
            ' Right, then! refresh the UI.
            TooBusyForLoadingCharacters = False
            Return
        End If

        ' First off, fine, you clicked on a profile, did you? But you want *which* 
        ' character sheet plugin? 

        Dim newProfile As New ProfileName
        newProfile = NewForm.SelectedProfile
        NewPlugin = NewForm.SelectedPlugin
        ' Cleared before the selection checks, so an empty selection does not leave loading
        ' blocked.
        TooBusyForLoadingCharacters = False

        ' An export needs both a profile and a plugin. With either missing, nothing is exported.
        If newProfile Is Nothing Then
            Return

        ElseIf NewPlugin Is Nothing Then

            Return
        End If

        NewForm.Dispose()

        Export(newProfile, NewPlugin)

    End Sub

    ''' <summary>
    ''' Shows the options dialog for a plugin that asks for one. The dialog's cancel state is passed
    ''' back through e.Canceled.
    ''' </summary>
    Public Sub HandleOptionsRequest(ByVal sender As Object, _
                            ByVal e As DialogOptions_RequestedOptions) _
                                Implements INotify.HandleOptionsRequest

        Dim NewForm As New frmSimpleSheetOptions
        If DisplayConfig.InTabletMode Then
            NewForm.MaximizeBox = False
        End If

        NewForm.Font = DisplayConfig.DisplayFont
        NewForm.Plugin = sender
        NewForm.SheetOptions = e.RunSpecificOptions
        NewForm.ShowDialog(Me)
        e.Canceled = NewForm.Canceled
        NewForm.Dispose()
    End Sub

    ''' <summary>
    ''' Every tab's Tag must hold a GCACharacter, as UpdateTabs sets it. The early return covers the
    ''' case where no character is loaded.
    ''' </summary>
    Friend Sub RefreshCharTabNames()

        Dim c As Integer
        Dim CurChar As GCACharacter
        Dim checkDisplayTab As New C1DockingTabPage

        If Sys.CurChar Is Nothing Then
            Return
        End If

        ' Tab captions use CurChar.Name here, while UpdateTabs uses FullName.
        For c = 0 To tabCharacters.TabCount - 1

            checkDisplayTab = tabCharacters.TabPages(c)
            CurChar = DirectCast(checkDisplayTab.Tag, GCACharacter)

            checkDisplayTab.Text = CurChar.Name


        Next

    End Sub

    ''' <summary>
    ''' NewTab is one-based. NewTab = 1 clears all tabs first. Any other value appends a tab for
    ''' Sys.CurChar. DoNotUpdate leaves the selected tab as it is.
    ''' </summary>
    Friend Sub UpdateTabs(ByVal NewTab As Integer, Optional ByVal DoNotUpdate As Boolean = False)

        Dim result As String = Sys.CurChar.FullName

        ' A blank name falls back to the count of characters. With three characters loaded, the
        ' tab reads "Character 3".
        If String.IsNullOrWhiteSpace(result) Then result = "Character " + CStr(Sys.Characters.Count)

        Dim checkDisplayTab As New C1DockingTabPage

        If NewTab = 1 Then

            tabCharacters.TabPages.Clear()

            checkDisplayTab.Text = result

            ' Image 1 marks unsaved changes and image 0 a clean character. The tab image list must
            ' hold both.
            If Sys.CurChar.Dirty Then
                checkDisplayTab.ImageIndex = 1
            Else
                checkDisplayTab.ImageIndex = 0
            End If

            checkDisplayTab.Tag = Sys.CurChar

            tabCharacters.TabPages.Add(checkDisplayTab)

            If DoNotUpdate = False Then
                tabCharacters.SelectedIndex = NewTab - 1
            End If

            tabCharacters.Enabled = True

        Else

            checkDisplayTab.Text = result

            If Sys.CurChar.Dirty Then
                checkDisplayTab.ImageIndex = 1
            Else
                checkDisplayTab.ImageIndex = 0
            End If

            checkDisplayTab.Tag = Sys.CurChar

            tabCharacters.TabPages.Add(checkDisplayTab)

            If DoNotUpdate = False Then
                tabCharacters.SelectedIndex = NewTab - 1
            End If

        End If


    End Sub
    Public Sub InitMyBoxes()
        Dim Box As BoxNewbieInfo

        Box = New BoxNewbieInfo
        Box.Title = "Getting Started"

        NewbieBox = Box

    End Sub

    ''' <summary>
    ''' Fills UIConfig.Item(0 to 12) with one view-info template per TraitTypes value. Each number
    ''' is cast to the enum, so the range must match the enum.
    ''' </summary>
    Private Sub InitViewInfoTemplates()
        Dim NewTemplate As ViewInfoTemplate
        Dim loadstring As String = ""
        Dim adstring As String = ""
        Dim TempTrait As TraitTypes

        For tempcount = 0 To 12

            TempTrait = CType(tempcount, TraitTypes)

            ' Any value not listed falls to Case Else and gets the advantages template.
            Select Case TempTrait

                Case TraitTypes.Modifiers
                    loadstring = "viewinfo_template_modifiers.rtf"
                    ' An empty second file name means the trait type has no advantage-type
                    ' template.
                    adstring = ""
                Case TraitTypes.Attributes
                    loadstring = "viewinfo_template_attributes.rtf"
                    adstring = ""
                Case TraitTypes.Perks
                    loadstring = "viewinfo_template_perks.rtf"
                    adstring = "viewinfo_template_adtypes.rtf"
                Case TraitTypes.Disadvantages
                    loadstring = "viewinfo_template_disadvantages.rtf"
                    adstring = "viewinfo_template_adtypes.rtf"
                Case TraitTypes.Quirks
                    loadstring = "viewinfo_template_quirks.rtf"
                    adstring = "viewinfo_template_adtypes.rtf"
                Case TraitTypes.Cultures
                    loadstring = "viewinfo_template_cultures.rtf"
                    adstring = "viewinfo_template_adtypes.rtf"
                Case TraitTypes.Languages
                    loadstring = "viewinfo_template_languages.rtf"
                    adstring = "viewinfo_template_adtypes.rtf"
                Case TraitTypes.Features
                    loadstring = "viewinfo_template_features.rtf"
                    adstring = "viewinfo_template_adtypes.rtf"
                Case TraitTypes.SheetTraitList
                    loadstring = "viewinfo_template_templates.rtf"

                    adstring = "viewinfo_template_adtypes.rtf"

                Case TraitTypes.Skills
                    loadstring = "viewinfo_template_skills.rtf"
                    adstring = ""
                Case TraitTypes.Spells
                    loadstring = "viewinfo_template_spells.rtf"
                    adstring = ""
                Case TraitTypes.Equipment
                    loadstring = "viewinfo_template_equipment.rtf"
                    adstring = ""
                Case Else
                    loadstring = "viewinfo_template_advantages.rtf"
                    adstring = "viewinfo_template_adtypes.rtf"

            End Select

            NewTemplate = New ViewInfoTemplate

            ' If a load fails, the slot keeps whatever value it already had.
            If NewTemplate.LoadFile(loadstring, adstring) Then

                ' If the template loading fails, we end up not
                ' setting the entry in the array.
                ' In that case, if we need to display such an often-called trait, we just will end up with
                ' a lingering empty template.

                ' It's fine for most traits, though. 
                UIConfig.Item(tempcount) = NewTemplate
            End If

        Next

    End Sub
    Public Sub InitDisplayConfigDefaults()

        DisplayConfigDefaults.DisplayFont = Me.Font

    End Sub

    'eng CreateUI build the user interface
    Public Sub CreateUI()

        ' BorderWidths settings 0 to 4 map to 0, 1, 3, 5 and 7 pixels. Any other value gives 9;
        ' setting 2, for example, gives 3 pixels. The same table is in UpdateUIUnifiedBoxSizes,
        ' and the two must agree.
        Dim tempwidth As Integer
        Dim widthNo, widthSlight, widthNormal, widthDefault As Integer


        widthNo = 0
        widthSlight = 1
        widthNormal = 3
        Dim widthThick As Integer = 5
        Dim widthMad As Integer = 7
        widthDefault = 9

        Select Case DisplayConfig.BorderWidths

            Case 0
                tempwidth = widthNo
            Case 1
                tempwidth = widthSlight
            Case 2
                tempwidth = widthNormal
            Case 3
                tempwidth = widthThick
            Case 4
                tempwidth = widthMad
            Case Else
                tempwidth = widthDefault

        End Select


        flowUnified.Controls.Add(NewbieBox)
        ' Index 0 puts the Getting Started box first in the flow panel.
        flowUnified.Controls.SetChildIndex(NewbieBox, 0)
        NewbieBox.Margin = New Padding(DisplayConfig.GutterWidth)
        NewbieBox.BorderWidth = tempwidth

        If UIConfig.InfoPaneClosed Then

            menuToolsTraitInfoPane.Image = Nothing

        Else
            menuToolsTraitInfoPane.Image = New Bitmap(My.Resources.alpha_24_tick)
        End If

        If UIConfig.LogPaneClosed Then
            menuToolsLoggingPane.Image = Nothing
        Else
            menuToolsLoggingPane.Image = New Bitmap(My.Resources.alpha_24_tick)
        End If

        If UIConfig.ForceTabletMode Then
            menuViewZoomTabletMode.Image = New Bitmap(My.Resources.alpha_24_tick)
        Else
            menuViewZoomTabletMode.Image = Nothing
        End If

        If WindowsConfig.FloaterClosed Then
            menuToolsFloater.Image = Nothing
        Else
            menuToolsFloater.Image = New Bitmap(My.Resources.alpha_24_tick)
        End If

        ' just hardcode all this nonsense.

        tabAttributes.Tag = 1 ' attributes 
        ' These tags are cast to TraitTypes in UpdateUIClassicView to look up each tab's custom
        ' name. Each must equal its trait's enum value.
        tabCultures.Tag = 3
        tabLanguages.Tag = 2


        tabAdvantages.Tag = 4 ' advantages
        tabPerks.Tag = 5 ' perks
        tabDisadvantages.Tag = 6 ' disadvantages
        tabQuirks.Tag = 7 ' quirks

        tabFeatures.Tag = 8

        tabSkills.Tag = 9 ' skills
        tabSpells.Tag = 10
        tabEquipment.Tag = 11
        tabTemplates.Tag = 12

        UpdateUIColors()

    End Sub

    Public Sub UpdateDisplayOrder()

        UpdateUIUnifiedBoxSizes()

        ' last but not least, if we're on the intro screen.

        If Sys.CurChar Is Nothing Then
            NewbieBox.Show()
        End If

    End Sub
    ''' <summary>
    ''' Sets margin, border and width for the newbie box and every active control plugin from the
    ''' current column and gutter settings.
    ''' </summary>
    Public Sub UpdateUIUnifiedBoxSizes()

        Dim tempwidth As Integer
        Dim widthNo, widthSlight, widthNormal, widthDefault As Integer

        widthNo = 0
        widthSlight = 1
        widthNormal = 3
        Dim widthThick As Integer = 5
        Dim widthMad As Integer = 7
        widthDefault = 9

        Select Case DisplayConfig.BorderWidths

            Case 0
                tempwidth = widthNo
            Case 1
                tempwidth = widthSlight
            Case 2
                tempwidth = widthNormal
            Case 3
                tempwidth = widthThick
            Case 4
                tempwidth = widthMad
            Case Else
                tempwidth = widthDefault

        End Select


        ' First, we set the gutterwidth and border width for the newbie box
        ' and then for every control plugin.

        NewbieBox.Margin = New Padding(DisplayConfig.GutterWidth)
        NewbieBox.BorderWidth = tempwidth

        ' The 400-pixel threshold grows with the form font relative to 8.25 pt. At a 12 pt font,
        ' columns under about 582 pixels get the two-column box.
        If DisplayConfig.ColumnWidths < 400 * (Me.Font.SizeInPoints / 8.25) Then

            ' Figure out the right size for the default box.
            ' JumpLess FlowLayoutPanel calculates the right padding for the margin, and then dutifully adds it.

            NewbieBox.Width = DisplayConfig.ColumnWidths * 2 + 6 + 2

            ' And finally, we do the newbie box. We force it to two columns. 
            NewbieBox.Width = 2 * DisplayConfig.ColumnWidths + (NewbieBox.Margin.Right + NewbieBox.Margin.Left)
        Else

            ' Frankly, for big fonts we don't want to force it to two columns,
            ' their screen isn't big enough to fit that onto a nice screen. Just make
            ' it the width of one column.
            NewbieBox.Width = DisplayConfig.ColumnWidths


        End If

        If ActiveControlPlugins IsNot Nothing Then
            For Each elem As KeyValuePair(Of String, ActivePluginControl) In ActiveControlPlugins

                Dim temppluginref As ActivePluginControl
                Dim tempcontrol As Control

                ' So, we get a Plugin ref, the control from that Plugin ref, 
                temppluginref = elem.Value

                ' Instance must implement IUnifiedViewBox, or the DirectCast below throws
                ' InvalidCastException.
                tempcontrol = temppluginref.Instance

                ' Direct can sometimes get a class from another assembly, for reasons unknown and inscrutable and best avoided
                ' So let's be explicit about casting it as we normally do
                Dim unified As IUnifiedViewBox = DirectCast(tempcontrol, IUnifiedViewBox)

                tempcontrol.Margin = New Padding(DisplayConfig.GutterWidth)
                ' Set initial size to the Column width minus the margin
                ' The margin's taken care of by the flowlayout panel if this next isn't set.
                tempcontrol.Width = (temppluginref.Settings.Columns * DisplayConfig.ColumnWidths) _
                    + ((temppluginref.Settings.Columns - 1) * (tempcontrol.Margin.Right + tempcontrol.Margin.Left))

                unified.BorderWidth = tempwidth
                unified.ColumnSpan = temppluginref.Settings.Columns

                If temppluginref.Settings.Visible Then
                    tempcontrol.Visible = True
                Else
                    tempcontrol.Visible = False
                End If

            Next
        End If

    End Sub

    Public Sub RefreshColors()

        UpdateUIColors()

    End Sub

    Public Sub UpdateUIColors()

        ' First off, control plugins. Easy.

        Try

            ' Only the plugin loop is inside the Try. After an error is shown and logged, the
            ' current view is still refreshed.
            If Not (ActiveControlPlugins Is Nothing) Then

                For Each elem As KeyValuePair(Of String, ActivePluginControl) In ActiveControlPlugins

                    Dim temppluginref As ActivePluginControl
                    Dim tempcontrol As Control

                    ' So, we get a Plugin ref, the control from that Plugin ref, 
                    temppluginref = elem.Value

                    tempcontrol = temppluginref.Instance

                    ' Direct can sometimes get a class from another assembly, for reasons unknown and inscrutable and best avoided
                    ' So let's be explicit about casting it as we normally do
                    Dim unified As IUnifiedViewBox = DirectCast(tempcontrol, IUnifiedViewBox)
                    unified.RefreshColors()

                Next

            End If
        Catch ex As Exception
            MsgBox("UpdateUIColors: " + CStr(Err.Number) + ": " + ex.Message + vbCrLf + "Stack Trace: " + vbCrLf + ex.StackTrace)
            Notify("UpdateUIColors: " + CStr(Err.Number) + ": " + ex.Message + vbCrLf + "Stack Trace: " + vbCrLf + ex.StackTrace, Priority.Normal)
        End Try

        ' Party mode has no case here, so nothing further is recoloured in that mode.
        Select Case DisplayConfig.UserDisplayMode

            Case DisplayModes.Compact

                usrCompactViewLibraryList.RefreshColors()
                UpdateUnifiedBackground()

            Case DisplayModes.Classic

                UpdateUIClassicView()

            Case DisplayModes.Sheet

                usrSheetViewLibraryList.RefreshColors()
                UpdateUISheetView()

        End Select

    End Sub

    Private Sub UpdateUnifiedBackground()
        flowUnified.BackColor = EngineConfig.SystemBoxColors.CharacterFormColors.WorkspaceBackColor

        ' Characters that allow user trait ordering get the special workspace colour. Otherwise
        ' the plain colour set just above stays.
        If Sys IsNot Nothing AndAlso Sys.CurChar IsNot Nothing Then
            If Sys.CurChar.AllowUserTraitOrdering Then
                flowUnified.BackColor = EngineConfig.SystemBoxColors.CharacterFormColors.WorkspaceBackColorSpecial
            End If
        End If
    End Sub

    ''' <summary>
    ''' Stores the scroll position and zoom on the character. This applies only in sheet mode with a
    ''' pane, and does nothing when no character is loaded.
    ''' </summary>
    Private Sub SaveCharSheetViewPosition()
        ' First, let's gather up everything we need to save the character position and info

        If Sys Is Nothing Then Return
        If Sys.CurChar Is Nothing Then Return

        ' Ensure we save the current sheet view position. 
        If (DisplayConfig.UserDisplayMode = DisplayModes.Sheet) AndAlso Not (Sys.CurChar Is Nothing) AndAlso Not (SheetViewPane Is Nothing) Then
            Sys.CurChar.SheetViewPosition = SheetViewPane.PreviewScrollPosition
            Sys.CurChar.SheetViewZoomFactor = CType(SheetViewPane.ZoomFactor, Single)
        End If
    End Sub

    Friend Sub UpdateUI(ByVal NewCharacterIndex As Integer)

        ' Must run before SetCurCharacter, while CurChar is still the character being left.
        SaveCharSheetViewPosition()

        Dim successful As Boolean

        ' If the switch fails, nothing else changes and the display is not refreshed.
        successful = Sys.SetCurCharacter(NewCharacterIndex)

        If successful Then

            ' For now, just changing sheetview sheets
            UIConfig.PreviewSheetName = Sys.CurChar.SheetViewSheet

            ' We do some end-edit cleanup when switching to a new sheet.
            If Not (SheetViewPane Is Nothing) Then SheetViewPane.EndEditing()

            UpdateUI()

        End If

    End Sub
    'eng the actual function to update the UI
    Public Sub UpdateUI()

        ' Process the various displays here.
        Select Case DisplayConfig.UserDisplayMode

            Case DisplayModes.Compact

                UpdateUIUnifiedView()

            Case DisplayModes.Classic

                UpdateUIClassicView()

            Case DisplayModes.Sheet

                UpdateUISheetView()

            Case DisplayModes.Party

                UpdateUIPartyView()
        End Select

    End Sub

    ''' <summary>
    ''' A card is added for every party member on each call.
    ''' </summary>
    Public Sub UpdateUIPartyView()

        ' We set the cursor with a wait.
        Me.Cursor = Cursors.WaitCursor

        Dim Pa As Party

        Pa = Sys.GetParty

        For Each Ch As GCACharacter In Pa.Characters
            MyConsoleManager.AddCharacterCard(Ch)
        Next

        ' Add settings info to Party Display FIRST
        partyDisplay.SetDisplayConfig(DisplayConfig)
        ' Then, set the console manager.
        partyDisplay.ConsoleManager = MyConsoleManager

        ' re-set the cursor to the default value so you get the usual mouse pointer back
        Me.Cursor = Cursors.Default

    End Sub

    'eng Displays the sheet view for the main form. If SheetChanged is True, we assume that we just switched sheets, so we reload from what's currently there.
    Public Sub UpdateUISheetView(Optional ByVal SheetChanged As Boolean = False)

        Dim ReturnIndex As Integer
        Dim ReturnProfile As String = ""
        Dim OldLoading As Boolean
        Dim newitem As ProfileName
        Dim ComboSheetPrefs As ToolStripComboBox

        ' set the cursor to wait
        Me.Cursor = Cursors.WaitCursor

        ClearUI()

        ' When the sheet changed, the position is saved before the pane reloads.
        If SheetChanged Then SaveCharSheetViewPosition()

        ' if we're switching to another sheet, make sure the sheet view gets a chance to 'end editing', doing whatever cleanup it needs to.
        If Not (SheetViewPane Is Nothing) Then SheetViewPane.EndEditing()

        If Not (SheetViewPane Is Nothing) Then
            SheetViewPane.ContextMenuStrip = Nothing

            ' A zoom of zero or less keeps the pane's current zoom.
            If UIConfig.PreviewZoomFactor > 0 Then
                SheetViewPane.ZoomFactor = UIConfig.PreviewZoomFactor
            End If


            UpdateZoomFactorText()


        End If

        PreviewToolStrip.Show()
        PreviewToolStrip.SendToBack()

        ' Explicit cast, avoid unpleasantries.
        usrSheetViewLibraryList.TraitList = CType(DisplayConfig.CurrentSheetViewList, TraitTypes)

        If UIConfig.HideLibraryExplainer Then
            usrSheetViewLibraryList.blockLibraryExplainer.Hide()
        Else
            usrSheetViewLibraryList.blockLibraryExplainer.Show()
            usrSheetViewLibraryList.CheckBox1.Checked = False

        End If
        If UIConfig.HideAddExplainer Then
            usrSheetViewLibraryList.blockAddExplainer.Hide()

        Else
            usrSheetViewLibraryList.blockAddExplainer.Show()
            usrSheetViewLibraryList.CheckBox2.Checked = False
        End If

        usrSheetViewLibraryList.Character = Sys.CurChar
        ShowPointsBar()

        ' The cursor is reset here because the returns below would otherwise leave the wait cursor
        ' showing.
        Me.Cursor = Cursors.Default

        ' If we haven't implemented the sheet view pane yet, the code hasn't loaded up 
        ' enough to handle the rest of this
        ' But let's also catch the possibility that we just don't have a sheet.
        ' So basically bounce it out through those bug trapping cases.

        ' by the way, let's protect against secondary calls to this bit of code (which is a reload, anyway), 
        ' which can happen during loading and before SheetPlugins has been activated.

        If SheetPlugins Is Nothing Then Return

        If SheetPlugins.Count = 0 Then Return

        ReturnIndex = 0
        ReturnProfile = ""

        OldLoading = Loading

        ComboSheetPrefs = toolbitComboSheets
        ' OK, so let's grab all the really important values into our variables. 


        If UIConfig.PreviewSheetName <> "" AndAlso SheetChanged = False Then

            ReturnProfile = UIConfig.PreviewSheetName

        Else

            ReturnIndex = ComboSheetPrefs.SelectedIndex

            If ReturnIndex >= 0 Then
                ReturnProfile = CStr(ComboSheetPrefs.Items(ReturnIndex))
                UIConfig.PreviewSheetName = ReturnProfile

            End If
        End If

        If SheetChanged Then
            ' Remembers the chosen sheet on the character itself.
            If Not (Sys.CurChar Is Nothing) Then Sys.CurChar.TagItem("sheetview") = UIConfig.PreviewSheetName
        End If

        ComboSheetPrefs.BeginUpdate()

        ' OK, when we start this, whether or not we're only changing pages or 
        ' we've got a new sheetprefs collection, we always reload the sheetprefs
        ' collections. 

        ComboSheetPrefs.Items.Clear()

        ' The combo is always rebuilt from PrinterSheetProfiles, so its entries follow the active
        ' sheet plugins.
        For Each newitem In PrinterSheetProfiles
            ComboSheetPrefs.Items.Add(newitem.FullName)
        Next

        ComboSheetPrefs.EndUpdate()

        ' OK, let's make sure we don't have an update going on, here, just to be safe. 
        Loading = True
        ' we should now have a nice list of items.

        ReturnIndex = -1

        If ReturnProfile <> "" Then
            ' The match is on the exact full profile name. A name that no longer exists gives -1
            ' and falls back to the first entry.
            ReturnIndex = ComboSheetPrefs.Items.IndexOf(ReturnProfile)

        End If

        If ReturnIndex >= 0 Then
            ComboSheetPrefs.SelectedIndex = ReturnIndex
        Else
            ComboSheetPrefs.SelectedIndex = 0

        End If

        ' Restored to its earlier value rather than forced to False, so a call made while loading
        ' leaves Loading True.
        Loading = OldLoading

        ' Now that all the resets have been handled...

        ' Set this so the sheet script knows what to draw.
        curPrinterSheetProfile.FullName = CStr(toolbitComboSheets.SelectedItem)

        ' and go.
        RefreshCharDisplaySheetView(SheetChanged)


    End Sub


    'tag ClassicView
    'eng updates the classic display
    Public Sub UpdateUIClassicView()

        ' now let's do the tab names, we want them to follow the user's tab naming.
        Dim tpage As C1DockingTabPage
        Dim tempindex As Integer

        ' set the cursor to wait
        Me.Cursor = Cursors.WaitCursor

        ClearUI()

        If Sys.CurChar IsNot Nothing Then

            With tabTraits

                For Each tpage In .TabPages
                    ' Relies on the numeric tags set in CreateUI.
                    tempindex = CInt(tpage.Tag)
                    tpage.Text = Sys.CurChar.CustomTabName(CType(tempindex, TraitTypes))
                Next

            End With

            ' Write all pages to the library list

            RebuildClassicTraitView(DisplayConfig.CurrentClassicViewTraitTab)

            ShowPointsBar()

        End If

        ' reset the mouse cursor to the default value
        Me.Cursor = Cursors.Default

    End Sub

    'usr Pane used to display the sheet in Sheet View mode.
End Class
