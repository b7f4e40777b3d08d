' Closes open characters after offering to save unsaved changes, and sends the party either to a
' printer-sheet plugin for printing or preview, or to an export-sheet plugin that writes a file.
' Closing runs CharacterClose, then CharacterCheckToSave, then Sys.CloseActiveCharacter, then
' removes the tab; CharacterCloseAll repeats this. Printing runs CharacterPrint, then
' PluginIndexForSheet, then PrintOrPreview. Exporting runs Export(profile), then
' PluginIndexForExport, then Export(profile, plugin). Both output paths key PrinterSheets by the
' profile's FullName and prepare its options in the same order: home folder and upgrade, then
' load, get prefs and InSheetView. HandleOptionsRequest is attached to the plugin's
' RequestRunSpecificOptions while the plugin runs.
Imports C1.C1Preview
Imports C1.C1Report
Imports GCA5.frmMainTabPage
Imports GCA5Engine
Imports GCA5.Interfaces

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form
    Implements INotify


#Region "Private Variables"
    'User Options

    'File myPaths

    Private LogTextBox As System.Windows.Forms.RichTextBox

    'Printing

#End Region

#Region "Character"
    ''' <summary>
    ''' Closes the active character unless the user cancels the save prompt. NoCharacterSwitching
    ''' skips selecting the next character afterward. CharacterCloseAll relies on this so the view
    ''' does not change between each close.
    ''' </summary>
    Friend Sub CharacterClose(Optional ByVal NoCharacterSwitching As Boolean = False)
        Dim CharIndex As Integer

        ' The placeholder tab is only added when the last real tab is removed, so tabCharacters is
        ' never left with no pages.
        Dim TerribleHack As New C1.Win.C1Command.C1DockingTabPage
        ' Raised so that the tab selection changes below run while WaitOnEvents is set. Both exits
        ' from this method lower it again.
        Me.WaitOnEvents = True

        ' Taken before closing because the number locates the tab. Character numbers are 1-based
        ' and tab indexes 0-based, so character 3 is at tab 2.
        CharIndex = Me.Sys.ActiveCharacterNumber

        Dim CurChar As GCACharacter = Me.Sys.CurChar
        ' True means the user chose Cancel. The character stays open and nothing else changes.
        If CharacterCheckToSave(CurChar) = True Then
            Me.WaitOnEvents = False
            Exit Sub
        End If

        ' -1 means nothing was closed, so the consoles and tabs are left as they are.
        If Me.Sys.CloseActiveCharacter() <> -1 Then
            'Unload any consoles that need to go away with this character
            Me.MyConsoleManager.RemoveAllCardsForCharacter(CurChar)


            ' The selection is cleared before the tab at CharIndex - 1 is removed.
            Me.tabCharacters.SelectedIndex = -1
            Me.tabCharacters.TabPages.RemoveAt(CharIndex - 1)

            ' No characters remain: show the disabled placeholder tab, clear and refresh the UI,
            ' hide the points bar and lock the UI.
            If Me.tabCharacters.TabPages.Count = 0 Then
                TerribleHack.Text = "Characters Will Be Listed Here"
                Me.tabCharacters.TabPages.Add(TerribleHack)
                Me.tabCharacters.Enabled = False
                Me.ClearUI()
                Me.UpdateUI()
                ' Classic display mode also needs its trait view rebuilt for the currently
                ' selected trait tab.
                If Me.DisplayConfig.UserDisplayMode = DisplayModes.Classic Then Me.RebuildClassicTraitView(Me.tabTraits.SelectedIndex)
                Me.HidePointsBar()
                Me.LockUI()

            ElseIf NoCharacterSwitching = False Then
                'Select the last character in the list.
                CharIndex = Me.Sys.ActiveCharacterNumber
                ' After the close, Sys reports which character is now active. Its number minus one
                ' is the tab to select.
                Me.tabCharacters.SelectedIndex = CharIndex - 1
            End If
        End If
        Me.WaitOnEvents = False
    End Sub

    ''' <summary>
    ''' Locks the UI and closes characters one at a time, without switching the view between closes.
    ''' If some characters remain, it selects the active one and unlocks the UI. If none remain,
    ''' CharacterClose has already locked the UI and shown the placeholder tab.
    ''' </summary>
    Friend Sub CharacterCloseAll() Handles menuFileCloseAll.Click
        Dim i As Integer

        Me.LockUI()
        ' The upper bound is read once, so there is at most one attempt per character. Each
        ' successful pass closes whichever character is active.
        For i = 1 To Me.Sys.Characters.Count
            Dim CountBefore As Integer = Me.Sys.Characters.Count
            Me.CharacterClose(True)
            ' If the count did not drop, the user cancelled or the close failed. Stop so the
            ' remaining characters stay open.
            If Me.Sys.Characters.Count = CountBefore Then Exit For

        Next i

        ' Reached with characters left when the loop stopped early. For example, cancelling on the
        ' second of three leaves two open.
        If Me.Sys.Characters.Count > 0 Then
            Me.tabCharacters.SelectedIndex = Me.Sys.ActiveCharacterNumber - 1
            Me.UnlockUI()
        End If
    End Sub

    ''' <summary>
    ''' Scans the 0-based Characters collection and returns True at the first dirty character. An
    ''' empty collection gives False.
    ''' </summary>
    Public Function IsAnyCharacterDirty() As Boolean
        Dim myChar As GCACharacter
        Dim Dirty As Boolean
        Dirty = False

        For i As Integer = 0 To Me.Sys.Characters.Count - 1
            myChar = CType(Me.Sys.Characters.Item(i), GCACharacter)
            If myChar.Dirty = True Then
                Dirty = True
                Exit For
            End If
        Next i
        Return Dirty
    End Function

    ''' <summary>
    ''' Returns True only when the user picks Cancel. Yes calls CharacterSave and No discards the
    ''' changes; both return False so the caller goes on. A character that is not dirty returns
    ''' False without a prompt.
    ''' </summary>
    Private Function CharacterCheckToSave(ByVal Character As GCACharacter) As Boolean
        If Character.Dirty = True Then
            Dim DialogResult As MsgBoxResult
            DialogResult = MsgBox(
                "Changes to the character '" & Character.FullName & "' have not been saved. Save the character now?",
                MsgBoxStyle.YesNoCancel, "Save changes?")
            Select Case DialogResult
                Case MsgBoxResult.Cancel : Return True
                Case MsgBoxResult.Yes : Me.CharacterSave(Character)
            End Select
        End If
        Return False
    End Function

    ''' <summary>
    ''' Stops at the first Cancel and returns True. Characters earlier in the list may already have
    ''' been saved by then. Returns False when every prompt is passed or there are no characters.
    ''' </summary>
    Private Function CharacterCheckToSaveAll() As Boolean
        For i As Integer = 0 To Me.Sys.Characters.Count - 1
            If Me.CharacterCheckToSave(CType(Me.Sys.Characters(i), GCACharacter)) = True Then Return True
        Next i
        Return False
    End Function

    ''' <summary>
    ''' Searches the 1-based ExportPlugins collection for a PluginName that matches
    ''' case-insensitively. Returns the index of the first match, or 0 when nothing matches or the
    ''' collection is Nothing. For example, "MySheet" matching item 2 returns 2.
    ''' </summary>
    Private Function PluginIndexForExport(ByVal WantedSheetName As String) As Integer
        Dim SheetIndex As Integer = -1

        If ExportPlugins IsNot Nothing Then
            For i As Integer = 1 To Me.ExportPlugins.Count
                If Me.ExportPlugins.Item(i).PluginName.ToLower = WantedSheetName.ToLower Then
                    SheetIndex = i
                    Exit For
                End If
            Next i
        End If

        ' Maps the -1 not-found value to 0, so callers can test for a result below 1.
        If SheetIndex < 1 Then Return 0
        Return SheetIndex
    End Function

    ''' <summary>
    ''' Same lookup as PluginIndexForExport, but over SheetPlugins. It returns a 1-based index, or 0
    ''' when the sheet is not found.
    ''' </summary>
    Private Function PluginIndexForSheet(ByVal WantedSheetName As String) As Integer
        Dim SheetIndex As Integer = -1

        If SheetPlugins IsNot Nothing Then
            For i As Integer = 1 To Me.SheetPlugins.Count
                If Me.SheetPlugins.Item(i).PluginName.ToLower = WantedSheetName.ToLower Then
                    SheetIndex = i
                    Exit For
                End If
            Next i
        End If

        If SheetIndex < 1 Then Return 0
        Return SheetIndex
    End Function

    ''' <summary>
    ''' Looks up the sheet named in the profile, falling back to EngineConfig.DefaultPrintSheet. If
    ''' neither sheet is found, it beeps, logs, shows one combined message box and prints nothing.
    ''' </summary>
    Private Sub CharacterPrint(ByVal ProfileName As String, Optional ByVal PreviewFirst As Boolean = False)
        Dim CurrentProfile As New ProfileName
        Dim CurrentPluginIndex As Integer
        CurrentProfile.FullName = ProfileName

        'Get the right sheet
        CurrentPluginIndex = PluginIndexForSheet(CurrentProfile.SheetName)
        If CurrentPluginIndex < 1 Then
            Dim ErrorMessageForUser As String = ""
            Me.Notify("The desired character sheet '" & CurrentProfile.SheetName & "' wasn't found, trying the default sheet, instead.", Priority.Med)

            ErrorMessageForUser = "The desired character sheet '" & CurrentProfile.SheetName & "' wasn't found, so the default sheet, was tried instead."
            ' The whole profile name is replaced, so PrintOrPreview gets the default profile's
            ' FullName as its options key, not the one requested.
            CurrentProfile.FullName = Me.EngineConfig.DefaultPrintSheet
            CurrentPluginIndex = PluginIndexForSheet(CurrentProfile.SheetName)
            If CurrentPluginIndex < 1 Then
                Beep()
                Me.Notify("The default character sheet '" & CurrentProfile.SheetName & "' wasn't found, either. Not printing.", Priority.Med)
                ErrorMessageForUser = ErrorMessageForUser & " Unfortunately '" & CurrentProfile.SheetName & "' wasn't found either. Not able to print anything."
                MsgBox(ErrorMessageForUser, MsgBoxStyle.Critical, "Sheet Not Found")
                Exit Sub
            End If
        End If

        'Print it
        PrintOrPreview(CurrentPluginIndex, CurrentProfile, PreviewFirst)


    End Sub

    ''' <summary>
    ''' With PreviewFirst, the modal frmPreview takes over and curPluginIndex is not used. Otherwise
    ''' curPluginIndex must be a valid 1-based index into SheetPlugins whose object is an
    ''' IPrinterSheet. That cast sits outside any Try, so a bad index or type throws to the caller.
    ''' </summary>
    Private Sub PrintOrPreview(ByVal curPluginIndex As Integer, ByVal CurrentProfile As ProfileName, Optional ByVal PreviewFirst As Boolean = False)
        Dim PageSettings As New C1PageSettings
        If PreviewFirst = True Then
            ' Held for the whole modal preview and cleared after the form is disposed.
            Me.TooBusyForLoadingCharacters = True
            Dim PreviewForm As New GCA5.frmPreview
            If Me.DisplayConfig.InTabletMode = True Then PreviewForm.MaximizeBox = False
            ' The preview works on a new C1PageSettings filled from ActivePageSettings.
            PageSettings.AssignFrom(Me.ActivePageSettings)
            PreviewForm.Hide()
            PreviewForm.Font = DisplayConfig.DisplayFont
            PreviewForm.AvailablePlugins = Me.SheetPlugins
            PreviewForm.PrinterSheets = Me.PrinterSheets
            PreviewForm.PrinterSheetProfiles = Me.PrinterSheetProfiles
            PreviewForm.PrinterSheetProfile = CurrentProfile
            PreviewForm.PageSettings = PageSettings
            PreviewForm.Party = Me.Sys.GetParty
            ' Go runs while the form is still hidden, before ShowDialog shows it modally.
            PreviewForm.Go()
            PreviewForm.ShowDialog(Me)
            PreviewForm.Dispose()
            Me.TooBusyForLoadingCharacters = False
            Exit Sub
        End If

        Dim PrimaryParty As Party = Me.Sys.GetParty

        'Do stuff with a sheet plugin
        Dim PluginObject As GCA5.Interfaces.IPrinterSheet
        Dim PluginLoadMessage As String
        PluginObject = CType(Me.SheetPlugins.Item(curPluginIndex).PluginObject, GCA5.Interfaces.IPrinterSheet)

        ' The profile's FullName is both the key into PrinterSheets and the prefix on every log
        ' line below.
        PluginLoadMessage = CurrentProfile.FullName
        Try
            ' The home folder and upgrade steps run only when SheetOptionsAdded reports True for
            ' this key. Each step has its own Try, so a failure is logged and the later steps
            ' still run.
            If Me.PrinterSheets.SheetOptionsAdded(PluginLoadMessage) Then
                Try
                    Dim PluginReference As PluginReference
                    PluginReference = CType(Me.SheetPlugins.Item(curPluginIndex), PluginReference)
                    Me.PrinterSheets.OptionsSheet(PluginLoadMessage).PluginHomeFolder = PluginReference.PluginPath
                Catch Ex As Exception
                    Me.Notify(PluginLoadMessage & ": Bad 'Home' attempt.", Priority.Med)
                    Me.Notify(PluginLoadMessage & ":" & Err.Number & ": " & Ex.Message & vbCrLf & "Stack Trace: " & vbCrLf & Ex.StackTrace, Priority.Low)
                End Try

                Me.PrinterSheets.SheetOptionsUpgrade(PluginLoadMessage, PluginObject)
            End If
        Catch Ex As Exception
            Me.Notify(PluginLoadMessage & ": Bad 'SheetOptionsUpgrade' attempt.", Priority.Med)
            Me.Notify(PluginLoadMessage & ":" & Err.Number & ": " & Ex.Message & vbCrLf & "Stack Trace: " & vbCrLf & Ex.StackTrace, Priority.Low)
        End Try
        Try
            Me.PrinterSheets.SheetOptionsLoad(PluginLoadMessage, PluginObject)
        Catch Ex As Exception
            Me.Notify(PluginLoadMessage & ": Bad 'SheetOptionsLoad' attempt.", Priority.Med)
            Me.Notify(PluginLoadMessage & ":" & Err.Number & ": " & Ex.Message & vbCrLf & "Stack Trace: " & vbCrLf & Ex.StackTrace, Priority.Low)
        End Try
        Try
            Me.PrinterSheets.SheetOptionsGetPrefs(PluginLoadMessage, "", "", "")
        Catch Ex As Exception
            Me.Notify(PluginLoadMessage & ": Bad 'SheetOptionsGetPrefs' attempt.", Priority.Med)
            Me.Notify(PluginLoadMessage & ":" & Err.Number & ": " & Ex.Message & vbCrLf & "Stack Trace: " & vbCrLf & Ex.StackTrace, Priority.Low)
        End Try
        Try
            Me.PrinterSheets.OptionsSheet(PluginLoadMessage).InSheetView = False
        Catch Ex As Exception
            Me.Notify(PluginLoadMessage & ": Unable to set InSheetView = False.", Priority.Med)
            Me.Notify(PluginLoadMessage & ":" & Err.Number & ": " & Ex.Message & vbCrLf & "Stack Trace: " & vbCrLf & Ex.StackTrace, Priority.Low)
        End Try

        ' Attached before generation so the plugin can raise its options request while it builds
        ' the document. The RemoveHandler after the Try detaches it whether generation succeeds or
        ' throws.
        AddHandler PluginObject.RequestRunSpecificOptions, AddressOf HandleOptionsRequest

        Try
            ' Page settings are copied only when active ones exist. Otherwise the plugin gets a
            ' new C1PageSettings as constructed.
            If Me.ActivePageSettings IsNot Nothing Then PageSettings.AssignFrom(Me.ActivePageSettings)
            Dim Doc As C1.C1Preview.C1PrintDocument
            Doc = PluginObject.GeneratePrinterDocument(PrimaryParty, PageSettings, Me.PrinterSheets.OptionsSheet(PluginLoadMessage))

            'Do some document property fill-in
            Doc.DocumentInfo.Author = "GURPS Character Assistant"
            Doc.DocumentInfo.Company = "Fabrikam Publishing"
            Doc.DocumentInfo.CreationTime = Now
            Doc.DocumentInfo.RevisionTime = Now
            Doc.DocumentInfo.Creator = "GURPS Character Assistant"
            Doc.DocumentInfo.Producer = "GURPS Character Assistant"
            ' The title is the current character's name with illegal characters filtered out. With
            ' no current character, placeholder title and subject text are used instead.
            If Me.Sys.CurChar IsNot Nothing Then
                Dim newTitle As String
                newTitle = Me.Sys.CurChar.FullName
                FilterIllegalCharacters(newTitle)
                Doc.DocumentInfo.Title = newTitle
                Doc.DocumentInfo.Subject = "Character Sheet"
            Else
                Doc.DocumentInfo.Title = "No Character"
                Doc.DocumentInfo.Subject = "No Sheet"
            End If
            'Now call up the Dialog.
            Doc.PrintDialog()
        Catch ex As Exception
            ' A failure in generation or in the print dialog is shown to the user and logged at
            ' low priority, and the handler is still removed afterward.
            MsgBox("UpdateUISheetView: " & Err.Number & ": " & ex.Message & vbCrLf & "Stack Trace: " & vbCrLf & ex.StackTrace)
            Me.Notify("UpdateUISheetView: " & Err.Number & ": " & ex.Message & vbCrLf & "Stack Trace: " & vbCrLf & ex.StackTrace, Priority.Low)
        End Try
        RemoveHandler PluginObject.RequestRunSpecificOptions, AddressOf HandleOptionsRequest

    End Sub

    ''' <summary>
    ''' Resolves the export plugin from the profile's SheetName, falling back to
    ''' EngineConfig.DefaultExportSheet. If neither is found, it beeps, logs and shows a message
    ''' box. Otherwise it passes the PluginReference to the overload.
    ''' </summary>
    Private Sub Export(ByVal CurrentProfile As ProfileName)
        'Do stuff with an export plugin
        Dim CurPluginRef As PluginReference
        Dim CurPluginIndex As Integer

        'Find the plugin
        CurPluginIndex = 0
        CurPluginIndex = PluginIndexForExport(CurrentProfile.SheetName)
        ' PluginIndexForExport returns 0, never a negative value, when it finds nothing, so
        ' testing for 0 covers every miss.
        If CurPluginIndex = 0 Then
            Dim ErrorMessageForUser As String = ""
            Me.Notify("The desired export sheet '" & CurrentProfile.SheetName & "' wasn't found, trying the default export sheet, instead.", Priority.Med)

            ErrorMessageForUser = "The desired export sheet '" & CurrentProfile.SheetName & "' wasn't found, so the default sheet, was tried instead."
            CurrentProfile.FullName = Me.EngineConfig.DefaultExportSheet
            CurPluginIndex = PluginIndexForExport(CurrentProfile.SheetName)
            If CurPluginIndex < 1 Then
                Beep()
                Me.Notify("The default export sheet '" & CurrentProfile.SheetName & "' wasn't found, either. Not exporting.", Priority.Med)
                ErrorMessageForUser = ErrorMessageForUser & " Unfortunately '" & CurrentProfile.SheetName & "' wasn't found either. Not able to export anything."
                MsgBox(ErrorMessageForUser, MsgBoxStyle.Critical, "Sheet Not Found")
                Exit Sub
            End If
        End If

        CurPluginRef = CType(Me.ExportPlugins.Item(CurPluginIndex), PluginReference)

        'Now that we have the right one loaded.
        Export(CurrentProfile, CurPluginRef)
    End Sub
    ''' <summary>
    ''' Runs one export in this order: prepare the option sheet, let the plugin preview its options,
    ''' ask for a file name, remember the chosen folder, then generate. TooBusyForLoadingCharacters
    ''' is set here. The two abort paths and the normal end clear it and detach
    ''' HandleOptionsRequest.
    ''' </summary>
    Private Sub Export(ByVal CurrentProfile As ProfileName, ByVal CurrentPlugin As PluginReference)
        Dim PluginLoadMessage As String
        Dim PluginObject As GCA5.Interfaces.IExportSheet

        Me.TooBusyForLoadingCharacters = True
        'Do stuff with a sheet plugin
        Const AbortMessage As String = "Export aborted."

        PluginLoadMessage = CurrentProfile.FullName
        ' The cast is outside any Try. The plugin object must implement IExportSheet.
        PluginObject = CType(CurrentPlugin.PlugInObject, GCA5.Interfaces.IExportSheet)
        Dim PrimaryParty As Party = Me.Sys.GetParty
        Try
            If Me.PrinterSheets.SheetOptionsAdded(PluginLoadMessage) Then
                Try
                    Me.PrinterSheets.OptionsSheet(PluginLoadMessage).PluginHomeFolder = CurrentPlugin.PluginPath
                Catch Ex As Exception
                    Me.Notify(PluginLoadMessage & ": Bad 'Home' attempt.", Priority.Med)
                    Me.Notify(PluginLoadMessage & ":" & Err.Number & ": " & Ex.Message & vbCrLf & "Stack Trace: " & vbCrLf & Ex.StackTrace, Priority.Low)
                End Try

                Me.PrinterSheets.SheetOptionsUpgrade(PluginLoadMessage, PluginObject)
            End If
        Catch Ex As Exception
            Me.Notify(PluginLoadMessage & ": Bad 'SheetOptionsUpgrade' attempt.", Priority.Med)
            Me.Notify(PluginLoadMessage & ":" & Err.Number & ": " & Ex.Message & vbCrLf & "Stack Trace: " & vbCrLf & Ex.StackTrace, Priority.Low)
        End Try
        Try
            Me.PrinterSheets.SheetOptionsLoad(PluginLoadMessage, PluginObject)
        Catch Ex As Exception
            Me.Notify(PluginLoadMessage & ": Bad 'SheetOptionsLoad' attempt.", Priority.Med)
            Me.Notify(PluginLoadMessage & ":" & Err.Number & ": " & Ex.Message & vbCrLf & "Stack Trace: " & vbCrLf & Ex.StackTrace, Priority.Low)
        End Try
        Try
            Me.PrinterSheets.SheetOptionsGetPrefs(PluginLoadMessage, "", "", "")
        Catch Ex As Exception
            Me.Notify(PluginLoadMessage & ": Bad 'SheetOptionsGetPrefs' attempt.", Priority.Med)
            Me.Notify(PluginLoadMessage & ":" & Err.Number & ": " & Ex.Message & vbCrLf & "Stack Trace: " & vbCrLf & Ex.StackTrace, Priority.Low)
        End Try
        Try
            Me.PrinterSheets.OptionsSheet(PluginLoadMessage).InSheetView = False
        Catch Ex As Exception
            Me.Notify(PluginLoadMessage & ": Unable to set InSheetView = False.", Priority.Med)
            Me.Notify(PluginLoadMessage & ":" & Err.Number & ": " & Ex.Message & vbCrLf & "Stack Trace: " & vbCrLf & Ex.StackTrace, Priority.Low)
        End Try

        AddHandler PluginObject.RequestRunSpecificOptions, AddressOf HandleOptionsRequest
        ' Logs the plugin's name and version at Noise priority before it is used.
        Notify(PluginObject.PluginName & " " & PluginObject.PluginVersion, Priority.Noise)
        ' False from PreviewOptions aborts before any file dialog opens. The same cleanup as the
        ' other exits runs before returning.
        If PluginObject.PreviewOptions(Me.PrinterSheets.OptionsSheet(PluginLoadMessage)) = True Then
        Else
            Me.Notify("Export sheet encountered an issue and requested an abort.", Priority.Med)
            RemoveHandler PluginObject.RequestRunSpecificOptions, AddressOf HandleOptionsRequest
            Me.TooBusyForLoadingCharacters = False
            Exit Sub
        End If

        Dim FilterIndex As Integer = 0
        Dim FileTypeFilter As String
        Dim ResultFileName As String

        FilterIndex = 0
        ' The dialog's file types and default choice come from the plugin, so each export sheet
        ' offers its own formats.
        FileTypeFilter = PluginObject.SupportedFileTypeFilter()
        FilterIndex = PluginObject.PreferredFilterIndex()


        Dim SFD As New SaveFileDialog

        Dim FileNamePart As String
        Dim FilePathPart As String
        Dim FileExtensiontPart As String

        FileNamePart = ""
        FilePathPart = ""
        ' The suggested name comes from the character's file name. When it has none, FullName is
        ' used, or "UNNAMED" if that is blank.
        ReturnFileNameAndPath(Me.Sys.CurChar.FileName, FileNamePart, FilePathPart)
        If FileNamePart = "" Then
            FileNamePart = Me.Sys.CurChar.FullName
            If Trim(FileNamePart) = "" Then FileNamePart = "UNNAMED"
        End If

        FileExtensiontPart = ""
        ' The extension is stripped, illegal characters are filtered out and " export" is
        ' appended, so a file named Hero with any extension is suggested as "Hero export".
        SepFileNameAndExtension(FileNamePart, FileNamePart, FileExtensiontPart)

        FilterIllegalCharacters(FileNamePart)
        FileNamePart = FileNamePart & " export"

        SFD.Filter = FileTypeFilter
        SFD.FilterIndex = FilterIndex
        SFD.FileName = FileNamePart
        SFD.AddExtension = True
        ' The dialog starts in MyExportFolder. After a successful choice, that folder is updated
        ' from the chosen path, so the next export opens where the last one was saved.
        SFD.InitialDirectory = Me.MyExportFolder
        SFD.RestoreDirectory = True
        ' Cancelling the dialog logs the abort at High priority and undoes the handler and busy
        ' flag before returning.
        If SFD.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then
            SFD.Dispose()
            Me.Notify(AbortMessage, Priority.High)
            RemoveHandler PluginObject.RequestRunSpecificOptions, AddressOf HandleOptionsRequest
            Me.TooBusyForLoadingCharacters = False
            Exit Sub
        End If

        ResultFileName = SFD.FileName
        SFD.Dispose()
        Dim discard As String = ""
        ' Only the path part is kept. It is written into MyExportFolder, and the file-name part is
        ' discarded.
        ReturnFileNameAndPath(ResultFileName, discard, Me.MyExportFolder)
        Try
            ' False from GenerateExport is reported as an abort. An exception is logged in full
            ' and the user is told the export likely did not finish.
            If PluginObject.GenerateExport(PrimaryParty, ResultFileName, Me.PrinterSheets.OptionsSheet(PluginLoadMessage)) = True Then
                Me.Notify("Export succeeded.", Priority.Low)
            Else
                Me.Notify(AbortMessage, Priority.High)
            End If
        Catch ex As Exception
            Me.Notify("The export sheet encountered a run-time error. It probably did not finish the export. Here is the error:", Priority.Med)
            Me.Notify(PluginLoadMessage & ": Error: " & Err.Number & ": " & ex.Message & vbCrLf & "Stack Trace: " & vbCrLf & ex.StackTrace, Priority.Low)
            MsgBox("The export sheet encountered a run-time error. It probably did not finish the export. The error generated is in the log.", MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical, "Export Error")
        End Try

        ' This final cleanup matches the abort paths above, so the handler and busy flag are reset
        ' here as well.
        RemoveHandler PluginObject.RequestRunSpecificOptions, AddressOf HandleOptionsRequest
        Me.TooBusyForLoadingCharacters = False
    End Sub
#End Region
End Class
