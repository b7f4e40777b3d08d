' Usage: put <Collection("Main window")> on a test class and take a MainWindow in its constructor
' (Sub New(W As MainWindow)). One frmMain, the My.Forms default instance, is started once for all
' tests like the program starts it (My.Application's command line, frmMain_Load, Application.Run)
' on its own STA thread, with the shipped library and a new character (StartupModes.NewChar).
' Run every call on the form through W.Run(Sub() ...) / W.Run(Function() ...): it Invokes onto
' that thread, where My.Forms.frmMain and the other default instances are the program's own.
' W.Form is the window, W.Folder the temp folder that holds the app data (config\), the
' documents (docs\: libraries, characters) and test files; nothing touches real user folders.
' W.Call("PrivateMember", args) calls a non-public method, W.Value("Name") reads a field/property.
' Leave the window open (tests must not close it). A modal dialog the code shows is answered by
' W.DialogAction (default: Cancel) and its title kept in W.Dialogs; W.Errors holds exceptions that
' reached the message loop. Each test class calls W.Reset() in its constructor, so each test starts clean (see Reset).
Imports System.Reflection
Imports System.Threading
Imports GCA5Engine
Imports Xunit

Public Class MainWindow
    Implements IDisposable

    Public ReadOnly Folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "gca5tests_" & Process.GetCurrentProcess().Id) & "/"
    Public Form As GCA5.frmMain
    Public ReadOnly Dialogs As New List(Of String)
    ''' <summary>Exceptions that reached the window's message loop (Application.ThreadException).</summary>
    Public ReadOnly Errors As New List(Of Exception)
    Private ReadOnly UiThread As Thread
    ' Made on the window's thread: Invoke on it always runs there (Mono takes the form's thread from
    ' its last handle, which the program may recreate).
    Private ReadOnly Marshal As New Control
    Private NormalSize As Single, Stuck As Boolean

    Public Sub New()
        IO.Directory.CreateDirectory(Folder)
        ' Application.UserAppDataPath, the app data folder, follows XDG_CONFIG_HOME under Mono.
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Folder & "config")
        Dim Ready As New ManualResetEventSlim(False)
        Dim Failure As Exception = Nothing
        UiThread = New Thread(
            Sub()
                Try
                    ' Application.StartupPath is the runner's folder here; the settings point the
                    ' system data (the shipped files) and the documents at this test's folders.
                    modConstants.EngineConfig.BaseSystemDataFolder = AppDomain.CurrentDomain.BaseDirectory
                    modConstants.EngineConfig.BaseMyDocsFolder = Folder & "docs"
                    GCA5.UIConfig.StartupMode = GCA5.StartupModes.NewChar
                    GCA5.UIConfig.CampaignOnNewChar = False
                    ' What WindowsFormsApplicationBase.Run does with the command line: here none.
                    GetType(ApplicationServices.ConsoleApplicationBase).GetProperty("InternalCommandLine", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(GCA5.My.MyProject.Application, New ObjectModel.ReadOnlyCollection(Of String)(New String() {}))
                    AddHandler Application.ThreadException, Sub(s, e) Errors.Add(e.Exception)
                    Marshal.CreateControl()
                    If Marshal.Handle = IntPtr.Zero Then Throw New InvalidOperationException()
                    Form = GCA5.My.MyProject.Forms.frmMain
                    ' Added after frmMain_Load's own handler, so it runs once that has finished.
                    AddHandler Form.Load,
                        Sub()
                            ' Then the test output is the program folder too, as for GCA5.exe.
                            modConstants.EngineConfig.BaseProgramFolder = AppDomain.CurrentDomain.BaseDirectory
                            [Call]("InitViewInfoTemplates")
                            NormalSize = Form.Font.Size
                            Ready.Set()
                        End Sub
                    Dim Closer As New Windows.Forms.Timer With {.Interval = 300}
                    AddHandler Closer.Tick, AddressOf CloseDialogs
                    Closer.Start()
                    Application.Run(Form)
                Catch ex As Exception
                    Failure = ex
                    Ready.Set()
                End Try
            End Sub)
        UiThread.SetApartmentState(ApartmentState.STA)
        UiThread.IsBackground = True
        UiThread.Start()
        If Not Ready.Wait(TimeSpan.FromSeconds(90)) Then Throw New TimeoutException("frmMain did not show")
        If Failure IsNot Nothing OrElse Errors.Count > 0 Then Throw New Exception("frmMain did not start", If(Failure, Errors(0)))
        If Not Marshal.InvokeRequired Then Throw New InvalidOperationException("no way onto the window's thread")
        Run(Sub() Application.DoEvents())
    End Sub

    ''' <summary>What is done with each modal dialog (on the window's thread); by default it is
    ''' answered Cancel, which closes it. A test that sets it puts the default back.</summary>
    Public DialogAction As Action(Of Form) = Sub(f) f.DialogResult = DialogResult.Cancel

    Private ReadOnly Answering As New HashSet(Of Form)

    Private Sub CloseDialogs(ByVal sender As Object, ByVal e As EventArgs)
        ' Under Mono a dialog hidden just before ShowDialog may run its loop unseen (not Visible, not in
        ' OpenForms; it is among the window's owned forms).
        For Each Dialog In Application.OpenForms.Cast(Of Form)().Concat(Form.OwnedForms).Distinct().Where(Function(f) f.Modal AndAlso Not Answering.Contains(f)).ToList()
            Dialogs.Add(Dialog.Text)
            Answering.Add(Dialog)
            ' Answered from the message queue: Mono hangs when a dialog is hidden inside a timer tick.
            Form.BeginInvoke(New Action(Sub()
                                              Answering.Remove(Dialog)
                                              Try
                                                  DialogAction(Dialog)
                                              Catch ex As Exception
                                                  ' A failed answer is kept and the dialog cancelled, so no test hangs.
                                                  Errors.Add(ex)
                                                  Dialog.DialogResult = DialogResult.Cancel
                                              End Try
                                          End Sub))
        Next
    End Sub

    Public Sub Run(ByVal Action As Action)
        Run(Function()
                Action()
                Return True
            End Function)
    End Sub

    Public Function Run(Of T)(ByVal Func As Func(Of T)) As T
        ' A default instance the program's code takes on the calling thread is the window too.
        GCA5.My.MyProject.Forms.m_frmMain = Form
        If Thread.CurrentThread Is UiThread Then Return Func()
        ' A call that hangs the window fails its test, and every later one at once: the run never hangs.
        If Stuck Then Throw New TimeoutException("the window hangs since an earlier test")
        Dim Result = Marshal.BeginInvoke(Func)
        Stuck = Not Result.AsyncWaitHandle.WaitOne(TimeSpan.FromSeconds(60))
        If Stuck Then Throw New TimeoutException("the window hangs")
        Return CType(Marshal.EndInvoke(Result), T)
    End Function

    ''' <summary>Called as each test starts: clears Errors, sets the default DialogAction and puts the
    ''' window back in the Unified view at normal zoom, wherever an earlier test left it.</summary>
    Public Sub Reset()
        DialogAction = Sub(f) f.DialogResult = DialogResult.Cancel
        Run(Sub()
                Errors.Clear()
                If Form.DisplayConfig.UserDisplayMode <> GCA5.DisplayModes.Compact Then Form.toolbitCompactMode.PerformClick()
                Try
                    If Form.Font.Size <> NormalSize OrElse Not Form.splitUIandLog.Visible Then Form.ZoomFormNormal()
                Catch ex As Exception
                    ' A fault in the zoom was already reported by the test that zoomed.
                    Form.splitUIandLog.Visible = True
                End Try
            End Sub)
    End Sub

    ''' <summary>Calls a method of frmMain (any access) on the window's thread.</summary>
    Public Function [Call](ByVal Name As String, ParamArray Args() As Object) As Object
        Dim Method = GetType(GCA5.frmMain).GetMethods(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic).First(Function(m) m.Name = Name AndAlso m.GetParameters().Length = Args.Length)
        Return Run(Function() Method.Invoke(Form, Args))
    End Function

    ''' <summary>A field or property of frmMain (any access), read on the window's thread.</summary>
    Public Function Value(ByVal Name As String) As Object
        Const Any = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic
        Dim Prop = GetType(GCA5.frmMain).GetProperty(Name, Any)
        If Prop IsNot Nothing Then Return Run(Function() Prop.GetValue(Form))
        Dim Field = GetType(GCA5.frmMain).GetField(Name, Any)
        Return Run(Function() Field.GetValue(Form))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            Form.BeginInvoke(New Action(AddressOf Application.ExitThread))
            UiThread.Join(TimeSpan.FromSeconds(20))
            If Environment.GetEnvironmentVariable("KEEPTMP") = "" Then IO.Directory.Delete(Folder, True)
        Catch
        End Try
    End Sub
End Class

<CollectionDefinition("Main window")>
Public Class MainWindowCollection
    Implements ICollectionFixture(Of MainWindow)
End Class
