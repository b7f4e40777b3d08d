Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit

Public Class CleanerTests
    ''' <summary>
    ''' Binding flags that reach the form's non-public instance members through reflection.
    ''' </summary>
    Const Flags = BindingFlags.NonPublic Or BindingFlags.Instance

    ' The form as loaded, then pointed at two temp folders (never the real ones) and refreshed.
    Private Shared Function OpenOn(userDir As String, dataDir As String) As Form
        Dim f As New thecleaner.frmMain
        ' Show runs the form's load first; the folder fields are overwritten after that, and
        ' RefreshData runs again so the labels and buttons describe the temp folders.
        f.Show()
        GetType(thecleaner.frmMain).GetField("BaseUserDataFolder", Flags).SetValue(f, userDir)
        GetType(thecleaner.frmMain).GetField("BaseProgramDataFolder", Flags).SetValue(f, dataDir)
        GetType(thecleaner.frmMain).GetMethod("RefreshData", Flags).Invoke(f, Nothing)
        Return f
    End Function

    ' Clicks the named button of the message box that the next click opens.
    Private Shared Sub Answer(reply As String)
        ' Must be called before the click, because PerformClick blocks until the message box
        ' closes; the message box's modal loop keeps this timer ticking meanwhile.
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               For Each box As Form In Application.OpenForms
                                   For Each b In box.Controls.OfType(Of Button)()
                                       ' The & is stripped so an accelerator such as "&Yes" still
                                       ' matches; the timer stops before the click so it fires
                                       ' only once.
                                       If b.Text.Replace("&", "") = reply Then t.Stop() : b.PerformClick() : Exit Sub
                                   Next
                               Next
                           End Sub
        t.Start()
    End Sub

    Private Shared Function Find(f As Form, name As String) As Control
        ' Searches child controls at every depth and takes the first match; it throws when no
        ' control has that name.
        Return f.Controls.Find(name, True)(0)
    End Function

    Private Shared Function TempDir() As String
        Dim d = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(d)
        ' The file makes the folder non-empty.
        File.WriteAllText(Path.Combine(d, "x.prefs"), "x")
        Return d
    End Function

    <Fact>
    Public Sub ShowsFoldersAndRemovesUserDataOnYes()
        ' The "-gone" folder is never created, so program data is shown as missing and its clean
        ' button is disabled.
        Dim user = TempDir(), data = user & "-gone"
        Using f = OpenOn(user, data)
            Assert.Equal(user, Find(f, "txtUserDataFolder").Text)
            Assert.Equal("This folder exists.", Find(f, "lblUserDataExists").Text)
            Assert.Equal("This folder does NOT exist.", Find(f, "lblProgramDataExists").Text)
            Assert.False(Find(f, "btnCleanProgramData").Enabled)
            Answer("Yes")
            CType(Find(f, "btnCleanUserData"), Button).PerformClick()
            Assert.False(Directory.Exists(user))
            Assert.Equal("This folder does NOT exist.", Find(f, "lblUserDataExists").Text)
            Assert.False(Find(f, "btnCleanUserData").Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub FolderGoneSinceTheRefreshIsShownAsGone()
        Dim data = TempDir()
        Using f = OpenOn(data & "-gone", data)
            ' The folder is deleted after the refresh, so the clean button is still enabled; the
            ' click must then report the folder as gone.
            Directory.Delete(data, True)
            Answer("Yes")
            CType(Find(f, "btnCleanProgramData"), Button).PerformClick()
            Assert.Equal("This folder does NOT exist.", Find(f, "lblProgramDataExists").Text)
        End Using
    End Sub

    <Fact>
    Public Sub KeepsProgramDataUnlessAnsweredYes()
        Dim data = TempDir()
        Using f = OpenOn(TempDir(), data)
            ' Both Cancel and No must leave the folder in place.
            Answer("Cancel")
            CType(Find(f, "btnCleanProgramData"), Button).PerformClick()
            Assert.True(Directory.Exists(data))
            Answer("No")
            CType(Find(f, "btnCleanProgramData"), Button).PerformClick()
            Assert.True(Directory.Exists(data))
            Directory.Delete(data, True)
        End Using
    End Sub
End Class
