' Loads and stores the main form's preferences through MyUserSettings, covering folder paths, box
' colors, the display, UI, engine and window configs, the recent-file list, toolstrip and splitter
' layout, disabled plugin records, and per-box plugin settings. ReadProgramSettings and
' SaveProgramSettings are the entry points, and each hands one section to a helper. Nothing
' reaches storage until SaveProgramSettings ends with MyUserSettings.Save. ActivatePluginControls
' builds ActivePluginControls, reads each box's settings, puts the boxes back in the saved order
' and then adds them to flowUnified. SaveActiveControlPluginSettings writes that enumeration order
' back out, so the box order survives between sessions.
Imports C1.Win.C1FlexGrid
Imports GCA5.Interfaces
Imports GCA5Engine

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Variable Declarations"

    'Program-level properties, Objects, and Collections

#End Region

#Region "Program Settings"
    Private Sub ReadProgramSettings()

        ' The folder keys fall back to the current EngineConfig values, so those defaults have to
        ' be in place before this call.
        ReadFolderSettings()
        EngineConfig.SystemBoxColors.ReadSettings(MyUserSettings)
        DisplayConfig.ReadSettings("DisplayConfig", MyUserSettings)
        ' UIConfig reads from the same "DisplayConfig" section as DisplayConfig, so the two
        ' objects share one section's keys.
        UIConfig.ReadSettings("DisplayConfig", MyUserSettings)
        EngineConfig.ReadSettings("EngineConfig", MyUserSettings)

        'get the list of files for the MRU
        Dim AllValues As New Collection
        Dim MRUFile As String
        ' The values come from the keys "0", "1", ... that SaveProgramSettings writes, one per
        ' recent file.
        AllValues = MyUserSettings.AllSectionValues("MRUFiles")
        MRUFiles = New ArrayList
        If AllValues.Count > 0 Then
            'fill the MRU list
            MRUFile = ""
            For Each MRUFile In AllValues
                ' Each stored name is expanded to a full path, the reverse of
                ' ReturnFileNameWithShorterPath at save time. Any path starting with
                ' BaseAppDataFolder is left out, so the session.gca5party file written by
                ' SaveSessionValues never appears in the list. The StartsWith test is
                ' case-sensitive.
                MRUFile = ReturnFileNameWithFullyQualifiedPath(DFTypes.UserPDF, UserOrSysTypes.User, MRUFile)
                If MRUFile.StartsWith(EngineConfig.BaseAppDataFolder) Then
                Else
                    MRUFiles.Add(MRUFile)
                End If
            Next
        End If

        ReadWindowSettings()
    End Sub

    ''' <summary>
    ''' In Safe Mode the user is asked before anything is written, unless OverrideSafeModeWarning is
    ''' True. Any answer other than Yes leaves the stored preferences untouched.
    ''' </summary>
    Public Sub SaveProgramSettings(Optional ByVal OverrideSafeModeWarning As Boolean = False)

        If SafeMode And Not OverrideSafeModeWarning Then
            Dim DoSave As MsgBoxResult
            DoSave = MsgBox("Do you want to overwrite your preferences?" & vbNewLine & vbNewLine & _
             "You loaded in Safe Mode. Do you want to save your preferences " & _
             "from this session over your existing preferences?", _
             MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.Critical, _
             "Overwrite Preferences?")
            If DoSave <> MsgBoxResult.Yes Then
                Exit Sub
            End If
        End If

        SaveFolderSettings()
        EngineConfig.SystemBoxColors.SaveSettings(MyUserSettings)
        ' Box settings and the plugin order list are written after the folder and color sections
        ' but before the display and engine sections.
        SaveBoxSettings()
        SaveActiveControlPluginSettings()
        DisplayConfig.SaveSettings("DisplayConfig", MyUserSettings)
        UIConfig.SaveSettings("DisplayConfig", MyUserSettings)
        EngineConfig.SaveSettings("EngineConfig", MyUserSettings)

        ' The party file is written here, and its path is stored under Session before
        ' MyUserSettings.Save runs. The saved key therefore names a file that already exists.
        SaveSessionValues()

        MyUserSettings.PointValue("DisplayConfig", "FileToolStripLocation") = FileToolStrip.Location
        MyUserSettings.PointValue("DisplayConfig", "SecondaryToolStripLocation") = SecondaryToolStrip.Location
        MyUserSettings.PointValue("DisplayConfig", "DisplayToolStripLocation") = DisplayToolStrip.Location

        'Splitter location readwrite
        MyUserSettings.BooleanValue("DisplayConfig", "LibraryAndCharViewSplitterCollapsed") = splitSysTraitsAndCharView.Panel1Collapsed
        If splitSysTraitsAndCharView.Panel1Collapsed = False Then
            MyUserSettings.IntegerValue("DisplayConfig", "LibraryAndCharViewSplitterDistance") = splitSysTraitsAndCharView.SplitterDistance
        End If

        MyUserSettings.BooleanValue("DisplayConfig", "UIandViewInfoSplitterCollapsed") = splitUIandViewInfo.Panel2Collapsed
        If splitUIandViewInfo.Panel2Collapsed = False Then
            MyUserSettings.IntegerValue("DisplayConfig", "UIandViewInfoSplitterDistance") = splitUIandViewInfo.SplitterDistance
        End If

        MyUserSettings.BooleanValue("DisplayConfig", "UIandLogSplitterCollapsed") = splitUIandLog.Panel2Collapsed
        If splitUIandLog.Panel2Collapsed = False Then
            MyUserSettings.IntegerValue("DisplayConfig", "UIandLogSplitterDistance") = splitUIandLog.SplitterDistance
        End If

        MyUserSettings.BooleanValue("DisplayConfig", "ViewInfoAndLogSplitterCollapsed") = splitViewInfoAndLog.Panel2Collapsed
        If splitViewInfoAndLog.Panel2Collapsed = False Then
            MyUserSettings.IntegerValue("DisplayConfig", "ViewInfoAndLogSplitterDistance") = splitViewInfoAndLog.SplitterDistance
        End If

        MyUserSettings.BooleanValue("DisplayConfig", "SheetViewSplitterCollapsed") = splitSheetView.Panel1Collapsed
        If splitSheetView.Panel1Collapsed = False Then
            MyUserSettings.IntegerValue("DisplayConfig", "SheetViewSplitterDistance") = splitSheetView.SplitterDistance
        End If

        MyUserSettings.BooleanValue("DisplayConfig", "SheetViewPreviewSplitterCollapsed") = splitPreview.Panel1Collapsed
        If splitPreview.Panel1Collapsed = False Then
            MyUserSettings.IntegerValue("DisplayConfig", "SheetViewPreviewSplitterDistance") = splitPreview.SplitterDistance
        End If

        MyUserSettings.BooleanValue("DisplayConfig", "UsesAndInfoSplitterCollapsed") = splitUsesAndInfo.Panel1Collapsed
        If splitUsesAndInfo.Panel1Collapsed = False Then
            MyUserSettings.IntegerValue("DisplayConfig", "UsesAndInfoSplitterDistance") = splitUsesAndInfo.SplitterDistance
        End If


        'Save MRU list
        Dim UBoundMRU As Integer
        Dim i As Integer
        UBoundMRU = MRUFiles.Count - 1

        ' The whole section is deleted first. Without this, keys left over from an earlier, longer
        ' list would survive the rewrite.
        MyUserSettings.DeleteSection("MRUFiles")
        ' The loop bound is inclusive. With MaxMRUSize 8 and 12 files, indexes 0 to 7 are written,
        ' which is eight entries.
        If UBoundMRU > UIConfig.MaxMRUSize - 1 Then
            UBoundMRU = UIConfig.MaxMRUSize - 1
        End If
        For i = 0 To UBoundMRU
            ' Keys are the index as a string, "0" through "7" for eight entries. Each path is
            ' shortened before it is stored, and ReadProgramSettings expands it again.
            MyUserSettings.StringValue("MRUFiles", "" & i) = ReturnFileNameWithShorterPath(DFTypes.UserPDF, MRUFiles(i))
        Next

        SaveWindowSettings()

        ' All the values above exist only in memory until this call writes them out.
        MyUserSettings.Save()
    End Sub

    ''' <summary>
    ''' Each key defaults to the current EngineConfig value, so a missing key leaves that setting
    ''' unchanged. Every path except AltHomeFolder is passed through the My Documents expansion,
    ''' which mirrors the shortening done in SaveFolderSettings.
    ''' </summary>
    Private Sub ReadFolderSettings()
        EngineConfig.FolderAltHome = MyUserSettings.StringValue("Folders", "AltHomeFolder", EngineConfig.FolderAltHome)
        EngineConfig.BaseMyDocsFolder = ReturnFileNameWithExpandedMyDocsPath(MyUserSettings.StringValue("Folders", "BaseMyDocsFolder", EngineConfig.BaseMyDocsFolder))
        EngineConfig.UserLibraryBin = ReturnFileNameWithExpandedMyDocsPath(MyUserSettings.StringValue("Folders", "LibraryBin", EngineConfig.UserLibraryBin))
        EngineConfig.UserBookBin = ReturnFileNameWithExpandedMyDocsPath(MyUserSettings.StringValue("Folders", "BookBin", EngineConfig.UserBookBin))
        EngineConfig.UserCharacterBin = ReturnFileNameWithExpandedMyDocsPath(MyUserSettings.StringValue("Folders", "CharacterBin", EngineConfig.UserCharacterBin))
        EngineConfig.UserImageBin = ReturnFileNameWithExpandedMyDocsPath(MyUserSettings.StringValue("Folders", "ImageBin", EngineConfig.UserImageBin))
        EngineConfig.UserPluginBin = ReturnFileNameWithExpandedMyDocsPath(MyUserSettings.StringValue("Folders", "PluginBin", EngineConfig.UserPluginBin))
        EngineConfig.UserPDFBin = ReturnFileNameWithExpandedMyDocsPath(MyUserSettings.StringValue("Folders", "PDFBin", EngineConfig.UserPDFBin))
        EngineConfig.DefaultLibrary = ReturnFileNameWithExpandedMyDocsPath(MyUserSettings.StringValue("Folders", "DefaultLibrary", EngineConfig.DefaultLibrary))
    End Sub

    ''' <summary>
    ''' Mirrors ReadFolderSettings key for key. AltHomeFolder is stored exactly as it is, and the
    ''' other paths are shortened relative to My Documents.
    ''' </summary>
    Private Sub SaveFolderSettings()
        MyUserSettings.StringValue("Folders", "AltHomeFolder") = EngineConfig.FolderAltHome
        MyUserSettings.StringValue("Folders", "BaseMyDocsFolder") = ReturnFileNameWithShorterMyDocsPath(EngineConfig.BaseMyDocsFolder)
        MyUserSettings.StringValue("Folders", "LibraryBin") = ReturnFileNameWithShorterMyDocsPath(EngineConfig.UserLibraryBin)
        MyUserSettings.StringValue("Folders", "BookBin") = ReturnFileNameWithShorterMyDocsPath(EngineConfig.UserBookBin)
        MyUserSettings.StringValue("Folders", "CharacterBin") = ReturnFileNameWithShorterMyDocsPath(EngineConfig.UserCharacterBin)
        MyUserSettings.StringValue("Folders", "ImageBin") = ReturnFileNameWithShorterMyDocsPath(EngineConfig.UserImageBin)
        MyUserSettings.StringValue("Folders", "PluginBin") = ReturnFileNameWithShorterMyDocsPath(EngineConfig.UserPluginBin)
        MyUserSettings.StringValue("Folders", "PDFBin") = ReturnFileNameWithShorterMyDocsPath(EngineConfig.UserPDFBin)
        MyUserSettings.StringValue("Folders", "DefaultLibrary") = ReturnFileNameWithShorterMyDocsPath(EngineConfig.DefaultLibrary)
    End Sub

    ''' <summary>
    ''' One value is stored per disabled plugin, keyed by class name and holding the plugin's
    ''' ToString text, which ReadDisabledPluginInfo later parses. Deleting the section first drops
    ''' plugins that are no longer disabled.
    ''' </summary>
    Private Sub SaveDisabledPluginInfo()
        Dim DisabledPlugin As PluginReference
        MyUserSettings.DeleteSection("DisabledPlugins")
        For Each DisabledPlugin In DisabledPlugins
            MyUserSettings.StringValue("DisabledPlugins", DisabledPlugin.PluginClassInfo.ClassName) = DisabledPlugin.ToString()
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds DisabledPlugins, keyed by class name, and DisabledPluginPaths, which holds
    ''' lowercased plugin paths keyed by themselves. Each stored value is split at commas. The loop
    ''' starts at index 1, so the first element is never read as a pair. Each later element is a
    ''' name=value pair. A part reading PluginName=Foo after RemoveBraces has "=" at position 11,
    ''' which gives aValue "PluginName" and vValue "Foo".
    ''' </summary>
    Private Sub ReadDisabledPluginInfo()
        Dim AllValues As New Collection
        Dim DisabledPluginInfo As String
        Dim i As Integer
        Dim EqualSignLoc As Integer
        Dim aValue As String
        Dim vValue As String
        Dim DisabledPluginParse() As String
        Dim DisabledModuleData As New PluginReference
        Dim ClassInfoData As New AvailablePlugin


        AllValues = MyUserSettings.AllSectionValues("DisabledPlugins")
        DisabledPlugins = New Collection
        DisabledPluginPaths = New Collection
        If AllValues.Count > 0 Then
            DisabledPluginInfo = ""
            For Each DisabledPluginInfo In AllValues
                DisabledPluginParse = ParseArray(DisabledPluginInfo, ",", ParserMatch.AND_CONDITION)
                ' Fresh objects are made for every stored value so that entries do not share one
                ' PluginReference.
                DisabledModuleData = New PluginReference
                ClassInfoData = New AvailablePlugin
                DisabledModuleData.PluginClassInfo = ClassInfoData

                For i = 1 To UBound(DisabledPluginParse)
                    Dim PartialEntry As String

                    PartialEntry = DisabledPluginParse(i)
                    RemoveBraces(PartialEntry)
                    ' Mid splits at the first "=", so a value that itself contains "=" is kept
                    ' whole in vValue.
                    EqualSignLoc = InStr(PartialEntry, "=")
                    aValue = Mid(PartialEntry, 1, EqualSignLoc - 1)
                    vValue = Mid(PartialEntry, EqualSignLoc + 1)

                    ' Unrecognized names are ignored. CBool raises an exception when the text is
                    ' not a Boolean or a number.
                    Select Case aValue
                        Case "ClassName"
                            ClassInfoData.ClassName = vValue
                        Case "AssemblyPath"
                            ClassInfoData.AssemblyPath = vValue
                        Case "Version"
                            ClassInfoData.Version = vValue
                        Case "PluginPath"
                            DisabledModuleData.PluginPath = vValue
                        Case "PluginName"
                            DisabledModuleData.PluginName = vValue
                        Case "IsPrintSheet"
                            DisabledModuleData.IsPrintSheet = CBool(vValue)
                        Case "IsExportSheet"
                            DisabledModuleData.IsExportSheet = CBool(vValue)
                        Case "IsDisabled"
                            DisabledModuleData.IsDisabled = CBool(vValue)
                        Case "IsVirtual"
                            DisabledModuleData.IsVirtual = CBool(vValue)
                        Case "IsControl"
                            DisabledModuleData.IsControl = CBool(vValue)
                        Case "IsBuiltIn"
                            DisabledModuleData.IsBuiltIn = CBool(vValue)
                        Case "PluginDescription"
                            DisabledModuleData.PluginDescription = vValue
                        Case "PluginVersion"
                            DisabledModuleData.PluginVersion = vValue
                    End Select
                Next


                ' If two entries have the same class name, only the first is kept.
                If Not DisabledPlugins.Contains(ClassInfoData.ClassName) Then
                    DisabledPlugins.Add(DisabledModuleData, ClassInfoData.ClassName)
                End If
                ' An empty path is not recorded. Paths are lowercased so that lookups in
                ' DisabledPluginPaths ignore case.
                If DisabledModuleData.PluginPath <> "" Then
                    If Not DisabledPluginPaths.Contains(DisabledModuleData.PluginPath.ToLower) Then
                        DisabledPluginPaths.Add(DisabledModuleData.PluginPath.ToLower, DisabledModuleData.PluginPath.ToLower)
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Does nothing unless both ActiveControlPlugins and ControlSheets exist. For each active box
    ''' whose control name ControlSheets contains, SheetOptionsSetPrefs is called with three empty
    ''' strings.
    ''' </summary>
    Private Sub SaveBoxSettings()

        If ActiveControlPlugins Is Nothing Then Exit Sub
        If ControlSheets Is Nothing Then Exit Sub

        Dim plugin As ActivePluginControl
        Dim plunit As IUnifiedViewBox
        Dim focus As Control
        Dim pkey As String

        For Each cp In ActiveControlPlugins
            plugin = cp.Value
            focus = plugin.Instance
            plunit = focus
            pkey = plugin.ControlName

            If ControlSheets.Contains(pkey) Then
                ControlSheets.SheetOptionsSetPrefs(pkey, "", "", "")
            End If
        Next


    End Sub

    ''' <summary>
    ''' Turns the stored DisplayPluginOrderList string into a Collection of keys in stored order.
    ''' Each comma-separated item has RemoveBraces applied and is trimmed, and blank items are
    ''' skipped. Items are added with themselves as the key, so a repeated item raises an error from
    ''' Collection.Add.
    ''' </summary>
    Private Function ReadActiveControlPluginOrderList() As Collection
        Dim List As String = ""
        Dim Ary() As String
        Dim Item As String
        Dim Result As New Collection

        List = MyUserSettings.StringValue("DisplayConfig", "DisplayPluginOrderList", "")
        If List <> "" Then
            Ary = ParseArray(List, ",", ParserMatch.Default)
            For Each Item In Ary
                RemoveBraces(Item)
                Item = Item.Trim
                If Item.Trim = "" Then Continue For
                Result.Add(Item, Item)
            Next
        End If

        Return Result
    End Function

    ''' <summary>
    ''' Each box reads its settings from the section "PluginBox_" plus its CollectionKey.
    ''' SaveActiveControlPluginSettings writes the same section name using the dictionary key, and
    ''' ActivatePluginControls stores each box under its CollectionKey.
    ''' </summary>
    Private Sub ReadActiveControlPluginSettings()
        Dim ap As ActivePluginControl
        For Each Item In ActiveControlPlugins
            ap = Item.Value
            ap.Settings.ReadSettings("PluginBox_" & ap.CollectionKey, MyUserSettings)
        Next
    End Sub

    ''' <summary>
    ''' The order list is built from the dictionary keys in their enumeration order. Each key goes
    ''' through EncloseInBraces and is followed by a comma, and RemoveFromEnd then drops the final
    ''' comma. ActivatePluginControls reads this order back through
    ''' ReadActiveControlPluginOrderList.
    ''' </summary>
    Private Sub SaveActiveControlPluginSettings()
        Dim List As String = ""
        List = ""

        For Each Item In ActiveControlPlugins
            List &= EncloseInBraces(Item.Key) & ","
        Next

        List = RemoveFromEnd(List, ",", True)
        MyUserSettings.StringValue("DisplayConfig", "DisplayPluginOrderList") = List

        Dim key As String = ""
        For Each Item In ActiveControlPlugins
            key = Item.Key
            Item.Value.Settings.SaveSettings("PluginBox_" & key, MyUserSettings)
        Next
    End Sub

    Private Sub ReadWindowSettings()

        WindowsConfig.ReadSettings("WindowsConfig", MyUserSettings)
    End Sub

    Private Sub SaveWindowSettings()

        WindowsConfig.SaveSettings("WindowsConfig", MyUserSettings)
    End Sub

    ''' <summary>
    ''' The open characters are written to a party file with a fixed name in BaseAppDataFolder. That
    ''' path is stored under Session/Characters, which LoadSessionValues later reads.
    ''' </summary>
    Private Sub SaveSessionValues()
        Dim File As String

        File = EngineConfig.BaseAppDataFolder & "session.gca5party"
        Sys.WriteGCA5PartyFile(File, MyConsoleManager)

        MyUserSettings.StringValue("Session", "Characters") = File
    End Sub

    Private Sub LoadSessionValues()
        Dim Files As Collection
        Dim Ss As String

        Files = New Collection
        Ss = MyUserSettings.StringValue("Session", "Characters")
        ' The session file is loaded only if it still exists, so a missing file loads nothing.
        If FileExists(Ss) Then
            Files.Add(Ss)
        End If
        If Files.Count > 0 Then
            LoadCharacterFilesNEW(Files, False, False)
        End If

    End Sub

    Private Sub UpdateZoomFactorText()
        ' A ZoomFactor of 1.25 shows as "125%".
        toolbitPreviewZoomText.Text = Math.Round(SheetViewPane.ZoomFactor * 100).ToString & "%"
        ' While SystemStartup is set, the zoom is shown but not copied into
        ' UIConfig.PreviewZoomFactor.
        If Not SystemStartup Then UIConfig.PreviewZoomFactor = SheetViewPane.ZoomFactor
        SaveCharSheetViewPosition()
    End Sub

    ''' <summary>
    ''' For every control plugin in the collection, this removes each active box with the same class
    ''' name from flowUnified and from ActiveControlPlugins. The UI is locked and the panel's layout
    ''' is suspended while this runs.
    ''' </summary>
    Private Sub ClearPluginControls(ByVal PluginCollection As Collection)
        LockUI()
        flowUnified.SuspendLayout()

        For Each plug In PluginCollection
            If plug.IsControl Then
                If Not ActiveControlPlugins Is Nothing Then
                    Dim nc As Control
                    Dim cp As ActivePluginControl
                    Dim plunit As IUnifiedViewBox
                    Dim key As String
                    Dim keys As New Collection

                    ' One plugin class can have several boxes, one per startup mode, so every
                    ' match is removed.
                    For Each item In ActiveControlPlugins
                        If item.Value.Plugin.PluginClassInfo.ClassName = plug.PluginClassInfo.ClassName Then
                            If Not keys.Contains(item.Key) Then
                                keys.Add(item.Key, item.Key)
                            End If
                            cp = item.Value
                            nc = cp.Instance
                            plunit = nc
                            flowUnified.Controls.Remove(nc)
                            cp.Instance = Nothing
                        End If
                    Next

                    ' Keys are removed only after the loop above finishes, because changing a
                    ' Dictionary while it is being enumerated raises an exception.
                    For Each key In keys
                        ActiveControlPlugins.Remove(key)
                    Next

                End If
            End If
        Next
        flowUnified.ResumeLayout()

        If Not ActiveControlPlugins Is Nothing Then
            If ActiveControlPlugins.Count > 0 Then
                For Each item In ActiveControlPlugins

                Next
            End If
        End If

        UnlockUI()
    End Sub


