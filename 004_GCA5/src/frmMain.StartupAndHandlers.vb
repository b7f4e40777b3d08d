Imports GCA5Engine

Partial Public Class frmMain

    ''' <summary>The character now shown: the current one of Sys, Nothing before Sys exists.</summary>
    Private ReadOnly Property CurChar As GCACharacter
        Get
            If Sys Is Nothing Then Return Nothing
            Return Sys.CurChar
        End Get
    End Property

    ''' <summary>
    ''' Builds the configuration objects with their defaults and opens the preferences file,
    ''' gca5.prefs in the app data folder (beside the program in portable mode), which
    ''' ReadProgramSettings reads and SaveProgramSettings writes.
    ''' </summary>
    Private Sub InitializeProgramSettings()
        DisplayConfig = New ConfigDisplay
        DisplayConfigDefaults = New ConfigDisplay
        InitDisplayConfigDefaults()
        WindowsConfig = New ConfigWindows
        ' ConfigDisplay reads its values with no fallback, so a new file starts from its defaults.
        Dim NewFile As Boolean = Not FileExists(EngineConfig.BaseAppDataFolder & "gca5.prefs")
        MyUserSettings = New SettingsManager(EngineConfig.BaseAppDataFolder & "gca5.prefs")
        If NewFile Then DisplayConfig.SaveSettings("DisplayConfig", MyUserSettings)
    End Sub

    ''' <summary>
    ''' Creates every data folder the engine names that is not there yet. A folder that can't be
    ''' made is reported and the others are still tried.
    ''' </summary>
    Private Sub Loading_CreateDefaultFolders()
        Dim Folders() As String = {EngineConfig.BaseAppDataFolder, EngineConfig.BaseMyDocsFolder, EngineConfig.UserCharacterBin,
            EngineConfig.UserLibraryBin, EngineConfig.UserBookBin, EngineConfig.UserImageBin, EngineConfig.UserPDFBin,
            EngineConfig.SystemPluginBin, EngineConfig.UserPluginBin, EngineConfig.CompiledPluginsFolder, EngineConfig.AutoBackupFolder}
        For Each Folder As String In Folders
            If Folder = "" OrElse FolderExists(Folder) Then Continue For
            Try
                My.Computer.FileSystem.CreateDirectory(Folder)
                LogPrint("Created folder " & Folder, Priority.Low)
            Catch ex As Exception
                Notify("Loading_CreateDefaultFolders: " & Folder & ": " & ex.Message, Priority.Error)
            End Try
        Next
        ' As an installer would, a library folder that holds no library gets the ones shipped
        ' beside the program.
        Dim Shipped As String = EngineConfig.BaseSystemDataFolder & LibrariesFolderExt
        If FolderExists(Shipped) AndAlso FolderExists(EngineConfig.UserLibraryBin) AndAlso My.Computer.FileSystem.GetFiles(EngineConfig.UserLibraryBin, FileIO.SearchOption.SearchTopLevelOnly, "*.gds").Count = 0 Then
            For Each Library As String In My.Computer.FileSystem.GetFiles(Shipped, FileIO.SearchOption.SearchTopLevelOnly, "*.gds")
                My.Computer.FileSystem.CopyFile(Library, EngineConfig.UserLibraryBin & My.Computer.FileSystem.GetName(Library))
                LogPrint("Copied library " & Library, Priority.Low)
            Next
        End If
    End Sub

    ''' <summary>Logs an exception that no handler caught; the process still ends.</summary>
    Private Sub MyHandler(ByVal sender As Object, ByVal args As UnhandledExceptionEventArgs)
        Dim ex As Exception = TryCast(args.ExceptionObject, Exception)
        If ex Is Nothing Then Exit Sub
        LogPrint("Unhandled Exception: " & ex.Message & vbNewLine & "Stack Trace: " & vbNewLine & ex.StackTrace, Priority.Critical)
    End Sub

    ''' <summary>A character's traits changed: its lists are refreshed if it is the current one.</summary>
    Private Sub MyEvent_ItemsChanged(ByVal sender As GCACharacter)
        ListsChanged(sender)
    End Sub

    ''' <summary>
    ''' Click of the items built in code: the recent files (menuFileMRUItem_n, toolbitOpenMRUItem_n;
    ''' Tag is the index into MRUFiles) and the sheet drop-downs of Preview, Print and Export (Tag 0
    ''' is the character's own sheet, n its alternate sheet n).
    ''' </summary>
    Private Sub MenuAndToolHandler(ByVal sender As Object, ByVal e As EventArgs)
        Dim Item As ToolStripItem = DirectCast(sender, ToolStripItem)
        Dim Index As Integer = CInt(Item.Tag)
        Dim Kind As String = Item.Name.Substring(0, Item.Name.LastIndexOf("_") + 1)
        Select Case Kind
            Case "menuFileMRUItem_", "toolbitOpenMRUItem_"
                Dim Files As New Collection
                Files.Add(CStr(MRUFiles(Index)))
                LoadCharacterFilesNEW(Files, False, False)
            Case "toolbitPreviewDropdown_", "toolbitPrintDropdown_"
                If CurChar Is Nothing Then Exit Sub
                CharacterPrint(If(Index = 0, CurChar.PrintSheet, CurChar.AltPrintSheet(Index)), Kind = "toolbitPreviewDropdown_")
            Case "toolbitExportDropdown_"
                If CurChar Is Nothing Then Exit Sub
                Dim Profile As New ProfileName
                Profile.FullName = If(Index = 0, CurChar.ExportSheet, CurChar.AltExportSheet(Index))
                Export(Profile)
        End Select
    End Sub

    ''' <summary>
    ''' Makes the given traits the selection and opens the edit dialog for them. A Nothing
    ''' selection is ignored.
    ''' </summary>
    Public Sub EditItems(ByVal SelectedItems As SortedTraitCollection)
        If SelectedItems Is Nothing Then Exit Sub
        MyCurrentlySelectedItems = SelectedItems
        EditItems()
    End Sub

    ''' <summary>
    ''' Opens frmEditItemsSimple for the unlocked traits of the selection, as EditMods does for
    ''' modifiers: locked traits get a warning and are left out.
    ''' </summary>
    Private Sub EditItems()
        If MyCurrentlySelectedItems Is Nothing Then Exit Sub
        SaveTempBackups()
        Dim Editing As New Collection
        For Each ct As GCATrait In MyCurrentlySelectedItems
            If ct.TagItem("locked") <> "" Then
                Notify(ct.FullNameTL & " is locked and can't be edited.", Priority.Warning)
            Else
                ct.Calculate()
                ct.IsEditing = True
                Editing.Add(ct)
            End If
        Next
        If Editing.Count = 0 Then Exit Sub

        Dim dlgEditItems As New frmEditItemsSimple
        If DisplayConfig.InTabletMode Then dlgEditItems.MaximizeBox = False
        dlgEditItems.Items = Editing
        dlgEditItems.Font = DisplayConfig.DisplayFont
        dlgEditItems.ShowDialog(Me)
        For Each ct As GCATrait In Editing
            ct.Owner.RefreshList(ct.ItemType) = True
            ct.IsEditing = False
            ct.Owner.Viewports.UpdateItemViewports(ct)
        Next
        dlgEditItems.Dispose()
        RefreshCharDisplay()
    End Sub

End Class
