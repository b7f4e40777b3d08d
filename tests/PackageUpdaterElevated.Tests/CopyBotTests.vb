Imports System.IO
Imports System.Reflection
Imports Xunit

Public Class CopyBotTests
    ''' <summary>
    ''' Binding flags that reach the form's non-public instance methods and fields through
    ''' reflection.
    ''' </summary>
    Const Flags = BindingFlags.NonPublic Or BindingFlags.Instance

    ' Runs a copybot.txt as frmMain_Load does it (logging, instructions, close) in a temp folder
    ' and returns the log written beside it. In the lines {0} is that folder and {1} a separator.
    Private Shared Function Run(dir As String, ParamArray lines() As String) As String
        Dim file = Path.Combine(dir, "copybot.txt")
        ' The lines are joined with CRLF; {0} becomes the folder plus a separator and {1} a
        ' separator, so "{0}new{1}b.txt" names new\b.txt in that folder.
        IO.File.WriteAllText(file, String.Format(String.Join(vbCrLf, lines), dir & Path.DirectorySeparatorChar, Path.DirectorySeparatorChar))
        Using f As New PackageUpdaterElevated.frmMain
            f.WorkingFolder = dir & Path.DirectorySeparatorChar
            ' The methods are called in this order; those without parameters get Nothing, and
            ' ProcessInstructionFile gets the file path.
            For Each m In {"InitLogging", "ProcessInstructionFile", "CloseLogging"}
                Dim mi = GetType(PackageUpdaterElevated.frmMain).GetMethod(m, Flags)
                mi.Invoke(f, If(mi.GetParameters().Length = 0, Nothing, {file}))
            Next
        End Using
        ' The log is read only after CloseLogging has run.
        Return IO.File.ReadAllText(Path.Combine(dir, "packageupdaterelevated.log"))
    End Function

    Private Shared Function TempDir() As String
        Dim d = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        ' The empty folder is there for [RMDIR], and a.txt is there for [COPY] and [DEL].
        Directory.CreateDirectory(Path.Combine(d, "empty"))
        IO.File.WriteAllText(Path.Combine(d, "a.txt"), "a")
        Return d
    End Function

    <Fact>
    Public Sub CarriesOutTheFourCommands()
        Dim d = TempDir()
        ' [FOLDER] must come first so that the copy has its target folder; the blank line must be
        ' passed over without breaking the run.
        Dim log = Run(d, "[FOLDER] {0}new", "", "[COPY] {0}a.txt [TO] {0}new{1}b.txt", "[DEL] {0}a.txt", "[RMDIR] {0}empty")
        Assert.Equal("a", IO.File.ReadAllText(Path.Combine(d, "new", "b.txt")))
        Assert.False(IO.File.Exists(Path.Combine(d, "a.txt")))
        Assert.False(Directory.Exists(Path.Combine(d, "empty")))
        Assert.Contains("Folder created.", log)
        Assert.Contains("File copied.", log)
        Assert.Contains("File deleted.", log)
        Assert.Contains("Folder deleted.", log)
        Directory.Delete(d, True)
    End Sub

    <Fact>
    Public Sub LogsFaultyLinesAndGoesOn()
        Dim d = TempDir()
        ' Each line fails in its own way: [RMDIR] on the non-empty root, [COPY] without [TO], a
        ' missing source, and unknown text. The final [DEL] shows that processing continues.
        Dim log = Run(d, "[RMDIR] {0}", "[COPY] {0}a.txt", "[COPY] {0}none.txt [TO] {0}b.txt", "copy it", "[DEL] {0}a.txt")
        Assert.True(Directory.Exists(d))
        Assert.Contains("Folder not deleted. Folder is not empty.", log)
        Assert.Contains("No [TO] marker found.", log)
        Assert.Contains("Error trying to copy file", log)
        Assert.Contains("copy it" & vbCrLf & "Unknown command.", log)
        Assert.Contains("File deleted.", log)
        Directory.Delete(d, True)
    End Sub
End Class
