Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports System.Windows.Forms
Imports PackageUpdater
Imports Xunit

''' <summary>
''' Each test serves sample packages with the update-server stand-in on 127.0.0.1 and starts the
''' updater as the program starts (My.Application.Run with its command line) on a thread of its own.
''' A timer acts as the user: it runs the next step whenever the form is idle and answers dialogs.
''' </summary>
Public Class PackageUpdaterTests
    Implements IDisposable

    ''' <summary>
    ''' A fresh temp folder for each test, since xUnit makes a new instance per test; Serve fills it
    ''' with served, program, data and docs folders, relaunch.txt and instructions.xml, and Dispose
    ''' deletes it.
    ''' </summary>
    Private ReadOnly Dir As String = Path.Combine(Path.GetTempPath(), "pu-" & Guid.NewGuid.ToString("N"))
    ''' <summary>
    ''' The test output folder, where Serve expects the packages folder, UpdateServer.exe and
    ''' PackageUpdaterElevated.exe.
    ''' </summary>
    Private ReadOnly Bin As String = AppDomain.CurrentDomain.BaseDirectory
    Private Server As Process
    ''' <summary>
    ''' Standard output lines of the server, filled by the OutputDataReceived handler; it can hold
    ''' Nothing at the end of the stream, which is why CredentialIsAskedSentAndTheChoiceKept filters
    ''' nulls out.
    ''' </summary>
    Private ServerLog As New List(Of String)
    Private Port As Integer
    ''' <summary>
    ''' Titles of dialogs that the dialog timer closed without an answer; RunUpdater asserts it is
    ''' empty, so any unexpected dialog fails the test.
    ''' </summary>
    Private Dialogs As New List(Of String)

    ''' <summary>
    ''' Runs after each test: the server is killed before the folder is deleted, and an IOException
    ''' from the delete is swallowed so a file still in use does not fail the test.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Server is Nothing when Serve never ran, or after UnreachableServerShowsNotFound has
        ' killed it and cleared it.
        If Server IsNot Nothing Then Server.Kill() : Server.WaitForExit()
        Try
            Directory.Delete(Dir, True)
        Catch ex As IOException
        End Try
    End Sub

    Private Function Folder(ByVal Name As String) As String
        Return Path.Combine(Dir, Name)
    End Function

    ''' <summary>Serves copies of the named sample packages; returns the updater's command line file.</summary>
    Private Function Serve(ByVal UserPassword As String, ByVal ParamArray Packages() As String) As String
        ' Each name is a sample package folder under Bin\packages; with no names, served stays
        ' empty, and the next loop creates it.
        For Each Package As String In Packages
            My.Computer.FileSystem.CopyDirectory(Path.Combine(Bin, "packages", Package), Path.Combine(Folder("served"), Package))
        Next
        ' CreateDirectory does nothing when the folder already exists, so a served folder filled
        ' by the copies is kept.
        For Each Name As String In {"served", "program", "data", "docs"}
            Directory.CreateDirectory(Folder(Name))
        Next
        ' Port 0 lets the system choose a free loopback port, which is read back and released at
        ' once so the server can bind it.
        Dim FreePort As New TcpListener(IPAddress.Loopback, 0)
        FreePort.Start()
        Port = CType(FreePort.LocalEndpoint, IPEndPoint).Port
        FreePort.Stop()
        ' Server arguments are the port, the quoted served folder and a user:password pair, which
        ' is "" for open access and "member:secret" in the credential test; output is redirected
        ' to fill ServerLog.
        Server = New Process With {.StartInfo = New ProcessStartInfo(Path.Combine(Bin, "UpdateServer.exe"), Port & " """ & Folder("served") & """ " & UserPassword) With {.UseShellExecute = False, .RedirectStandardOutput = True}}
        AddHandler Server.OutputDataReceived, Sub(s, e) ServerLog.Add(e.Data)
        Server.Start()
        ' Without BeginOutputReadLine the OutputDataReceived handler is never called.
        Server.BeginOutputReadLine()
        ' Polls folders.php up to 100 times, 100 ms apart, so about 10 seconds, until the server
        ' answers; if it never does, the loop just ends and the test goes on.
        For i As Integer = 1 To 100
            Try
                Using Client As New WebClient
                    Client.DownloadString("http://127.0.0.1:" & Port & "/folders.php")
                End Using
                Exit For
            Catch ex As WebException
                Thread.Sleep(100)
            End Try
        Next
        ' The caller is the elevated copy helper; when relaunched, its argument makes it create a folder.
        File.WriteAllText(Folder("relaunch.txt"), "[FOLDER] " & Folder("relaunched") & vbLf)
        ' Target folders end in a backslash. The caller and its args point at the elevated helper
        ' with relaunch.txt, so a relaunch of the caller shows up as the relaunched folder that
        ' Relaunched polls for.
        Dim Instructions = <listen>
                               <name>Test Package Manager</name>
                               <sourceprojectfolder>http://127.0.0.1:<%= Port %>/</sourceprojectfolder>
                               <targetinstallfolder><%= Folder("program") %>\</targetinstallfolder>
                               <targetprogramdatafolder><%= Folder("data") %>\</targetprogramdatafolder>
                               <targetmydocsfolder><%= Folder("docs") %>\</targetmydocsfolder>
                               <caller><%= Path.Combine(Bin, "PackageUpdaterElevated.exe") %></caller>
                               <callerargs>"<%= Folder("relaunch.txt") %>"</callerargs>
                           </listen>
        ' Tests that change the instructions reload this file after Serve and save it again before
        ' RunUpdater.
        Instructions.Save(Folder("instructions.xml"))
        ' The updater takes its working folder from the part before the last backslash.
        Return Dir & "\instructions.xml"
    End Function

    ''' <summary>
    ''' Runs the updater; each step runs once the form is idle, and the last one closes it. Dialogs
    ''' go to Answer (when it returns False, or is missing, they are closed and recorded).
    ''' </summary>
    Private Sub RunUpdater(ByVal Args() As String, ByVal Steps() As Action(Of frmMain), Optional ByVal Answer As Func(Of Form, Boolean) = Nothing)
        ' These four locals are shared by the timer handlers on the runner thread and by the
        ' checks on the test thread after Join.
        Dim NextStep As Integer = 0
        Dim Busy As Boolean = False
        Dim Failure As Exception = Nothing
        Dim Shown As frmMain = Nothing
        ' Application.Run blocks this thread until the updater exits, so both timers are created
        ' here and tick inside its message loop; the thread is made STA below, as WinForms
        ' requires.
        Dim Runner As New Thread(
            Sub()
                ' Two timers, as a timer does not tick again while its own Tick runs (a step opens dialogs).
                Dim DialogClock As New System.Windows.Forms.Timer With {.Interval = 100}
                AddHandler DialogClock.Tick,
                    Sub()
                        ' ToList takes a snapshot, because closing a dialog changes
                        ' Application.OpenForms while it is being walked.
                        For Each Dialog As Form In Application.OpenForms.Cast(Of Form).ToList
                            If TypeOf Dialog Is frmMain OrElse Not Dialog.Visible Then Continue For
                            ' Answer returns True when it has handled the dialog itself; otherwise
                            ' the dialog is recorded and closed, which later fails
                            ' Assert.Empty(Dialogs).
                            If Answer Is Nothing OrElse Not Answer(Dialog) Then
                                Dialogs.Add(Dialog.GetType.Name & ": " & Dialog.Text)
                                Dialog.Close()
                            End If
                        Next
                    End Sub
                Dim StepClock As New System.Windows.Forms.Timer With {.Interval = 100}
                AddHandler StepClock.Tick,
                    Sub()
                        ' Shown keeps the last live main form, so the test thread can close it if
                        ' the run times out.
                        Dim Main As frmMain = Application.OpenForms.OfType(Of frmMain).FirstOrDefault(Function(f) Not f.IsDisposed)
                        If Main IsNot Nothing Then Shown = Main
                        ' A step waits while no main form is up, another step is running, OK is
                        ' disabled or the waiting panel shows (the updater is still working), or
                        ' every step has already run.
                        If Main Is Nothing OrElse Busy OrElse Not Main.btnOkay.Enabled OrElse Main.pnlWaiting.Visible OrElse NextStep >= Steps.Length Then Exit Sub
                        Busy = True
                        ' NextStep is raised before the step runs, so it is the 1-based number of
                        ' the step that failed; a failure in the second step gives "Step 2
                        ' failed."
                        NextStep += 1
                        Try
                            Steps(NextStep - 1)(Main)
                        Catch ex As Exception
                            ' Asserts inside a step throw here. The exception is kept and the form
                            ' closed so that Application.Run returns, and it is thrown again on
                            ' the test thread.
                            Failure = ex
                            Main.Close()
                        End Try
                        Busy = False
                    End Sub
                DialogClock.Start()
                StepClock.Start()
                ' Args is the instructions file path, with "/s" before it for a silent run.
                PackageUpdater.My.MyProject.Application.Run(Args)
                DialogClock.Dispose()
                StepClock.Dispose()
            End Sub)
        Runner.SetApartmentState(ApartmentState.STA)
        Runner.Start()
        ' The form belongs to the runner thread, so on a timeout it is closed through BeginInvoke;
        ' the run then gets 10 more seconds before the test fails.
        If Not Runner.Join(TimeSpan.FromSeconds(60)) Then
            If Shown IsNot Nothing Then Shown.BeginInvoke(New MethodInvoker(AddressOf Shown.Close))
            Runner.Join(TimeSpan.FromSeconds(10))
            Assert.True(False, "The updater did not close.")
        End If
        If Failure IsNot Nothing Then Throw New Exception("Step " & NextStep & " failed.", Failure)
        Assert.Empty(Dialogs)
        ' Each step must have run; a silent run given no steps passes with NextStep at 0.
        Assert.Equal(Steps.Length, NextStep)
    End Sub

    Private Shared Function Block(ByVal Panel As Control, ByVal Name As String) As PackageBlock
        ' First throws when no block's name label starts with Name.
        Return Panel.Controls.OfType(Of PackageBlock).First(Function(b) b.lblName.Text.StartsWith(Name))
    End Function

    ''' <summary>
    ''' Exit closes the updater without relaunching the caller, which
    ''' CloseRelaunchesTheCallerAndExitDoesNot checks; most tests end with this step.
    ''' </summary>
    Private Shared Sub ClickExit(ByVal Main As frmMain)
        Main.btnExit.PerformClick()
    End Sub

    Private Function Relaunched(ByVal Seconds As Integer) As Boolean
        ' Checks every 100 ms, so Seconds of 20 gives 200 checks.
        For i As Integer = 1 To Seconds * 10
            If Directory.Exists(Folder("relaunched")) Then Return True
            Thread.Sleep(100)
        Next
        Return False
    End Function

    <Fact>
    Public Sub StartReadsCatalogComparesAndListsPackages()
        Dim Args() As String = {Serve("", "Package Updater", "Core", "Extras")}
        ' A local core.txt that differs from the served one makes Core show one file to update;
        ' Exit must leave it unchanged.
        File.WriteAllText(Path.Combine(Folder("program"), "core.txt"), "core v0" & vbLf)
        RunUpdater(Args, {
            Sub(Main)
                Assert.Equal("There are updates available!", Main.lblUpdateOrNot.Text.Trim)
                Assert.Equal("1 file to update.", Block(Main.pnlPackages, "Core").lblInstalled.Text)
                Assert.Equal("Not installed.", Block(Main.pnlOptional, "Extras").lblInstalled.Text)
                Assert.Contains("Found manifest for 'Extras'.", Main.rtfLog.Text)
                Assert.Contains("UpdateFilesAlreadyInstalled = 1", Main.rtfLog.Text)
            End Sub,
            AddressOf ClickExit})
        Assert.Equal("core v0" & vbLf, File.ReadAllText(Path.Combine(Folder("program"), "core.txt")))
    End Sub

    <Fact>
    Public Sub OkInstallsCheckedPackagesAndRecordsThem()
        RunUpdater({Serve("", "Package Updater", "Core")}, {
            Sub(Main) Main.btnOkay.PerformClick(),
            Sub(Main)
                ' After OK installs Core, the updater compares again and finds nothing left to
                ' update.
                Assert.Equal("There are no updates.", Main.lblUpdateOrNot.Text)
                Assert.Contains("Hash matches.", Main.rtfLog.Text)
            End Sub,
            AddressOf ClickExit})
        Assert.Equal("core v1" & vbLf, File.ReadAllText(Path.Combine(Folder("program"), "core.txt")))
        Assert.True(File.Exists(Path.Combine(Folder("data"), "installedpackages", "Core", "manifest.xml")))
    End Sub

    <Fact>
    Public Sub OkCopiesIntoProgramFilesThroughTheElevatedHelper()
        Dim Args() As String = {Serve("", "Package Updater", "Core")}
        ' A folder under Program Files, named after the temp folder; copying there goes through
        ' the elevated helper, and the dialog that asks to allow this is accepted below.
        Dim Target As String = Path.Combine(My.Computer.FileSystem.SpecialDirectories.ProgramFiles, Path.GetFileName(Dir))
        Dim Instructions As XElement = XElement.Load(Folder("instructions.xml"))
        Instructions.Element("targetinstallfolder").Value = Target & "\"
        Instructions.Save(Folder("instructions.xml"))
        Directory.CreateDirectory(Target)
        ' The caller copies the helper into the updater's working folder before starting it.
        File.Copy(Path.Combine(Bin, "PackageUpdaterElevated.exe"), Folder("PackageUpdaterElevated.exe"))
        Try
            RunUpdater(Args, {Sub(Main) Main.btnOkay.PerformClick(), AddressOf ClickExit},
                Function(Dialog)
                    If Dialog.Text <> "Allow update to continue?" Then Return False
                    Dialog.AcceptButton.PerformClick()
                    Return True
                End Function)
            Assert.Equal("core v1" & vbLf, File.ReadAllText(Path.Combine(Target, "core.txt")))
            Assert.True(File.Exists(Folder("packageupdaterelevated.log")))
        Finally
            ' The Program Files folder is outside Dir, so Dispose would not remove it.
            Directory.Delete(Target, True)
        End Try
    End Sub

    <Fact>
    Public Sub FileWithWrongHashIsRefusedAndReported()
        Dim Args() As String = {Serve("", "Package Updater", "Core")}
        ' Replacing the served zip with other bytes makes its hash differ from the manifest, so
        ' Core is refused and nothing is installed.
        File.WriteAllText(Path.Combine(Folder("served"), "Core", "[Install Folder]", "core.txt.zip"), "not the packaged zip")
        Dim Details As String = ""
        RunUpdater(Args, {
            Sub(Main) Main.btnOkay.PerformClick(),
            Sub(Main)
                Assert.Contains("Hash does not match.", Main.rtfLog.Text)
                Assert.True(Block(Main.pnlPackages, "Core").lblError.Visible)
                Block(Main.pnlPackages, "Core").btnDetails.PerformClick()
            End Sub,
            AddressOf ClickExit},
            Function(Dialog) TypeOf Dialog Is frmMessage AndAlso ReadAndClose(CType(Dialog, frmMessage), Details))
        Assert.False(File.Exists(Path.Combine(Folder("program"), "core.txt")))
        Assert.Contains("were the wrong files", Details)
    End Sub

    ''' <summary>
    ''' The ByRef parameter passes the message text out to the test; returning True tells the dialog
    ''' timer the dialog was handled.
    ''' </summary>
    Private Shared Function ReadAndClose(ByVal Message As frmMessage, ByRef Text As String) As Boolean
        Text = Message.Message
        Message.btnOK.PerformClick()
        Return True
    End Function

    <Fact>
    Public Sub OptionalPackageTickedInstallsUntickedRemoves()
        ' Ticking Extras and pressing OK installs it; unticking it and pressing OK again removes
        ' the file, its emptied folder and its record in installedpackages.
        Dim Extra As String = Path.Combine(Folder("program"), "extras", "extra.txt")
        RunUpdater({Serve("", "Package Updater", "Core", "Extras")}, {
            Sub(Main)
                Block(Main.pnlOptional, "Extras").chkInstallPackage.Checked = True
                Main.btnOkay.PerformClick()
            End Sub,
            Sub(Main)
                Assert.Equal("extra v1" & vbLf, File.ReadAllText(Extra))
                Block(Main.pnlOptional, "Extras").chkInstallPackage.Checked = False
                Main.btnOkay.PerformClick()
            End Sub,
            AddressOf ClickExit})
        Assert.False(File.Exists(Extra))
        Assert.False(Directory.Exists(Path.GetDirectoryName(Extra)))
        Assert.False(Directory.Exists(Path.Combine(Folder("data"), "installedpackages", "Extras")))
    End Sub

    <Fact>
    Public Sub DetailsListFilesToUpdateAndObsoleteFiles()
        Dim Args() As String = {Serve("", "Package Updater", "Core")}
        ' A recorded Core manifest that lists old.txt, which the served Core lacks, makes old.txt
        ' obsolete; Details lists each file indented four spaces after a CRLF.
        Directory.CreateDirectory(Path.Combine(Folder("data"), "installedpackages", "Core"))
        File.WriteAllText(Path.Combine(Folder("data"), "installedpackages", "Core", "manifest.xml"),
            "<package><name>Core</name><actionitem><genericfile>[Install Folder]\old.txt</genericfile></actionitem></package>")
        Dim Details As String = ""
        RunUpdater(Args, {
            Sub(Main) Block(Main.pnlPackages, "Core").btnDetails.PerformClick(),
            AddressOf ClickExit},
            Function(Dialog) TypeOf Dialog Is frmMessage AndAlso ReadAndClose(CType(Dialog, frmMessage), Details))
        Assert.Contains("Files to update:" & vbCrLf & "    [Install Folder]\core.txt", Details)
        Assert.Contains("Obsolete files to remove:" & vbCrLf & "    [Install Folder]\old.txt", Details)
    End Sub

    <Fact>
    Public Sub FileMovedToAnEarlierPackageIsNotRemoved()
        Dim Args() As String = {Serve("", "Package Updater", "Core", "Extras")}
        ' The recorded Extras manifest claims core.txt, which the served Core now ships; updating
        ' Extras must not delete core.txt as obsolete.
        File.WriteAllText(Path.Combine(Folder("program"), "core.txt"), "core v1" & vbLf)
        Directory.CreateDirectory(Path.Combine(Folder("data"), "installedpackages", "Extras"))
        File.WriteAllText(Path.Combine(Folder("data"), "installedpackages", "Extras", "manifest.xml"),
            "<package><name>Extras</name><optional>True</optional><actionitem><genericfile>[Install Folder]\core.txt</genericfile></actionitem></package>")
        RunUpdater(Args, {Sub(Main) Main.btnOkay.PerformClick(), AddressOf ClickExit})
        Assert.Equal("extra v1" & vbLf, File.ReadAllText(Path.Combine(Folder("program"), "extras", "extra.txt")))
        Assert.Equal("core v1" & vbLf, File.ReadAllText(Path.Combine(Folder("program"), "core.txt")))
    End Sub

    <Fact>
    Public Sub CredentialIsAskedSentAndTheChoiceKept()
        Dim Prefs As String = ""
        ' The server demands member:secret for the Members package, so its zip first gets a 401;
        ' the login dialog for "Members Area" is filled in, and the retry gets a 200.
        RunUpdater({Serve("member:secret", "Package Updater", "Members")}, {
            Sub(Main)
                Prefs = Main.AppDataFolder & "updatersettings.prefs"
                Block(Main.pnlOptional, "Members").chkInstallPackage.Checked = True
                Main.btnOkay.PerformClick()
            End Sub,
            AddressOf ClickExit},
            Function(Dialog)
                Dim Login As frmLogin = TryCast(Dialog, frmLogin)
                If Login Is Nothing OrElse Login.SiteName <> "Members Area" Then Return False
                Login.Login = "member"
                Login.Password = "secret"
                Login.DoNotSaveLogin = False
                Login.btnOK.PerformClick()
                Return True
            End Function)
        Assert.Equal("members v1" & vbLf, File.ReadAllText(Path.Combine(Folder("data"), "members", "members.txt")))
        ' Keeps the last space-separated word, the status code, of each server line that names the
        ' members zip.
        Assert.Equal({"401", "200"}, ServerLog.Where(Function(l) l IsNot Nothing AndAlso l.Contains("members.txt.zip")).Select(Function(l) l.Split(" "c).Last))
        Dim Settings As XElement = XElement.Load(Prefs)
        Assert.Equal("False", Settings.Element("donotsavecredentials").Value)
        Assert.Equal("Members Area", Settings.Element("logincredential").Element("sitename").Value)
        ' The prefs file lives in the updater's app data folder, outside Dir, so it is removed
        ' here.
        File.Delete(Prefs)
    End Sub

    <Fact>
    Public Sub CloseRelaunchesTheCallerAndExitDoesNot()
        Dim Args() As String = {Serve("", "Package Updater")}
        ' Cancel closes and relaunches the caller, and the relaunched helper creates its folder;
        ' after that folder is deleted, a second run that uses Exit must not create it within 5
        ' seconds.
        RunUpdater(Args, {Sub(Main) Main.btnCancel.PerformClick()})
        Assert.True(Relaunched(20))
        Directory.Delete(Folder("relaunched"))
        RunUpdater(Args, {AddressOf ClickExit})
        Assert.False(Relaunched(5))
    End Sub

    <Fact>
    Public Sub SilentModeWithNothingToUpdateRelaunchesTheCallerAndCloses()
        ' In silent mode with core.txt already current, the updater closes by itself, so no steps
        ' are given, and it still relaunches the caller.
        Dim Args() As String = {"/s", Serve("", "Core")}
        File.WriteAllText(Path.Combine(Folder("program"), "core.txt"), "core v1" & vbLf)
        RunUpdater(Args, {})
        Assert.True(Relaunched(20))
    End Sub

    <Fact>
    Public Sub InstructionsWithoutCallerStillCompare()
        Dim Args() As String = {Serve("", "Package Updater", "Core")}
        Dim Instructions As XElement = XElement.Load(Folder("instructions.xml"))
        Instructions.Element("caller").Remove()
        Instructions.Save(Folder("instructions.xml"))
        RunUpdater(Args, {Sub(Main) Assert.Equal("1 file to update.", Block(Main.pnlPackages, "Core").lblInstalled.Text), AddressOf ClickExit})
    End Sub

    <Fact>
    Public Sub UnreachableServerShowsNotFound()
        Dim Args() As String = {Serve("")}
        ' Serve has already seen the server answer, so it is killed only now; the updater then
        ' cannot reach the source folder.
        Server.Kill() : Server.WaitForExit() : Server = Nothing
        RunUpdater(Args, {Sub(Main) Assert.Contains("Not found.", Main.rtfLog.Text), AddressOf ClickExit})
    End Sub

End Class
