' Plugin discovery and the state of the trait menus for the main form. InitPlugins resets the
' plugin collections and reads the disabled lists. It then registers the plugins built into the
' program and walks the system and then the user plugin folders through WalkThisPathForPlugins.
' Last, it logs counts and warns when no external plugins or no sheets were found.
' InitSheetProfiles has to run after that, because it builds printer and export profiles only for
' sheet names already in SheetPlugins and ExportPlugins. Command-line files are queued as pending
' characters and loaded later by HandlePendingCharacters, while the two menu handlers enable or
' disable trait commands from the selection, the list type and the clipboard.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.IO
Imports GCA5.Interfaces
Imports GCA5Engine
Imports GCA5Engine.modGlobals
Imports ViewBoxType = GCA5.Interfaces.GCATypes.ViewBoxType

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form
    Implements INotify
#Region "Plugins"

    ''' <summary>
    ''' Walks a given path for Plugins
    ''' </summary>
    ''' <param name="path"></param>
    ''' <remarks></remarks>
    Private Sub WalkThisPathForPlugins(path As String, Optional FolderMessage As String = "various")
        Dim scriptContent As String = ""
        Dim pluginRoot = New DirectoryInfo(path)
        Try
            ' Only the immediate subfolders of the root are searched, each as one plugin folder. A
            ' root that does not exist is reported below and the start goes on.
            Dim dirs = pluginRoot.GetDirectories("*", SearchOption.TopDirectoryOnly)
            LogPrint("Finding " & FolderMessage & " plugins...", Priority.Low)

            ' Each subfolder's lower-cased full name is looked up both as is and with a trailing
            ' backslash, so a disabled entry stored either way skips the same folder.
            For Each folder In dirs
                ''if it's a disabled plugin folder, skip it
                If DisabledPluginPaths.Contains(folder.FullName.ToLower) OrElse
                   DisabledPluginPaths.Contains(folder.FullName.ToLower & "\") Then
                    PushIndent()
                    Notify(Indent() & "Disabled plugin folder, skipping: " & folder.FullName, Priority.Medium)
                    PopIndent()
                    Continue For
                End If

                ' Each folder is searched twice for types implementing the interface named by its
                ' full name: first with FindPlugins, then with FindCompileablePlugins. Both result
                ' sets go to KeepOrNotFoundPlugins, with the last argument False for the first
                ' search and True for the second.
                Dim foundPlugins = FindPlugins(folder.FullName, "GCA5.Interfaces.IBasicPlugin")
                KeepOrNotFoundPlugins(foundPlugins, folder.FullName, False)

                foundPlugins = FindCompileablePlugins(folder.FullName, "GCA5.Interfaces.IBasicPlugin")
                KeepOrNotFoundPlugins(foundPlugins, folder.FullName, True)
            Next folder
            LogPrint("...Done.", Priority.Low)
        Catch ex As Exception
            ' Any exception stops the walk of this root only, shows a message box and writes the
            ' same text to the notify log. The caller then goes on with its next step, so a bad
            ' system folder does not prevent the user folder from being walked.
            MsgBox("frmMain.InitPlugins: " & Err.Number & ": " & ex.Message & vbCrLf & "Stack Trace: " & vbCrLf & ex.StackTrace)
            Notify("frmMain.InitPlugins: " & Err.Number & ": " & ex.Message & vbCrLf & "Stack Trace: " & vbCrLf & ex.StackTrace, Priority.Low)
        End Try


    End Sub


    ''' <summary>
    ''' Collects plugins and makes information about them
    ''' </summary>
    ''' <remarks>This is called when the app starts up</remarks>
    Private Sub InitPlugins()
        Dim scriptContent As String = ""
        ' This counts every built-in that survives creation, not only printers. The summary
        ' subtracts it from Plugins.Count so that it reports external plugins only.
        Dim NonPluginPrinters = 0
        ' This counts built-in unified view boxes; the summary subtracts it from
        ' ControlPlugins.Count in the same way.
        Dim NonPluginControls = 0
        ' The four collections are keyed by plugin class name and replaced on each call, so
        ' calling again discards earlier registrations instead of stacking duplicates.
        Me.Plugins = New Collection
        Me.SheetPlugins = New Collection
        Me.ExportPlugins = New Collection
        Me.ControlPlugins = New Collection
        ' This must come before both loops, because DisabledPlugins is checked for built-ins below
        ' and DisabledPluginPaths is checked inside WalkThisPathForPlugins.
        ReadDisabledPluginInfo()
        Try
            LogPrint("Finding built-in plugins...", Priority.Low)
            Dim BuiltInPlugins = GetBuiltInPluginsFromGCA5()
            Dim plug As AvailablePlugin

            For Each plug In BuiltInPlugins
                LogPrint(Indent() & "Found: " & plug.ClassName, Priority.Low)
                If DisabledPlugins.Contains(plug.ClassName) Then
                    LogPrint(Indent() & "Disabled; not loaded.", Priority.Low)
                    Continue For
                End If

                Dim pi As Object
                Try
                    ' A built-in whose creation throws is reported and skipped, and one that
                    ' yields Nothing is skipped silently. Either way the remaining built-ins still
                    ' load.
                    pi = CreateBuiltInInstance(plug)
                Catch
                    Notify("Bad plugin, not loaded.", Priority.High)
                    Continue For
                End Try
                If IsNothing(pi) Then Continue For

                Dim ppi As IBasicPlugin
                ' The implicit conversion assumes every built-in implements IBasicPlugin.
                ppi = pi

                Dim t As New PluginReference
                t.PluginClassInfo = plug

                ' Colons in the plugin name are replaced with two hyphens before it is stored, so
                ' "Sheet: Basic" becomes "Sheet-- Basic". InitSheetProfiles later matches profile
                ' sheet names against this stored form.
                scriptContent = ppi.PluginName
                ReplaceAll(scriptContent, ":", "--")
                t.PluginName = scriptContent

                t.PluginDescription = ppi.PluginDescription
                t.PluginVersion = ppi.PluginVersion
                t.PlugInObject = ppi
                t.IsBuiltIn = True
                NonPluginPrinters += 1

                ' Unified view boxes go into ControlPlugins and Plugins only and are never tested
                ' for the sheet or export interfaces. Any other plugin can land in both
                ' SheetPlugins and ExportPlugins when it implements both.
                If TypeOf pi Is IUnifiedViewBox Then
                    t.IsControl = True
                    NonPluginControls += 1
                    ' Because each collection is keyed by class name, a second plugin with the
                    ' same class is reported with both folders and not added, so the first one
                    ' registered stays.
                    If ControlPlugins.Contains(t.PluginClassInfo.ClassName) Then
                        Notify("The plugin Class '" + t.PluginClassInfo.ClassName + "' is a duplicate, and can't be included.", Priority.High)
                        Notify("The plugin is in this folder: ", Priority.Low)
                        Notify(t.PluginPath, Priority.Medium)
                        Notify("And it is in conflict with the plugin in this folder:", Priority.Low)
                        Notify(ControlPlugins(t.PluginClassInfo.ClassName).PluginPath, Priority.Medium)
                    Else
                        ControlPlugins.Add(t, t.PluginClassInfo.ClassName)
                    End If
                    If Plugins.Contains(t.PluginClassInfo.ClassName) Then
                        Notify("The plugin Class '" + t.PluginClassInfo.ClassName + "' is a duplicate, and can't be included.", Priority.High)
                        Notify("The plugin is in this folder: ", Priority.Low)
                        Notify(t.PluginPath, Priority.Medium)
                        Notify("And it is in conflict with the plugin in this folder:", Priority.Low)
                        Notify(Plugins(t.PluginClassInfo.ClassName).PluginPath, Priority.Medium)
                    Else
                        Plugins.Add(t, t.PluginClassInfo.ClassName)
                    End If
                Else
                    If TypeOf ppi Is IPrinterSheet Then
                        t.IsPrintSheet = True
                        If SheetPlugins.Contains(t.PluginClassInfo.ClassName) Then
                            Notify("The plugin Class '" + t.PluginClassInfo.ClassName + "' is a duplicate, and can't be included.", Priority.High)
                            Notify("The plugin is in this folder: ", Priority.Low)
                            Notify(t.PluginPath, Priority.Medium)
                            Notify("And it is in conflict with the plugin in this folder:", Priority.Low)
                            Notify(SheetPlugins(t.PluginClassInfo.ClassName).PluginPath, Priority.Medium)
                        Else
                            SheetPlugins.Add(t, t.PluginClassInfo.ClassName)
                        End If
                    End If
                    If TypeOf ppi Is IExportSheet Then
                        t.IsExportSheet = True
                        If ExportPlugins.Contains(t.PluginClassInfo.ClassName) Then
                            Notify("The plugin Class '" + t.PluginClassInfo.ClassName + "' is a duplicate, and can't be included.", Priority.High)
                            Notify("The plugin is in this folder: ", Priority.Low)
                            Notify(t.PluginPath, Priority.Medium)
                            Notify("And it is in conflict with the plugin in this folder:", Priority.Low)
                            Notify(ExportPlugins(t.PluginClassInfo.ClassName).PluginPath, Priority.Medium)
                        Else
                            ExportPlugins.Add(t, t.PluginClassInfo.ClassName)
                        End If
                    End If

                    ' Every non-control built-in is also added to the general Plugins collection,
                    ' and only this branch logs the load.
                    If Plugins.Contains(t.PluginClassInfo.ClassName) Then
                        Notify("The plugin Class '" + t.PluginClassInfo.ClassName + "' is a duplicate, and can't be included.", Priority.High)
                        Notify("The plugin is in this folder: ", Priority.Low)
                        Notify(t.PluginPath, Priority.Medium)
                        Notify("And it is in conflict with the plugin in this folder:", Priority.Low)
                        Notify(Plugins(t.PluginClassInfo.ClassName).PluginPath, Priority.Medium)
                    Else
                        Plugins.Add(t, t.PluginClassInfo.ClassName)
                        LogPrint(Indent() & "Loaded as: " & t.PluginName, Priority.Low)
                    End If

                End If
            Next plug
        Catch ex As Exception
            ' An exception outside the per-plugin creation step ends the built-in loop. The folder
            ' walks below still run because they sit outside this Try.
            MsgBox("frmMain.InitPlugins: " & Err.Number & ": " & ex.Message & vbCrLf & "Stack Trace: " & vbCrLf & ex.StackTrace)
            Notify("frmMain.InitPlugins: " & Err.Number & ": " & ex.Message & vbCrLf & "Stack Trace: " & vbCrLf & ex.StackTrace, Priority.Low)
        End Try

        Dim p As String = EngineConfig.SystemPluginBin

        ' Built-ins are registered first, then the system folder, then the user folder. For
        ' built-ins, the first registration of a class name is the one kept.
        WalkThisPathForPlugins(p, "system")

        p = EngineConfig.UserPluginBin
        WalkThisPathForPlugins(p, "user")
        'main tests to make sure that plugins exist
        If Plugins.Count - NonPluginPrinters = 0 Then
            ' Plugins.Count minus the built-in count is the number of external plugins; with 6
            ' built-ins and 9 entries in Plugins it reports 3. Zero means only built-ins were
            ' found, so the user is warned that nothing can be printed.
            LogPrint("No plugins found!", Priority.High)
            MsgBox("No external plugins were found! Plugins provide your character sheets and exporters. Without plugins, you can not print anything!", MsgBoxStyle.Critical, "No Plugins Found!")
        Else
            If Plugins.Count - NonPluginPrinters = 1 Then
                LogPrint((Plugins.Count - NonPluginPrinters).ToString & " plugin found:", Priority.Medium)
            Else
                LogPrint((Plugins.Count - NonPluginPrinters).ToString & " plugins found:", Priority.Medium)
            End If
            ' The sheet and exporter counts include built-ins, unlike the external total above.
            If 1 = SheetPlugins.Count Then
                LogPrint(Indent(1) & "1 Sheet.", Priority.Medium)
            Else
                LogPrint(Indent(1) & SheetPlugins.Count & " Sheets.", Priority.Medium)
            End If
            ' Counts go through LogPrint while the individual names and versions go through Notify
            ' at low priority.
            For Each pr As PluginReference In SheetPlugins
                Notify(Indent(1) & pr.PluginName & " " & pr.PluginVersion, Priority.Low)
            Next
            If 1 = ExportPlugins.Count Then
                LogPrint(Indent(1) & "1 Exporter.", Priority.Medium)
            Else
                LogPrint(Indent(1) & ExportPlugins.Count & " Exporters.", Priority.Medium)
            End If
            For Each pr As PluginReference In ExportPlugins
                Notify(Indent(1) & pr.PluginName & " " & pr.PluginVersion, Priority.Low)
            Next
            ' The control count again subtracts the built-ins, and the loop below lists only
            ' non-built-in controls so the list agrees with that count.
            If (ControlPlugins.Count - NonPluginControls) = 1 Then
                LogPrint(Indent(1) & (ControlPlugins.Count - NonPluginControls).ToString & " Unified Box.", Priority.Medium)
            Else
                LogPrint(Indent(1) & (ControlPlugins.Count - NonPluginControls).ToString & " Unified Boxes.", Priority.Medium)
            End If
            For Each pr As PluginReference In ControlPlugins
                If pr.IsBuiltIn Then
                Else
                    Notify(Indent(1) & pr.PluginName & " " & pr.PluginVersion, Priority.Low)
                End If
            Next

            ' This is reached only when at least one external plugin exists. It warns when neither
            ' the built-ins nor the external plugins supplied any sheet.
            If SheetPlugins.Count = 0 Then
                MsgBox("No sheet plugins were found. Sheet plugins provide your character sheets. Without these plugins, you can not print anything!", MsgBoxStyle.Critical, "No Plugins Found!")
            End If
        End If


    End Sub

    Private Sub InitSheetProfiles()
        ' Profiles are built from the section names saved in sheetoptions.prefs under the
        ' application data folder, plus one default profile per sheet. The current printer profile
        ' is reset to a new empty one.
        Dim uSettings = New SettingsManager(EngineConfig.BaseAppDataFolder & "sheetoptions.prefs")
        Dim sections = uSettings.AllSectionNames
        PrinterSheetProfiles = New Collection
        Dim pr As PluginReference
        curPrinterSheetProfile = New ProfileName
        ' A saved section becomes a profile only when its SheetName equals the stored name of a
        ' loaded sheet plugin, so settings for removed or disabled sheets are left out. A full
        ' name that repeats is added once.
        For Each s As String In sections
            Dim pn = New ProfileName
            pn.FullName = s
            For Each pr In SheetPlugins
                If pr.PluginName = pn.SheetName Then
                    If PrinterSheetProfiles.Contains(pn.FullName) Then Exit For
                    PrinterSheetProfiles.Add(pn, pn.FullName)
                    Exit For
                End If
            Next
        Next
        ' Each sheet then gets a profile whose full name is just the plugin name, unless a saved
        ' section with exactly that name already created it.
        For Each pr In SheetPlugins
            If (pr.IsPrintSheet OrElse pr.IsExportSheet) Then
                If PrinterSheetProfiles.Contains(pr.PluginName) Then Continue For
                Dim pn = New ProfileName
                pn.FullName = pr.PluginName
                PrinterSheetProfiles.Add(pn, pn.FullName)
            End If
        Next
        ' Export profiles repeat the same two passes against ExportPlugins, using the same section
        ' names.
        ExportSheetProfiles = New Collection
        For Each s As String In sections
            Dim pn = New ProfileName
            pn.FullName = s
            For Each pr In ExportPlugins
                If pr.PluginName = pn.SheetName Then
                    If ExportSheetProfiles.Contains(pn.FullName) Then Exit For
                    ExportSheetProfiles.Add(pn, pn.FullName)
                    Exit For
                End If
            Next
        Next
        For Each pr In ExportPlugins
            If (pr.IsPrintSheet OrElse pr.IsExportSheet) Then
                If ExportSheetProfiles.Contains(pr.PluginName) Then Continue For
                Dim pn = New ProfileName
                pn.FullName = pr.PluginName
                ExportSheetProfiles.Add(pn, pn.FullName)
            End If
        Next
    End Sub

#End Region ' Plugins

    Private Sub HandlePendingCharacters()
        ' The flag stops a call that arrives while a load is in progress from starting a second,
        ' overlapping load.
        If TooBusyForLoadingCharacters Then Exit Sub
        Dim x As Collection = Sys.PendingCharacters
        If x.Count > 0 Then
            TooBusyForLoadingCharacters = True
            LoadCharacterFilesNEW(x, False, False)
            ' Only the entries that were handed to the loader are removed from the pending list
            ' afterwards.
            Sys.RemovePendingCharacters(x)
            TooBusyForLoadingCharacters = False
        End If
    End Sub

    Friend Sub HandleCommandLineItem(Command As String)
        ' Only paths to existing files are queued, and anything else is ignored without a message.
        ' The actual loading happens later, when HandlePendingCharacters runs.
        If FileExists(Command) Then
            LogPrint(Command & " is waiting to load.", Priority.Medium)
            Sys.AddPendingCharacter(Command)
        End If
    End Sub

    Private Sub ChangeTraitTab(currentTabIndex As Integer, newTabIndex As Integer)
        ' Adding usrTraits to the new tab page moves it there, since a Windows Forms control has a
        ' single parent. The same control serves every tab, and its view is then rebuilt for the
        ' new tab index.
        tabTraits.TabPages(newTabIndex).Controls.Add(usrTraits)
        usrTraits.Enabled = True
        usrTraits.Visible = True
        usrTraits.Dock = DockStyle.Fill

        RebuildClassicTraitView(newTabIndex)
    End Sub

    Private Sub popupTraitBoxes_Opening(sender As Object, e As CancelEventArgs) Handles popupTraitBoxes.Opening
        Dim tnode As GCATrait
        Dim hasKeep As Boolean = False
        Dim hasParent As Boolean = False
        Dim hasChildren As Boolean = False
        Dim hasPkids As Boolean = False
        Dim containsTraits As Boolean = False
        Dim containsModifiers As Boolean = False

        Dim ctlist As TraitTypes = Nothing
        ' The list type defaults to the form's current list, but it is taken from the sender when
        ' a unified view box opened the menu.
        ctlist = Me.MyCurrentListType

        If TypeOf sender Is IUnifiedViewBox Then
            Dim uvb As IUnifiedViewBox
            uvb = DirectCast(sender, IUnifiedViewBox)

            ctlist = uvb.TraitType
        End If

        'do paste check
        Dim tIn As String
        ' Clipboard text starting with "<traits>", in any letter case, keeps Paste enabled even
        ' when nothing is selected.
        If System.Windows.Forms.Clipboard.ContainsText Then
            tIn = System.Windows.Forms.Clipboard.GetText
            If tIn.ToLower.StartsWith("<traits>") Then
                containsTraits = True
            ElseIf tIn.ToLower.StartsWith("<modifiers>") Then
                containsModifiers = True
            End If
        End If
        ' Everything is enabled first and then switched off by the checks below, so later checks
        ' override earlier ones. The Equipment check at the end overrides all of them.
        mnuRightClickBonuses.Enabled = True
        mnuRightClickComponent.Enabled = True
        mnuRightClickCopy.Enabled = True
        mnurightclickDelete.Enabled = True
        mnuRightClickEdit.Enabled = True
        mnuRightClickGMSheet.Enabled = True
        mnuRightClickHighlight.Enabled = True
        mnurightclickModifiers.Enabled = True
        mnuRightClickNeeds.Enabled = True
        mnuRightClickParent.Enabled = True
        mnuRightClickPaste.Enabled = True
        mnuRightClickLoadout.Enabled = True

        mnuRightclickCollapse.Enabled = False
        mnuRightClickConvertTemplate.Enabled = False
        mnuRightClickConvertTemplate.Visible = False

        'check for selected items
        If MyCurrentlySelectedItems Is Nothing Then
            mnuRightClickBonuses.Enabled = False
            mnuRightClickComponent.Enabled = False
            mnuRightClickCopy.Enabled = False
            mnurightclickDelete.Enabled = False
            mnuRightClickEdit.Enabled = False
            mnuRightClickGMSheet.Enabled = False
            mnuRightClickHighlight.Enabled = False
            mnurightclickModifiers.Enabled = False
            mnuRightClickNeedsCheckSelected.Enabled = False
            mnuRightClickParent.Enabled = False
            mnuRightClickPaste.Enabled = False
            mnuRightClickLoadout.Enabled = False
            If containsTraits Then mnuRightClickPaste.Enabled = True
        End If

        'Check for loadouts
        If Not ctlist = TraitTypes.Loadout Then
            mnuRightClickLoadout.Enabled = False
        Else
            ' Loadout commands need both the Loadout list and a non-empty current loadout name on
            ' the character.
            If Sys.CurChar.CurrentLoadout = "" Then
                mnuRightClickLoadout.Enabled = False
            Else
                mnuRightClickLoadout.Enabled = True
            End If
        End If

        'sets the new need option
        If (ctlist > 0 AndAlso ctlist <= TraitTypes.Templates) Then
            ' Needs checks apply to list types from 1 through Templates. Both menu texts end with
            ' the name ReturnListNameNew gives that list, and Check All works without a selection.
            mnuRightClickNeeds.Enabled = True
            mnuRightClickNeedsCheckAll.Text = "Check All " & ReturnListNameNew(ctlist)
            mnuRightClickNeedsCheckSelected.Text = "Check Selected " & ReturnListNameNew(ctlist)
        Else
            mnuRightClickNeeds.Enabled = False
        End If

        ' Check Selected is set again after the selection block above, so it is enabled whenever
        ' anything is selected.
        If MyCurrentlySelectedItems IsNot Nothing Then
            mnuRightClickNeedsCheckSelected.Enabled = True
        Else
            mnuRightClickNeedsCheckSelected.Enabled = False
        End If

        'checks to make sure that the selected item contains things like keep and
        If MyCurrentlySelectedItems IsNot Nothing Then
            For Each tnode In MyCurrentlySelectedItems
                With tnode
                    Dim msg As String = vbNullString
                    ' A keep tag becomes an item key by prefixing "k", so keep "12" looks up "k12"
                    ' in the character's items. Component is enabled only when that item exists.
                    If Not .TagItem("keep") = "" Then
                        msg = "k" + .TagItem("keep")
                        If Sys.CurChar.Items(msg) IsNot Nothing Then hasKeep = True
                    End If
                    If Not .TagItem("pkids") = "" Then hasPkids = True

                    If Not .ParentKey = "" Then hasParent = True
                    If .Children.Count > 0 Then hasChildren = True
                End With

                ' The scan stops early once parent, keep and children have all been seen; pkids
                ' alone never ends it.
                If hasParent AndAlso hasKeep AndAlso hasChildren Then Exit For
            Next
        End If

        If hasKeep = True Then
            mnuRightClickComponent.Enabled = True
        Else
            mnuRightClickComponent.Enabled = False
        End If

        If hasParent Then
            mnuRightClickParentRemoveFrom.Enabled = True
        Else
            mnuRightClickParentRemoveFrom.Enabled = False
        End If

        'collapse checks
        If hasChildren = True Then mnuRightclickCollapse.Enabled = True

        If hasPkids = True Then
            mnuRightclickCollapse.Enabled = True
            ' Convert Template is offered only when exactly one item is selected and a pkids tag
            ' was seen.
            If MyCurrentlySelectedItems.Count = 1 Then
                mnuRightClickConvertTemplate.Enabled = True
                mnuRightClickConvertTemplate.Visible = True
            End If
        End If

        ' This runs last, so Equipment lists always lose parent, copy and paste, whatever was
        ' enabled above.
        If ctlist = TraitTypes.Equipment Then
            mnuRightClickParent.Enabled = False
            mnuRightClickCopy.Enabled = False
            mnuRightClickPaste.Enabled = False
        End If
    End Sub

    Private Sub menuTraits_Click(sender As Object, e As EventArgs) Handles menuTraits.Click
        Dim tnode As GCATrait
        Dim hasPkids As Boolean = False
        Dim hasChildren As Boolean = False
        Dim containsTraits As Boolean = False
        Dim containsModifiers As Boolean = False

        'do paste check
        Dim tIn As String
        If System.Windows.Forms.Clipboard.ContainsText Then
            tIn = System.Windows.Forms.Clipboard.GetText
            If tIn.ToLower.StartsWith("<traits>") Then
                containsTraits = True
            ElseIf tIn.ToLower.StartsWith("<modifiers>") Then
                containsModifiers = True
            End If
        End If
        ' This uses the same enable-then-disable scheme as the popup, but it is always driven by
        ' MyCurrentListType rather than by the sender.
        mnuTraitsBonuses.Enabled = True
        mnuTraitsComponent.Enabled = True
        mnuTraitsCopy.Enabled = True
        mnuTraitsDelete.Enabled = True
        mnuTraitsEdit.Enabled = True
        mnuTraitsGMSheet.Enabled = True
        mnuTraitsHighlight.Enabled = True
        mnuTraitsModifiers.Enabled = True
        mnuTraitsNeeds.Enabled = True
        mnuTraitsParent.Enabled = True
        mnuTraitsPaste.Enabled = True

        mnuTraitsCollapse.Enabled = False
        mnuTraitsConvertTemplate.Enabled = False
        mnuTraitsConvertTemplate.Visible = False

        'check for selected items
        If MyCurrentlySelectedItems Is Nothing Then
            mnuTraitsBonuses.Enabled = False
            mnuTraitsComponent.Enabled = False
            mnuTraitsCopy.Enabled = False
            mnuTraitsDelete.Enabled = False
            mnuTraitsEdit.Enabled = False
            mnuTraitsGMSheet.Enabled = False
            mnuTraitsHighlight.Enabled = False
            mnuTraitsModifiers.Enabled = False
            mnuTraitsNeedsCheckSelected.Enabled = False
            mnuTraitsParent.Enabled = False
            mnuTraitsPaste.Enabled = False
            mnuTraitsLoadout.Enabled = False
            If containsTraits Then mnuTraitsPaste.Enabled = True
        End If

        'Check for loadouts
        If Not MyCurrentListType = TraitTypes.Loadout Then
            mnuTraitsLoadout.Enabled = False
        Else
            If Sys.CurChar.CurrentLoadout = "" Then
                mnuTraitsLoadout.Enabled = False
            Else
                mnuTraitsLoadout.Enabled = True
            End If
        End If

        'sets the new need option
        If (MyCurrentListType > 0 AndAlso MyCurrentListType <= TraitTypes.Templates) Then
            mnuTraitsNeeds.Enabled = True
            mnuTraitsNeedsCheckAll.Text = "Check All " & ReturnListNameNew(MyCurrentListType)
            mnuTraitsNeedsCheckSelected.Text = "Check Selected " & ReturnListNameNew(MyCurrentListType)
        Else
            mnuTraitsNeeds.Enabled = False
        End If

        If MyCurrentlySelectedItems IsNot Nothing Then
            mnuTraitsNeedsCheckSelected.Enabled = True
        Else
            mnuTraitsNeedsCheckSelected.Enabled = False
        End If

        'checks to make sure that the selected item contains things like keep and
        If MyCurrentlySelectedItems IsNot Nothing Then
            ' The loop stops once both children and pkids have been seen.
            For Each tnode In MyCurrentlySelectedItems
                With tnode
                    If .Children.Count > 0 Then hasChildren = True
                    If Not .TagItem("pkids") = "" Then hasPkids = True
                End With
                If hasChildren AndAlso hasPkids Then Exit For
            Next
        End If
        ' In this menu Component follows pkids and Remove From Parent follows children, whereas
        ' the popup uses the keep item and parent key for those two commands.
        If hasPkids Then
            mnuTraitsComponent.Enabled = True

            mnuTraitsCollapse.Enabled = True
            ' This is reached only when something is selected, since hasPkids stays False
            ' otherwise.
            If MyCurrentlySelectedItems.Count = 1 Then
                mnuTraitsConvertTemplate.Enabled = True
                mnuTraitsConvertTemplate.Visible = True
            End If
        Else
            mnuTraitsComponent.Enabled = False
        End If

        If hasChildren Then
            mnuTraitsParentRemoveFrom.Enabled = True
            mnuTraitsCollapse.Enabled = True
        Else
            mnuTraitsParentRemoveFrom.Enabled = False
        End If

        ' As in the popup, Equipment lists switch off parent, copy and paste last, overriding any
        ' earlier enabling.
        If MyCurrentListType = TraitTypes.Equipment Then
            mnuTraitsParent.Enabled = False
            mnuTraitsCopy.Enabled = False
            mnuTraitsPaste.Enabled = False
        End If
    End Sub

End Class
