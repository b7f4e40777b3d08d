Imports C1.C1Preview
Imports GCA5Engine
Imports GCA5Engine.modTools
Imports C1.Win.C1Preview
Imports C1.Win.C1Command
Imports C1.Win.C1Input

''' <summary>
''' This is the main interface screen for the user.
''' Contains program controls and settings, and houses the document viewing panel
''' </summary>
''' <remarks></remarks>
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Declarations"
    ' ----------------------------------------------------------------------
    ' - Declarations -------------------------------------------------------
    ' ----------------------------------------------------------------------

    ' Low key interface elements ............................................

    ' Our main program settings .............................................

    ' Storage location for our documents ....................................

    ' Miscellaneous variables ...............................................

    ' Set to True when launching GCA (so we don't access the characters unnecessarily)

    ' Set by looking for specific files in our EXE folder.

    ' Add in our version of the settings handler

    ' Global page settings (just so we don't have to keep changing them...)

    ' The collection of sheets (special folders to store which sheets go into
    ' a given document)

    ' Just in case someone has a setting that causes too much of a problem
    ' this will let us start with NOTHING.

    Private HiddenTextBox As System.Windows.Forms.RichTextBox

    ' Engine objects and interface controls .................................

#End Region

#Region "StartPeople"
    ' ----------------------------------------------------------------------
    ' - StartPeople --------------------------------------------------------
    ' ----------------------------------------------------------------------

    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' ----------------------------------------------------------------------
        ' This code is run when the program first loads
        ' -----------------------------------------------------------------------

        ' 0 --- Do we want a performance tracker???
        Dim PerformLoadWatch As New Stopwatch

        PerformLoadWatch.Start()

        ' 0.5 - Are we in some form of safe mode???

        If My.Computer.Keyboard.ShiftKeyDown AndAlso My.Computer.Keyboard.CtrlKeyDown Then
            ' Holding Ctrl+Shift while the form loads skips ReadProgramSettings and the update
            ' check, leaving the defaults from InitializeProgramSettings.
            SafeMode = True
        End If

        ' 0.75 - Make sure we load a valid culture

        Dim culture As System.Globalization.CultureInfo

        Try
            culture = New System.Globalization.CultureInfo(System.Globalization.CultureInfo.CurrentCulture.Name)
        Catch ex As Exception
            ' Fallback when a culture cannot be built from the current culture's name.
            culture = New System.Globalization.CultureInfo("en-US")
        End Try

        ' A new NumberFormatInfo is culture-independent, so assigning it replaces every number
        ' setting, not just currency. The user's locale no longer applies: 1234.5 always formats
        ' as "1,234.5".
        Dim NumberFormat As New System.Globalization.NumberFormatInfo

        NumberFormat.CurrencyDecimalSeparator = "."
        NumberFormat.CurrencyGroupSeparator = ","
        culture.NumberFormat = NumberFormat

        ' Only this thread's CurrentCulture changes. CurrentUICulture and any other thread keep
        ' the system defaults.
        Threading.Thread.CurrentThread.CurrentCulture = culture

        ' *- Initialize our values -----------------------------------------------------------

        Dim NewInstall As Boolean = False

        Dim CMDInputs As New Collection

        ' Both flags are True through startup. SystemStartup is cleared once the form is shown,
        ' and the busy flag is cleared after the backup prompt.
        TooBusyForLoadingCharacters = True
        SystemStartup = True

        ' *---  1 - Handle any command-line input ------------------------------------------
        If My.Application.CommandLineArgs.Count > 0 Then

            ' "/p" is matched case-insensitively. Every other argument is kept in order and
            ' handled only after the auto-backup prompt.
            For Each strArg As String In My.Application.CommandLineArgs

                Select Case strArg.ToLower()

                    Case "/p"
                        RunPortable = True
                    Case Else
                        CMDInputs.Add(strArg)

                End Select

            Next

        End If

        ' *---  1.5 - Do we have the portable option set??? --------------------------------

        Dim sFolder As String = Application.StartupPath

        ' A trailing backslash is needed so that plain concatenation forms a valid file path.
        If sFolder.EndsWith("\") = False Then sFolder &= "\"

        ' A gca5.prefs file beside the EXE turns on portable mode even without /p.
        If FileExists(sFolder & "gca5.prefs") Then

            RunPortable = True

        End If

        If RunPortable Then

            ' Modify this to include Portable Mode so we know what's going on!
            Me.Text = "GURPS Character Assistant (Portable Mode)"

        End If

        ' *- 2 - Let the splash screen close automatically. No need for it anymore -----------------

        frmSplash.CloseForm()


        ' *- 3 - Prepare GCA Engine  ---------------------------------------------------------------

        Dim localAPPDATA As String

        localAPPDATA = Application.UserAppDataPath

        ' UserAppDataPath ends in a per-version folder. Cutting at the last backslash drops it, so
        ' "...\Roaming\Co\App\<version>" becomes "...\Roaming\Co\App\".
        Dim InStrRevToFind As Integer = InStrRev(localAPPDATA, "\")
        If InStrRevToFind > 0 Then
            localAPPDATA = Mid(localAPPDATA, 1, InStrRevToFind)
        End If
        ' Reached with no trailing backslash only when the path had no backslash at all.
        If localAPPDATA.EndsWith("\") = False Then
            localAPPDATA &= "\"
        End If

        EngineConfig = GCA5Engine.modConstants.EngineConfig

        ' Set up all of the event handlers so our program knows WHEN to run

        AddHandler EngineConfig.LogMessage, AddressOf LogPrint
        ' These handlers are attached before GCASystem is constructed with EngineConfig, so log
        ' and progress events raised during construction reach this form.
        AddHandler EngineConfig.ProgressNextStep, AddressOf WorkingNextStep
        AddHandler EngineConfig.ProgressStart, AddressOf WorkingStart
        AddHandler EngineConfig.ProgressEnd, AddressOf WorkingEnd

        If RunPortable Then

            localAPPDATA = Application.StartupPath

        End If

        Sys = New GCASystem(Application.StartupPath, localAPPDATA, EngineConfig, RunPortable)

        Dim bUpdatesInstalled As Boolean = False

        ' *- 4 - Did I leave any leftover updating files --------------------------------------------

        ' Initialize the program preferences
        InitializeProgramSettings()  ' SHOULD happen AFTER the engine initializes the data folder names!

        If SafeMode = True Then
        Else
            ' Read from INI/Preferences file or whatever and
            ' Set up all of the user's settings for the enviro (colors, font, etc...)
            ReadProgramSettings()

        End If

        ' The engine keeps its own format unless the user enabled custom formatting.
        If UIConfig.FormatDollarCosts Then GCA5Engine.modConstants.MoneyFormat = UIConfig.DollarCostFormat
        If UIConfig.FormatWeights Then GCA5Engine.modConstants.WeightFormat = UIConfig.WeightFormat

        ' *- 5 - Must we create/find any new data??? ------------------------------------------------
        If FolderExists(EngineConfig.BaseMyDocsFolder) = False Then
            ' A missing My Documents folder skips both update cleanup and the update check. It
            ' also widens the info panel at the end of startup.
            NewInstall = True
        Else
            ' Look for any intermediate setup files

            Dim NewFile = EngineConfig.BaseAppDataFolder & "_new_gca5updates.xml"

            ' The update marker does three things. It skips the update check, and later it
            ' suppresses both the auto-backup restore prompt and the backup deletion.
            If FileExists(NewFile) Then

                ' User installed an update (new or old), but has never run it
                bUpdatesInstalled = True

                ' Clean-up any updater files.
                CleanUpUpdaterFiles()

            Else

                ' Check for new updates
                If SafeMode = True Then
                Else

                    UpdaterNEW_CheckForUpdate(False)

                End If

            End If

        End If

        ' *- 5.5 - Bind any processes to the general program (i.e. file not found) ------------------

        EngineConfig.Sys = Sys

        ' EngineConfig.Sys is set above, before these handlers, and both happen before
        ' InitSecondaryData can raise these events.
        AddHandler Sys.LibraryFileNotFound, AddressOf Library_FileNotFound
        AddHandler Sys.BookFileNotFound, AddressOf Library_BookNotFound

        AddHandler Sys.LibraryRequested, AddressOf LibraryRequested
        AddHandler Sys.MismatchedLibrary, AddressOf Library_MismatchedLibrary

        AddHandler Sys.CharactersPending, AddressOf HandlePendingCharacters
        AddHandler Sys.CharactersLoaded, AddressOf CharactersLoaded

        Dim MyAppDom = AppDomain.CurrentDomain

        ' This logs the exception but cannot stop the process from terminating.
        AddHandler MyAppDom.UnhandledException, AddressOf MyHandler

        ' *- 6 - Set up any loggers and event logs for GCA
        DebugRunInit()
        InitializeLogging(False)
        NotifyTargetAdd(Me)

        ' *- 7 - Set up the logging feature ---------------------------------------------------------
        LogClear()
        statusCaption.Text = ""
        LogPrint(modFuncs.VeryLongFormName(), Priority.Medium)

        ' Are we running 32- or 64-bit???
        ' WARNING: This will FAIL on older versions of Windows!
        Try

            If System.Environment.Is64BitProcess Then
                LogPrint("64-bit.")
            Else
                LogPrint("32-bit.")
            End If
        Catch ex As Exception

        End Try

        ' This is where we load the custom control that builds/views UI Sheets!

        Try
            ' Creation may throw. SheetViewPane then stays Nothing and the label below takes its
            ' place.
            SheetViewPane = New MiserPreviewPane()

        Catch ex As Exception

            LogPrint("Creating MiserPreviewPanel: " & Err.Number & ": " & ex.Message & vbNewLine & "Stack Trace: " & vbNewLine & ex.StackTrace)

            frmMessage.Message = "Error message: " & ex.Message & vbNewLine & "Details:" & vbNewLine & ex.StackTrace
            frmMessage.Caption = "Error! An Exception was encountered when trying to create the preview panel for Sheet View. GCA may not operate correctly."
            frmMessage.Font = DisplayConfig.DisplayFont

            frmMessage.ShowDialog(Me)
            frmMessage.Close()

        End Try

        ' The pane is built in code, so its parent, document, thumbnail link and event handlers
        ' must all be wired here.
        If SheetViewPane IsNot Nothing Then

            splitPreview.Panel2.Controls.Add(SheetViewPane)
            C1PreviewThumbnailView1.PreviewPane = SheetViewPane
            SheetViewPane.AllowDrop = True
            SheetViewPane.Dock = DockStyle.Fill
            SheetViewPane.Document = C1PrintDocument1
            SheetViewPane.HideMargins = HideMarginsFlags.None
            SheetViewPane.Location = New System.Drawing.Point(0, 0)
            SheetViewPane.Name = "MyPreviewPane"
            SheetViewPane.ShowRulers = ShowRulersFlags.None
            SheetViewPane.Size = New System.Drawing.Size(417, 348)
            SheetViewPane.TabIndex = 1
            AddHandler SheetViewPane.ItemsSelected, AddressOf ClassicTraitsListItemsSelected
            AddHandler SheetViewPane.Resize, AddressOf MiserPreviewPane1_Resize
            AddHandler SheetViewPane.DragDrop, AddressOf MiserPreviewPane1_DragDrop
            AddHandler SheetViewPane.DragEnter, AddressOf MiserPreviewPane1_DragEnter
            AddHandler SheetViewPane.DragOver, AddressOf MiserPreviewPane1_DragOver
            AddHandler SheetViewPane.ZoomChanged, AddressOf MiserPreviewPane1_ZoomChanged
            AddHandler SheetViewPane.EditingEnded, AddressOf MiserPreviewPane1_EditingEnded
            AddHandler SheetViewPane.EditingStarted, AddressOf MiserPreviewPane1_EditingStarted
            SheetViewPane.Show()

        Else

            ' The label fills the panel where the pane would have gone.
            lblProblems.Text = "There was a problem loading the print/preview control used for this pane. Double click this text to try reloading it now."
            lblProblems.BackColor = Color.MistyRose
            lblProblems.Dock = DockStyle.Fill
            lblProblems.Visible = True
            lblProblems.Enabled = True

        End If

        ' *- 7.5 - Open and initialize all of my electronic notebooks
        InitMyBoxes()
        ' The form stays hidden while the interface is built and is shown again after CreateUI.
        Me.Hide()

        Me.AllowDrop = True

        ' Remove all UI's

        tabUserView.ShowTabs = False

        ' The StatusStrip displays the points as well, so let's move the bar!

        HidePointsBar()

        statusText.Text = My.Resources.ShortCopyrightMessage

        ' 9 --- MRUs are taken care of when the program starts,
        ' because if a file is opened from an instance of GCA (or an update),
        ' that file needs to be added to the top.

        UpdateMRUList()

        ' *- 10 - Set up default page settings (in case we need them) ------------------------------

        InitViewInfoTemplates()

        ' ActivePageSettings is not created in this method, so it must already exist here. These
        ' lines set half-inch portrait margins.
        ActivePageSettings.TopMargin = "0.5in"
        ActivePageSettings.BottomMargin = "0.5in"
        ActivePageSettings.LeftMargin = "0.5in"
        ActivePageSettings.RightMargin = "0.5in"
        ActivePageSettings.Landscape = False

        ' *- 11 - Initialize all of the folder variables to something usable ----------------------------------
        ' That way, we KNOW we won't have a bad path

        MyDocsFolder = ReturnFileNameWithExpandedMyDocsPath(EngineConfig.BaseMyDocsFolder)
        MyCharsFolder = ReturnFileNameWithExpandedMyDocsPath(EngineConfig.UserCharacterBin)
        MyExportFolder = EngineConfig.BaseMyDocsFolder

        ' *- 12 - Set us into our Universal Tablet UI mode, if desired.

        DisplayConfig.InTabletMode = False

        ' ForceTabletMode always wins. Auto-detection runs only when it is allowed and not forced.
        DisplayConfig.InTabletMode = UIConfig.ForceTabletMode

        If UIConfig.AllowAutoTabletMode Then
            If UIConfig.ForceTabletMode = False Then
                Try
                    ' A missing value returns Nothing, and tablet mode stays off. Any registry
                    ' error is ignored for the same result.
                    Dim TabletCheck = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\Microsoft\Windows\CurrentVersion\ImmersiveShell", "TabletMode", Nothing)

                    If TabletCheck Is Nothing = False Then
                        ' A value of 1 means Windows reports tablet mode on.
                        If TabletCheck = 1 Then
                            ' We ARE in tablet mode!
                            DisplayConfig.InTabletMode = True

                        End If
                    End If

                Catch ex As Exception

                End Try
            End If
        End If

        ' Exact matches only: 10 gives Larger, 12 gives Largest, and anything else gives Normal,
        ' including the 0 default when nothing is stored.
        Dim ZoomVal As Single = MyUserSettings.SingleValue("DisplayConfig", "DisplayFontSize", 0.0F)

        Select Case ZoomVal
            Case 10
                ZoomFormLarger()
            Case 12
                ZoomFormLargest()
            Case Else
                ZoomFormNormal()
        End Select


        ' Set the window settings we were using. If they're not set, we'll get zeros...

        If WindowsConfig.MainSize.Width > 0 Then
            ' Zeros mean nothing was saved. Location is applied only together with a valid size.
            If WindowsConfig.MainSize.Height > 0 Then
                Me.Location = WindowsConfig.MainLocation
                Me.Size = WindowsConfig.MainSize
            End If
        End If

        ' If this is minimized or maximized, we want to see that too.

        WindowState = WindowsConfig.MainState

        ' *- 14 - Let the program run. --------------------------------------------------------

        ArrangeInfoPanes()

        ' Seeds the VB random-number generator from the system timer.
        Randomize()

        ' OSFullName can throw on some systems, so only the log text differs.
        Try

            LogPrint("OS is " & My.Computer.Info.OSFullName)

        Catch ex As Exception

            LogPrint("OS is a mystery! I tried to check what OS is running, but Windows said 'Nuh-uh,' so I don't know.")

        End Try

        If DisplayConfig.InTabletMode Then

            LogPrint("In Tablet Mode", Priority.High)

        End If

        LogPrint("Today is " & Format(Today, "Long Date"))

        LogPrint("")

        LogPrint("Program Folder = " & EngineConfig.BaseProgramFolder)
        LogPrint("System Data Folder = " & EngineConfig.BaseSystemDataFolder)
        If EngineConfig.FolderAltHome <> "" Then LogPrint("Alternate Home Folder = " & EngineConfig.FolderAltHome)
        LogPrint("App Data Folder = " & EngineConfig.BaseAppDataFolder)
        LogPrint("My Documents Folder = " & EngineConfig.BaseMyDocsFolder)

        LogPrint("")

        LogPrint("User Plugin Bin = " & EngineConfig.UserPluginBin)
        LogPrint("User Library Bin = " & EngineConfig.UserLibraryBin)
        LogPrint("User Book Bin = " & EngineConfig.UserBookBin)
        LogPrint("User Character Bin = " & EngineConfig.UserCharacterBin)
        LogPrint("User Image Bin = " & EngineConfig.UserImageBin)
        LogPrint("User PDF Bin = " & EngineConfig.UserPDFBin)
        LogPrint("Default Library = " & EngineConfig.DefaultLibrary)

        LogPrint("")

        ' The folders must exist before InitSecondaryData reads or creates its files.
        Loading_CreateDefaultFolders()

        ' Initialize all of our XML files and folders...
        Sys.InitSecondaryData()

        ' Delete any pre-existing plugins, now that they've been-change over...
        Try
            ' Every top-level DLL in the compiled plugins folder is deleted on each start, before
            ' InitPlugins runs. One failure stops the loop, so the remaining files stay.
            For Each strFile As String In My.Computer.FileSystem.GetFiles(EngineConfig.CompiledPluginsFolder, FileIO.SearchOption.SearchTopLevelOnly, "*.dll")
                My.Computer.FileSystem.DeleteFile(strFile, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
            Next
        Catch ex As Exception
            Notify("CleanUpOldPlugins: " & Err.Number & ": " & ex.Message & vbNewLine & "Stack Trace: " & vbNewLine & ex.StackTrace)
        End Try

        InitPlugins()

        InitSheetProfiles()

        PrinterSheets = New PrintSheetManager

        ControlSheets = New PrintSheetManager

        ActivatePluginControls()

        ArrangeToolstrips()

        UpdateToolStrips()

        ' Add all of our "switch modes" toolbar buttons in...
        UpdateLibraryList()

        LockUI()

        CreateUI()

        ' Update the sorting of the Title List
        UpdateDisplayOrder()

        ' set properties of the controls
        tabTraits.Alignment = CType(DisplayConfig.TraitTabsAlignment, TabAlignment)
        tabTraits.SelectedIndex = DisplayConfig.CurrentClassicViewTraitTab
        tabTraits.VisualStyle = VisualStyle.Office2007Black
        tabTraits.MultiLine = UIConfig.AllowMultiRowTraitTabs

        tabUserView.SelectedIndex = DisplayConfig.UserDisplayMode

        Me.Show()

        SystemStartup = False

        ArrangeSplitters()

        Me.Refresh()

        ' If the user just updated, don't trigger a backup, because what was loaded was an incomplete import
        If bUpdatesInstalled = False Then

            ' Look for Auto-Backup files.

            Dim AutoFiles = GetAllTempFiles(EngineConfig.AutoBackupFolder, "*.gca5")

            If AutoFiles.Count > 0 Then

                ' Then get a list of those file names

                Dim AutoFileNames = GetTempCharNamesFromXMLFiles(AutoFiles)

                ' The resource text must contain %list%, or no names are shown.
                Dim strRestoreMessage = My.Resources.LoadTempFiles

                Dim strNameList As String = ""

                ' Each name is quoted and placed on its own line, e.g. 'Ann' then 'Bob', and the
                ' list replaces %list% in the message.
                For Each strRTF As String In AutoFileNames

                    If strNameList = "" Then
                        strNameList = "'" & strRTF & "'"
                    Else
                        strNameList = strNameList & vbNewLine & "'" & strRTF & "'"
                    End If

                Next

                ' Then build a list of those names and use it to pass to
                ' the selection tool.

                ReplaceAll(strRestoreMessage, "%list%", strNameList)

                ' A Yes/No box, so only those two results can come back.
                Select Case MsgBox(strRestoreMessage, vbYesNo + vbCritical + vbQuestion, "Restore from Auto-Backups?")

                    Case vbYes
                        ' Cleared here because this path exits before the normal reset further
                        ' down.
                        TooBusyForLoadingCharacters = False
                        LoadCharacterFilesNEW(AutoFiles, True, False)
                        ' Leaving here skips the rest of startup: command-line files, pending
                        ' characters, StartupMode, the floater window and the safe-mode log lines.
                        ' The auto-backup files are also not deleted on this path.
                        Exit Sub

                    Case vbNo

                        ' This is the last point we can do the deletion, 
                        ' because if Cancel was hit, we should still be storing the
                        ' auto-backups.

                End Select

            End If

            Try
                ' Reached when the user answers No or when no backups were found. This search
                ' includes subfolders, and an exception stops the remaining deletions.
                For Each strTempFile As String In My.Computer.FileSystem.GetFiles(EngineConfig.AutoBackupFolder, FileIO.SearchOption.SearchAllSubDirectories, "*.gca5")
                    My.Computer.FileSystem.DeleteFile(strTempFile)
                Next
            Catch ex As Exception
                Notify("CleanUpTempFiles: " & Err.Number & ": " & ex.Message & vbNewLine & "Stack Trace: " & vbNewLine & ex.StackTrace)
            End Try

        End If

        ' Items are handled while TooBusyForLoadingCharacters is still True. Pending characters
        ' are processed right after it is cleared.
        If CMDInputs.Count > 0 Then

            For Each itm As String In CMDInputs

                HandleCommandLineItem(itm)

            Next

        End If

        TooBusyForLoadingCharacters = False

        ' Pending characters take precedence over StartupMode. Modes other than NewChar and
        ' Previous do nothing here.
        If Sys.HasPendingCharacters() Then

            HandlePendingCharacters()

        Else
            Select Case UIConfig.StartupMode

                Case StartupModes.NewChar

                    CharacterNew(False)

                Case StartupModes.Previous

                    LoadSessionValues()


            End Select

        End If

        ' At the end, create a new floater window for notifications.

        floater = New frmFloater
        ' With an owner, the floater minimizes with this form and stays above it. Show then
        ' Visible=False creates its window but keeps it hidden until needed.
        floater.Owner = Me
        floater.Show()
        floater.Visible = False

        ' If we're in safe-mode, that means we're not using PREFS, so we need to
        ' indicate it at startup
        If SafeMode = True Then
            ' Written to both the main log and the info log, so it is visible wherever the user
            ' looks.
            LogPrint(" ")
            LogPrint("Safe Mode. Your preferences were not loaded.", Priority.Informational)
            InfoLogPrint(" ", Priority.Informational)
            InfoLogPrint("Safe Mode. Your preferences were not loaded.", Priority.Informational)
            InfoLogPrint(" ", Priority.Informational)

        End If

        ' Setup the initial message in InfoLog
        InfoLogPrint("Clicking on traits displays information about them here.")

        PerformLoadWatch.Stop()

        If SafeMode Or NewInstall Then

            If splitUIandViewInfo.Panel2.Width < 150 Then

                ' Lowering SplitterDistance widens Panel2 by 150. For example, a 100-pixel panel
                ' becomes about 250 if the container allows it.
                splitUIandViewInfo.SplitterDistance -= 150

            End If

        End If

    End Sub

#End Region

End Class