#End Region


    ''' <summary>
    ''' Starts a new dictionary and adds the eight built-in boxes in a fixed order. It then adds
    ''' every control plugin not flagged IsBuiltIn, reads each box's saved settings, and reorders
    ''' the boxes to match the saved list.
    ''' </summary>
    Private Sub ActivatePluginControls()
        Dim Plugin As PluginReference

        ActiveControlPlugins = New Dictionary(Of String, ActivePluginControl)
        AddControlPluginToActive("GCA5.BoxGeneralInfoShell_Plugin")
        AddControlPluginToActive("GCA5.BoxTraitList_Plugin")
        AddControlPluginToActive("GCA5.BoxMoveInfoShell_Plugin")
        AddControlPluginToActive("GCA5.BoxAttackModes_Plugin")
        AddControlPluginToActive("GCA5.BoxMessageCatcherShell_Plugin")
        AddControlPluginToActive("GCA5.BoxPortraitShell_Plugin")
        AddControlPluginToActive("GCA5.BoxProtectionShell_Plugin")
        AddControlPluginToActive("GCA5.BoxReactions_Plugin")

        For Each Plugin In ControlPlugins
            If Plugin.IsBuiltIn Then Continue For
            AddControlPluginToActive(Plugin.PluginClassInfo.ClassName)
        Next

        ' Settings are read before reordering. Each box's section name depends only on its key,
        ' not on its position.
        ReadActiveControlPluginSettings()

        Dim apc As ActivePluginControl
        Dim dict As Dictionary(Of String, ActivePluginControl)
        Dim order As Collection
        Dim stamp As String

        ' Keys in the saved list come first, in list order, and any remaining boxes follow in
        ' their current order. Given a saved list {c},{a} and active boxes a, b, c, the result is
        ' c, a, b. Saved keys that no longer exist are skipped.
        order = ReadActiveControlPluginOrderList()

        dict = New Dictionary(Of String, ActivePluginControl)

        For Each item In order
            stamp = item
            If ActiveControlPlugins.ContainsKey(stamp) Then
                apc = ActiveControlPlugins(stamp)
                dict.Add(apc.CollectionKey, apc)
                ActiveControlPlugins.Remove(stamp)
            End If
        Next

        For Each item In ActiveControlPlugins
            apc = item.Value
            dict.Add(apc.CollectionKey, apc)
        Next

        ' The rebuilt dictionary replaces the old one. From here on its enumeration order is the
        ' box order on screen and in the saved list.
        ActiveControlPlugins = dict

        flowUnified.SuspendLayout()
        ' The panel is hidden and its layout suspended while all boxes are added, so it is laid
        ' out once at the end.
        flowUnified.Visible = False
        For Each cp In ActiveControlPlugins
            AddActiveControlToUnified(cp.Value)
        Next
        flowUnified.Visible = True
        flowUnified.ResumeLayout()
    End Sub

    ''' <summary>
    ''' Does nothing unless ControlPlugins has the class name. A plugin with no startup modes gets
    ''' one box. Otherwise it gets one box per mode, named after the plugin with the mode's value in
    ''' parentheses.
    ''' </summary>
    Private Sub AddControlPluginToActive(ByVal PluginClassName As String)
        If ControlPlugins.Contains(PluginClassName) Then
            'the list of plugins containing established controls was found in config

            Dim ap As ActivePluginControl
            Dim count As Integer
            Dim plugin As PluginReference = ControlPlugins(PluginClassName)
            Dim i As Integer
            Dim className As AvailablePlugin = plugin.PluginClassInfo
            Dim name As String
            Dim instance As Object = plugin.PlugInObject
            Dim puc As IUnifiedViewBox

            Try
                ' If the object does not implement IUnifiedViewBox, the cast raises an exception.
                ' The plugin is then reported with a warning and no box is added.
                puc = CType(instance, IUnifiedViewBox)
            Catch
                Notify("Bad plugin, not loaded: " & plugin.PluginName, Priority.Warning)
                Return

            End Try
            Dim ModeArray() As String
            ModeArray = puc.StartupModes()

            If ModeArray Is Nothing OrElse ModeArray.Count = 0 Then
                ap = New ActivePluginControl
                name = CType(puc, IBasicPlugin).PluginName()
                ' The lowercased name is checked against the dictionary keys. If "Traits" is
                ' taken, "traits1", "traits2" and so on are tried. When "Traits" and "Traits1"
                ' both exist, the box becomes "Traits2".
                If ActiveControlPlugins.ContainsKey(name.ToLower) Then
                    count = 1
                    While ActiveControlPlugins.ContainsKey((name & count).ToLower)
                        count += 1
                    End While
                    name = name & count
                End If
                ap.ControlName = name
                ap.Plugin = plugin
                ap.Settings.StartupModeSetting = ""
                i = puc.ColumnSpan
                ' Column spans outside 1 to 5 become 1, so a ColumnSpan of 0 or 7 gives one
                ' column.
                If i < 1 OrElse i > 5 Then i = 1
                ap.Settings.Columns = i
                ActiveControlPlugins.Add(ap.CollectionKey, ap)
            Else
                For Each partyInfoMode As String In ModeArray
                    ap = New ActivePluginControl
                    name = CType(puc, IBasicPlugin).PluginName() & " (" & puc.StartupModeValue(partyInfoMode) & ")"
                    If ActiveControlPlugins.ContainsKey(name.ToLower) Then
                        count = 1
                        While ActiveControlPlugins.ContainsKey((name & count).ToLower)
                            count += 1
                        End While
                        name = name & count
                    End If
                    ap.ControlName = name
                    ap.Plugin = plugin
                    ' The mode itself, not its display value, is stored as the box's
                    ' StartupModeSetting. Each mode's box is numbered separately if its name
                    ' collides.
                    ap.Settings.StartupModeSetting = partyInfoMode
                    i = puc.ColumnSpan
                    If i < 1 OrElse i > 5 Then i = 1
                    ap.Settings.Columns = i
                    ActiveControlPlugins.Add(ap.CollectionKey, ap)
                Next
            End If
        End If

    End Sub



End Class
