Imports C1.C1Zip
Imports System.Net
Imports System.Threading
Imports System.IO

''' <summary>
''' Main window of the package updater. It loads the instructions file named on the command line. It
''' compares package manifests from a web or local source with the files under the install, MyDocs
''' and ProgramData targets, and shows update and optional-install blocks. On OK it stages files
''' under WorkingFolder\install\ and applies them through two instruction queues: one runs
''' in-process, the other is written to copybot.txt for an elevated helper. Work builds the
''' comparison and the UI; DoUpdating applies the choices and then calls Work again to refresh.
''' </summary>
Public Class frmMain

#Region " Form Data "

    ''' <summary>
    ''' Path tokens used in manifest LocalFile and FolderList entries. Code replaces each token
    ''' together with its following backslash by the matching Instructions.Target*Folder, so those
    ''' folder values supply their own trailing separator; e.g. "[Install Folder]\bin\a.dll" with a
    ''' target of "C:\App\" becomes "C:\App\bin\a.dll".
    ''' </summary>
    Const MyDocsFolderTarget As String = "[MyDocs Folder]"
    Const InstallFolderTarget As String = "[Install Folder]"
    Const ProgramDataFolderTarget As String = "[ProgramData Folder]"

    ''' <summary>
    ''' A single double-quote character, used to wrap file paths in process arguments so a path
    ''' containing spaces stays one argument.
    ''' </summary>
    Const vbQuote As String = """"

    ''' <summary>
    ''' Preferences file kept in AppDataFolder. Main reads it when present and FormClosing writes it
    ''' back; it carries MySettings, including stored credentials and the login dialog options.
    ''' </summary>
    Const PrefsFileName As String = "updatersettings.prefs"

    ''' <summary>
    ''' True while a package block is being built. Both check-changed handlers return at once while
    ''' it is set, so checkbox assignments made during construction don't change catalog flags.
    ''' </summary>
    Private Loading As Boolean = False

    ''' <summary>
    ''' Set after the first manifest load in Work. Later Work passes, such as the one at the end of
    ''' DoUpdating, keep MyCatalog and only reset its comparison data instead of loading the
    ''' manifests again.
    ''' </summary>
    Private ManifestsDownloaded As Boolean = False
    ''' <summary>
    ''' Holds the block most recently built by the build methods; each block's events are wired with
    ''' AddHandler at creation.
    ''' </summary>
    Private WithEvents NewPackageBlock As PackageBlock


    ''' <summary>
    ''' Buffer of log lines not yet written. LogLine appends here and WriteAllLogLines drains it
    ''' into the log file, so lines logged before InitLogging opens the file are kept and written
    ''' then.
    ''' </summary>
    Public LogLines As New Collection
    Public LogFile As String = ""
    Private MyLogStream As StreamWriter

    ''' <summary>
    ''' Stack of waiting-panel texts: WaitingStart pushes one, WaitingEnd pops back to the previous
    ''' one, and WaitingClear empties it.
    ''' </summary>
    Private WaitingMessages As New Collection

    ''' <summary>
    ''' Set by the /s argument. In this mode Main shuts down when nothing needs updating, and
    ''' RunNewUpdater passes /s on to the relaunched updater.
    ''' </summary>
    Private StartupMode As Boolean = False

    ''' <summary>
    ''' File version of Instructions.Caller, read at the start of each Work pass; 0.0 when it can't
    ''' be read. Packages whose RequiredVersion is newer than this become message-only.
    ''' </summary>
    Private MyCallerVersion As Version

    ''' <summary>
    ''' Set by the /2 argument that RunNewUpdater passes to the relaunched copy. It keeps
    ''' CheckForUpdaterUpdates from starting yet another copy and sends logging to
    ''' packageupdater2.log.
    ''' </summary>
    Private AlreadyInSecondUpdater As Boolean = False

    ''' <summary>
    ''' Program Files path, cut before any "(x86" text in Main. It is used as a StartsWith prefix to
    ''' decide whether the target folders need elevated copying.
    ''' </summary>
    Public ProgramFilesFolderBegins As String = ""

    ''' <summary>
    ''' Set in Main when the install target, or respectively the ProgramData target, starts with
    ''' ProgramFilesFolderBegins. Work then marks packages with files for that folder as
    ''' RequiresCopyBot, except setup packages.
    ''' </summary>
    Public MayNeedCopyBotForInstallFolder As Boolean = False
    Public MayNeedCopyBotForProgramData As Boolean = False

    ''' <summary>
    ''' DoUpdating fills this from the update checkboxes before applying changes. The Work pass it
    ''' then runs reads it, so the user's choices survive the UI rebuild; afterwards it is set back
    ''' to Nothing, which means no saved choices.
    ''' </summary>
    Private CheckBoxStatus As Collection 'key = collectionkey (manifest), value = boolean

    ''' <summary>
    ''' Folder paths set in Main, each ending with a backslash. WorkingFolder is AppDataFolder
    ''' unless the command line supplied a folder, TempWebDownloadFolder is
    ''' WorkingFolder\downloads\, and TempStorageHome is set by DoUpdating to
    ''' WorkingFolder\install\.
    ''' </summary>
    Public AppDataFolder As String = ""
    Public ProgramFolder As String = ""
    Public MyDocsFolder As String = ""
    Public TempWebDownloadFolder As String = ""
    Public WorkingFolder As String = ""
    Public TempStorageHome As String = ""
    ''' <summary>
    ''' Snapshot of the files found under the three target folders. Work rebuilds it through
    ''' CreateTree, and WorkFindPackagesToUpdate matches catalog actions against it.
    ''' </summary>
    Public MyInstalledData As New TreeFarm
    ''' <summary>
    ''' Packages offered by the update source, keyed by CollectionKey, with per-package
    ''' WillBeInstalled, WillBeUpdated and comparison data.
    ''' </summary>
    Public MyCatalog As New Catalog
    ''' <summary>
    ''' Packages recorded as installed, read from the manifest.xml files under
    ''' TargetProgramDataFolder\installedpackages\ and rewritten by UpdateInstalledPackages after an
    ''' update.
    ''' </summary>
    Public MyInstalledPackages As New Catalog
    Public InstructionsFile As String = ""
    ''' <summary>
    ''' Settings from the instructions file: the caller to relaunch, the source folder or URL, the
    ''' three target folders and the font size.
    ''' </summary>
    Public Instructions As New PackageUpdaterInstructions
    ''' <summary>
    ''' Queues of instruction lines ([FOLDER], [COPY], [DEL], [RMDIR]) built while preparing an
    ''' update. The CopyBot list is written to copybot.txt and run by the elevated helper; the other
    ''' list is run in-process by ProcessCopyBotInstructions. Each package's lines go to one list,
    ''' chosen by its RequiresCopyBot flag.
    ''' </summary>
    Public CopyBotInstructions As New Collection
    Public NonCopyBotInstructions As New Collection
    Public MySettings As New PackageUpdaterSettings

#End Region

#Region " Form Events "

    Private Sub frmMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Saves the preferences, flushes and closes the log, then deletes the staging, download
        ' and copybot files.
        MySettings.FileSave(AppDataFolder & PrefsFileName, False)
        CloseLogging()
        CleanUpTempFiles()
    End Sub

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The whole start-up sequence, including the first Work pass, runs from the Load event.
        Main()
    End Sub

    Private Sub btnOkay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOkay.Click
        ClickedOK()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ClickedCancel()
    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        ClickedExit()
    End Sub

#End Region

#Region " Form Handlers "

    ''' <summary>
    ''' Shows the text through modPublic.Notify and also records it in the log buffer, so every
    ''' message the user sees is also written to the log file.
    ''' </summary>
    Public Sub Notify(ByVal LogText As String, Optional ByVal Priority As Priority = Priority.None, Optional ByVal WithLineFeed As Boolean = True)
        modPublic.Notify(LogText, Priority, WithLineFeed)
        LogLine(LogText)
    End Sub

    ''' <summary>
    ''' Raised when an update checkbox changes. It stores the choice as WillBeUpdated and rewrites
    ''' this block's status. It then refreshes the optional panel, whose "Will be updated" and
    ''' "Won't be updated" texts read WillBeUpdated.
    ''' </summary>
    Private Sub PackageBlockCheckChanged(ByVal sender As PackageBlock, ByVal IsChecked As Boolean)
        If sender Is Nothing Then Exit Sub
        If Loading Then Exit Sub
        ' Tag holds the UpdateManifest assigned in WorkBuildUpdateBlock.
        Dim curMan As UpdateManifest = sender.Tag
        MyCatalog.WillBeUpdated(curMan.CollectionKey) = IsChecked

        WorkBlockSetUpdateCheckmark(sender, curMan.CollectionKey, IsChecked)

        OptionalPackagesUpdateStatuses()
    End Sub

    ''' <summary>
    ''' Shows a dialog for the package in the block's Tag: a setup note, download problems, the
    ''' files flagged UpdateThisItem, and the obsolete installed files that will be removed.
    ''' </summary>
    Private Sub PackageBlockDetailsClicked(ByVal sender As PackageBlock)
        Dim curMan As UpdateManifest = sender.Tag

        Dim NewForm As frmMessage
        Dim msg As String = ""
        Dim actn As ActionItem
        Dim filename As String
        If curMan.UseSetup Then
            msg &= "Note: This package uses a setup program to install the update." & vbCrLf & vbCrLf
        End If
        If curMan.DownloadFilesError Then
            msg &= "One or more files were not available, or were the wrong files." & vbCrLf
            ' Single-zip and setup packages download one archive, so only that archive name is
            ' reported. Multi-zip packages list each action that the copy steps flagged
            ' FileNotFound or HashError.
            If curMan.SingleZip OrElse curMan.UseSetup Then
                msg &= "    File: " & curMan.ZipFile & vbCrLf
            Else
                For Each actn In curMan.ActionList
                    If actn.FileNotFound Then msg &= "    Not found: " & actn.LocalFile & vbCrLf
                    If actn.HashError Then msg &= "   Wrong file: " & actn.LocalFile & vbCrLf
                Next
            End If
            msg &= vbCrLf
        End If
        msg &= "Files to update:" & vbCrLf
        For Each actn In curMan.ActionList
            If actn.UpdateThisItem Then
                msg &= "    " & actn.LocalFile & vbCrLf
            End If
        Next

        ' The obsolete list is filled by GetInstalledPackageFilesThatDoNotMatchNewManifest and
        ' trimmed by PrecheckObsoleteFilesAgainstOtherPackages.
        If MyCatalog.Comparison(curMan.CollectionKey).InstalledFilesNoLongerInManifest.Count > 0 Then
            msg &= "Obsolete files to remove:" & vbCrLf
            For Each filename In MyCatalog.Comparison(curMan.CollectionKey).InstalledFilesNoLongerInManifest
                msg &= "    " & filename & vbCrLf
            Next
        End If

        NewForm = New frmMessage
        NewForm.Text = "Update Information"
        NewForm.Caption = "More information about the updates available for the '" & curMan.Name & "' package."
        NewForm.Message = msg
        NewForm.ConfirmOK = False
        NewForm.ShowDialog()
    End Sub

    ''' <summary>
    ''' Raised when an optional package's install checkbox changes. It stores the choice as
    ''' WillBeInstalled and refreshes this block's label. It then refreshes the update panel, where
    ''' an installed optional package that has been unchecked shows as marked for removal.
    ''' </summary>
    Private Sub OptionalPackageBlockCheckChanged(ByVal sender As PackageBlock, ByVal IsChecked As Boolean)
        If sender Is Nothing Then Exit Sub
        If Loading Then Exit Sub
        Dim curMan As UpdateManifest = sender.Tag
        MyCatalog.WillBeInstalled(curMan.CollectionKey) = IsChecked

        OptionalPackageBlockSetInstallCheckmark(sender, curMan, IsChecked)
        WorkBlockPackagesUpdateStatuses()
    End Sub

#End Region

#Region " Display Code "

    Private Sub RefreshForm()

    End Sub

#End Region

#Region " Finding Data "

    ''' <summary>
    ''' Adds a named FileTree for one target folder to MyInstalledData. Top-level files are added
    ''' directly and each subfolder is walked by PushFolder. The progress maximum grows by the
    ''' number of top-level files so that the per-file ProgressAdd calls fit; files in subfolders
    ''' add no progress.
    ''' </summary>
    Private Sub CreateTree(ByVal TreeName As String, ByVal StartingPath As String)
        Dim curFile As String
        Dim curFolder As String
        Dim basefolder As String = ""
        Dim foldername As String = ""
        Dim foldernamepoint As Integer
        Dim curTree As FileTree = MyInstalledData.NewTree(TreeName)

        ' The trailing backslash is removed so InStrRev finds the separator before the last folder
        ' name, e.g. "C:\App\" becomes "C:\App".
        If StartingPath.EndsWith("\") Then StartingPath = Mid(StartingPath, 1, Len(StartingPath) - 1)
        basefolder = StartingPath
        foldernamepoint = InStrRev(basefolder, "\")
        If foldernamepoint > 0 Then
            foldername = Mid(basefolder, foldernamepoint + 1)
        Else
            foldername = basefolder
        End If

        progressBar.Maximum = progressBar.Maximum + My.Computer.FileSystem.GetFiles(basefolder).Count
        progressBar.Refresh()
        For Each curFile In My.Computer.FileSystem.GetFiles(basefolder)
            curTree.AddFile(curFile)
            ProgressAdd(1)
        Next

        For Each curFolder In My.Computer.FileSystem.GetDirectories(basefolder)
            PushFolder(curTree, curFolder)
        Next
    End Sub

    ''' <summary>
    ''' Adds path as a child folder node of curF, named by its last segment, adds its files, and
    ''' recurses into each subdirectory, so the FileTree mirrors the directory structure at any
    ''' depth.
    ''' </summary>
    Private Sub PushFolder(ByVal curF As FileTree, ByVal path As String)
        Dim foldername As String
        Dim foldernamepoint As Integer
        Dim tempF As FileTree
        Dim curFile As String
        Dim curFolder As String
        foldernamepoint = InStrRev(path, IO.Path.DirectorySeparatorChar)
        If foldernamepoint > 0 Then
            foldername = Mid(path, foldernamepoint + 1)
        Else
            foldername = path
        End If
        tempF = curF.AddFolder(foldername)
        For Each curFile In My.Computer.FileSystem.GetFiles(path)
            tempF.AddFile(curFile)
        Next
        For Each curFolder In My.Computer.FileSystem.GetDirectories(path)
            PushFolder(tempF, curFolder)
        Next
    End Sub

    ''' <summary>
    ''' Picks the manifest source: a SourceProjectFolder starting with "http" is read over the web,
    ''' anything else as a local folder. An empty value leaves MyCatalog empty.
    ''' </summary>
    Private Sub GetProjectManifests()
        If Instructions.SourceProjectFolder = "" Then Exit Sub
        If Instructions.SourceProjectFolder.StartsWith("http") Then
            WebManifests()
        Else
            LocalManifests()
        End If
    End Sub

    ''' <summary>
    ''' Loads one manifest file into MyCatalog. A missing file, a failed load or a False from
    ''' AddManifest is skipped silently, so one bad package doesn't stop the others.
    ''' </summary>
    Private Sub LoadCatalogManifest(ByVal filename As String)
        If Not My.Computer.FileSystem.FileExists(filename) Then Exit Sub
        Dim newMan As New UpdateManifest
        If Not newMan.FileLoad(filename) Then Exit Sub
        If Not MyCatalog.AddManifest(newMan) Then Exit Sub
    End Sub

    ''' <summary>
    ''' Each direct subfolder of the source folder is treated as one package and is expected to
    ''' contain manifest.xml.
    ''' </summary>
    Private Sub LocalManifests()
        Dim curFile As String
        Dim basefolder As String = ""
        Dim fullpath As String = ""
        basefolder = Instructions.SourceProjectFolder
        For Each curFile In My.Computer.FileSystem.GetDirectories(basefolder)
            fullpath = curFile & "\manifest.xml"
            LoadCatalogManifest(fullpath)
        Next
    End Sub

    ''' <summary>
    ''' Fills MyInstalledPackages from installedpackages\&lt;folder&gt;\manifest.xml under the
    ''' ProgramData target. When that folder is missing it is created and the list stays empty.
    ''' Subfolders without a loadable manifest are skipped.
    ''' </summary>
    Private Sub GetInstalledPackages()
        Dim FullPath As String = ""
        Dim MyBaseFolder As String = ""
        Dim baseFileListing As String
        Dim packagemanifest As UpdateManifest

        ' TargetProgramDataFolder is joined here without adding a separator, so its value supplies
        ' the trailing backslash.
        MyBaseFolder = Instructions.TargetProgramDataFolder & "installedpackages\"
        If Not My.Computer.FileSystem.DirectoryExists(MyBaseFolder) Then
            My.Computer.FileSystem.CreateDirectory(MyBaseFolder)
            Exit Sub
        End If
        For Each baseFileListing In My.Computer.FileSystem.GetDirectories(MyBaseFolder)
            FullPath = baseFileListing & "\manifest.xml"
            If My.Computer.FileSystem.FileExists(FullPath) Then
                packagemanifest = New UpdateManifest
                If packagemanifest.FileLoad(FullPath) Then
                    'Loading Manifest.
                    If Not MyInstalledPackages.AddManifest(packagemanifest) Then
                        'Didn't load manifest.
                    End If
                Else
                    'Not a real manifest. Just skipping.
                End If
            Else
                'No manifest in this folder. Skipping.
            End If
        Next
    End Sub

    ''' <summary>
    ''' Downloads folders.php under the source URL, reads every line containing "=&gt;" as a package
    ''' folder name, downloads each folder's manifest.xml into TempWebDownloadFolder, and loads the
    ''' ones that arrived. The bar's maximum is 110. Three steps of 2 bring it to 6, the loop adds
    ''' up to 100 by percentage, and a last step of 2 ends at 108.
    ''' </summary>
    Private Sub WebManifests()
        Dim TargetPosition As Integer
        Dim ManifestList As String = ""
        Dim ManifestListArray() As String
        Dim TempLine As String
        Dim myWebClient As WebClient
        Dim targetfile, targetweb As String
        Dim manifestfilenames As Collection
        Dim allfiles As Collection
        Dim MyU As Uri

        WaitingStart("Downloading information about updates....")
        ProgressStart(110, "Getting the catalog from the update site....")

        ' If the downloads folder can't be created, manifests are saved into WorkingFolder
        ' instead.
        Try
            My.Computer.FileSystem.CreateDirectory(TempWebDownloadFolder)
        Catch ex As Exception
            Notify("Couldn't create temporary download folder.")
            TempWebDownloadFolder = WorkingFolder
        End Try

        myWebClient = New WebClient

        targetweb = Instructions.SourceProjectFolder
        If Not targetweb.EndsWith("/") Then targetweb &= "/"
        targetweb &= "folders.php"

        myWebClient = New System.Net.WebClient
        ' A fixed browser-style user-agent header is sent with the requests from this client.
        myWebClient.Headers.Add("user-agent", "Mozilla/4.0 (compatible; MSIE 6.0; Windows NT 5.2; .NET CLR 1.0.3705;)")
        MyU = New Uri(targetweb)

        Notify("Downloading package manifests.")
        ProgressAdd(2)
        Try
            ManifestList = myWebClient.DownloadString(MyU)
        Catch ex As Exception
            ' If the list can't be downloaded, the catalog stays empty and the method returns. The
            ' waiting message pushed above stays on the stack until Work calls WaitingClear.
            Notify("Not found.")
            ProgressEnd()
            Exit Sub
        End Try
        ProgressAdd(2)
        ' Line endings are normalized to LF so that CRLF, CR and LF responses all split the same
        ' way.
        ManifestList = Replace(ManifestList, vbCrLf, vbLf)
        ManifestList = Replace(ManifestList, vbCr, vbLf)
        ManifestListArray = Split(ManifestList, vbLf)

        allfiles = New Collection
        For Each TempLine In ManifestListArray
            TargetPosition = InStr(TempLine, "=>")
            If TargetPosition > 0 Then
                ' The name starts three characters after the start of "=>", which skips the arrow
                ' and one following character; "[0] => core" has "=>" at 5, so the name is taken
                ' from 8 and is "core".
                TempLine = Mid(TempLine, TargetPosition + 3).Trim
                allfiles.Add(TempLine)
            End If
        Next
        ProgressAdd(2)
        Dim i As Integer = 0
        Dim p As Integer = 0
        manifestfilenames = New Collection
        For Each TempLine In allfiles
            i += 1
            ' p brings the bar to 6 plus the percentage of names handled so far. With 4 names, the
            ' first pass gives p = 25 + 6 - 6 = 25 and the bar moves to 31. The second gives 50 +
            ' 6 - 31 = 25 and the bar reaches 56.
            p = CType(Int(i / allfiles.Count * 100), Integer)
            p = p + 6 - ProgressValue()
            ProgressAdd(p)
            targetweb = Instructions.SourceProjectFolder
            If Not targetweb.EndsWith("/") Then targetweb &= "/"

            targetweb &= TempLine & "/manifest.xml"
            MyU = New Uri(targetweb)

            ' Downloaded manifests are stored flat, with the folder name prefixed to manifest.xml,
            ' so "core" becomes downloads\coremanifest.xml. A name that resolves outside the
            ' downloads folder, such as one using "..", is refused.
            targetfile = TempWebDownloadFolder & TempLine & "manifest.xml"
            If Not IsInsideFolder(targetfile, TempWebDownloadFolder) Then
                Notify("Skipping manifest outside the download folder: '" & TempLine & "'.", Priority.Red)
                Continue For
            End If

            Try
                ' A failed download is skipped without a message, so a package without a reachable
                ' manifest simply doesn't appear in the catalog.
                myWebClient.DownloadFile(MyU, targetfile)
            Catch ex As Exception
                Continue For
            End Try
            Notify("Found manifest for '" & TempLine & "'.")
            manifestfilenames.Add(targetfile)
        Next

        ' Only the manifests that were actually downloaded are loaded into the catalog.
        For Each TempLine In manifestfilenames
            LoadCatalogManifest(TempLine)
        Next

        ProgressAdd(2)

        WaitingEnd()


    End Sub

    ''' <summary>
    ''' Fetches and then extracts the files of every package flagged WillBeUpdated that has at least
    ''' one file to update. Here a SourceProjectFolder containing "/" selects the web path.
    ''' </summary>
    Private Sub GetSourceFiles()
        Dim curMan As UpdateManifest
        If Instructions.SourceProjectFolder = "" Then Exit Sub

        Notify("* Getting source files")
        If InStr(Instructions.SourceProjectFolder, "/") Then
            For Each curMan In MyCatalog
                ' DoEvents keeps the window painting during this long loop on the UI thread.
                Application.DoEvents()
                If MyCatalog.WillBeUpdated(curMan.CollectionKey) Then
                    If curMan.FilesToUpdateCount = 0 Then Continue For
                    WebSourceCopy(curMan)
                End If
            Next
        Else
            For Each curMan In MyCatalog
                Application.DoEvents()
                If MyCatalog.WillBeUpdated(curMan.CollectionKey) Then
                    If curMan.FilesToUpdateCount = 0 Then Continue For
                    LocalSourceCopy(curMan)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Single-zip and setup packages use one archive for the whole package; other packages have one
    ''' archive per action item.
    ''' </summary>
    Private Sub ExtractFiles(ByVal curMan As UpdateManifest)
        Notify("* Extracting source files")
        Notify("The Zip tool expects commands with paths using / instead of \, so those may look wrong but they are correct.")
        If curMan.SingleZip = True Or curMan.UseSetup = True Then
            ExtractFiles_SingleZip(curMan)
        Else
            ExtractFiles_MultiZip(curMan)
        End If
    End Sub

    ''' <summary>
    ''' Extracts the package's single archive into TempStorageHome and queues a [COPY] for each
    ''' entry whose action is flagged for update, then deletes the archive. A missing archive
    ''' returns without further messages. A setup package is handed to DoSetupEXE and is not
    ''' extracted.
    ''' </summary>
    Private Sub ExtractFiles_SingleZip(ByVal curMan As UpdateManifest)
        Dim myZip As C1ZipFile
        Dim curZip As C1ZipEntry
        Dim actn As ActionItem
        Dim ZipEntry As String
        Dim LocalEntry As String
        Dim FileLine As String
        Dim toFile As String

        Dim myzipfile As String = TempStorageHome & curMan.ZipFile

        If Not IsInsideFolder(myzipfile, TempStorageHome) Then
            Me.Notify("Skipping file outside temporary storage: " & curMan.ZipFile, Priority.Red)
            curMan.DownloadFilesError = True
            Exit Sub
        End If

        If Not My.Computer.FileSystem.FileExists(myzipfile) Then Exit Sub
        If curMan.UseSetup Then
            ' The setup program runs elevated and installs on its own, so no copy instructions are
            ' queued for this package; DoSetupEXE's result isn't used here.
            DoSetupEXE(myzipfile, curMan)
            Exit Sub
        End If
        Try
            myZip = New C1ZipFile
            myZip.Open(myzipfile)

            For Each curZip In myZip.Entries
                ' LocalEntry is the extraction path inside TempStorageHome, with forward slashes
                ' as the zip library expects. ZipEntry is the entry name with backslashes and
                ' serves as the ActionList key; entries whose key isn't in ActionList are ignored.
                LocalEntry = TempStorageHome & curZip.FileName
                If InStr(LocalEntry, "\") > 0 Then LocalEntry = Replace(LocalEntry, "\", "/")

                ZipEntry = Replace(curZip.FileName, "/", "\")

                If curMan.ActionList.Contains(ZipEntry) Then
                    actn = curMan.ActionList(ZipEntry)
                    If actn.UpdateThisItem Then
                        ProgressAdd(1)
                        toFile = actn.LocalFile
                        ' The destination is resolved from the action's token path. Both the
                        ' staging path and the destination must pass the containment checks,
                        ' otherwise the entry is skipped.
                        toFile = Replace(toFile, InstallFolderTarget & "\", Instructions.TargetInstallFolder)
                        toFile = Replace(toFile, MyDocsFolderTarget & "\", Instructions.TargetMyDocsFolder)
                        toFile = Replace(toFile, ProgramDataFolderTarget & "\", Instructions.TargetProgramDataFolder)
                        If Not IsInsideFolder(LocalEntry, TempStorageHome) OrElse Not IsInsideTargetFolders(toFile) Then
                            Me.Notify("Skipping entry outside the target folders: '" & curZip.FileName & "'", Priority.Red)
                            Continue For
                        End If
                        Try
                            Notify(curMan.ZipFile & ": Extracting to '" & LocalEntry & "'")
                            curZip.Extract(LocalEntry)
                        Catch ex As Exception
                            Me.Notify("LocalSourceCopy: SingleZip: Error unzipping file '" & curZip.FileName & "' to '" & LocalEntry & "'", Priority.Red)
                            Continue For
                        End Try

                        FileLine = Replace(LocalEntry, "/", "\")
                        ' FileLine converts the staging path back to backslashes. The queue is
                        ' chosen by RequiresCopyBot, which Work sets for packages with files under
                        ' Program Files.
                        If curMan.RequiresCopyBot Then
                            CopyBotInstructions.Add("[COPY] " & FileLine & " [TO] " & toFile)
                        Else
                            NonCopyBotInstructions.Add("[COPY] " & FileLine & " [TO] " & toFile)
                        End If
                    End If
                End If
            Next
            ' The archive is closed before it is deleted. A failed delete is only logged;
            ' CleanUpTempFiles later removes the whole staging folder.
            myZip.Close()
            Try
                My.Computer.FileSystem.DeleteFile(myzipfile)
            Catch ex As Exception
                Me.Notify("DeleteFile exception deleting '" & myzipfile & "'.", Priority.Red)
            End Try
        Catch ex As Exception
            Me.Notify("Unable to open and extract ZIP file: " & myzipfile, Priority.Red)
        End Try
    End Sub

    ''' <summary>
    ''' Handles per-action archives: each action flagged for update has its own zip in
    ''' TempStorageHome. Every entry of that zip is extracted to the action's LocalFile path under
    ''' TempStorageHome, so each archive is expected to carry just that one file. Failures set
    ''' FileNotFound on the action. The archive is deleted afterwards unless opening or reading it
    ''' threw.
    ''' </summary>
    Private Sub ExtractFiles_MultiZip(ByVal curMan As UpdateManifest)
        Dim myZip As C1ZipFile
        Dim curZip As C1ZipEntry
        Dim LocalEntry As String
        Dim FileLine As String
        Dim toFile As String
        For Each curAct As ActionItem In curMan.ActionList
            If curAct.UpdateThisItem = False Then Continue For

            Dim myzipfile As String = TempStorageHome & curAct.ZipFile
            ProgressAdd(1)
            If Not IsInsideFolder(myzipfile, TempStorageHome) Then
                Me.Notify("Skipping file outside temporary storage: " & curAct.ZipFile, Priority.Red)
                curAct.FileNotFound = True
                Continue For
            End If
            ' A missing archive is skipped here without flagging; the copy and download steps have
            ' already flagged the failures they saw.
            If Not My.Computer.FileSystem.FileExists(myzipfile) Then Continue For
            Try
                myZip = New C1ZipFile
                myZip.Open(myzipfile)

                For Each curZip In myZip.Entries
                    LocalEntry = TempStorageHome & curAct.LocalFile
                    If InStr(LocalEntry, "\") > 0 Then LocalEntry = Replace(LocalEntry, "\", "/")
                    toFile = curAct.LocalFile
                    toFile = Replace(toFile, InstallFolderTarget & "\", Instructions.TargetInstallFolder)
                    toFile = Replace(toFile, MyDocsFolderTarget & "\", Instructions.TargetMyDocsFolder)
                    toFile = Replace(toFile, ProgramDataFolderTarget & "\", Instructions.TargetProgramDataFolder)
                    If Not IsInsideFolder(LocalEntry, TempStorageHome) OrElse Not IsInsideTargetFolders(toFile) Then
                        Me.Notify("Skipping entry outside the target folders: '" & curAct.LocalFile & "'", Priority.Red)
                        curAct.FileNotFound = True
                        Continue For
                    End If
                    Try
                        Notify(curAct.ZipFile & ": Extracting to '" & LocalEntry & "'")
                        curZip.Extract(LocalEntry)
                    Catch ex As Exception
                        Me.Notify("LocalSourceCopy: ManyZip: Error unzipping file '" & curZip.FileName & "' to '" & LocalEntry & "'", Priority.Red)
                        curAct.FileNotFound = True
                        Continue For
                    End Try

                    FileLine = Replace(LocalEntry, "/", "\")
                    If curMan.RequiresCopyBot Then
                        CopyBotInstructions.Add("[COPY] " & FileLine & " [TO] " & toFile)
                    Else
                        NonCopyBotInstructions.Add("[COPY] " & FileLine & " [TO] " & toFile)
                    End If
                Next
                myZip.Close()
            Catch ex As Exception
                Me.Notify("Unable to open and extract ZIP file: " & myzipfile, Priority.Red)
                curAct.FileNotFound = True
                Continue For
            End Try
            Try
                My.Computer.FileSystem.DeleteFile(myzipfile)
            Catch ex As Exception
                Me.Notify("DeleteFile exception deleting '" & myzipfile & "'.", Priority.Red)
            End Try
        Next
    End Sub

#End Region

    ''' <summary>
    ''' Copies the single archive from SourceProjectFolder &amp; Name &amp; "\" &amp; ZipFile into
    ''' TempStorageHome; SourceProjectFolder must end with a separator for this path to form. Any
    ''' failure sets DownloadFilesError, which the update block and the details dialog report.
    ''' </summary>
    Private Sub LocalSourceCopy_SingleZip(ByVal curMan As UpdateManifest)
        Dim myTargetFolder As String

        Notify("I have to update this file: ")
        Notify("  " & curMan.ZipFile)

        Dim mySourceFolder As String = Instructions.SourceProjectFolder & curMan.Name & "\" & curMan.ZipFile
        Notify("  I am going to get it from here: '" & mySourceFolder & "'")
        If Not My.Computer.FileSystem.FileExists(mySourceFolder) Then
            '   didn't find it!
            Notify("    I didn't find it there. :(")
            curMan.DownloadFilesError = True
            Exit Sub
        End If
        myTargetFolder = TempStorageHome & curMan.ZipFile
        If Not IsInsideFolder(myTargetFolder, TempStorageHome) Then
            Me.Notify("LocalSourceCopy: SingleZip: Skipping file outside temporary storage: '" & curMan.ZipFile & "'.", Priority.Red)
            curMan.DownloadFilesError = True
            Exit Sub
        End If
        Notify("  I am going to copy it to here: '" & myTargetFolder & "'")

        ' An older copy is deleted first because CopyFile without the overwrite flag throws when
        ' the destination exists.
        If My.Computer.FileSystem.FileExists(myTargetFolder) Then
            Try
                My.Computer.FileSystem.DeleteFile(myTargetFolder)
            Catch ex As Exception
                Me.Notify("LocalSourceCopy: SingleZip: Unable to remove leftover file '" & myTargetFolder & "'.", Priority.Red)
            End Try
        End If
        Try
            My.Computer.FileSystem.CopyFile(mySourceFolder, myTargetFolder)
            Notify("File copied.")
        Catch ex As Exception
            Me.Notify("LocalSourceCopy: SingleZip: FileCopy exception copying '" & mySourceFolder & "' to '" & myTargetFolder & "'", Priority.Red)
            curMan.DownloadFilesError = True
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Copies each flagged action's archive from the local package folder into TempStorageHome. A
    ''' missing source marks both the package (DownloadFilesError) and the action (FileNotFound),
    ''' and both are reported later.
    ''' </summary>
    Private Sub LocalSourceCopy_MultiZip(ByVal curMan As UpdateManifest)
        Dim mySourceFolder As String
        Dim myTargetFolder As String
        For Each actn As ActionItem In curMan.ActionList
            If actn.UpdateThisItem Then
                Notify("I have to update this file: ")
                Notify("  Generic: '" & actn.GenericFile & "'")
                Notify("    Local: '" & actn.LocalFile & "'")
                Notify("      Zip: '" & actn.ZipFile & "'")

                mySourceFolder = Instructions.SourceProjectFolder & curMan.Name & "\" & actn.ZipFile

                Notify("  I am going to get it from here: '" & mySourceFolder & "'")
                If Not My.Computer.FileSystem.FileExists(mySourceFolder) Then
                    '   didn't find it!
                    curMan.DownloadFilesError = True
                    actn.FileNotFound = True
                    Notify("    I didn't find it there. :(")
                    Continue For
                End If
                myTargetFolder = TempStorageHome & actn.ZipFile
                If Not IsInsideFolder(myTargetFolder, TempStorageHome) Then
                    Me.Notify("Skipping file outside temporary storage: '" & actn.ZipFile & "'.", Priority.Red)
                    curMan.DownloadFilesError = True
                    actn.FileNotFound = True
                    Continue For
                End If
                Notify("  I am going to copy it to here: '" & myTargetFolder & "'")
                Try
                    My.Computer.FileSystem.CopyFile(mySourceFolder, myTargetFolder)
                    Notify("File copied.")
                Catch ex As Exception
                    Me.Notify("FileCopy exception copying '" & mySourceFolder & "' to '" & myTargetFolder & "'", Priority.Red)
                    curMan.DownloadFilesError = True
                    Continue For
                End Try
            End If
        Next
    End Sub

    ''' <summary>
    ''' CreateNeededFolders runs first and extraction, which adds the [COPY] lines, runs last, so
    ''' each package's [FOLDER] lines come before its [COPY] lines in the queues.
    ''' </summary>
    Private Sub LocalSourceCopy(ByVal curMan As UpdateManifest)
        CreateNeededFolders(curMan)

        Notify("Begin copying files to temporary storage for: " & curMan.Name)

        If curMan.SingleZip = True Or curMan.UseSetup = True Then
            LocalSourceCopy_SingleZip(curMan)
        Else
            LocalSourceCopy_MultiZip(curMan)
        End If
        ExtractFiles(curMan)
    End Sub

    ''' <summary>
    ''' Downloads each flagged action's archive from &lt;base&gt;/&lt;Name&gt;/&lt;ZipFile&gt; into
    ''' TempStorageHome, where base is AlternateURL or else SourceProjectFolder, then checks it
    ''' against ZipHashInfo. A failed download flags FileNotFound; a hash mismatch flags HashError
    ''' and deletes the file. Credentials, when given, are decoded with UnprotectString once and
    ''' used for every request.
    ''' </summary>
    Private Sub WebSourceCopy_MultiZip(ByVal curMan As UpdateManifest, curCred As LoginCredential)
        Dim mySourceFolder As String
        Dim myTargetFolder As String
        Dim myWebClient As New WebClient
        Dim myU As Uri

        Dim curUserName As String
        Dim curPassword As String

        myWebClient = New WebClient

        myWebClient.Headers.Add("user-agent", "Mozilla/4.0 (compatible; MSIE 6.0; Windows NT 5.2; .NET CLR 1.0.3705;)")

        If Not curCred Is Nothing Then
            curUserName = ""
            curPassword = ""
            curUserName = UnprotectString(curCred.User, "")
            curPassword = UnprotectString(curCred.Password, "")
            myWebClient.Credentials = New NetworkCredential(curUserName, curPassword)
        End If

        For Each actn As ActionItem In curMan.ActionList
            If actn.UpdateThisItem Then
                ProgressAdd(1)
                If curMan.AlternateURL <> "" Then
                    mySourceFolder = curMan.AlternateURL
                    If Not mySourceFolder.EndsWith("/") Then mySourceFolder &= "/"
                    mySourceFolder &= curMan.Name & "/" & actn.ZipFile
                Else
                    mySourceFolder = Instructions.SourceProjectFolder
                    If Not mySourceFolder.EndsWith("/") Then mySourceFolder &= "/"
                    mySourceFolder &= curMan.Name & "/" & actn.ZipFile
                End If
                ' Backslashes from manifest names are turned into forward slashes for the URL;
                ' Name "core" with ZipFile "bin\a.zip" gives "<base>/core/bin/a.zip".
                mySourceFolder = Replace(mySourceFolder, "\", "/")
                myTargetFolder = TempStorageHome & actn.ZipFile
                If Not IsInsideFolder(myTargetFolder, TempStorageHome) Then
                    Me.Notify("WebSourceCopy: MultiZip: Skipping file outside temporary storage: '" & actn.ZipFile & "'.", Priority.Red)
                    curMan.DownloadFilesError = True
                    actn.FileNotFound = True
                    Continue For
                End If

                ' A leftover file from an earlier run is removed first, so the existence test
                ' after the download refers to the new file.
                If My.Computer.FileSystem.FileExists(myTargetFolder) Then
                    Try
                        My.Computer.FileSystem.DeleteFile(myTargetFolder)
                    Catch ex As Exception
                        Me.Notify("WebSourceCopy: SingleZip: Unable to remove leftover file '" & myTargetFolder & "'.", Priority.Red)
                    End Try
                End If
                myU = New Uri(mySourceFolder)
                Notify("WebSourceCopy: MultiZip: Downloading '" & mySourceFolder & "' to '" & myTargetFolder & "'", Priority.Red)
                Try
                    myWebClient.DownloadFile(myU, myTargetFolder)
                Catch ex As Exception
                    Me.Notify("WebSourceCopy: MultiZip: DownloadFile exception downloading '" & mySourceFolder & "' to '" & myTargetFolder & "'", Priority.Red)
                    Me.Notify("Error: " & Err.Number & ": " & ex.Message & vbCrLf & "Stack Trace: " & vbCrLf & ex.StackTrace)
                    curMan.DownloadFilesError = True
                    actn.FileNotFound = True
                End Try
                Dim curHash As clsHashAndSize
                ' The hash is checked only when a file is present, so a failed download isn't also
                ' reported as a hash mismatch. An exception while hashing is only logged.
                If My.Computer.FileSystem.FileExists(myTargetFolder) Then
                    ' Verify hash
                    Try
                        curHash = GenerateBinaryFileHash(myTargetFolder)
                        If curHash.Hash = actn.ZipHashInfo.Hash Then
                            Notify("Hash matches.")
                        Else
                            Notify("Hash does not match.", Priority.Red)
                            curMan.DownloadFilesError = True
                            actn.HashError = True
                            If DeleteFile(myTargetFolder) Then Notify("File removed due to hash failure.")
                        End If
                    Catch ex As Exception
                        Me.Notify("Unable to create hash: " & myTargetFolder, Priority.Red)
                    End Try
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same steps as the multi-zip download, for the package's one archive. The archive is checked
    ''' against ZipHash, and problems are reported only through DownloadFilesError.
    ''' </summary>
    Private Sub WebSourceCopy_SingleZip(ByVal curMan As UpdateManifest, ByVal curCred As LoginCredential)
        Dim mySourceFolder As String
        Dim myTargetFolder As String
        Dim myWebClient As New WebClient
        Dim myU As Uri

        Dim curUserName As String
        Dim curPassword As String

        ProgressAdd(1)

        If curMan.AlternateURL <> "" Then
            mySourceFolder = curMan.AlternateURL
            If Not mySourceFolder.EndsWith("/") Then mySourceFolder &= "/"
            mySourceFolder &= curMan.Name & "/" & curMan.ZipFile
        Else
            mySourceFolder = Instructions.SourceProjectFolder
            If Not mySourceFolder.EndsWith("/") Then mySourceFolder &= "/"
            mySourceFolder &= curMan.Name & "/" & curMan.ZipFile
        End If
        mySourceFolder = Replace(mySourceFolder, "\", "/")
        myTargetFolder = TempStorageHome & curMan.ZipFile
        If Not IsInsideFolder(myTargetFolder, TempStorageHome) Then
            Me.Notify("WebSourceCopy: SingleZip: Skipping file outside temporary storage: '" & curMan.ZipFile & "'.", Priority.Red)
            curMan.DownloadFilesError = True
            Exit Sub
        End If

        If My.Computer.FileSystem.FileExists(myTargetFolder) Then
            Try
                My.Computer.FileSystem.DeleteFile(myTargetFolder)
            Catch ex As Exception
                Me.Notify("WebSourceCopy: SingleZip: Unable to remove leftover file '" & myTargetFolder & "'.", Priority.Red)
            End Try
        End If


        myWebClient = New WebClient

        myWebClient.Headers.Add("user-agent", "Mozilla/4.0 (compatible; MSIE 6.0; Windows NT 5.2; .NET CLR 1.0.3705;)")

        If Not curCred Is Nothing Then
            curUserName = ""
            curPassword = ""
            curUserName = UnprotectString(curCred.User, "")
            curPassword = UnprotectString(curCred.Password, "")
            myWebClient.Credentials = New NetworkCredential(curUserName, curPassword)
        End If

        myU = New Uri(mySourceFolder)
        Me.Notify("WebSourceCopy: SingleZip: Downloading '" & mySourceFolder & "' to '" & myTargetFolder & "'", Priority.Red)
        Try
            myWebClient.DownloadFile(myU, myTargetFolder)
        Catch ex As Exception
            Me.Notify("WebSourceCopy: SingleZip: DownloadFile exception downloading '" & mySourceFolder & "' to '" & myTargetFolder & "'", Priority.Red)
            Me.Notify("Error: " & Err.Number & ": " & ex.Message & vbCrLf & "Stack Trace: " & vbCrLf & ex.StackTrace)
            curMan.DownloadFilesError = True
        End Try
        Dim curHash As clsHashAndSize
        If My.Computer.FileSystem.FileExists(myTargetFolder) Then
            ' Verify hash
            Try
                curHash = GenerateBinaryFileHash(myTargetFolder)
                If curHash.Hash = curMan.ZipHash.Hash Then
                    Notify("Hash matches.")
                Else
                    Notify("Hash does not match.", Priority.Red)
                    curMan.DownloadFilesError = True
                    If DeleteFile(myTargetFolder) Then Notify("File removed due to hash failure.")
                End If
            Catch ex As Exception
                Me.Notify("Unable to create hash: " & myTargetFolder, Priority.Red)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Runs the web path for one package: create its folders, get credentials when the manifest
    ''' names a credential site, download, then extract. Without credentials the method returns
    ''' before any download, so none of the package's files are queued. The progress bar is
    ''' restarted for each package, sized with totals from the whole catalog.
    ''' </summary>
    Private Sub WebSourceCopy(ByVal curMan As UpdateManifest)
        Dim curCred As LoginCredential = Nothing

        Notify("Begin downloading files to temporary storage for: " & curMan.Name)
        If curMan.AlternateURL <> "" Then
            Notify("Alternate Source Folder: " & curMan.AlternateURL)
        Else
            Notify("Source Folder: " & Instructions.SourceProjectFolder)
        End If

        CreateNeededFolders(curMan)

        If curMan.Credential <> "" Then
            curCred = NeedLoginInfo(curMan)
            If curCred Is Nothing Then
                Notify("Credentials required but not provided for site '" & curMan.Credential & "'. Can't download package.", Priority.Red)
                Exit Sub
            Else
                Notify("Credentials provided.")
            End If
        End If

        ProgressStart(MyCatalog.TotalFilesThatWillBeUpdated + MyCatalog.TotalZipsThatWillBeDownloaded, "Downloading updated files....")

        If curMan.SingleZip = True Or curMan.UseSetup = True Then
            WebSourceCopy_SingleZip(curMan, curCred)
        Else
            WebSourceCopy_MultiZip(curMan, curCred)
        End If

        ExtractFiles(curMan)

        ProgressEnd()
    End Sub

#Region " File and Folder Processing "

    ''' <summary>
    ''' For each FolderList entry, creates the staging folder WorkingFolder\install\&lt;entry&gt;,
    ''' where the entry keeps its token text such as "[Install Folder]\bin", matching the staging
    ''' paths used during extraction. It also queues a [FOLDER] line for the resolved destination so
    ''' the folder exists before the copies run. Entries that fail either containment check are
    ''' skipped.
    ''' </summary>
    Private Sub CreateNeededFolders(ByVal curMan As UpdateManifest)
        Dim foldertocheck As String
        Dim newfolder As String
        Dim curActionFolder As String

        For Each curActionFolder In curMan.FolderList
            newfolder = WorkingFolder & "install\" & curActionFolder
            foldertocheck = curActionFolder
            foldertocheck = Replace(foldertocheck, InstallFolderTarget & "\", Instructions.TargetInstallFolder)
            foldertocheck = Replace(foldertocheck, MyDocsFolderTarget & "\", Instructions.TargetMyDocsFolder)
            foldertocheck = Replace(foldertocheck, ProgramDataFolderTarget & "\", Instructions.TargetProgramDataFolder)
            If Not IsInsideFolder(newfolder, WorkingFolder & "install\") OrElse Not IsInsideTargetFolders(foldertocheck) Then
                Notify("Skipping folder outside the target folders: " & curActionFolder, Priority.Red)
                Continue For
            End If
            If Not My.Computer.FileSystem.DirectoryExists(newfolder) Then
                My.Computer.FileSystem.CreateDirectory(newfolder)
                Notify("Folder created: ", Priority.Blue, False)
                Notify(newfolder)
            End If
            If curMan.RequiresCopyBot Then
                CopyBotInstructions.Add("[FOLDER] " & foldertocheck)
            Else
                NonCopyBotInstructions.Add("[FOLDER] " & foldertocheck)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns True when candidate, after full-path normalization, equals baseFolder or lies below
    ''' it. Both paths get a trailing separator before the case-insensitive prefix test, so
    ''' "C:\Work\install2\x" is not inside "C:\Work\install". ".." segments are resolved first, so
    ''' "C:\Work\install\..\x.zip" becomes "C:\Work\x.zip" and fails. An empty base means the
    ''' current directory, and any path error returns False.
    ''' </summary>
    Private Function IsInsideFolder(ByVal candidate As String, ByVal baseFolder As String) As Boolean
        Try
            Dim fullBase As String = Path.GetFullPath(If(baseFolder = "", ".", baseFolder))
            If Not fullBase.EndsWith(Path.DirectorySeparatorChar) Then fullBase &= Path.DirectorySeparatorChar
            Dim fullPath As String = Path.GetFullPath(candidate)
            If Not fullPath.EndsWith(Path.DirectorySeparatorChar) Then fullPath &= Path.DirectorySeparatorChar
            Return fullPath.StartsWith(fullBase, StringComparison.OrdinalIgnoreCase)
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' True when candidate lies inside any of the three target folders. Every resolved destination
    ''' of a copy, folder creation or removal is checked with it before it is queued.
    ''' </summary>
    Private Function IsInsideTargetFolders(ByVal candidate As String) As Boolean
        Return IsInsideFolder(candidate, Instructions.TargetInstallFolder) OrElse _
            IsInsideFolder(candidate, Instructions.TargetMyDocsFolder) OrElse _
            IsInsideFolder(candidate, Instructions.TargetProgramDataFolder)
    End Function

#End Region

    ''' <summary>
    ''' Decides which catalog files need updating. Each catalog action is matched to an installed
    ''' file by comparing LocalFile with the tree's GenericFile, ignoring case. A match marks both
    ''' as checked and flags the file's folder node, then the installed file is hashed. A different
    ''' hash, or failing that a different size, sets UpdateThisItem and counts the file in
    ''' FilesToUpdate. An action with no match is counted both as to be updated and as not found.
    ''' </summary>
    Private Sub WorkFindPackagesToUpdate()
        Dim curMan As UpdateManifest
        Dim curTree As Collection = MyInstalledData.GetActionList(False)
        Dim curTreeAction As ActionItem
        Dim curAction As ActionItem

        Dim curSid As ManifestComparisonData

        ' Catalog actions selected with the installed packages' optional keys; SourcePackage links
        ' each action to its package's comparison record.
        Dim actnlist As Collection = MyCatalog.GetActionList(MyInstalledPackages.AllOptionalKeys, False)

        ProgressStart(actnlist.Count + 1, "Checking for updates....")

        For Each curAction In actnlist
            curSid = MyCatalog.Comparison(curAction.SourcePackage)

            For Each curTreeAction In curTree
                If curAction.LocalFile.ToLower = curTreeAction.GenericFile.ToLower Then

                    curTreeAction.FileChecked = True

                    curAction.FileChecked = True
                    curSid.FilesInstalled += 1

                    ' The file has been flagged as existing,
                    'so the folder it's in should not be deleted for clean install.
                    CType(curTreeAction.Tag, FileTree).Flagged = True

                    curTreeAction.LocalHashInfo = GenerateBinaryFileHash(curTreeAction.LocalFile)
                    curAction.UpdateThisItem = False
                    ' The loop is left right after a hash mismatch, so the size test runs only
                    ' when the hashes agree.
                    If curTreeAction.LocalHashInfo.Hash <> curAction.LocalHashInfo.Hash Then
                        curAction.UpdateThisItem = True
                        curSid.FilesToUpdate += 1
                        Exit For
                    End If
                    If curTreeAction.LocalHashInfo.Size <> curAction.LocalHashInfo.Size Then
                        curAction.UpdateThisItem = True
                        curSid.FilesToUpdate += 1
                    End If
                    ' Only the first installed file with a matching name is considered.
                    Exit For
                End If
            Next

            ' Install if not already installed.
            If Not curAction.FileChecked Then
                curAction.FileChecked = True
                curAction.UpdateThisItem = True
                curSid.FilesToUpdate += 1
                curSid.UpdateFilesNotFound += 1
            End If

            ProgressAdd(1)
        Next

        For Each curMan In MyCatalog
            GetInstalledPackageFilesThatDoNotMatchNewManifest(curMan)
        Next


        Notify("")
        Notify("These packages will be updated: ")
        For Each strManifest As String In MyCatalog.AllKeys
            If MyCatalog.NeedsUpdate(strManifest) Then
                MyCatalog.WillBeUpdated(strManifest) = True
                If MyCatalog(strManifest).IsOptional Then
                    Notify("  " & strManifest & " (Optional)")
                Else
                    Notify("  " & strManifest)
                End If
                ' A choice saved by the previous DoUpdating pass replaces the default True.
                If Not CheckBoxStatus Is Nothing AndAlso CheckBoxStatus.Contains(strManifest) Then
                    MyCatalog.WillBeUpdated(strManifest) = CType(CheckBoxStatus.Item(strManifest), Boolean)
                End If
            End If
        Next

        ProgressEnd()
    End Sub

#Region " UI Building "

    ''' <summary>
    ''' Rebuilds the optional panel with one block per optional catalog package, or a single
    ''' placeholder when there are none. Despite its name, CountOptionalInstalledNotNeedingUpdate
    ''' counts every installed optional package, so the emptiness test below adds installed and
    ''' not-installed optional packages, which is all of them.
    ''' </summary>
    Private Sub OptionalPackagesBuildUI()

        Dim curMan As UpdateManifest

        Dim CountOptionalInstalledNeedingUpdate As Integer = 0
        Dim CountOptionalInstalledNotNeedingUpdate As Integer = 0
        Dim CountOptionalNotInstalled As Integer = 0

        Dim strManifest As String

        pnlOptional.Controls.Clear()

        For Each curMan In MyCatalog
            Application.DoEvents()
            strManifest = curMan.CollectionKey
            If curMan.IsOptional Then
                If MyInstalledPackages.Contains(strManifest) Then
                    CountOptionalInstalledNotNeedingUpdate += 1
                    If MyCatalog.NeedsUpdate(strManifest) Then
                        CountOptionalInstalledNeedingUpdate += 1
                    End If
                Else
                    CountOptionalNotInstalled += 1
                End If
            End If
        Next

        If CountOptionalInstalledNotNeedingUpdate + CountOptionalNotInstalled <= 0 Then
            OptionalPackagesBuildEmptyBlock()
            Exit Sub
        End If

        ' Layout is suspended while the blocks are added and resumed once afterwards.
        pnlOptional.SuspendLayout()
        For Each curMan In MyCatalog
            If curMan.IsOptional Then
                OptionalPackagesBuildBlock(curMan)
            End If
        Next
        pnlOptional.ResumeLayout()
        pnlOptional.Refresh()

    End Sub

    ''' <summary>
    ''' Rebuilds the update panel and its headline from counts of required packages and installed
    ''' optional packages that NeedsUpdate. When neither kind needs an update, it shows the "Up to
    ''' date!" placeholder instead. Blocks are added for required packages first, then for installed
    ''' optional ones.
    ''' </summary>
    Private Sub WorkBuildUpdatesUI()
        Dim curMan As UpdateManifest

        Dim CountRequiredNeedingUpdate As Integer = 0
        Dim CountRequiredNotNeedingUpdate As Integer = 0
        Dim CountOptionalInstalledNeedingUpdate As Integer = 0
        Dim CountOptionalInstalledNotNeedingUpdate As Integer = 0
        Dim CountOptionalNotInstalled As Integer = 0

        Dim txtUpdate As String

        Dim strManifest As String

        pnlPackages.Controls.Clear()

        For Each curMan In MyCatalog
            Application.DoEvents()
            strManifest = curMan.CollectionKey
            If curMan.IsOptional Then
                If MyInstalledPackages.Contains(strManifest) Then
                    CountOptionalInstalledNotNeedingUpdate += 1
                    If MyCatalog.NeedsUpdate(strManifest) Then
                        CountOptionalInstalledNeedingUpdate += 1
                    End If
                Else
                    CountOptionalNotInstalled += 1
                End If
            Else
                CountRequiredNotNeedingUpdate += 1
                If MyCatalog.NeedsUpdate(strManifest) Then
                    CountRequiredNeedingUpdate += 1
                End If
            End If
        Next

        ' The four branches cover both kinds needing updates, required only, optional only, and
        ' none; singular wording is used when a count is 1.
        If CountRequiredNeedingUpdate > 0 AndAlso CountOptionalInstalledNeedingUpdate > 0 Then
            lblUpdateOrNot.Text = "There are updates available!" & vbCrLf
            If CountRequiredNeedingUpdate > 1 Then
                txtUpdate = "There are " & CountRequiredNeedingUpdate & " updates for required packages. " & vbCrLf
            Else
                txtUpdate = "There is an update for a required package. " & vbCrLf
            End If
            If CountOptionalInstalledNeedingUpdate > 1 Then
                txtUpdate &= "There are "
                txtUpdate &= CountOptionalInstalledNeedingUpdate & " updates for optional packages that you have installed."
            Else
                txtUpdate &= "There is an update for an optional package that you have installed."
            End If
            lblCounter.Text = vbCrLf & txtUpdate
        ElseIf CountRequiredNeedingUpdate > 0 AndAlso CountOptionalInstalledNeedingUpdate = 0 Then
            lblUpdateOrNot.Text = "There are updates available!" & vbCrLf
            If CountRequiredNeedingUpdate > 1 Then
                txtUpdate = "There are " & CountRequiredNeedingUpdate & " updates for required packages. "
            Else
                txtUpdate = "There is an update for a required package. "
            End If
            lblCounter.Text = vbCrLf & txtUpdate
        ElseIf CountRequiredNeedingUpdate = 0 AndAlso CountOptionalInstalledNeedingUpdate > 0 Then
            lblUpdateOrNot.Text = "There are updates available!" & vbCrLf

            txtUpdate = ""
            If CountOptionalInstalledNeedingUpdate > 1 Then
                txtUpdate &= "There are "
                txtUpdate &= CountOptionalInstalledNeedingUpdate & " updates for optional packages that you have installed."
            Else
                txtUpdate &= "There is an update for an optional package that you have installed."
            End If
            lblCounter.Text = vbCrLf & txtUpdate
        Else
            lblUpdateOrNot.Text = "There are no updates."
            lblCounter.Text = ""
            WorkBuildEmptyBlock()
            Exit Sub
        End If

        ' Only packages that NeedsUpdate get a block, and optional ones only when installed,
        ' matching the counts above.
        pnlPackages.SuspendLayout()

        'should also find optional packages installed
        For Each curMan In MyCatalog
            If Not curMan.IsOptional Then
                If Not MyCatalog.NeedsUpdate(curMan.CollectionKey) Then Continue For
                WorkBuildUpdateBlock(curMan)
            End If
        Next

        For Each curMan In MyCatalog
            If curMan.IsOptional Then
                If Not MyInstalledPackages.Contains(curMan.CollectionKey) Then Continue For
                If Not MyCatalog.NeedsUpdate(curMan.CollectionKey) Then Continue For
                WorkBuildUpdateBlock(curMan)
            End If
        Next


        pnlPackages.ResumeLayout()
        pnlPackages.Refresh()

    End Sub

#Region " Install Build Code "

    ''' <summary>
    ''' Recomputes each optional block's status line from its current install checkbox; called after
    ''' an update choice changes.
    ''' </summary>
    Public Sub OptionalPackagesUpdateStatuses()
        Dim curMan As UpdateManifest
        Dim PackageBlock As PackageBlock
        For Each cntrl As Control In pnlOptional.Controls
            If TypeOf cntrl Is PackageBlock Then
                PackageBlock = CType(cntrl, PackageBlock)
                curMan = CType(cntrl.Tag, UpdateManifest)
                OptionalPackageBlockSetInstallCheckmark(PackageBlock, curMan, PackageBlock.chkInstallPackage.Checked)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Re-evaluates each update block after an install choice changes, so an installed optional
    ''' package that will be uninstalled shows as marked for removal.
    ''' </summary>
    Public Sub WorkBlockPackagesUpdateStatuses()
        Dim curMan As UpdateManifest
        Dim PackageBlock As PackageBlock

        For Each cntrl As Control In pnlPackages.Controls
            If TypeOf cntrl Is PackageBlock Then
                PackageBlock = CType(cntrl, PackageBlock)
                curMan = CType(cntrl.Tag, UpdateManifest)
                WorkBlockUpdateInstallStatus(PackageBlock, curMan)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Builds one optional-package block and adds it to pnlOptional. Loading stays True until the
    ''' end so the checkbox assignments here don't reach the handler. The checkbox starts checked
    ''' when the package is installed. A package that isn't installed and needs a newer caller
    ''' version gets a disabled checkbox and an explanation.
    ''' </summary>
    Public Sub OptionalPackagesBuildBlock(ByVal curMan As UpdateManifest)
        Loading = True
        Dim strManifest As String = curMan.CollectionKey

        NewPackageBlock = New PackageBlock
        NewPackageBlock.Font = Me.Font
        NewPackageBlock.Width = 450
        If Instructions.FontSize > 0 Then
            ' The width scales with the configured font relative to 8.25; FontSize 11 gives 450 *
            ' 11 / 8.25 = 600 pixels.
            NewPackageBlock.Width = CType(450 * (Instructions.FontSize / 8.25), Integer)
        End If
        NewPackageBlock.Tag = curMan
        NewPackageBlock.ShowAsUpdate = False
        pnlOptional.Controls.Add(NewPackageBlock)

        AddHandler NewPackageBlock.PackageCheckChanged, AddressOf OptionalPackageBlockCheckChanged

        NewPackageBlock.ForeColor = Color.Black
        If MyInstalledPackages.Contains(strManifest) Then
            NewPackageBlock.BackColor = Color.DarkBlue
            NewPackageBlock.chkInstallPackage.BackColor = Color.AliceBlue
        Else
            NewPackageBlock.BackColor = Color.Gray
            NewPackageBlock.chkInstallPackage.BackColor = Color.Gainsboro
        End If
        NewPackageBlock.lblName.BackColor = NewPackageBlock.BackColor
        NewPackageBlock.lblName.ForeColor = Color.White
        NewPackageBlock.lblName.Text = curMan.Name

        ' The icon comes from the package flag; any other flag gets the blank icon.
        Select Case curMan.Flag
            Case PackageFlag.Core
                NewPackageBlock.lblName.Image = New Bitmap(My.Resources.alpha_24_process)
            Case PackageFlag.Books
                NewPackageBlock.lblName.Image = New Bitmap(My.Resources.alpha_24_books)
            Case PackageFlag.Images
                NewPackageBlock.lblName.Image = New Bitmap(My.Resources.alpha_24_photo)
            Case PackageFlag.Plugins
                NewPackageBlock.lblName.Image = New Bitmap(My.Resources.alpha_24_script)
            Case Else
                NewPackageBlock.lblName.Image = New Bitmap(My.Resources.alpha_24_blank)
        End Select

        If curMan.VersionIsNewer = True Then
            NewPackageBlock.lblName.Text &= " (Requires v." & curMan.RequiredVersion & ")"
            NewPackageBlock.BackColor = Color.Black
            NewPackageBlock.lblName.BackColor = Color.Black
        End If

        NewPackageBlock.lblInstalled.BackColor = Color.White
        OptionalPackageBlockSetInstallCheckmark(NewPackageBlock, curMan, MyInstalledPackages.Contains(curMan.CollectionKey))


        NewPackageBlock.lblDescription.BackColor = Color.White
        NewPackageBlock.lblDescription.Text = curMan.Description

        ' Update notes are shown only when the package needs an update.
        If MyCatalog.NeedsUpdate(strManifest) Then
            NewPackageBlock.lblUpdateNotes.BackColor = Color.WhiteSmoke
            NewPackageBlock.lblUpdateNotes.Text = curMan.UpdateNotes
        Else
            NewPackageBlock.lblUpdateNotes.Visible = False
            NewPackageBlock.lblUpdateNotes.Enabled = False
        End If

        NewPackageBlock.lnkMoreInfo.BackColor = Color.White
        If curMan.MoreInfoURL <> "" Then
            NewPackageBlock.lnkMoreInfo.Visible = True
            NewPackageBlock.lnkMoreInfo.Enabled = True
            NewPackageBlock.lnkMoreInfo.Text = "Link for more info: " & curMan.MoreInfoURL
            ' "Link for more info: " is 20 characters long, so the link area starts at 20 and
            ' spans only the URL.
            NewPackageBlock.lnkMoreInfo.LinkArea = New LinkArea(20, curMan.MoreInfoURL.Length)
            NewPackageBlock.lnkMoreInfo.Links(0).LinkData = curMan.MoreInfoURL
        Else
            NewPackageBlock.lnkMoreInfo.Visible = False
            NewPackageBlock.lnkMoreInfo.Enabled = False
        End If

        If curMan.DownloadFilesError Then
            NewPackageBlock.lblError.Visible = True
            NewPackageBlock.lblError.Enabled = True
        Else
            NewPackageBlock.lblError.Visible = False
            NewPackageBlock.lblError.Enabled = False
        End If

        ' The update checkbox is hidden in optional blocks; updates are chosen in the update
        ' panel.
        NewPackageBlock.chkInstallUpdate.Enabled = False
        NewPackageBlock.chkInstallUpdate.Visible = False
        If curMan.IsOptional Then
            If MyInstalledPackages.Contains(strManifest) Then
                NewPackageBlock.chkInstallPackage.Text = "This package is installed."
                NewPackageBlock.chkInstallPackage.Checked = True
                NewPackageBlock.chkInstallPackage.Enabled = True
                NewPackageBlock.chkInstallPackage.Visible = True
            Else
                NewPackageBlock.chkInstallPackage.Text = "This package is not installed."
                NewPackageBlock.chkInstallPackage.Checked = False
                NewPackageBlock.chkInstallPackage.Enabled = True
                NewPackageBlock.chkInstallPackage.Visible = True
                ' A too-old caller blocks installation: the box is unchecked, disabled and
                ' explained.
                If curMan.VersionIsNewer = True Then
                    NewPackageBlock.lblError.Visible = True
                    NewPackageBlock.lblError.Enabled = True
                    NewPackageBlock.lblError.Text = "This package requires a newer version than you have! Version " & curMan.RequiredVersion & " is required and you have version " & MyCallerVersion.ToString() & ". This package can NOT be installed until you update the main program to the correct version."
                    NewPackageBlock.chkInstallPackage.Checked = False
                    NewPackageBlock.chkInstallPackage.Enabled = False
                    NewPackageBlock.chkInstallPackage.Visible = True
                    NewPackageBlock.chkInstallPackage.BackColor = Color.Gainsboro
                End If
            End If
        End If
        NewPackageBlock.chkInstallPackage.ForeColor = Color.Black
        NewPackageBlock.ResizeContents()
        Loading = False
    End Sub

    ''' <summary>
    ''' If the package is an installed optional one that needs an update but is unchecked for
    ''' installation, its update box is disabled and it is shown as marked for removal. In every
    ''' other case the status line is recomputed from the update checkbox.
    ''' </summary>
    Public Sub WorkBlockUpdateInstallStatus(ByVal NewPackageBlock As PackageBlock, ByVal curMan As UpdateManifest)
        Dim strManifest As String
        If curMan Is Nothing Then Exit Sub

        strManifest = curMan.CollectionKey
        If curMan.IsOptional AndAlso MyInstalledPackages.Contains(strManifest) AndAlso MyCatalog.NeedsUpdate(strManifest) Then
            NewPackageBlock.chkInstallUpdate.Visible = True
            NewPackageBlock.chkInstallUpdate.Enabled = True
            If MyCatalog.WillBeInstalled(strManifest) = False Then
                NewPackageBlock.chkInstallUpdate.Enabled = False
                NewPackageBlock.chkInstallUpdate.Text = "This package is going to be uninstalled."
                NewPackageBlock.lblInstalled.Text = "Marked for removal."
                NewPackageBlock.lblInstalled.Image = New Bitmap(My.Resources.alpha_16_cross)
                Exit Sub
            End If
        End If
        WorkBlockSetUpdateCheckmark(NewPackageBlock, curMan.CollectionKey, NewPackageBlock.chkInstallUpdate.Checked)
    End Sub

    ''' <summary>
    ''' Builds one update block for pnlPackages. Required packages are dark red and optional ones
    ''' dark blue; both turn black when the caller's version is too old. The update checkbox starts
    ''' checked, unless CheckBoxStatus holds saved choices from the previous pass. In that case a
    ''' package missing from the saved choices starts unchecked. A too-old caller forces the box
    ''' unchecked and disabled.
    ''' </summary>
    Public Sub WorkBuildUpdateBlock(ByVal curMan As UpdateManifest)
        Loading = True

        Dim strManifest As String = curMan.CollectionKey
        NewPackageBlock = New PackageBlock
        NewPackageBlock.Font = Me.Font
        NewPackageBlock.Width = 450
        If Instructions.FontSize > 0 Then
            NewPackageBlock.Width = CType(450 * (Instructions.FontSize / 8.25), Integer)
        End If
        NewPackageBlock.Tag = curMan

        ' CheckBoxSet separates "no saved choices" (CheckBoxStatus is Nothing) from "choices
        ' saved, but none for this package".
        Dim tempCheckBoxStatus As Boolean = False
        Dim CheckBoxSet As Boolean = False
        If Not CheckBoxStatus Is Nothing Then
            CheckBoxSet = True
            If CheckBoxStatus.Contains(curMan.CollectionKey) Then tempCheckBoxStatus = CType(CheckBoxStatus.Item(curMan.CollectionKey), Boolean)
        End If

        NewPackageBlock.ShowAsUpdate = True
        pnlPackages.Controls.Add(NewPackageBlock)

        ' The handlers are attached before the checkbox values are set, so the Loading flag is
        ' what keeps those assignments from changing catalog flags.
        AddHandler NewPackageBlock.UpdateCheckChanged, AddressOf PackageBlockCheckChanged
        AddHandler NewPackageBlock.DetailsButtonClicked, AddressOf PackageBlockDetailsClicked
        NewPackageBlock.ForeColor = Color.Black
        If curMan.IsOptional Then
            NewPackageBlock.BackColor = Color.DarkBlue
        Else
            NewPackageBlock.BackColor = Color.DarkRed
        End If
        NewPackageBlock.lblName.BackColor = NewPackageBlock.BackColor
        NewPackageBlock.lblName.ForeColor = Color.White
        If curMan.IsOptional Then
            NewPackageBlock.lblName.Text = curMan.Name & " (Optional Package)"
        Else
            NewPackageBlock.lblName.Text = curMan.Name
        End If
        If curMan.VersionIsNewer = True Then
            NewPackageBlock.lblName.Text &= " (Requires v." & curMan.RequiredVersion & ")"
            NewPackageBlock.BackColor = Color.Black
            NewPackageBlock.lblName.BackColor = Color.Black
        End If
        Select Case curMan.Flag
            Case PackageFlag.Core
                NewPackageBlock.lblName.Image = New Bitmap(My.Resources.alpha_24_process)
            Case PackageFlag.Books
                NewPackageBlock.lblName.Image = New Bitmap(My.Resources.alpha_24_books)
            Case PackageFlag.Images
                NewPackageBlock.lblName.Image = New Bitmap(My.Resources.alpha_24_photo)
            Case PackageFlag.Plugins
                NewPackageBlock.lblName.Image = New Bitmap(My.Resources.alpha_24_script)
            Case Else
                NewPackageBlock.lblName.Image = New Bitmap(My.Resources.alpha_24_blank)
        End Select

        NewPackageBlock.lblInstalled.BackColor = Color.White
        WorkBlockSetUpdateCheckmark(NewPackageBlock, curMan.CollectionKey, True)
        NewPackageBlock.lblDescription.Text = curMan.Description
        NewPackageBlock.lblUpdateNotes.BackColor = Color.White
        NewPackageBlock.lblUpdateNotes.Text = "[b]Update Info:[/b][p]" & curMan.UpdateNotes

        NewPackageBlock.chkInstallPackage.Enabled = False
        NewPackageBlock.chkInstallPackage.Visible = False

        If curMan.IsOptional Then
            If MyInstalledPackages.Contains(strManifest) Then
                If MyCatalog.NeedsUpdate(strManifest) Then
                    NewPackageBlock.chkInstallUpdate.Text = "This package will be updated if this box is checked."
                    NewPackageBlock.chkInstallUpdate.Visible = True
                    NewPackageBlock.chkInstallUpdate.Enabled = True
                    If CheckBoxSet Then
                        NewPackageBlock.chkInstallUpdate.Checked = tempCheckBoxStatus
                    Else
                        NewPackageBlock.chkInstallUpdate.Checked = True
                    End If
                Else
                    NewPackageBlock.chkInstallUpdate.Text = "This package does not require an update."
                    NewPackageBlock.chkInstallUpdate.Enabled = False
                    NewPackageBlock.chkInstallUpdate.Visible = False
                    NewPackageBlock.chkInstallUpdate.Checked = False
                End If
            End If
        Else
            If MyCatalog.NeedsUpdate(strManifest) Then
                NewPackageBlock.chkInstallUpdate.Text = "This package will be updated if this box is checked."
                NewPackageBlock.chkInstallUpdate.Visible = True
                NewPackageBlock.chkInstallUpdate.Enabled = True
                If CheckBoxSet Then
                    NewPackageBlock.chkInstallUpdate.Checked = tempCheckBoxStatus
                Else
                    NewPackageBlock.chkInstallUpdate.Checked = True
                End If
            Else
                NewPackageBlock.chkInstallUpdate.Text = "This package does not require an update."
                NewPackageBlock.chkInstallUpdate.Enabled = False
                NewPackageBlock.chkInstallUpdate.Visible = False
                NewPackageBlock.chkInstallUpdate.Checked = False
            End If
        End If

        NewPackageBlock.lnkMoreInfo.BackColor = Color.White
        If curMan.MoreInfoURL <> "" Then
            NewPackageBlock.lnkMoreInfo.Enabled = True
            NewPackageBlock.lnkMoreInfo.Visible = True
            NewPackageBlock.lnkMoreInfo.Text = "Link for more info: " & curMan.MoreInfoURL
            NewPackageBlock.lnkMoreInfo.LinkArea = New LinkArea(20, curMan.MoreInfoURL.Length)
            NewPackageBlock.lnkMoreInfo.Links(0).LinkData = curMan.MoreInfoURL
        Else
            NewPackageBlock.lnkMoreInfo.Enabled = False
            NewPackageBlock.lnkMoreInfo.Visible = False
        End If

        If curMan.DownloadFilesError Then
            NewPackageBlock.lblError.Visible = True
            NewPackageBlock.lblError.Enabled = True
            NewPackageBlock.lblError.Text = "One or more of the files in this package were not available from the update site, or they were the wrong files."
        Else
            NewPackageBlock.lblError.Visible = False
            NewPackageBlock.lblError.Enabled = False
        End If
        NewPackageBlock.pnlDetails.BackColor = Color.White
        NewPackageBlock.pnlDetails.Enabled = True
        NewPackageBlock.pnlDetails.Visible = True

        NewPackageBlock.chkInstallPackage.Enabled = False
        NewPackageBlock.chkInstallPackage.Visible = False

        NewPackageBlock.chkInstallUpdate.ForeColor = Color.Black
        If curMan.IsOptional Then
            NewPackageBlock.chkInstallUpdate.BackColor = Color.AliceBlue
        Else
            NewPackageBlock.chkInstallUpdate.BackColor = Color.MistyRose
        End If

        ' The version check comes last, so it overrides any saved or default checkbox state.
        If curMan.VersionIsNewer = True Then
            NewPackageBlock.lblError.Visible = True
            NewPackageBlock.lblError.Enabled = True
            NewPackageBlock.lblError.Text = "This package requires a newer version than you have! Version " & curMan.RequiredVersion & " is required and you have version " & MyCallerVersion.ToString() & ". This package can NOT be installed until you update the main program to the correct version."
            NewPackageBlock.chkInstallUpdate.Checked = False
            NewPackageBlock.chkInstallUpdate.Enabled = False
            NewPackageBlock.chkInstallUpdate.BackColor = Color.Gainsboro
        End If

        NewPackageBlock.ResizeContents()
        Loading = False
    End Sub

#End Region

#Region " Empty Block Code "

    ''' <summary>
    ''' Placeholder for when the catalog has no optional packages. It has no Tag and no handlers, so
    ''' it never changes catalog flags.
    ''' </summary>
    Private Sub OptionalPackagesBuildEmptyBlock()
        NewPackageBlock = New PackageBlock
        NewPackageBlock.Font = Me.Font
        NewPackageBlock.Width = 450
        If Instructions.FontSize > 0 Then
            NewPackageBlock.Width = CType(450 * (Instructions.FontSize / 8.25), Integer)
        End If
        NewPackageBlock.ShowAsUpdate = False
        pnlOptional.Controls.Add(NewPackageBlock)
        NewPackageBlock.ForeColor = Color.Black
        NewPackageBlock.BackColor = Color.Gray
        NewPackageBlock.chkInstallPackage.BackColor = Color.WhiteSmoke
        NewPackageBlock.lblName.BackColor = NewPackageBlock.BackColor
        NewPackageBlock.lblName.ForeColor = Color.White
        NewPackageBlock.lblName.Text = "No optional packages."
        NewPackageBlock.lblName.Image = New Bitmap(My.Resources.alpha_24_blank)
        NewPackageBlock.lblInstalled.BackColor = Color.White
        NewPackageBlock.lblInstalled.Text = "No optional packages."
        NewPackageBlock.lblInstalled.Image = New Bitmap(My.Resources.alpha_16_cross_disabled)
        NewPackageBlock.lblDescription.BackColor = Color.White
        NewPackageBlock.lblDescription.Text = "There are no optional packages available."
        NewPackageBlock.lblUpdateNotes.Visible = False
        NewPackageBlock.lnkMoreInfo.Visible = False
        NewPackageBlock.lnkMoreInfo.Enabled = False
        NewPackageBlock.lblError.Visible = False
        NewPackageBlock.lblError.Enabled = False
        NewPackageBlock.chkInstallUpdate.Text = "You can't install this."
        NewPackageBlock.chkInstallUpdate.Checked = False
        NewPackageBlock.chkInstallUpdate.Enabled = False
        NewPackageBlock.chkInstallUpdate.Visible = False
        NewPackageBlock.chkInstallUpdate.ForeColor = Color.Black
        NewPackageBlock.chkInstallUpdate.BackColor = Color.Honeydew
        NewPackageBlock.chkInstallPackage.Text = "Nothing to install"
        NewPackageBlock.chkInstallPackage.Checked = False
        NewPackageBlock.chkInstallPackage.Enabled = False
        NewPackageBlock.chkInstallPackage.Visible = False
        NewPackageBlock.ResizeContents()
    End Sub

    ''' <summary>
    ''' Placeholder for when nothing needs updating. It has no Tag, which makes DoUpdating discard
    ''' the saved checkbox choices while it is shown.
    ''' </summary>
    Private Sub WorkBuildEmptyBlock()
        NewPackageBlock = New PackageBlock
        NewPackageBlock.Font = Me.Font
        NewPackageBlock.Width = 450
        If Instructions.FontSize > 0 Then
            NewPackageBlock.Width = CType(450 * (Instructions.FontSize / 8.25), Integer)
        End If
        NewPackageBlock.ShowAsUpdate = True
        pnlPackages.Controls.Add(NewPackageBlock)
        NewPackageBlock.ForeColor = Color.Black
        NewPackageBlock.BackColor = Color.DarkGreen
        NewPackageBlock.lblName.BackColor = NewPackageBlock.BackColor
        NewPackageBlock.lblName.ForeColor = Color.White
        NewPackageBlock.lblName.Text = "Up to date!"
        NewPackageBlock.lblName.Image = New Bitmap(My.Resources.alpha_24_blank)
        NewPackageBlock.lblInstalled.BackColor = Color.White
        NewPackageBlock.lblInstalled.Text = "No files to update."
        NewPackageBlock.lblInstalled.Image = New Bitmap(My.Resources.alpha_16_tick)
        NewPackageBlock.lblDescription.Visible = False
        NewPackageBlock.lblUpdateNotes.BackColor = Color.White
        NewPackageBlock.lblUpdateNotes.Text = "All your files are up to date."
        NewPackageBlock.lblError.Visible = False
        NewPackageBlock.lblError.Enabled = False
        NewPackageBlock.lnkMoreInfo.Visible = False
        NewPackageBlock.lnkMoreInfo.Enabled = False
        NewPackageBlock.chkInstallUpdate.Text = "This package does not require an update."
        NewPackageBlock.chkInstallUpdate.Checked = False
        NewPackageBlock.chkInstallUpdate.Enabled = False
        NewPackageBlock.chkInstallUpdate.Visible = False
        NewPackageBlock.chkInstallUpdate.ForeColor = Color.Black
        NewPackageBlock.chkInstallUpdate.BackColor = Color.Honeydew
        NewPackageBlock.chkInstallPackage.Enabled = False
        NewPackageBlock.chkInstallPackage.Visible = False
        NewPackageBlock.NoCheckBox = True

        NewPackageBlock.ResizeContents()

    End Sub

#End Region

#Region " Check Box Display "

    ''' <summary>
    ''' Sets an optional block's status line from the checkbox and the catalog state. Checked and
    ''' installed tells whether an update will run; checked and not installed reads "Will be
    ''' installed."; unchecked and installed reads "will be removed"; anything else reads "Not
    ''' installed.".
    ''' </summary>
    Private Sub OptionalPackageBlockSetInstallCheckmark(ByVal NewPackageBlock As PackageBlock, ByVal curMan As UpdateManifest, ByVal IsChecked As Boolean)
        If IsChecked Then
            If MyInstalledPackages.Contains(curMan.CollectionKey) Then
                If MyCatalog.NeedsUpdate(curMan.CollectionKey) Then
                    If MyCatalog.WillBeUpdated(curMan.CollectionKey) Then
                        NewPackageBlock.lblInstalled.Text = "Already installed. (Will be updated.)"
                    Else
                        NewPackageBlock.lblInstalled.Text = "Already installed. (Won't be updated.)"
                    End If
                Else
                    NewPackageBlock.lblInstalled.Text = "Already installed."
                End If
            Else
                NewPackageBlock.lblInstalled.Text = "Will be installed."
            End If
            NewPackageBlock.lblInstalled.Image = New Bitmap(My.Resources.alpha_16_tick)
        Else
            If MyInstalledPackages.Contains(curMan.CollectionKey) Then
                NewPackageBlock.lblInstalled.Text = "Installed; will be removed."
                NewPackageBlock.lblInstalled.Image = New Bitmap(My.Resources.alpha_16_cross)
            Else
                NewPackageBlock.lblInstalled.Text = "Not installed."
                NewPackageBlock.lblInstalled.Image = New Bitmap(My.Resources.alpha_16_cross_disabled)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes an update block's status from FilesToUpdateCount plus any obsolete-file count. The
    ''' text describes the work as to be done when checked and as skipped when not; checked, 3 files
    ''' and 1 obsolete file give "3 files to update." followed by "1 obsolete file to be removed.".
    ''' </summary>
    Private Sub WorkBlockSetUpdateCheckmark(ByVal NewPackageBlock As PackageBlock, ByVal ManifestKey As String, ByVal IsChecked As Boolean)
        Dim strResult As String = ""
        Dim removecount As Integer = 0

        If IsChecked Then
            NewPackageBlock.lblInstalled.Image = New Bitmap(My.Resources.alpha_16_tick)
            If MyCatalog.FilesToUpdateCount(ManifestKey) = 1 Then
                strResult = MyCatalog.FilesToUpdateCount(ManifestKey) & " file to update."
            Else
                strResult = MyCatalog.FilesToUpdateCount(ManifestKey) & " files to update."
            End If
            removecount = MyCatalog.Comparison(ManifestKey).InstalledFilesNoLongerInManifest.Count
            If removecount > 0 Then
                If removecount = 1 Then
                    strResult &= removecount.ToString & " obsolete file to be removed."
                Else
                    strResult &= removecount.ToString & " obsolete files to be removed."
                End If
            End If
        Else
            NewPackageBlock.lblInstalled.Image = New Bitmap(My.Resources.alpha_16_cross)
            If MyCatalog.FilesToUpdateCount(ManifestKey) = 1 Then
                strResult = MyCatalog.FilesToUpdateCount(ManifestKey) & " file will not be updated."
            Else
                strResult = MyCatalog.FilesToUpdateCount(ManifestKey) & " files will not be updated."
            End If
            removecount = MyCatalog.Comparison(ManifestKey).InstalledFilesNoLongerInManifest.Count
            If removecount > 0 Then
                If removecount = 1 Then
                    strResult &= removecount.ToString & " obsolete file will not be removed."
                Else
                    strResult &= removecount.ToString & " obsolete files will not be removed."
                End If
            End If
        End If


        NewPackageBlock.lblInstalled.Text = strResult
    End Sub

#End Region

#End Region

#Region " Process Local Data "

    ''' <summary>
    ''' Full analysis pass, run from Main and again at the end of DoUpdating. It reads the caller
    ''' version and installed packages and loads manifests on the first pass only. It scans the
    ''' target folders, finds the files to update, re-applies version limits and marks packages that
    ''' need elevation. It then logs a report, checks whether the updater itself needs an update,
    ''' and rebuilds both panels.
    ''' </summary>
    Private Sub Work()
        Dim curMan As UpdateManifest

        Notify("--------------------------------------------------")

        If Not ManifestsDownloaded Then
            WaitingStart("Gathering data....")
        Else
            WaitingStart("Validating package data....")
        End If

        '-----------------------------------------
        '   Version
        '-----------------------------------------

        MyCallerVersion = GetFileVersionInfo(Instructions.Caller)
        Notify("Calling Program Version: " & MyCallerVersion.ToString, Priority.Red)


        '-----------------------------------------
        '   Find Installed Packages
        '-----------------------------------------

        MyInstalledPackages.ClearData()
        GetInstalledPackages()
        Notify(MyInstalledPackages.AllKeys.Count & " Installed Packages")


        '-----------------------------------------
        '   Get Remote Manifests
        '-----------------------------------------

        If Not ManifestsDownloaded Then

            ' Each first load starts a new catalog. Required packages default to install; optional
            ' ones only when already installed.
            MyCatalog = New Catalog
            GetProjectManifests()
            ManifestsDownloaded = True

            For Each curMan In MyCatalog
                curMan.VersionIsNewer = False
                curMan.IsMessageOnly = False
                If curMan.IsOptional Then
                    If MyInstalledPackages.Contains(curMan.CollectionKey) Then
                        MyCatalog.WillBeInstalled(curMan.CollectionKey) = True
                    End If
                Else
                    MyCatalog.WillBeInstalled(curMan.CollectionKey) = True
                End If

                ' A RequiredVersion newer than the caller makes the package message-only and not
                ' installed; an AlternateURL of "message only" or "message" also makes it
                ' message-only.
                If curMan.RequiredVersion.Trim <> "" Then
                    If VersionIsNewer(curMan.RequiredVersion, MyCallerVersion) Then
                        curMan.VersionIsNewer = True
                        curMan.IsMessageOnly = True
                        MyCatalog.WillBeInstalled(curMan.CollectionKey) = False
                    End If
                End If

                If curMan.AlternateURL.ToLower = "message only" OrElse curMan.AlternateURL.ToLower = "message" Then
                    curMan.IsMessageOnly = True
                End If
            Next


        Else
            ' Later passes keep the loaded manifests; only the comparison data is reset before the
            ' rescan.
            MyCatalog.ResetComparisonData()
        End If


        '-----------------------------------------
        '   Get Install Folder Data
        '-----------------------------------------

        ProgressStart(3, "Gathering local file data....")

        ' The file snapshot is rebuilt on every pass. CreateTree raises the progress maximum by
        ' each folder's top-level file count, on top of the 3 steps set above.
        MyInstalledData = New TreeFarm()
        If Instructions.TargetInstallFolder <> "" Then
            Notify("Gathering [Install Folder] data.")
            CreateTree(InstallFolderTarget, Instructions.TargetInstallFolder)
            ProgressAdd(1)
        End If

        '-----------------------------------------
        '   Get MyDocs Folder Data
        '-----------------------------------------

        If Instructions.TargetMyDocsFolder <> "" Then
            Notify("Gathering [MyDocs Folder] data.")
            CreateTree(MyDocsFolderTarget, Instructions.TargetMyDocsFolder)
            ProgressAdd(1)
        End If

        '-----------------------------------------
        '   Get ProgramData Folder Data
        '-----------------------------------------

        If Instructions.TargetProgramDataFolder <> "" Then
            Notify("Gathering [ProgramData Folder] data.")
            CreateTree(ProgramDataFolderTarget, Instructions.TargetProgramDataFolder)
            ProgressAdd(1)
        End If

        ProgressEnd()


        '-----------------------------------------
        '   Data Ready. Start processing.
        '-----------------------------------------
        WaitingStart("Processing update data and local file information....")

        WorkFindPackagesToUpdate()

        Notify("")
        Notify("Testing for Version requirements.", Priority.Blue)
        ' Version limits are applied again because WorkFindPackagesToUpdate has just set
        ' WillBeUpdated for every package needing an update; here both flags are cleared again for
        ' packages the caller's version can't take.
        For Each curMan In MyCatalog
            Notify("  " & curMan.Name, Priority.Blue)
            If curMan.RequiredVersion.Trim <> "" Then
                Notify("    has a version requirement: " & curMan.RequiredVersion.Trim)
                If VersionIsNewer(curMan.RequiredVersion, MyCallerVersion) Then
                    Notify("      Not Met.", Priority.Red)
                    curMan.VersionIsNewer = True
                    curMan.IsMessageOnly = True
                    MyCatalog.WillBeInstalled(curMan.CollectionKey) = False
                    MyCatalog.WillBeUpdated(curMan.CollectionKey) = False
                Else
                    Notify("      Met.")
                End If
            End If
        Next

        WaitingEnd()

        Notify("")
        Notify("Permissions?")
        Dim ElevationNeeded As Boolean = False
        ' A package needs the elevated helper when a target lies under Program Files and the
        ' package has files for it. Setup packages are excluded because DoSetupEXE runs their
        ' setup program elevated.
        For Each curMan In MyCatalog
            If MayNeedCopyBotForInstallFolder AndAlso curMan.HasFilesForInstallFolder AndAlso Not curMan.UseSetup Then
                curMan.RequiresCopyBot = True
                Notify(curMan.Name & " will require elevated permissions to install into the Install Folder.")
                ElevationNeeded = True
            End If
            If MayNeedCopyBotForProgramData AndAlso curMan.HasFilesForProgramData AndAlso Not curMan.UseSetup Then
                curMan.RequiresCopyBot = True
                Notify(curMan.Name & " will require elevated permissions to install into the ProgramData folder.")
                ElevationNeeded = True
            End If
        Next
        If Not ElevationNeeded Then Notify("No elevation required.")

        Notify("")
        Notify("Package statuses?")
        Dim strManifest As String
        For Each strManifest In MyCatalog.AllKeys
            Notify(strManifest)
            If MyCatalog(strManifest).IsOptional Then
                Notify("  Optional.")
                If Not MyInstalledPackages.Contains(strManifest) Then
                    Notify("  Optional and not installed, so not included.")
                    Continue For
                End If
            Else
                Notify("  Required.")
            End If
            Notify("  FilesInUpdate = " & MyCatalog.FilesInUpdateCount(strManifest))
            Notify("  UpdateFilesNotFound = " & MyCatalog.UpdateFilesNotFoundCount(strManifest))
            Notify("  UpdateFilesAlreadyInstalled = " & MyCatalog.UpdateFilesAlreadyInstalledCount(strManifest))
            Notify("  ObsoleteFilesInstalled = " & MyCatalog.Comparison(strManifest).InstalledFilesNoLongerInManifest.Count)
            Notify("  FilesToUpdate = " & MyCatalog.FilesToUpdateCount(strManifest))
        Next

        Notify("")
        Notify("There are " & MyCatalog.TotalFilesToUpdateCount() & " files to install, from these packages: ")
        For Each strManifest In MyCatalog.AllKeys
            If MyCatalog.NeedsUpdate(strManifest) Then
                If MyCatalog(strManifest).IsOptional Then
                    Notify(strManifest & " (Optional)")
                Else
                    Notify(strManifest)
                End If
                For Each curAction As ActionItem In MyCatalog(strManifest).ActionList
                    If curAction.UpdateThisItem Then
                        Notify("    " & curAction.LocalFile)
                    End If
                Next
            End If
        Next

        Notify("")
        Notify("There are " & MyCatalog.ObsoleteFilesToRemoveCount() & " obsolete files to remove, from these packages: ")
        For Each strManifest In MyCatalog.AllKeys
            If MyCatalog.Comparison(strManifest).InstalledFilesNoLongerInManifest.Count > 0 Then
                If MyCatalog(strManifest).IsOptional Then
                    Notify(strManifest & " (Optional)")
                Else
                    Notify(strManifest)
                End If
                For Each curAction As String In MyCatalog.Comparison(strManifest).InstalledFilesNoLongerInManifest
                    Notify("    " & curAction)
                Next
            End If
        Next
        Notify("")

        ' If the updater's own package needs an update, this call updates it and relaunches; once
        ' the new updater has started, the process ends inside it and the steps below don't run.
        CheckForUpdaterUpdates()


        WaitingStart("Building UI....")
        WorkBuildUpdatesUI()

        OptionalPackagesBuildUI()

        WaitingClear()

    End Sub

    ''' <summary>
    ''' Handles the "package updater" package when it needs an update and this is not already the
    ''' relaunched copy. It narrows MyCatalog to that one package, flags all its actions and
    ''' requires the elevated helper. It then runs DoUpdating in truncated mode and starts the new
    ''' updater.
    ''' </summary>
    Private Sub CheckForUpdaterUpdates()
        Dim curSid As ManifestComparisonData
        Dim ManifestToCheckFor As String = "Package Updater".ToLower
        Dim curMan As UpdateManifest

        If AlreadyInSecondUpdater Then Exit Sub

        If Not MyCatalog.Contains(ManifestToCheckFor) OrElse Not MyCatalog.NeedsUpdate(ManifestToCheckFor) Then Exit Sub

        Notify("")
        Notify("Package Updater requires updates. Running JUST THAT update now.", Priority.Red)

        Dim PackageUpdaterManifest As UpdateManifest = MyCatalog(ManifestToCheckFor)
        ' The catalog is replaced so that DoUpdating sees only this package; its flags are set
        ' here directly instead of by the comparison.
        MyCatalog = New Catalog
        MyCatalog.AddManifest(PackageUpdaterManifest)

        curSid = MyCatalog.Comparison(ManifestToCheckFor)
        For Each curMan In MyCatalog
            For Each copyaction As ActionItem In MyCatalog(ManifestToCheckFor).ActionList
                Notify("  Marking file '" & copyaction.GenericFile & "' for update.")
                copyaction.UpdateThisItem = True
                curSid.FilesToUpdate += 1
            Next
            curMan.RequiresCopyBot = True
            Notify("This package will require elevated permissions to install into the Install Folder.")

            MyCatalog.WillBeInstalled(curMan.CollectionKey) = True
            MyCatalog.WillBeUpdated(curMan.CollectionKey) = True

        Next

        Notify("Now only Package Updater should exist, and it should be flagged for updates!", Priority.Red)
        DoUpdating(True)
        RunNewUpdater()

    End Sub

    ''' <summary>
    ''' Copies the installed PackageUpdater.exe into WorkingFolder as PackageUpdater2.exe, and
    ''' PackageUpdaterElevated.exe into WorkingFolder, where DoCopyBot looks for it. It then starts
    ''' the copy with /2, plus /s in startup mode, and the quoted instructions file, and ends this
    ''' process. A missing or uncopyable file or a failed launch shows a message and returns False.
    ''' </summary>
    Private Function RunNewUpdater() As Boolean
        Notify("")
        Notify("Beginning process to run new updater.")

        Dim prog1 As String = "PackageUpdater.exe"
        Dim prog2 As String = "PackageUpdater2.exe"

        Dim prog1path As String = Instructions.TargetInstallFolder & prog1
        Dim prog2path As String = WorkingFolder & prog2

        Dim prog3name As String = "PackageUpdaterElevated.exe"
        Dim prog3path As String = Instructions.TargetInstallFolder & prog3name
        Dim prog4path As String = WorkingFolder & prog3name

        ' Any older helper in WorkingFolder is removed before the installed one is copied there.
        If My.Computer.FileSystem.FileExists(prog4path) Then
            My.Computer.FileSystem.DeleteFile(prog4path)
        End If

        If My.Computer.FileSystem.FileExists(prog1path) Then
            Try
                FileCopy(prog1path, prog2path)
            Catch ex As Exception
                Notify("Couldn't copy '" & prog1path & "' to '" & prog2path & "' so can't update.")
                MsgBox("Couldn't copy '" & prog1path & "' to '" & prog2path & "' so can't update.")
                Return False
            End Try
        Else
            Notify("Couldn't find '" & prog1path & "' so can't update.")
            MsgBox("Couldn't find '" & prog1path & "' so can't update.")
            Return False
        End If
        If My.Computer.FileSystem.FileExists(prog3path) Then
            Try
                FileCopy(prog3path, prog4path)
            Catch ex As Exception
                Notify("Couldn't copy '" & prog3path & "' to '" & prog4path & "' so can't update.")
                MsgBox("Couldn't copy '" & prog3path & "' to '" & prog4path & "' so can't update.")
                Return False
            End Try
        Else
            Notify("Couldn't find '" & prog3path & "' so can't update.")
            MsgBox("Couldn't find '" & prog3path & "' so can't update.")
            Return False
        End If

        Dim ParentStartInfo As New ProcessStartInfo

        ParentStartInfo.FileName = prog2path
        ' /2 tells the new instance it is the relaunched copy; /s keeps startup mode.
        If StartupMode Then
            ParentStartInfo.Arguments = "/2 /s " & vbQuote & Me.InstructionsFile & vbQuote
        Else
            ParentStartInfo.Arguments = "/2 " & vbQuote & Me.InstructionsFile & vbQuote
        End If

        Notify("Running the new Updater now. Once that's done, this one will quit, and the Log will continue in 'packageupdater2.log' when the next one starts.")
        Try
            Process.Start(ParentStartInfo)
        Catch ex As Exception
            MsgBox("Couldn't launch '" & prog2path & "' so can't update.")
            Me.Notify("Failed to launch the new Updater.", Priority.Red)
            Return False
        End Try
        ' End stops the whole process here, so the lines after it are not reached once the new
        ' updater has started.
        Notify("Terminating. See you next log file.")
        End
        Notify("How did I get here?", Priority.Red)
        Return True
    End Function


#End Region

#Region " Waiting Code "

    ''' <summary>
    ''' Pushes a waiting message and shows it. The panel is brought up and the buttons are disabled
    ''' when the stack held at most one message before the push. That covers the first call and any
    ''' call after a WaitingEnd that left a single entry.
    ''' </summary>
    Private Sub WaitingStart(Optional ByVal WaitingText As String = "Please wait....")
        lblWait.Text = WaitingText
        If WaitingMessages.Count <= 1 Then
            Cursor = Cursors.WaitCursor
            btnCancel.Enabled = False
            btnOkay.Enabled = False
            btnExit.Enabled = False
            pnlInfoText.Visible = False
            pnlPackages.Visible = False
            pnlWaiting.Visible = True
            pnlWaiting.Dock = DockStyle.Fill
            pnlWaiting.BringToFront()
        End If
        WaitingMessages.Add(WaitingText)
        Refresh()
    End Sub

    ''' <summary>
    ''' Pops the newest message while more than one remains and shows the one beneath it. With one
    ''' or none left, it leaves the stack as it is, hides the waiting panel and re-enables the form.
    ''' </summary>
    Private Sub WaitingEnd()
        Dim i As Integer = 0
        Dim AllDone As Boolean = False
        If WaitingMessages Is Nothing Then
            AllDone = True
        Else
            i = WaitingMessages.Count
            If i > 1 Then
                WaitingMessages.Remove(i)
                i = WaitingMessages.Count
                lblWait.Text = CType(WaitingMessages.Item(i), String)
                Refresh()
            Else
                AllDone = True
            End If
        End If

        If AllDone Then
            pnlWaiting.Visible = False
            pnlWaiting.Dock = DockStyle.Top
            pnlInfoText.Visible = True
            pnlPackages.Visible = True
            btnCancel.Enabled = True
            btnOkay.Enabled = True
            btnExit.Enabled = True
            Cursor = Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' Empties the stack and restores the form in one step; Work uses it at its end after several
    ''' WaitingStart calls without matching ends.
    ''' </summary>
    Private Sub WaitingClear()
        WaitingMessages.Clear()
        WaitingEnd()
    End Sub

#End Region

#Region " Button Clicks "

    Private Sub ClickedOK()
        DoUpdating()
    End Sub

    Private Sub ClickedCancel()
        ShutDown()
    End Sub

    Private Sub ClickedExit()
        Close()
    End Sub

    ''' <summary>
    ''' Relaunches the calling program with its arguments when one is set, then closes this form. A
    ''' failed launch is logged, and the form still closes.
    ''' </summary>
    Private Sub ShutDown()
        If Instructions.Caller <> "" Then
            Dim ParentStartInfo As New ProcessStartInfo
            ParentStartInfo.FileName = Instructions.Caller
            ParentStartInfo.Arguments = Instructions.CallerArgs
            Try
                Process.Start(ParentStartInfo)
            Catch ex As Exception
                LogLine("Couldn't launch '" & Instructions.Caller & "' so can't return.")
                Me.Notify("    Error: " & Err.Number & ": " & ex.Message & vbCrLf & "Stack Trace: " & vbCrLf & ex.StackTrace)
            End Try
        End If
        Close()
    End Sub

    ''' <summary>
    ''' Applies the current choices. It normalizes the flags: packages being uninstalled and
    ''' message-only ones are not updated, and newly chosen optional packages get every file. With
    ''' nothing to do it calls ShutDown. Otherwise it saves the checkboxes, queues removals, stages
    ''' source files, runs the in-process and then the elevated queue, and cleans up. Truncated
    ''' mode, used for the updater's self-update, stops there; otherwise it rewrites the
    ''' installed-package records and runs Work again.
    ''' </summary>
    Private Sub DoUpdating(Optional ByVal TruncateProcessForUpdaterUpdates As Boolean = False)
        Dim retval As Integer = 0
        Dim NewPackageBlock As PackageBlock
        Dim curMan As UpdateManifest
        Dim NeedsWork As Boolean = False

        WaitingStart("Working....")
        Notify("--------------------------------------------------")
        Notify("User Clicked OK. Begin Updating Process.")

        ' The queues are cleared so that instructions from an earlier pass don't run again.
        CopyBotInstructions.Clear()
        NonCopyBotInstructions.Clear()

        TempStorageHome = WorkingFolder & "install\"
        If Not My.Computer.FileSystem.DirectoryExists(TempStorageHome) Then
            My.Computer.FileSystem.CreateDirectory(TempStorageHome)
            Notify("Folder created: ", Priority.Blue, False)
            Notify(TempStorageHome)
        End If

        Notify("Packages that should be installed:")
        Notify(">")
        For Each curMan In MyCatalog
            Application.DoEvents()
            If MyCatalog.WillBeInstalled(curMan.CollectionKey) Then
                Notify("  " & curMan.Name)
            End If
        Next
        Notify("<")

        Notify("Packages that should NOT be installed:")
        Notify(">")
        For Each curMan In MyCatalog
            Application.DoEvents()
            If Not MyCatalog.WillBeInstalled(curMan.CollectionKey) Then
                Notify("  " & curMan.Name)
            End If
        Next
        Notify("<")

        Notify("Packages that are installed and should be removed:")
        Notify(">")
        For Each curMan In MyCatalog
            Application.DoEvents()
            If MyInstalledPackages.Contains(curMan.CollectionKey) AndAlso MyCatalog.WillBeInstalled(curMan.CollectionKey) = False Then
                Notify("  " & curMan.Name)
                ' A removal counts as work even when nothing is updated, so uninstall-only changes
                ' still proceed.
                NeedsWork = True
            End If
        Next
        Notify("<")

        Notify("Removing from Update list any package that is going to be uninstalled")
        Notify(">")
        For Each curMan In MyCatalog
            Application.DoEvents()
            ' An installed package being uninstalled must not also be updated, or its copies would
            ' run after its removals and bring the files back.
            If MyInstalledPackages.Contains(curMan.CollectionKey) AndAlso Not MyCatalog.WillBeInstalled(curMan.CollectionKey) AndAlso MyCatalog.WillBeUpdated(curMan.CollectionKey) Then
                Notify("  " & curMan.Name)
                MyCatalog.WillBeUpdated(curMan.CollectionKey) = False
            End If
        Next
        Notify("<")

        Notify("Removing from Update list any package that is Message Only")
        Notify(">")
        For Each curMan In MyCatalog
            Application.DoEvents()
            ' Message-only packages only show information, so they are never fetched or copied.
            If curMan.IsMessageOnly AndAlso MyCatalog.WillBeUpdated(curMan.CollectionKey) Then
                Notify("  " & curMan.Name)
                MyCatalog.WillBeUpdated(curMan.CollectionKey) = False
            End If
        Next
        Notify("<")

        Notify("Adding to Update list any Optional package that is going to be installed")
        Notify(">")
        For Each curMan In MyCatalog
            Application.DoEvents()
            If curMan.IsOptional Then
                If MyInstalledPackages.Contains(curMan.CollectionKey) Then
                    'even if it doesn't need an update
                    'If it is already installed, assume it is updated already
                    'may revisit this assumption.
                Else
                    If MyCatalog.WillBeInstalled(curMan.CollectionKey) Then
                        Notify("  " & curMan.Name)
                        MyCatalog.WillBeUpdated(curMan.CollectionKey) = True
                        ' A newly installed optional package gets every action flagged, whatever
                        ' the earlier comparison found.
                        curMan.ChangeUpdateStatusForAllActionItems(True)
                        NeedsWork = True
                    End If
                End If
            End If
        Next
        Notify("<")

        Notify("Packages to update:")
        Notify(">")
        For Each curMan In MyCatalog
            Application.DoEvents()
            If MyCatalog.WillBeUpdated(curMan.CollectionKey) Then
                Notify("  " & curMan.Name)
                NeedsWork = True
            End If
        Next
        Notify("<")

        ' With nothing to install, update or remove, the caller is relaunched and this form
        ' closes.
        If Not NeedsWork Then
            Notify("No work to be done.")
            ShutDown()
            Exit Sub
        End If

        ' Records each update block's checkbox under its package key so the Work call at the end
        ' can restore it. A block without a Tag, the "Up to date!" placeholder, discards the
        ' record.
        CheckBoxStatus = New Collection
        For Each cntrl As Control In pnlPackages.Controls
            If TypeOf cntrl Is PackageBlock Then
                NewPackageBlock = CType(cntrl, PackageBlock)
                If cntrl.Tag Is Nothing Then
                    CheckBoxStatus = Nothing
                    Exit For
                End If
                curMan = CType(cntrl.Tag, UpdateManifest)
                CheckBoxStatus.Add(NewPackageBlock.chkInstallUpdate.Checked, curMan.CollectionKey)
            End If
        Next

        WaitingStart("Pre-processing any needed file and folder removals....")

        ' Obsolete files that another installed or updated package still lists are dropped before
        ' the [DEL] lines are queued.
        PrecheckObsoleteFilesAgainstOtherPackages()

        ' Removals are queued before GetSourceFiles adds the [FOLDER] and [COPY] lines, so in each
        ' queue deletions run first and can't remove freshly copied files.
        PrepareRemovals()

        WaitingStart("Gathering source files....")
        GetSourceFiles()

        Notify("* Handling tasks that don't require elevated privileges.")
        ' The in-process queue runs before the elevated one; neither return code changes what
        ' happens next.
        retval = DoNonCopyBot()
        Select Case retval
            Case -1 'Cancelled

            Case 0 'OK

            Case 1 'Nothing done
                'Continue anyway.
        End Select


        Notify("* Handling tasks that require elevated privileges.")
        retval = DoCopyBot()

        ' Temporary files are deleted before the optional early exit, so the self-update path
        ' cleans up too.
        CleanUpTempFiles()

        ' The self-update path returns here, leaving the installed-package records and the UI to
        ' the relaunched updater.
        If TruncateProcessForUpdaterUpdates Then Exit Sub

        Select Case retval
            Case -1 'Cancelled

            Case 0 'OK

            Case 1 'Nothing done
                'Continue anyway.
        End Select


        UpdateInstalledPackages()

        ' Work rescans and rebuilds the UI while CheckBoxStatus still holds the saved choices; it
        ' is cleared only after Work returns.
        Work()
        CheckBoxStatus = Nothing

    End Sub

    ''' <summary>
    ''' Replaces the whole installedpackages folder with a manifest.xml for each catalog package
    ''' still flagged WillBeInstalled. Packages being removed lose their record, and
    ''' GetInstalledPackages reads the new manifests on the next pass. Package names that would
    ''' resolve outside the folder are skipped.
    ''' </summary>
    Private Sub UpdateInstalledPackages()
        Dim curMan As UpdateManifest
        Dim NewFolder As String
        Dim InstalledPackagesFolder As String
        Dim ActuallyInstalled As Boolean = False

        InstalledPackagesFolder = Instructions.TargetProgramDataFolder
        If InstalledPackagesFolder.EndsWith("\") Then
        Else
            InstalledPackagesFolder &= "\"
        End If
        InstalledPackagesFolder &= "installedpackages\"

        If My.Computer.FileSystem.DirectoryExists(InstalledPackagesFolder) Then
            ' Deleting the folder first drops the records of packages that are no longer installed
            ' or no longer in the catalog.
            My.Computer.FileSystem.DeleteDirectory(InstalledPackagesFolder, FileIO.DeleteDirectoryOption.DeleteAllContents)
        End If
        My.Computer.FileSystem.CreateDirectory(InstalledPackagesFolder)

        Notify("Updating installed packages data:")
        For Each curMan In MyCatalog
            'Only save for package if it is installed
            ActuallyInstalled = False
            If MyCatalog.WillBeInstalled(curMan.CollectionKey) Then ActuallyInstalled = True

            If ActuallyInstalled Then
                Notify("  " & curMan.Name)

                NewFolder = InstalledPackagesFolder & curMan.Name & "\"
                If Not IsInsideFolder(NewFolder, InstalledPackagesFolder) Then
                    Notify("  Skipping package name outside the installed packages folder.", Priority.Red)
                    Continue For
                End If
                My.Computer.FileSystem.CreateDirectory(NewFolder)
                curMan.FileSave(NewFolder & "manifest.xml", False)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Fills the package's obsolete-file list with each LocalFile of the installed manifest whose
    ''' lower-case form is not an ActionList key of the new manifest. The list is keyed by the
    ''' lower-case path and recreated on each call, so repeated Work passes start fresh. Packages
    ''' that aren't installed are left alone.
    ''' </summary>
    Private Sub GetInstalledPackageFilesThatDoNotMatchNewManifest(ByVal newMan As UpdateManifest)
        If Not MyInstalledPackages.Contains(newMan.CollectionKey) Then Exit Sub
        Notify("Checking for installed files that are no longer included in '" & newMan.Name & "'.")
        Dim OldMan As UpdateManifest = MyInstalledPackages(newMan.CollectionKey)
        Dim curSid As ManifestComparisonData = MyCatalog.Comparison(newMan.CollectionKey)
        curSid.InstalledFilesNoLongerInManifest = New Collection
        For Each curOldAction As ActionItem In OldMan.ActionList
            Application.DoEvents()
            If newMan.ActionList.Contains(curOldAction.LocalFile.ToLower) Then
                'If we have identical actions, then fine.
                'If we have changed versions, it will be reactivated in the other process.
            Else
                curSid.InstalledFilesNoLongerInManifest.Add(curOldAction.LocalFile, curOldAction.LocalFile.ToLower)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Walks every package's obsolete-file list and drops any file that another package flagged
    ''' WillBeUpdated or WillBeInstalled still lists, so a file that moved between packages is not
    ''' deleted. Matches are collected first and removed after the scan, so the list being
    ''' enumerated isn't changed inside its own loop.
    ''' </summary>
    Private Sub PrecheckObsoleteFilesAgainstOtherPackages()
        Dim newMan As UpdateManifest
        Dim curSid As ManifestComparisonData
        Dim i As Integer
        Dim ii As Integer
        Dim curOldFile As String
        Dim ContainsFileAlready As New Collection

        For i = 1 To MyCatalog.Count
            curSid = MyCatalog.Comparison(i)
            ContainsFileAlready.Clear()
            For Each curOldFile In curSid.InstalledFilesNoLongerInManifest
                For ii = 1 To MyCatalog.Count
                    newMan = MyCatalog(ii)
                    If MyCatalog.WillBeUpdated(newMan.CollectionKey) OrElse MyCatalog.WillBeInstalled(newMan.CollectionKey) Then

                    Else
                        Continue For
                    End If
                    If newMan.ActionList.Contains(curOldFile.ToLower) Then
                        ContainsFileAlready.Add(curOldFile, curOldFile.ToLower)
                        Exit For
                    End If
                Next
            Next
            For Each curOldFile In ContainsFileAlready
                curSid.InstalledFilesNoLongerInManifest.Remove(curOldFile.ToLower)
            Next
        Next

    End Sub

    ''' <summary>
    ''' Queues a [DEL] for each obsolete file of an installed package that still exists, then an
    ''' [RMDIR] for each existing folder in the new manifest's FolderList. The [RMDIR] step removes
    ''' only empty folders, so folders that still hold files remain.
    ''' </summary>
    Private Sub PrepareObsoleteFileRemovals(ByVal newMan As UpdateManifest)
        If Not MyInstalledPackages.Contains(newMan.CollectionKey) Then Exit Sub

        Dim targetfilename As String
        Dim foldername As String
        Dim curSid As ManifestComparisonData = MyCatalog.Comparison(newMan.CollectionKey)
        If curSid.InstalledFilesNoLongerInManifest.Count = 0 Then Exit Sub

        Notify("Creating any needed Removal instructions for obsolete files in '" & newMan.Name & "'.")
        For Each curOldFileName As String In curSid.InstalledFilesNoLongerInManifest
            Application.DoEvents()
            targetfilename = curOldFileName
            targetfilename = Replace(targetfilename, InstallFolderTarget & "\", Instructions.TargetInstallFolder)
            targetfilename = Replace(targetfilename, MyDocsFolderTarget & "\", Instructions.TargetMyDocsFolder)
            targetfilename = Replace(targetfilename, ProgramDataFolderTarget & "\", Instructions.TargetProgramDataFolder)
            If Not IsInsideTargetFolders(targetfilename) Then Continue For

            If My.Computer.FileSystem.FileExists(targetfilename) Then
                Notify("  [DEL] " & targetfilename)
                If newMan.RequiresCopyBot Then
                    CopyBotInstructions.Add("[DEL] " & targetfilename)
                Else
                    NonCopyBotInstructions.Add("[DEL] " & targetfilename)
                End If
            End If
        Next
        Dim i As Integer
        ' Folders are walked from last to first, so when parents are listed before their
        ' subfolders the deeper folders are tried first.
        For i = newMan.FolderList.Count To 1 Step -1
            foldername = newMan.FolderList.Item(i)
            targetfilename = foldername
            targetfilename = Replace(targetfilename, InstallFolderTarget & "\", Instructions.TargetInstallFolder)
            targetfilename = Replace(targetfilename, MyDocsFolderTarget & "\", Instructions.TargetMyDocsFolder)
            targetfilename = Replace(targetfilename, ProgramDataFolderTarget & "\", Instructions.TargetProgramDataFolder)
            If Not IsInsideTargetFolders(targetfilename) Then Continue For

            If My.Computer.FileSystem.DirectoryExists(targetfilename) Then
                Notify("  [RMDIR] " & targetfilename)
                If newMan.RequiresCopyBot Then
                    CopyBotInstructions.Add("[RMDIR] " & targetfilename)
                Else
                    NonCopyBotInstructions.Add("[RMDIR] " & targetfilename)
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Queues removals for every catalog package. Obsolete files go through
    ''' PrepareObsoleteFileRemovals. For installed packages no longer flagged WillBeInstalled, every
    ''' file and folder of the installed manifest is queued. Each resolved path must lie in a target
    ''' folder and exist at queue time.
    ''' </summary>
    Private Sub PrepareRemovals()
        Dim targetfilename As String
        Dim foldername As String
        Dim curMan As UpdateManifest
        Dim OldMan As UpdateManifest
        Dim curActn As ActionItem
        Dim i As Integer

        '------------------------------------------------------
        ' Check and queue files to remove before attempting to read them.
        '------------------------------------------------------

        Notify("* Creating any needed Removal instructions.")

        '------------------------------------------------------
        ' Remove old files listed in any package but not listed in the new ones.
        '------------------------------------------------------

        For Each curMan In MyCatalog
            PrepareObsoleteFileRemovals(curMan)
            If MyInstalledPackages.Contains(curMan.CollectionKey) Then
                OldMan = MyInstalledPackages(curMan.CollectionKey)

                If Not MyCatalog.WillBeInstalled(curMan.CollectionKey) Then
                    'NOT going to install.

                    MyCatalog.WillBeInstalled(curMan.CollectionKey) = False

                    Notify("Removing all installed files for package '" & OldMan.Name & "'.")

                    For Each curActn In OldMan.ActionList
                        Application.DoEvents()
                        targetfilename = curActn.LocalFile
                        targetfilename = Replace(targetfilename, InstallFolderTarget & "\", Instructions.TargetInstallFolder)
                        targetfilename = Replace(targetfilename, MyDocsFolderTarget & "\", Instructions.TargetMyDocsFolder)
                        targetfilename = Replace(targetfilename, ProgramDataFolderTarget & "\", Instructions.TargetProgramDataFolder)
                        If Not IsInsideTargetFolders(targetfilename) Then Continue For

                        If My.Computer.FileSystem.FileExists(targetfilename) Then
                            Notify("  [DEL] " & targetfilename)
                            If curMan.RequiresCopyBot Then
                                CopyBotInstructions.Add("[DEL] " & targetfilename)
                            Else
                                NonCopyBotInstructions.Add("[DEL] " & targetfilename)
                            End If
                        End If
                    Next

                    For i = OldMan.FolderList.Count To 1 Step -1
                        foldername = OldMan.FolderList.Item(i)
                        targetfilename = foldername
                        targetfilename = Replace(targetfilename, InstallFolderTarget & "\", Instructions.TargetInstallFolder)
                        targetfilename = Replace(targetfilename, MyDocsFolderTarget & "\", Instructions.TargetMyDocsFolder)
                        targetfilename = Replace(targetfilename, ProgramDataFolderTarget & "\", Instructions.TargetProgramDataFolder)
                        If Not IsInsideTargetFolders(targetfilename) Then Continue For
                        If My.Computer.FileSystem.DirectoryExists(targetfilename) Then
                            Notify("  [RMDIR] " & targetfilename)
                            If curMan.RequiresCopyBot Then
                                CopyBotInstructions.Add("[RMDIR] " & targetfilename)
                            Else
                                NonCopyBotInstructions.Add("[RMDIR] " & targetfilename)
                            End If
                        End If
                    Next
                End If
            Else
                'If an older version is not installed, there nothing to remove.
            End If
        Next

    End Sub

    ''' <summary>
    ''' Deletes the staging folder, copybot.txt and the download folder, with up to four attempts
    ''' each; the helper copy in WorkingFolder is kept.
    ''' </summary>
    Private Sub CleanUpTempFiles()
        Dim TempStorageFolder As String = WorkingFolder & "install\"
        Dim CopyBotFile As String = WorkingFolder & "copybot.txt"
        Dim CopyBotName As String = "PackageUpdaterElevated.exe"
        Dim CopyBotPath As String = WorkingFolder & CopyBotName

        DeleteFolder(TempStorageFolder)
        DeleteFile(CopyBotFile)
        DeleteFolder(TempWebDownloadFolder)
    End Sub

#Region " Processing Data "

    ''' <summary>
    ''' Runs a setup package's program elevated with SetupFileArgs after a confirmation box, and
    ''' returns its exit code. It returns -1 when the user cancels or the file is missing.
    ''' </summary>
    Private Function DoSetupEXE(ByVal FileToRun As String, ByVal curMan As UpdateManifest) As Integer
        Dim retval As Integer = 0

        WaitingStart("Please wait for the other process to finish....")

        If My.Computer.FileSystem.FileExists(FileToRun) Then
            Dim msg As String = ""
            msg = "Part of your update is being installed with a Setup program."
            msg &= vbCrLf & vbCrLf & "Windows may ask your permission to run the process '" & curMan.ZipFile
            msg &= "' with elevated permissions. The update can not complete correctly if you do not grant that permission."
            msg &= vbCrLf & vbCrLf & "Please click OK now to begin, and click Yes when Windows requests your permission."

            Dim tempRes As MsgBoxResult = MsgBox(msg, MsgBoxStyle.Question Or MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical, "Allow update to continue?")
            If tempRes <> MsgBoxResult.Ok Then
                Me.Notify("Permission denied to continue with elevated process.", Priority.Red)
                WaitingEnd()
                Return -1
            End If
        Else
            Me.Notify("Can't continue because the elevated process can't be started (" & FileToRun & " is missing).", Priority.None)
            MsgBox("Can't continue because the elevated process can't be started (" & FileToRun & " is missing).")
            Return -1
        End If
        Me.Notify("DoSetupEXE = " & FileToRun)
        Me.Notify("DoSetupEXE Args = " & curMan.SetupFileArgs)
        Notify("Running elevated process.")


        retval = StartElevated(FileToRun, curMan.SetupFileArgs)

        Notify("Program = " & Application.ProductName)
        Notify("Back again.")
        Select Case retval
            Case 0      'OK
            Case 1      'Nothing done

        End Select
        Notify("externalresult = " & CStr(retval))
        WaitingEnd()
        Return retval
    End Function

    ''' <summary>
    ''' Runs the in-process queue. It returns 1 when the queue is empty and 0 after running it,
    ''' whatever the individual operations did.
    ''' </summary>
    Private Function DoNonCopyBot() As Integer
        If NonCopyBotInstructions.Count = 0 Then
            Return 1
        Else
            ProcessCopyBotInstructions(NonCopyBotInstructions)
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Writes the elevated queue to copybot.txt, one instruction per line, and asks the user to
    ''' allow elevation. It then runs PackageUpdaterElevated.exe from WorkingFolder with the quoted
    ''' file path as its only argument. Returns 1 for an empty queue, -1 for cancel or a missing
    ''' helper, otherwise the helper's exit code.
    ''' </summary>
    Private Function DoCopyBot() As Integer
        Dim CopyBotName As String = "PackageUpdaterElevated.exe"
        Dim CopyBotPath As String = WorkingFolder & CopyBotName

        Dim CopyBotFile As String = WorkingFolder & "copybot.txt"
        Dim param1 As String = vbQuote & CopyBotFile & vbQuote
        Dim retval As Integer = 0

        Dim filewriter As StreamWriter
        Dim curline As String

        If CopyBotInstructions.Count = 0 Then
            Notify("No operations to perform. Not running " & CopyBotPath & ".")
            WaitingEnd()
            Return 1
        End If

        ' A StreamWriter opened on a path replaces any older copybot.txt.
        filewriter = New StreamWriter(CopyBotFile)
        Notify("CopyBot instructions:")
        For Each curline In CopyBotInstructions
            filewriter.WriteLine(curline)
            Notify("  " & curline)
        Next
        filewriter.Flush()
        filewriter.Close()

        ' The current waiting message is ended and a new one pushed, so the panel reflects the
        ' external process.
        WaitingEnd()
        WaitingStart("Please wait for the other process to finish....")

        If My.Computer.FileSystem.FileExists(CopyBotPath) Then
            Dim msg As String = ""
            msg = "You will need to grant permission to access your Program Files."
            msg &= vbCrLf & vbCrLf & "In order to continue, you must give permission to run the process '" & CopyBotName
            msg &= "' with elevated permissions. Accessing files in your Program Files folder requires this permission."
            msg &= vbCrLf & vbCrLf & "Please click OK now to begin, and click Yes when Windows requests your permission."

            Dim tempRes As MsgBoxResult = MsgBox(msg, MsgBoxStyle.Question Or MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical, "Allow update to continue?")
            If tempRes <> MsgBoxResult.Ok Then
                Me.Notify("Permission denied to continue with elevated process.", Priority.Red)
                WaitingEnd()
                Return -1
            End If
        Else
            Me.Notify("Can't continue because the elevated process can't be started (" & CopyBotPath & " is missing).", Priority.None)
            MsgBox("Can't continue because the elevated process can't be started (" & CopyBotPath & " is missing).")
            Return -1
        End If
        Me.Notify("CopyBot = " & CopyBotPath)
        Me.Notify("CopyBot Args = " & param1)
        Notify("Running elevated process.")

        retval = StartElevated(CopyBotPath, param1)

        Notify("Program = " & Application.ProductName)
        Notify("Back again.")
        Select Case retval
            Case 0      'OK
            Case 1      'Nothing done

        End Select
        WaitingEnd()
        Return retval
    End Function

    ''' <summary>
    ''' Runs instruction lines in order. "[FOLDER] path" creates a folder, "[COPY] src [TO] dest"
    ''' copies with overwrite, "[DEL] path" deletes a file, and "[RMDIR] path" deletes a folder only
    ''' when it is empty. Each failure is logged and the next line runs; unknown lines are logged as
    ''' such. Inside this method the parameter hides the form's Instructions field. DoCopyBot writes
    ''' the same line format to copybot.txt.
    ''' </summary>
    Private Sub ProcessCopyBotInstructions(ByVal Instructions As Collection)
        Dim foldername As String
        Dim posit As Integer
        Dim source As String
        Dim dest As String
        Dim operation As String

        ProgressStart(Instructions.Count, "Processing files....")

        For Each operation In Instructions
            Application.DoEvents()
            If operation.Trim = "" Then Continue For
            LogLine(operation)
            ProgressAdd(1)
            ' Do Create folder Process
            If operation.StartsWith("[FOLDER]") Then
                ' Mid skips the tag: "[FOLDER]" is 8 characters, so the path starts at 9; likewise
                ' from 7 for "[COPY]", 6 for "[DEL]" and 8 for "[RMDIR]".
                foldername = Mid(operation, 9).Trim
                Try
                    My.Computer.FileSystem.CreateDirectory(foldername)
                Catch ex As Exception
                    LogLine("Error trying to create folder: " & foldername)
                    Continue For
                End Try
                LogLine("Folder created.")
                Continue For
            End If

            ' Do COPY Process
            If operation.StartsWith("[COPY]") Then
                operation = Mid(operation, 7).Trim
                ' Splits at the first "[TO]": in "C:\a\x.dll [TO] C:\App\x.dll" it sits at 12, so
                ' the source is characters 1 to 11 trimmed to "C:\a\x.dll" and the destination is
                ' everything from 16, trimmed to "C:\App\x.dll".
                posit = InStr(operation, "[TO]")
                If posit > 0 Then
                    source = Mid(operation, 1, posit - 1).Trim
                    dest = Mid(operation, posit + 4).Trim
                    Try
                        My.Computer.FileSystem.CopyFile(source, dest, True)
                    Catch ex As Exception
                        LogLine("Error trying to copy file '" & source & "' to '" & dest & "'.")
                        Continue For
                    End Try
                    LogLine("File copied.")
                Else
                    LogLine("No [TO] marker found. Can't copy a file to nowhere.")
                End If
                Continue For
            End If

            ' Do DEL Process
            If operation.StartsWith("[DEL]") Then
                dest = Mid(operation, 6).Trim
                Try
                    My.Computer.FileSystem.DeleteFile(dest)
                Catch ex As IO.IOException
                    LogLine("IO Error trying to delete file: " & dest)
                    Continue For
                Catch ex As Exception
                    LogLine("Error trying to delete file: " & dest)
                    Continue For
                End Try
                LogLine("File deleted.")
                Continue For
            End If

            ' Do RMDIR Process
            If operation.StartsWith("[RMDIR]") Then
                dest = Mid(operation, 8).Trim
                Try
                    ' ThrowIfDirectoryNonEmpty makes a folder that still holds anything fail with
                    ' an IOException, which is logged; such folders stay in place.
                    My.Computer.FileSystem.DeleteDirectory(dest, FileIO.DeleteDirectoryOption.ThrowIfDirectoryNonEmpty)
                Catch ex As IO.IOException
                    '"The directory you are deleting is not empty."
                    If Err.Number = 57 Then
                        LogLine("Folder not deleted. Folder is not empty.")
                    Else
                        LogLine("IO Error trying to delete folder: " & dest & "Error: " & Err.Number & ": " & ex.Message)
                    End If
                    Continue For
                Catch ex As Exception
                    LogLine("Error trying to delete folder: " & dest & "Error: " & Err.Number & ": " & ex.Message)
                    Continue For
                End Try
                LogLine("Folder deleted.")
                Continue For
            End If

            LogLine("Unknown command.")
        Next
        ProgressEnd()
    End Sub

    ''' <summary>
    ''' Starts a program without waiting for it; returns False and logs when the start throws.
    ''' </summary>
    Private Function StartProcess(ByVal ProcessName As String, Optional ByVal args As String = "") As Boolean
        Dim ParentStartInfo As New ProcessStartInfo
        ParentStartInfo.FileName = ProcessName
        ParentStartInfo.Arguments = args
        Try
            Process.Start(ParentStartInfo)
        Catch ex As Exception
            Me.Notify("StartProcess: " & Err.Number & ": " & ex.Message & vbCrLf & "Stack Trace: " & vbCrLf & ex.StackTrace)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Starts appname with the "runas" verb, which asks Windows for elevation and needs
    ''' UseShellExecute. It then blocks until the program exits and returns its exit code. Errors
    ''' while starting or waiting are logged.
    ''' </summary>
    Private Function StartElevated(ByVal appname As String, Optional ByVal args As String = "") As Integer
        Dim retval As Integer = 0
        Dim myprocess As Process
        Dim myprocessinfo As New ProcessStartInfo

        myprocessinfo.UseShellExecute = True
        myprocessinfo.WorkingDirectory = Environment.CurrentDirectory

        myprocessinfo.FileName = appname
        myprocessinfo.Arguments = args
        myprocessinfo.Verb = "runas"
        myprocessinfo.WindowStyle = ProcessWindowStyle.Normal

        myprocess = New Process
        Try
            myprocess.StartInfo = myprocessinfo
            AddHandler myprocess.Exited, New EventHandler(AddressOf Me.MyProcessExited)
            myprocess.SynchronizingObject = Me
            myprocess.Start()
            Notify("Waiting on external app....")
            ' WaitForExit blocks the UI thread, which is why the callers show the waiting panel
            ' beforehand.
            myprocess.WaitForExit()
            Notify("Process exit code: " & myprocess.ExitCode)
            retval = myprocess.ExitCode
            myprocess.Close()
        Catch ex As Exception
            Me.Notify("StartElevated: " & Err.Number & ": " & ex.Message & vbCrLf & "Stack Trace: " & vbCrLf & ex.StackTrace)
        End Try
        Return retval
    End Function

    Private Sub MyProcessExited(ByVal [source] As System.Object, ByVal e As System.EventArgs)
    End Sub

#End Region

#End Region

#Region "Login Code"

    ''' <summary>
    ''' Returns a credential for the manifest's site. A stored entry pre-fills the login dialog
    ''' after UnprotectString. On OK, a non-empty user and password are protected again into the
    ''' credential and saved in AllCredentials, unless the user chose not to save; in that case any
    ''' stored entry is removed. Cancel or an empty field shows a message and returns Nothing.
    ''' </summary>
    Private Function NeedLoginInfo(ByVal curMan As UpdateManifest) As LoginCredential
        Dim curCred As New LoginCredential
        curCred.SiteName = curMan.Credential

        Dim DoNotSaveLogin As Boolean = False

        Dim ShowPassword As Boolean = False

        Dim userpass As String = ""
        Dim passpass As String = ""

        If MySettings.AllCredentials.Contains(curMan.Credential) Then
            ' The stored object replaces the new one, so the fields set below update that same
            ' entry.
            curCred = CType(MySettings.AllCredentials.Item(curMan.Credential), LoginCredential)
            If curCred.User <> "" Then
                userpass = UnprotectString(curCred.User, "")
            End If
            If curCred.Password <> "" Then
                passpass = UnprotectString(curCred.Password, "")
            End If
        End If

        DoNotSaveLogin = MySettings.DoNotSaveCredentials
        ShowPassword = MySettings.ShowPassword

        'Do Password popup
        If GetCredentials(curMan.Credential, userpass, passpass, DoNotSaveLogin, ShowPassword) Then
            MySettings.DoNotSaveCredentials = DoNotSaveLogin
            MySettings.ShowPassword = ShowPassword
            If userpass <> "" AndAlso passpass <> "" Then
                curCred.User = ProtectString(userpass, "")
                curCred.Password = ProtectString(passpass, "")

                ' Any stored entry is removed whether or not saving is wanted; when saving, the
                ' new one is added afterwards so the key is never added twice.
                If DoNotSaveLogin Then
                    If MySettings.AllCredentials.Contains(curMan.Credential) Then
                        MySettings.AllCredentials.Remove(curMan.Credential)
                    End If
                Else
                    'My Settings file has to have a pointer to the folder with the passwords in it,
                    'since they are stored on a per-SITE basis, not on a per-program basis.
                    If MySettings.AllCredentials.Contains(curMan.Credential) Then
                        MySettings.AllCredentials.Remove(curMan.Credential)
                    End If
                    MySettings.AllCredentials.Add(curCred, curCred.CollectionKey)
                End If
            End If
        Else
            userpass = ""
            passpass = ""
            curCred = Nothing
        End If
        If userpass = "" OrElse passpass = "" Then
            MsgBox("Without correct login info, updates can not be downloaded.")
            curCred = Nothing
        End If
        Return curCred
    End Function

    ''' <summary>
    ''' Shows the login dialog pre-filled with the ByRef values and writes the edited values back on
    ''' OK. On cancel, the user and password come back empty and False is returned.
    ''' </summary>
    Private Function GetCredentials(ByVal SiteName As String, ByRef LoginUser As String, ByRef LoginPass As String, ByRef DoNotSaveLogin As Boolean, ByRef ShowPassword As Boolean) As Boolean
        Dim RetVal As Boolean = False

        Dim loginform As New frmLogin
        loginform.Hide()
        loginform.Font = Me.Font
        loginform.SiteName = SiteName
        loginform.Password = LoginPass
        loginform.Login = LoginUser
        loginform.DoNotSaveLogin = DoNotSaveLogin
        loginform.ShowPassword = ShowPassword
        loginform.ShowDialog()

        If Not loginform.Canceled Then
            LoginUser = loginform.Login
            LoginPass = loginform.Password
            DoNotSaveLogin = loginform.DoNotSaveLogin
            ShowPassword = loginform.ShowPassword
            RetVal = True
        Else
            LoginUser = ""
            LoginPass = ""
            RetVal = False
        End If
        loginform.Dispose()

        Return RetVal
    End Function

    ''' <summary>
    ''' Deletes a file if it exists, retrying immediately on failure: RetryCount 0, 1, 2 and 3 make
    ''' four attempts before False is returned. A file that isn't there counts as success.
    ''' </summary>
    Private Function DeleteFile(ByVal filename As String, Optional ByVal RetryCount As Integer = 0) As Boolean
        Dim retval As Boolean = False
        If My.Computer.FileSystem.FileExists(filename) Then
            ' Remove old if needed
            Try
                My.Computer.FileSystem.DeleteFile(filename)
            Catch ex As Exception
                If RetryCount >= 3 Then Return False
                Return DeleteFile(filename, RetryCount + 1)
            End Try
        End If
        Return True
    End Function

    ''' <summary>
    ''' Deletes a folder with all its contents if it exists, with the same four attempts as
    ''' DeleteFile; a missing folder counts as success.
    ''' </summary>
    Private Function DeleteFolder(ByVal foldername As String, Optional ByVal RetryCount As Integer = 0) As Boolean
        Dim retval As Boolean = False
        If My.Computer.FileSystem.DirectoryExists(foldername) Then
            ' Remove old if needed
            Try
                My.Computer.FileSystem.DeleteDirectory(foldername, FileIO.DeleteDirectoryOption.DeleteAllContents)
            Catch ex As Exception
                If RetryCount >= 3 Then Return False
                Return DeleteFolder(foldername, RetryCount + 1)
            End Try
        End If
        Return True
    End Function

#End Region

#Region " Progress Code "

    ''' <summary>
    ''' Resets the bar to 0 with a new maximum and shows it with the prompt.
    ''' </summary>
    Public Sub ProgressStart(Optional ByVal MaxSteps As Integer = 100, Optional ByVal Prompt As String = "Working...")
        lblProgressBar.Text = Prompt
        progressBar.Maximum = MaxSteps
        progressBar.Value = 0
        progressBar.Visible = True
        lblProgressBar.Visible = True
        lblProgressBar.Refresh()
    End Sub

    ''' <summary>
    ''' Adds steps and clamps at the maximum: a value of 108 plus 5 with a maximum of 110 ends at
    ''' 110.
    ''' </summary>
    Public Sub ProgressAdd(ByVal Steps As Integer)
        If progressBar.Value + Steps > progressBar.Maximum Then
            progressBar.Value = progressBar.Maximum
        Else
            progressBar.Value = progressBar.Value + Steps
            progressBar.Refresh()
        End If
    End Sub

    Public Function ProgressValue() As Integer
        Return progressBar.Value
    End Function

    Public Function ProgressMax() As Integer
        Return progressBar.Maximum
    End Function

    Public Sub ProgressEnd()
        progressBar.Visible = False
        lblProgressBar.Visible = False
    End Sub

#End Region

#Region " Log Code "

    ''' <summary>
    ''' Buffers a line and writes the buffer at once. Before InitLogging opens the file the stream
    ''' is Nothing, so lines wait in LogLines.
    ''' </summary>
    Private Sub LogLine(ByVal Text As String)
        LogLines.Add(Text)
        WriteAllLogLines()
    End Sub

    ''' <summary>
    ''' Starts a fresh log in WorkingFolder: the old file is deleted, ignoring errors, and the file
    ''' is reopened for appending. The relaunched copy uses packageupdater2.log, which leaves the
    ''' first log in place.
    ''' </summary>
    Private Sub InitLogging()
        LogFile = WorkingFolder & "packageupdater.log"
        If AlreadyInSecondUpdater Then LogFile = WorkingFolder & "packageupdater2.log"

        If My.Computer.FileSystem.FileExists(LogFile) Then
            Try
                My.Computer.FileSystem.DeleteFile(LogFile)
            Catch ex As Exception

            End Try
        End If
        MyLogStream = My.Computer.FileSystem.OpenTextFileWriter(LogFile, True)

        ' Time and date are inserted ahead of the lines buffered since start-up: with [a, b]
        ' buffered, the time goes to position 1 and then the date, giving [date, time, a, b].
        LogLines.Add(Now.ToLongTimeString, , 1)
        LogLines.Add(Now.ToLongDateString, , 1)
        WriteAllLogLines()
    End Sub

    ''' <summary>
    ''' Writes and flushes every buffered line, then empties the buffer; it does nothing while no
    ''' stream is open.
    ''' </summary>
    Private Sub WriteAllLogLines()
        Dim templine As String
        If MyLogStream Is Nothing Then Exit Sub
        For Each templine In LogLines
            MyLogStream.Write(templine & vbCrLf)
        Next
        MyLogStream.Flush()
        LogLines.Clear()
    End Sub

    Private Sub CloseLogging()
        If MyLogStream Is Nothing Then Exit Sub
        WriteAllLogLines()
        MyLogStream.Flush()
        MyLogStream.Close()
    End Sub

#End Region

#Region " Main Program "

    ''' <summary>
    ''' Start-up: reads the switches and instructions path from the command line, derives the
    ''' folders, opens the log, and loads preferences and instructions. It sets the title and font,
    ''' decides whether Program Files targets need the elevated helper, shows the form and runs
    ''' Work. In startup mode it shuts down when no required or installed optional package needs an
    ''' update.
    ''' </summary>
    Public Sub Main()
        Dim curLogText As String
        Dim thispart As String = ""
        Notify("Program = " & Application.ProductName)
        Notify("Version = " & Application.ProductVersion)
        Application.EnableVisualStyles()

        If My.Application.CommandLineArgs.Count > 0 Then
            ' /s sets startup mode and /2 marks the relaunched copy. Any other argument is taken
            ' as the instructions file, the last one winning, and thispart, filled by
            ' ReturnFileNameAndPath, becomes WorkingFolder when it is not empty.
            For Each curLogText In My.Application.CommandLineArgs
                Notify("Command line item: " & curLogText)
                Select Case curLogText.ToLower
                    Case "/s"
                        StartupMode = True
                    Case "/2"
                        AlreadyInSecondUpdater = True
                    Case Else
                        Me.InstructionsFile = curLogText
                        ReturnFileNameAndPath(InstructionsFile, curLogText, thispart)
                        If thispart <> "" AndAlso Not thispart.EndsWith("\") Then thispart &= "\"
                End Select
            Next
        End If
        Me.AppDataFolder = System.Windows.Forms.Application.UserAppDataPath
        Dim temppos As Integer = AppDataFolder.LastIndexOf(Me.ProductVersion)
        If temppos > 0 Then AppDataFolder = AppDataFolder.Substring(0, temppos)
        If Not Me.AppDataFolder.EndsWith("\") Then Me.AppDataFolder &= "\"
        ProgramFolder = Application.StartupPath
        If Not Me.ProgramFolder.EndsWith("\") Then Me.ProgramFolder &= "\"
        WorkingFolder = Me.AppDataFolder
        If thispart <> "" Then WorkingFolder = thispart
        TempWebDownloadFolder = WorkingFolder & "downloads\"

        MyDocsFolder = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        If Not MyDocsFolder.EndsWith("\") Then MyDocsFolder &= "\"
        MyDocsFolder &= "Package Updater\"

        ProgramFilesFolderBegins = My.Computer.FileSystem.SpecialDirectories.ProgramFiles
        ' The Program Files path is cut before any "(x86" so that only its leading part is used in
        ' the prefix tests below.
        temppos = InStr(ProgramFilesFolderBegins.ToLower, "(x86")
        If temppos > 0 Then
            ProgramFilesFolderBegins = Mid(ProgramFilesFolderBegins, 1, temppos - 1)
        End If

        InitLogging()

        Notify("AppDataFolder = " & AppDataFolder)
        Notify("ProgramFolder = " & ProgramFolder)
        Notify("WorkingFolder = " & WorkingFolder)
        Notify("InstructionsFile = " & InstructionsFile)

        If My.Computer.FileSystem.FileExists(AppDataFolder & PrefsFileName) Then
            MySettings.FileLoad(AppDataFolder & PrefsFileName)
        End If

        Instructions.FileLoad(InstructionsFile)
        ' Without a ProgramData target, ProgramData files and the installed-package records go to
        ' the install folder.
        If Instructions.TargetProgramDataFolder = "" Then Instructions.TargetProgramDataFolder = Instructions.TargetInstallFolder
        Notify("Instructions.Name = " & Instructions.Name)
        Notify("Instructions.Caller = " & Instructions.Caller)
        Notify("Instructions.CallerArgs = " & Instructions.CallerArgs)
        Notify("Instructions.SourceProjectFolder = " & Instructions.SourceProjectFolder)
        Notify("Instructions.TargetInstallFolder = " & Instructions.TargetInstallFolder)
        Notify("Instructions.TargetProgramDataFolder = " & Instructions.TargetProgramDataFolder)
        Notify("Instructions.TargetMyDocsFolder = " & Instructions.TargetMyDocsFolder)
        Notify("Instructions.FontSize = " & Instructions.FontSize)

        Me.Text = Instructions.Name & " (" & Application.ProductVersion & ")"

        ' The font is only ever enlarged; a size of 8 or less keeps the designer font.
        If Instructions.FontSize > 8 Then
            Me.Font = New Font(Me.Font.Name, Instructions.FontSize)
        End If
        ' A target starting with the Program Files prefix marks packages with files for that
        ' target as needing the elevated helper during Work.
        If Instructions.TargetInstallFolder.StartsWith(ProgramFilesFolderBegins) Then
            Notify("If a manifest has ProgramFiles targets, it needs PackageUpdaterElevated, unless it is a setup EXE")
            MayNeedCopyBotForInstallFolder = True
        End If
        If Instructions.TargetProgramDataFolder.StartsWith(ProgramFilesFolderBegins) Then
            Notify("If a manifest has ProgramData targets in Program Files, it needs PackageUpdaterElevated, unless it is a setup EXE")
            MayNeedCopyBotForProgramData = True
        End If

        pnlTestingUI.Visible = False

        Me.Show()
        RefreshForm()
        Work()
        If StartupMode Then
            Dim CoreCount As Integer = 0
            Dim OptionalCount As Integer = 0
            Dim UncheckedCount As Integer = 0
            For Each curKey As String In MyCatalog.AllKeys
                If MyCatalog.NeedsUpdate(curKey) Then
                    If MyCatalog(curKey).IsOptional Then
                        OptionalCount += 1
                    Else
                        CoreCount += 1
                    End If
                End If
            Next
            Notify("STARTUP MODE")
            Notify("Core Packages with updates = " & CoreCount)
            Notify("Installed Optional Packages with updates = " & OptionalCount)
            If CoreCount + OptionalCount = 0 Then
                ShutDown()
            End If
        End If
        RefreshForm()
    End Sub

    ''' <summary>
    ''' Reads the file version of the given program; an unreadable file or version string yields
    ''' 0.0.
    ''' </summary>
    Private Function GetFileVersionInfo(ByVal filename As String) As Version
        Try
            Return Version.Parse(FileVersionInfo.GetVersionInfo(filename).FileVersion)
        Catch ex As Exception
            Return New Version(0, 0)
        End Try
    End Function

#End Region

End Class
