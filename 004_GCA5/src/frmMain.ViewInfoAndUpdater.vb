' Handlers and helpers for the main form: the resync and random-character dialogs, sizing the
' preview toolbar's sheet list, spotting and opening page links in the info rich-text box, XML
' validation reporting, and launching the external updater. Clicks on the info box run through
' HandleLinkClick and GetPageCodeFromRTFBox to PDFLaunch, while MouseMove only sets the cursor, by
' checking whether the character under the pointer has the link colour. An update request runs
' PrepareForUpdating, then CheckForUpdate, then DoUpdater. If DoUpdater fails, CleanUpUpdaterFiles
' removes the copied files; if it succeeds, every open form is disposed and the program ends. Most
' methods read or change EngineConfig and Sys.CurChar, which are shared with the rest of the form.
Imports C1.Win.C1Input
Imports C1.Win.C1Command
Imports C1.Win.C1Report
Imports C1.Win.C1SuperTooltip
Imports GCA5Engine
Imports GCA5.Interfaces
Imports System.IO
Imports System.Xml
Imports System.Xml.XPath
Imports System.Xml.Schema


Partial Public Class frmMain
    Inherits System.Windows.Forms.Form
    Implements GCA5Engine.INotify

    ''' <summary>
    ''' Shows the resync dialog for WorkChar and, unless it is cancelled, runs ProcessResync with
    ''' the options the user picked while a working window and wait cursor are up.
    ''' </summary>
    Public Sub Resync(WorkChar As GCACharacter, Optional PreSelectAllTraits As Boolean = False)
        Dim frm As frmResync
        Dim ResyncOptions As DialogOptions_Resync

        ResyncOptions = New DialogOptions_Resync
        If PreSelectAllTraits = True Then
            ' Trait type slots 1 through 12 are all ticked in advance when PreSelectAllTraits is
            ' True; otherwise the dialog opens with a fresh DialogOptions_Resync.
            For I As Integer = 1 To 12
                ResyncOptions.TraitType(I) = True
            Next I
        End If
        frm = New frmResync
        frm.Hide()
        frm.Text = "Resynchronize '" & WorkChar.Name & "'"
        frm.lblIntro.Text = "Select the areas that you'd like to resynchronize for '" & WorkChar.Name & "':"
        frm.Options = ResyncOptions
        frm.Font = DisplayConfig.DisplayFont
        frm.ShowDialog(Me)
        ' A cancelled dialog is disposed at once and nothing is resynchronized.
        If frm.Canceled = True Then
            frm.Dispose()
            Exit Sub
        End If
        ' The options are read back before the form is disposed, since they are the dialog's
        ' property.
        ResyncOptions = frm.Options
        frm.Close()
        frm.Dispose()
        Me.Cursor = Cursors.WaitCursor
        frmWorking.Font = DisplayConfig.DisplayFont
        ' frmWorking is shown modelessly, so the resync runs on this thread while it is visible,
        ' and it is closed once ProcessResync returns.
        frmWorking.Show(Me)
        ProcessResync(WorkChar, ResyncOptions)
        frmWorking.Close()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub RandomCharacter(Optional CreateNewCharacter As Boolean = False)
        Dim frm As New frmRandomChar

        If DisplayConfig.InTabletMode Then
            frm.MaximizeBox = False
        End If
        frm.Hide()
        frm.Font = DisplayConfig.DisplayFont
        frm.CreateNew = CreateNewCharacter
        ' WaitOnEvents is True only while the modal random-character dialog is open and is reset
        ' after the form is disposed.
        WaitOnEvents = True
        frm.ShowDialog(Me)
        frm.Dispose()
        WaitOnEvents = False
        ' Tab names are refreshed only when a new character was asked for; UpdateUI runs in either
        ' case.
        If CreateNewCharacter = True Then
            RefreshCharTabNames()
        End If
        UpdateUI()
    End Sub

    ''' <summary>
    ''' Gives the sheet combo box whatever toolbar width the 16 other items leave, with 6 pixels per
    ''' item plus 10 more, so 106 pixels of overhead. Example: a client width of 900 and item widths
    ''' summing to 500 give 900-106-500 = 294.
    ''' </summary>
    Private Sub ResizePreviewSheetDropDown()
        Dim Width As Integer
        Width = PreviewToolStrip.ClientSize.Width
        'Stop the errors on Resize
        Width = Width - 10 ' Necessary for SecondView windows or the Preview windows gets bigger than allocated space.
        Width = Width - toolbitPreviewLibraryPane.Width - 6
        Width = Width - toolbitPreviewThumbsPane.Width - 6
        Width = Width - ToolStripSeparator19.Width - 6
        Width = Width - toolbitPreviewPrint.Width - 6
        Width = Width - toolbitPreviewPageSetup.Width - 6
        Width = Width - ToolStripSeparator29.Width - 6
        Width = Width - toolbitPreviewWholePage.Width - 6
        Width = Width - toolbitPreviewPageWidth.Width - 6
        Width = Width - ToolStripSeparator28.Width - 6
        Width = Width - toolbitPreviewZoomOut.Width - 6
        Width = Width - toolbitPreviewZoomText.Width - 6
        Width = Width - toolbitPreviewZoomIn.Width - 6
        Width = Width - ToolStripSeparator27.Width - 6
        Width = Width - ToolStripLabel1.Width - 6
        Width = Width - toolbitPreviewEndEdit.Width - 6
        Width = Width - toolbitPreviewFavorite.Width - 6
        toolbitComboSheets.Visible = False
        ' The width never goes below 250. If the items above sum to 600 on a 900-pixel toolbar,
        ' 194 is computed and 250 is used.
        If Width < 250 Then
            toolbitComboSheets.Width = 250
        Else
            toolbitComboSheets.Width = Width
        End If
        toolbitComboSheets.Visible = True

    End Sub

    Private Sub rtfViewInfo_MouseLeave(sender As Object, e As System.EventArgs) Handles rtfViewInfo.MouseLeave
        Cursor = Cursors.Default
    End Sub


    Private Sub rtfViewInfo_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles rtfViewInfo.MouseMove
        Static MyRTFBox As New RichTextBox 'This will not get reinitalized each time this sub is run because it is declared Static.
        Dim Where As Point
        Dim LinkText As String
        Dim Start As Integer
        Dim LinkNum As Integer
        Dim StartIndex As Integer
        Dim EndIndex As Integer
        Dim InfoBoxText As String

        ' With UnHandMyMouse on, the cursor is left as it is over the info box.
        If UIConfig.UnHandMyMouse = True Then
            Exit Sub
        End If
        Where = New Point(e.X, e.Y)
        ' GetCharIndexFromPosition is 0-based while Mid is 1-based, so StartIndex+1 is the Mid
        ' position of the character under the pointer.
        Start = rtfViewInfo.GetCharIndexFromPosition(Where)
        LinkNum = 0
        StartIndex = Start
        InfoBoxText = rtfViewInfo.Text
        'Find the beginning of this link.
        EndIndex = 0
        LinkNum = 0
        LinkText = ""
        ' Scans backward to the nearest blank character. For "See B123, C45" with the pointer on
        ' "2" (index 6), Mid positions 7, 6 and 5 are non-blank and position 4 is the space, so
        ' EndIndex = 4.
        For I As Integer = StartIndex + 1 To 1 Step -1
            If Mid(InfoBoxText, I, 1).Trim = "" Then
                EndIndex = I
                Exit For
            End If
        Next I
        If EndIndex = 0 Then
            EndIndex = 1
        End If
        'Find the end of this link.
        For I As Integer = StartIndex + 2 To Len(InfoBoxText) - 1
            If Mid(InfoBoxText, I, 1).Trim = "" Then
                LinkNum = I
                Exit For
            End If
            If Mid(InfoBoxText, I, 1) = "," Then
                LinkNum = I
                Exit For
            End If
        Next I
        If LinkNum = 0 Then
            LinkNum = Len(InfoBoxText)
        End If
        If EndIndex >= LinkNum Then
            'This might happen if a user clicks between two links where they aren't separated by a blank space
            Cursor = Cursors.Default
            Exit Sub
        End If
        ' This span takes LinkNum - EndIndex + 1 characters, so it keeps the comma ("B123,"). The
        ' text is only checked for being empty here.
        LinkText = Mid(InfoBoxText, EndIndex, LinkNum - EndIndex + 1).Trim
        If LinkText.Trim = "" Then
            Cursor = Cursors.Default
            Exit Sub
        End If
        ' The colour is read from a hidden copy of the RTF, so moving SelectionStart does not
        ' disturb the visible box's caret or selection. The hand cursor appears only when the
        ' character's colour equals PDFLinkColor.
        Try
            MyRTFBox.Size = rtfViewInfo.Size
            MyRTFBox.Rtf = rtfViewInfo.Rtf
            MyRTFBox.SelectionStart = Start
            If MyRTFBox.SelectionColor = EngineConfig.PDFLinkColor Then
                Cursor = Cursors.Hand
            Else
                Cursor = Cursors.Default
            End If
            ' The hidden box is static and reused on every move, so it is cleared after each test.
            MyRTFBox.Clear()
        Catch ex As Exception
            Notify("ViewInfo: Something went wrong trying to identify a link in the text.", Priority.High)
            Notify("ViewInfo: " & Err.Number & ": " & ex.Message & vbCrLf & "Stack Trace: " & vbCrLf & ex.StackTrace, Priority.Low)
        End Try

    End Sub
    ''' <summary>
    ''' With PDFLaunchWithDoubleClick set, only a double-click opens a link, and the Click handler
    ''' below returns without acting.
    ''' </summary>
    Private Sub rtfViewInfo_DoubleClick(sender As Object, e As System.EventArgs) Handles rtfViewInfo.DoubleClick
        If EngineConfig.PDFLaunchWithDoubleClick = True Then
            HandleLinkClick()
        End If
    End Sub
    Private Sub rtfViewInfo_Click(sender As Object, e As System.EventArgs) Handles rtfViewInfo.Click
        If EngineConfig.PDFLaunchWithDoubleClick = True Then
            Exit Sub
        End If
        HandleLinkClick()
    End Sub
    Private Sub HandleLinkClick()
        Dim PageCode As String = ""

        ' The click has already put the caret in the visible box, so its SelectionColor tells
        ' whether the click landed on link-coloured text.
        If rtfViewInfo.SelectionColor <> EngineConfig.PDFLinkColor Then
            Exit Sub
        End If
        PageCode = GetPageCodeFromRTFBox(rtfViewInfo, rtfViewInfo.SelectionStart, True)
        PDFLaunch(PageCode)
    End Sub
    ''' <summary>
    ''' Returns the word around SelectionStart and optionally selects it, using the same backward
    ''' and forward scans as MouseMove. For "See B123, C45" at index 6, EndIndex = 4 and LinkNum =
    ''' 9, so Mid(text, 4, 5) = " B123", which trims to "B123". It selects from index 4 for 9-4-1 =
    ''' 4 characters, which is exactly "B123".
    ''' </summary>
    Private Function GetPageCodeFromRTFBox(ByVal rtfBox As RichTextBox, ByVal SelectionStart As Integer, Optional ByVal Highlight As Boolean = True) As String
        Dim Start As Integer
        Dim LinkNum As Integer
        Dim StartIndex As Integer
        Dim EndIndex As Integer
        Dim InfoBoxText As String
        Dim LinkText As String

        InfoBoxText = rtfBox.Text
        'Find the end of the (possible) preceding link.
        EndIndex = 0
        LinkNum = 0
        LinkText = ""
        For I As Integer = SelectionStart + 1 To 1 Step -1
            If Mid(InfoBoxText, I, 1).Trim = "" Then
                EndIndex = I
                Exit For
            End If
        Next I
        If EndIndex = 0 Then
            EndIndex = 1
        End If
        'Find the end of this link.
        For I As Integer = SelectionStart + 2 To Len(InfoBoxText) - 1
            If Mid(InfoBoxText, I, 1).Trim = "" Then
                LinkNum = I
                Exit For
            End If
            If Mid(InfoBoxText, I, 1) = "," Then
                LinkNum = I
                Exit For
            End If
        Next I
        If LinkNum = 0 Then
            ' With no blank or comma after the word, LinkNum goes one past the end, so Mid runs to
            ' the last character. For "See B123" (length 8), LinkNum = 9 and the result is "B123".
            LinkNum = Len(InfoBoxText) + 1
        End If
        LinkText = Mid(InfoBoxText, EndIndex, LinkNum - EndIndex).Trim
        If Highlight = True Then
            rtfBox.SelectionStart = EndIndex 'This just makes the starting point of the selection the beginning of the link.
            rtfBox.SelectionLength = LinkNum - EndIndex - 1
        End If
        Return LinkText
    End Function

    ''' <summary>
    ''' UseShellExecute with the "runas" verb asks Windows to start appname elevated, which shows
    ''' the UAC prompt. A start failure, including the user declining the prompt, is caught and
    ''' logged at low priority.
    ''' </summary>
    Private Sub StartElevated(appname As String, Optional args As String = "")
        Dim startInfo As ProcessStartInfo = New ProcessStartInfo()
        startInfo.UseShellExecute = True
        startInfo.WorkingDirectory = Environment.CurrentDirectory
        startInfo.FileName = appname
        startInfo.Arguments = args
        startInfo.Verb = "runas"
        startInfo.WindowStyle = ProcessWindowStyle.Normal
        Dim myProcess As New Process()
        Try
            myProcess.StartInfo = startInfo
            myProcess.EnableRaisingEvents = True
            ' EnableRaisingEvents must be True before Start for Exited to fire and reach
            ' MyProcessExited.
            AddHandler myProcess.Exited, AddressOf MyProcessExited
            myProcess.Start()
        Catch ex As Exception
            Notify("UpdaterFinishUpdateProcess: " & Err.Number & ": " & ex.Message & vbCrLf & "Stack Trace: " & vbCrLf & ex.StackTrace, Priority.Low)
        End Try
    End Sub
    ''' <summary>
    ''' Runs when the elevated process exits: it shows a message box and then releases the Process
    ''' object.
    ''' </summary>
    Private Sub MyProcessExited(ByVal source As Object, ByVal e As System.EventArgs)
        MessageBox.Show("The process has exited.")
        DirectCast(source, Process).Close()
    End Sub

    ''' <summary>
    ''' Only acts in Classic display mode with a current character. It selects the first trait tab
    ''' whose Tag matches TraitType and otherwise leaves the selected tab unchanged.
    ''' </summary>
    Private Sub ChangeClassicTabByTraitType(TraitType As Integer)
        Dim TraitTab As Integer

        If DisplayConfig.UserDisplayMode = DisplayModes.Classic Then
            If Sys.CurChar Is Nothing Then
            Else
                With tabTraits
                    For Each frmTts As C1DockingTabPage In .TabPages
                        ' Each tab's Tag holds its trait type number; CInt turns a Nothing Tag
                        ' into 0.
                        TraitTab = CInt(frmTts.Tag)
                        If TraitTab = TraitType Then
                            tabTraits.SelectedTab = frmTts
                            Exit Sub
                        End If
                    Next
                End With
            End If
        End If
    End Sub

    ''' <summary>
    ''' Schema-loading errors are shown in a message box with the exception text and its line
    ''' number, then Debugger.Break stops in an attached debugger.
    ''' </summary>
    Private Sub XMLSchemaReadingHandler(ByVal sender As Object, ByVal e As ValidationEventArgs)
        Dim TheMessage As String

        TheMessage = e.Exception.ToString & vbLf & "line: " & e.Exception.LineNumber
        MsgBox(TheMessage)
        Debugger.Break()
    End Sub
    ''' <summary>
    ''' Validation errors found while reading are logged at high priority and not raised, so reading
    ''' carries on.
    ''' </summary>
    Private Sub XMLValidationCallBack(ByVal sender As Object, ByVal e As ValidationEventArgs)
        Notify(String.Format("Read Validation Error: {0}", e.Message), Priority.High)
    End Sub

    ''' <summary>
    ''' The engine reports through INotify, and every message goes to LogPrint with its priority,
    ''' which defaults to Low.
    ''' </summary>
    Public Sub Notify(LogText As String, Optional Priority As GCA5Engine.Priority = GCA5Engine.Priority.Low) Implements INotify.Notify
        LogPrint(LogText, Priority)
    End Sub

    ''' <summary>
    ''' Flips ShowMeDirty and the button's checked state together, then redraws the character
    ''' display so the change shows at once.
    ''' </summary>
    Private Sub ShowDirty() Handles toolbitShowDirty.Click

        If EngineConfig.ShowMeDirty = True Then
            EngineConfig.ShowMeDirty = False
            toolbitShowDirty.Checked = False
        Else
            EngineConfig.ShowMeDirty = True
            toolbitShowDirty.Checked = True
        End If
        RefreshCharDisplay()
    End Sub

    ''' <summary>
    ''' Both update menu items run this, and each forces a check with ForceCheck True.
    ''' </summary>
    Private Sub UpdaterNEW_PrepareForUpdating() Handles menuHelpUpdate.Click, menuHelpForceUpdate.Click
        Dim MsgBoxResult As MsgBoxResult

        SaveTempBackups()
        ' Temporary backups are saved first. When any character has unsaved changes, OK runs the
        ' save-all check and Cancel aborts the update entirely.
        If IsAnyCharacterDirty() Then
            MsgBoxResult = MsgBox("Checking for updates requires shutting down GCA so that files it may be using won't interfere with any possible updates. Please save all your characters before updating.", MsgBoxStyle.OkCancel + MsgBoxStyle.Exclamation, "Save First?")
            If MsgBoxResult = vbOK Then
                CharacterCheckToSaveAll()
            Else
                Exit Sub
            End If
        End If
        UpdaterNEW_CheckForUpdate(True)
    End Sub
    ''' <summary>
    ''' Decides whether an update check is due, records the check date, and runs the updater. When
    ''' the updater launches, this process ends.
    ''' </summary>
    Private Sub UpdaterNEW_CheckForUpdate(Optional ForceCheck As Boolean = False)
        Dim CurDate As Date
        Dim LastCheckedDate As Date
        Dim DateSpan As TimeSpan

        CurDate = Today
        LastCheckedDate = EngineConfig.LastUpdateCheck
        ' A zero date means no check was ever recorded, so the period is set to 1 day, even if it
        ' was 0. Since the last check then lies years back, the check goes ahead.
        If LastCheckedDate = New Date(0) Then
            EngineConfig.CheckForUpdatesPeriod = 1
        End If
        If ForceCheck = False Then
            ' Without ForceCheck, a period of 0 turns off automatic checks, -1 always checks, and
            ' any other value is a number of days.
            If EngineConfig.CheckForUpdatesPeriod = 0 Then
                Exit Sub
            ElseIf EngineConfig.CheckForUpdatesPeriod = -1 Then
                'Update Check has been forcibly set at startup, probably.
            Else
                ' Example: with a period of 7, a last check 3 days ago gives 3 < 7, so nothing
                ' happens; at 7 days or more the check runs.
                DateSpan = Today.Subtract(EngineConfig.LastUpdateCheck)
                If DateSpan.TotalDays < EngineConfig.CheckForUpdatesPeriod Then
                    Exit Sub
                End If
            End If
        End If
        ' The date is stored as a Date.ToBinary string and saved before the updater starts, so it
        ' is kept even though the program exits right after.
        EngineConfig.LastUpdateCheck = CurDate
        MyUserSettings.StringValue("EngineConfig", "LastUpdateCheck", "") = EngineConfig.LastUpdateCheck.ToBinary.ToString
        MyUserSettings.Save()
        ' On failure, the copied updater files are removed. On success, the program must end so
        ' the updater can replace the files it has open.
        If UpdaterNEW_DoUpdater(ForceCheck) = False Then
            CleanUpUpdaterFiles()
        Else
            ' End finalizes every live object, in no set order (Mono finalizing still-open Windows
            ' Forms controls that way throws), so the open forms are disposed first.
            For Each OpenForm As Form In Application.OpenForms.Cast(Of Form)().ToArray()
                OpenForm.Dispose()
            Next
            End
        End If
    End Sub
    ''' <summary>
    ''' The two updater executables and the zip library are copied to UpdaterWorkFolder and the
    ''' updater runs from there, so it doesn't hold open the program-folder files it may replace.
    ''' Returns True only once the updater process has started; a missing or uncopyable file returns
    ''' False before anything launches.
    ''' </summary>
    Private Function UpdaterNEW_DoUpdater(Optional ForceCheck As Boolean = False) As Boolean
        Dim Args As String
        Dim Arg As String
        Dim BaseOptionsFilename As String
        Dim LocalUpdaterPath As String
        Dim FullUpdaterPathElevated As String
        Dim FullUpdaterPath As String
        Dim LocalUpdaterPathElevated As String
        Dim LocalUpdaterPathAppData As String
        Dim LocalUpdaterZipPathAppData As String
        Dim LocalCopyPathAppData As String
        Dim LocalElevatedCopyPathAppData As String
        Dim FullUpdaterZipPath As String

        ' The instructions file goes in BaseAppDataFolder itself, while the executables go in
        ' UpdaterWorkFolder; CleanUpUpdaterFiles builds the same paths.
        BaseOptionsFilename = EngineConfig.BaseAppDataFolder & "_new_gca5updates.xml"
        LocalUpdaterPath = "PackageUpdater.exe"
        FullUpdaterPath = EngineConfig.BaseProgramFolder & LocalUpdaterPath
        LocalCopyPathAppData = UpdaterWorkFolder() & LocalUpdaterPath
        LocalUpdaterZipPathAppData = "C1.C1Zip.4.dll"
        FullUpdaterZipPath = EngineConfig.BaseProgramFolder & LocalUpdaterZipPathAppData
        LocalUpdaterPathAppData = UpdaterWorkFolder() & LocalUpdaterZipPathAppData
        LocalUpdaterPathElevated = "PackageUpdaterElevated.exe"
        FullUpdaterPathElevated = EngineConfig.BaseProgramFolder & LocalUpdaterPathElevated
        LocalElevatedCopyPathAppData = UpdaterWorkFolder() & LocalUpdaterPathElevated

        ' Copies left in the work folder from earlier runs are deleted before the new ones are
        ' made.
        If FileExists(LocalCopyPathAppData) Then
            My.Computer.FileSystem.DeleteFile(LocalCopyPathAppData)
        End If
        If FileExists(LocalUpdaterPathAppData) Then
            My.Computer.FileSystem.DeleteFile(LocalUpdaterPathAppData)
        End If
        If FileExists(LocalElevatedCopyPathAppData) Then
            My.Computer.FileSystem.DeleteFile(LocalElevatedCopyPathAppData)
        End If
        ' Each of the three required files must exist in the program folder and copy without
        ' error, or the user is told and False is returned.
        If FileExists(FullUpdaterPath) Then
            Try
                FileCopy(FullUpdaterPath, LocalCopyPathAppData)
            Catch ex As Exception
                MsgBox("Couldn't copy '" & FullUpdaterPath & "' to '" & LocalCopyPathAppData & "' so can't update.")
                Return False
            End Try
        Else
            MsgBox("Couldn't find '" & FullUpdaterPath & "' so can't update.")
            Return False
        End If
        If FileExists(FullUpdaterZipPath) Then
            Try
                FileCopy(FullUpdaterZipPath, LocalUpdaterPathAppData)
            Catch ex As Exception
                MsgBox("Couldn't copy '" & FullUpdaterZipPath & "' to '" & LocalUpdaterPathAppData & "' so can't update.")
                Return False
            End Try
        Else
            MsgBox("Couldn't find '" & FullUpdaterZipPath & "' so can't update.")
            Return False
        End If
        If FileExists(FullUpdaterPathElevated) Then
            Try
                FileCopy(FullUpdaterPathElevated, LocalElevatedCopyPathAppData)
            Catch ex As Exception
                MsgBox("Couldn't copy '" & FullUpdaterPathElevated & "' to '" & LocalElevatedCopyPathAppData & "' so can't update.")
                Return False
            End Try
        Else
            MsgBox("Couldn't find '" & FullUpdaterPathElevated & "' so can't update.")
            Return False
        End If
        ' The libraries the updater loads (System.*.dll of its build) go with it.
        For Each Library As String In Directory.GetFiles(EngineConfig.BaseProgramFolder, "System.*.dll")
            FileCopy(Library, UpdaterWorkFolder() & Path.GetFileName(Library))
        Next
        ' The remote host comes from user settings and falls back to a built-in default when none
        ' is stored.
        EngineConfig.UpdaterRemoteHost = MyUserSettings.StringValue("EngineConfig", "UpdaterRemoteHost", "https://updates.example/gca5/updates/_release")
        Dim PackageUpdaterInstructions As New PackageUpdaterInstructions
        PackageUpdaterInstructions.Name = "GCA5 Package Manager"
        PackageUpdaterInstructions.SourceProjectFolder = EngineConfig.UpdaterRemoteHost
        PackageUpdaterInstructions.TargetInstallFolder = EngineConfig.BaseProgramFolder
        PackageUpdaterInstructions.TargetProgramDataFolder = EngineConfig.BaseSystemDataFolder
        PackageUpdaterInstructions.TargetMyDocsFolder = EngineConfig.BaseMyDocsFolder
        PackageUpdaterInstructions.FontSize = Font.Size
        Args = ""
        ' Rebuilds this program's command line from its space-split pieces and trims it. " a  b "
        ' becomes "a  b", since an empty piece still adds its separator.
        For Each Arg In Command().Split(" "c)
            Args = Args + " " + Arg
        Next
        Args = Args.Trim
        PackageUpdaterInstructions.CallerArgs = Args
        PackageUpdaterInstructions.Caller = Application.ExecutablePath
        ' The updater reads these instructions from BaseOptionsFilename, which is passed to it in
        ' quotes as its argument.
        PackageUpdaterInstructions.FileSave(BaseOptionsFilename, False)
        Dim oProcInfo As ProcessStartInfo = New ProcessStartInfo
        oProcInfo.FileName = LocalCopyPathAppData
        ' A forced check starts the updater without "/s"; an automatic check adds "/s".
        If ForceCheck = True Then
            oProcInfo.Arguments = EncloseInQuotes(BaseOptionsFilename)
        Else
            'Arguments: If the Package Updater is NOT supposed to check a file server for existing updates,
            'the command line should be prefaced with "/s" as in:
            'C:\temp\ PackageUpdater.exe /s C:\temp\GCA5Web.xml
            oProcInfo.Arguments = "/s " & EncloseInQuotes(BaseOptionsFilename)
        End If
        Try
            ' If the launch fails, False is returned, so CheckForUpdate cleans up instead of
            ' ending the program.
            Process.Start(oProcInfo)
        Catch ex As Exception
            MsgBox("Couldn't launch '" & LocalCopyPathAppData & "' so can't update.")
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' The app-data folder, or its "updater" folder where it is the program folder (portable mode);
    ''' a full path, so the updater started from it has it as its base folder.
    ''' </summary>
    Private Function UpdaterWorkFolder() As String
        Dim Folder As String = EngineConfig.BaseAppDataFolder
        ' Directory.CreateDirectory returns the existing folder when "updater" already exists. The
        ' comparison is an exact string match, so a differing trailing separator or letter case
        ' counts as a different folder.
        If Folder = EngineConfig.BaseProgramFolder Then Folder = Directory.CreateDirectory(Folder & "updater").FullName
        ' Any trailing separators are trimmed and exactly one is added, so "C:\Data" and
        ' "C:\Data\" both give "C:\Data\", ready for a file name to be appended.
        Return Path.GetFullPath(Folder).TrimEnd("\"c, "/"c) & Path.DirectorySeparatorChar
    End Function
    ''' <summary>
    ''' Clears the engine's temporary files and then the updater copies.
    ''' </summary>
    Private Sub CleanUpTempFiles()
        Sys.CleanUpTempFiles()
        CleanUpUpdaterFiles()
    End Sub
    ''' <summary>
    ''' Deletes the instructions file and the three copied updater files, using the same paths as
    ''' UpdaterNEW_DoUpdater, so both must change together.
    ''' </summary>
    Private Sub CleanUpUpdaterFiles()
        Dim LocalUpdaterPath As String
        Dim LocalUpdaterPathElevated As String
        Dim BaseOptionsFilename As String
        Dim LocalCopyPathAppData As String
        Dim LocalElevatedCopyPathAppData As String
        Dim LocalUpdaterZipPath As String
        Dim LocalUpdaterPathAppData As String


        BaseOptionsFilename = EngineConfig.BaseAppDataFolder & "_new_gca5updates.xml"
        LocalUpdaterPath = "PackageUpdater.exe"
        LocalCopyPathAppData = UpdaterWorkFolder() & LocalUpdaterPath
        LocalUpdaterZipPath = "C1.C1Zip.4.dll"
        LocalUpdaterPathAppData = UpdaterWorkFolder() & LocalUpdaterZipPath
        LocalUpdaterPathElevated = "PackageUpdaterElevated.exe"
        LocalElevatedCopyPathAppData = UpdaterWorkFolder() & LocalUpdaterPathElevated

        ' Each delete is tried separately and a failure is only logged, so one locked file does
        ' not stop the others from being removed.
        If FileExists(BaseOptionsFilename) Then
            Try
                My.Computer.FileSystem.DeleteFile(BaseOptionsFilename)
            Catch ex As Exception
                LogPrint("CleanUpUpdaterFiles: '" & BaseOptionsFilename & "': " & Err.Number & ": " & ex.Message & vbCrLf & "Stack Trace: " & vbCrLf & ex.StackTrace, Priority.Low)
            End Try
        End If
        If FileExists(LocalCopyPathAppData) Then
            Try
                My.Computer.FileSystem.DeleteFile(LocalCopyPathAppData)
            Catch ex As Exception
                LogPrint("CleanUpUpdaterFiles: '" & LocalCopyPathAppData & "': " & Err.Number & ": " & ex.Message & vbCrLf & "Stack Trace: " & vbCrLf & ex.StackTrace, Priority.Low)
            End Try
        End If
        If FileExists(LocalUpdaterPathAppData) Then
            Try
                My.Computer.FileSystem.DeleteFile(LocalUpdaterPathAppData)
            Catch ex As Exception
                LogPrint("CleanUpUpdaterFiles: '" & LocalUpdaterPathAppData & "': " & Err.Number & ": " & ex.Message & vbCrLf & "Stack Trace: " & vbCrLf & ex.StackTrace, Priority.Low)
            End Try
        End If
        If FileExists(LocalElevatedCopyPathAppData) Then
            Try
                My.Computer.FileSystem.DeleteFile(LocalElevatedCopyPathAppData)
            Catch ex As Exception
                LogPrint("CleanUpUpdaterFiles: '" & LocalElevatedCopyPathAppData & "': " & Err.Number & ": " & ex.Message & vbCrLf & "Stack Trace: " & vbCrLf & ex.StackTrace, Priority.Low)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Creates a new Attribute on the current character, using the tag list of the first Attribute
    ''' wizard found in its library.
    ''' </summary>
    Public Sub CreateAttribute()
        Dim TagList As String

        TagList = ""
        With Sys.CurChar.Library.Wizards
            If .Count > 0 Then
                ' Only the first wizard with ItemType Attribute is used. A matching wizard with an
                ' empty TagList leads to the built-in fallback below.
                For Each Wizard As SystemTrait In Sys.CurChar.Library.Wizards
                    If Wizard.ItemType = TraitTypes.Attribute Then
                        TagList = Wizard.TagList
                        Exit For
                    End If
                Next
            End If
        End With
        If TagList = "" Then 'This is probably a "first-time run" so there are no wizards, let's just create the most rudimentary Attribute Wizard just to get things going.
            Dim NewAttributeXMLFragment As New XCData("New Attribute, noresync(yes%Typealiaslist%),_" & vbLf &
                    "    x(_" & vbLf &
                    "    " & vbTab & "#InputToTagReplace(Please enter the name of this Attribute:, name, ,New Attribute),_" & vbLf &
                    "    " & vbTab & "#ChoiceList(_" & vbLf &
                    "    " & vbTab & vbTab & "name(Type),_" & vbLf &
                    "    " & vbTab & vbTab & "title(Type of Attribute?),_" & vbLf &
                    "    " & vbTab & vbTab & "text(What type of Attribute do you want?),_" & vbLf &
                    "    " & vbTab & vbTab & "picksallowed(1),_" & vbLf &
                    "    " & vbTab & vbTab & "method(bynumber),_" & vbLf &
                    "    " & vbTab & vbTab & "list(_" & vbLf &
                    "    " & vbTab & vbTab & vbTab & "{A primary attribute (shown in the same listings as DX and IQ)},_" & vbLf &
                    "    " & vbTab & vbTab & vbTab & "{A secondary attribute (not generally displayed, but not hidden)},_" & vbLf &
                    "    " & vbTab & vbTab & vbTab & "{A helper attribute (hidden, used primarily for calculations)}_" & vbLf &
                    "    " & vbTab & vbTab & "),_" & vbLf &
                    "    " & vbTab & vbTab & "aliaslist(_" & vbLf &
                    "    " & vbTab & vbTab & vbTab & "{),step(1), maxscore(1000000), minscore(0), up(5), down(-5), mainwin(20), disadat(-1), display(yes},_" & vbLf &
                    "    " & vbTab & vbTab & vbTab & "{),step(1), maxscore(1000000), minscore(0), up(5), down(-5), disadat(-1), display(yes},_" & vbLf &
                    "    " & vbTab & vbTab & vbTab & "{),hide(yes), display(no},_" & vbLf &
                    "    " & vbTab & vbTab & ")_" & vbLf &
                    "    " & vbTab & ")_" & vbLf &
                    "    " & vbTab & "#edit_" & vbLf &
                    "    )" & vbLf &
                    "    ")
            ' The literal's underscore line continuations, line breaks and tabs only lay it out
            ' for reading; they are passed through ReplaceAll, and so are double spaces, three
            ' times, before the text serves as the tag list.
            TagList = NewAttributeXMLFragment.Value
            ReplaceAll(TagList, "_", "")
            ReplaceAll(TagList, ControlChars.CrLf, "")
            ReplaceAll(TagList, ControlChars.Cr, "")
            ReplaceAll(TagList, ControlChars.Lf, "")
            ReplaceAll(TagList, ControlChars.Tab, "")
            ReplaceAll(TagList, "  ", " ")
            ReplaceAll(TagList, "  ", " ")
            ReplaceAll(TagList, "  ", " ")
        End If
        ' The tag list, from a wizard or the fallback, goes to CreateNewItem as an Attribute; the
        ' other arguments are fixed.
        Sys.CurChar.CreateNewItem(TraitTypes.Attribute, TagList, "", "", False, False, False)
    End Sub

    ''' <summary>
    ''' Returns the form's own plugin dictionary, so callers see the same dictionary the form uses.
    ''' </summary>
    Public Function GetActiveControlPlugins() As Dictionary(Of String, ActivePluginControl)
        Return ActiveControlPlugins
    End Function
    ''' <summary>
    ''' Sends every plugin whose Instance is a control to the back of the z-order, one after another
    ''' in dictionary order; a plugin with no control instance is skipped.
    ''' </summary>
    Public Sub ResetUnifiedPluginOrder()
        If ActiveControlPlugins IsNot Nothing Then
            For Each PluginControl In ActiveControlPlugins
                Dim Plugin As ActivePluginControl = PluginControl.Value
                Dim PluginControlInstance As IUnifiedViewBox
                Dim PluginAsControl As Control = Plugin.Instance
                If PluginAsControl Is Nothing Then
                    Continue For
                End If
                PluginControlInstance = PluginAsControl
                ' Each SendToBack puts that control behind all its siblings, so the last plugin
                ' handled ends up furthest back.
                PluginAsControl.SendToBack()
            Next
        End If
    End Sub

End Class
