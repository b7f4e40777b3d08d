Imports System.IO

Public Class frmMain

    Public AppDataFolder As String = ""
    Public ProgramFolder As String = ""
    Public MyDocsFolder As String = ""
    Public WorkingFolder As String = ""
    Public LogLines As New Collection

    Public LogFile As String = ""
    Dim MyLogStream As StreamWriter

    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim MyInstructionsFile As String = ""
        Dim MyInstructionsFolder As String = ""
        Dim ShowHelp As Boolean = False

        ' Process the command line.
        LogLine("Program = " & Application.ProductName)
        LogLine("Version = " & Application.ProductVersion)

        If My.Application.CommandLineArgs.Count > 0 Then
            For Each ArgValue As String In My.Application.CommandLineArgs
                Select Case ArgValue.ToLower
                    Case "/h"
                        ShowHelp = True
                    Case Else
                        ' A file with its path.
                        MyInstructionsFile = ArgValue

                        ' Might just want the path.
                        ReturnFileNameAndPath(MyInstructionsFile, ArgValue, MyInstructionsFolder)
                        If MyInstructionsFolder <> "" AndAlso Not MyInstructionsFolder.EndsWith("\") Then
                            MyInstructionsFolder &= "\"
                        End If

                        If Not My.Computer.FileSystem.FileExists(MyInstructionsFile) Then
                            LogLine("Unable to find instructions.")
                            ' Not having a file to process is one reason to quit, but at this point nothing else has initialized and
                            ' the PackageUpdater will have control once we quit anyway, so let that bit of code decide what to do 
                            ' and how to tell the user.
                            MyInstructionsFile = ""
                        End If
                        If Not My.Computer.FileSystem.DirectoryExists(MyInstructionsFolder) Then
                            LogLine("Unable to find work folder.")
                            MyInstructionsFolder = ""
                        End If
                End Select
            Next
        End If
        LogLine("InstructionsFile = " & MyInstructionsFile)
        LogLine("InstructionsFolder = " & MyInstructionsFolder)

        ' Get all the folder locations we might want.
        Dim VersionInFolderPath As Integer
        AppDataFolder = Application.UserAppDataPath()
        VersionInFolderPath = AppDataFolder.LastIndexOf(Me.ProductVersion)
        If VersionInFolderPath > 0 Then
            AppDataFolder = AppDataFolder.Substring(0, VersionInFolderPath)
        End If
        If Not AppDataFolder.EndsWith("\") Then AppDataFolder &= "\"
        WorkingFolder = AppDataFolder
        If Not ShowHelp Then
            If MyInstructionsFolder <> "" Then
                ' We'll make sure the working folder is the one we just found.
                WorkingFolder = MyInstructionsFolder
            Else
                LogLine("Couldn't set WorkingFolder to MyInstructionsFolder because the work folder was not found.")
            End If
        End If

        ProgramFolder = Application.StartupPath
        If Not ProgramFolder.EndsWith("\") Then ProgramFolder &= "\"

        MyDocsFolder = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        If Not MyDocsFolder.EndsWith("\") Then MyDocsFolder &= "\"
        MyDocsFolder &= "Package Updater\"

        InitLogging()
        LogLine("AppDataFolder = " & AppDataFolder)
        LogLine("ProgramFolder = " & ProgramFolder)
        LogLine("WorkingFolder = " & WorkingFolder)

        ' Make sure we're visible
        Me.Show()
        ' Do we have stuff to work on?
        If MyInstructionsFile <> "" Then
            WaitingStart("Working, please wait....")
            ProcessInstructionFile(MyInstructionsFile)
            CloseLogging()
            WaitingEnd()

            ' Successful. Not really needed in this context, but good habit. Actually, I don't even use the errorlevel at this point, but what the heck.
            System.Environment.ExitCode = 0
        Else
            LogLine("No instructions, no work to be done.")
            CloseLogging()
            ' Error exit. Not really needed in this context, but good habit. Actually, I don't even use the errorlevel at this point, but what the heck.
            System.Environment.ExitCode = 1
        End If

        End
    End Sub

    Private Sub ProcessCopyBotInstructions(Instructions As Collection)
        ' This processes only the lines of instructions. No checking to see if they SHOULD be processed is done here.
        Dim Dest As String
        Dim Loc As Integer
        Dim Line As String
        Dim Source As String

        ProgressStart(Instructions.Count, "Processing files....")
        For Each Line In Instructions
            If Line.Trim = "" Then Continue For
            LogLine(Line)
            ProgressAdd(1)

            If Line.StartsWith("[FOLDER]") Then
                ' Directory to create.
                Dest = Mid(Line, 9).Trim
                Try
                    My.Computer.FileSystem.CreateDirectory(Dest)
                Catch ex As Exception
                    LogLine("Error trying to create folder: " & Dest)
                    Continue For
                End Try
                LogLine("Folder created.")

            ElseIf Line.StartsWith("[COPY]") Then
                Line = Mid(Line, 7).Trim
                Loc = InStr(Line, "[TO]")
                If Loc > 0 Then
                    Source = Mid(Line, 1, Loc - 1).Trim
                    Dest = Mid(Line, Loc + 4).Trim

                    Try
                        My.Computer.FileSystem.CopyFile(Source, Dest, True)
                    Catch ex As Exception
                        LogLine("Error trying to copy file '" & Source & "' to '" & Dest & "'.")
                        Continue For
                    End Try
                    LogLine("File copied.")

                Else
                    LogLine("No [TO] marker found. Can't copy a file to nowhere.")
                End If

            ElseIf Line.StartsWith("[DEL]") Then
                ' A file to delete.
                Dest = Mid(Line, 6).Trim
                Try
                    My.Computer.FileSystem.DeleteFile(Dest)
                Catch ioex As System.IO.IOException
                    LogLine("IO Error trying to delete file: " & Dest)
                    Continue For
                Catch ex As Exception
                    LogLine("Error trying to delete file: " & Dest)
                    Continue For
                End Try
                LogLine("File deleted.")

            ElseIf Line.StartsWith("[RMDIR]") Then
                ' A directory to remove.
                Dest = Mid(Line, 8).Trim
                Try
                    My.Computer.FileSystem.DeleteDirectory(Dest, FileIO.DeleteDirectoryOption.ThrowIfDirectoryNonEmpty)
                Catch ioex As System.IO.IOException
                    If Err.Number = 57 Then  ' Should test for errors by constant, not number, but the description is too long.
                        LogLine("Folder not deleted. Folder is not empty.")
                        Continue For
                    End If
                    LogLine("IO Error trying to delete folder: " & Dest & "Error: " & Err.Number & ": " & ioex.Message)
                    Continue For
                Catch ex As Exception
                    LogLine("Error trying to delete folder: " & Dest & "Error: " & Err.Number & ": " & ex.Message)
                    Continue For
                End Try
                LogLine("Folder deleted.")

            Else
                LogLine("Unknown command.")
            End If
        Next
        ProgressEnd()

    End Sub


    Private Sub ProcessInstructionFile(InstructionsFile As String)
        ' Handles an instruction file by parsing it and processing the instructions.

        Dim MyInstructions As New Collection
        Dim MyLines() As String
        Dim MyText As String = My.Computer.FileSystem.ReadAllText(InstructionsFile)
        MyText = Replace(MyText, vbNewLine, vbLf)
        MyText = Replace(MyText, vbCr, vbLf)
        MyLines = Split(MyText, vbLf)

        For Each Line As String In MyLines
            If Line.Trim = "" Then Continue For
            MyInstructions.Add(Line)
        Next

        ' Now run through it.
        ProcessCopyBotInstructions(MyInstructions)
    End Sub


    Private Sub LogLine(Text As String)
        LogLines.Add(Text)
        WriteAllLogLines()
    End Sub


    Private Sub InitLogging()
        LogFile = WorkingFolder & "packageupdaterelevated.log"

        ' If there is one from last time, clear it out.
        If My.Computer.FileSystem.FileExists(LogFile) Then
            Try
                My.Computer.FileSystem.DeleteFile(LogFile)
            Catch ex As Exception
            End Try
        End If

        MyLogStream = My.Computer.FileSystem.OpenTextFileWriter(LogFile, True)

        LogLines.Add(Now.ToLongTimeString, Before:=1)  ' First log entry is a time.
        LogLines.Add(Now.ToLongDateString, Before:=1)  ' Second entry is only if the date is needed.
        WriteAllLogLines()
    End Sub


    Private Sub WriteAllLogLines()
        ' Iterates through the LogLines collection and writes the content to the file.
        ' Assumes MyLogStream was successfully opened elsewhere.

        If MyLogStream Is Nothing Then Exit Sub

        For Each LogLine As String In LogLines
            MyLogStream.Write(LogLine & vbCrLf)
        Next

        MyLogStream.Flush()
        LogLines.Clear()
    End Sub

    Private Sub CloseLogging()
        If MyLogStream Is Nothing Then Exit Sub

        WriteAllLogLines()
        MyLogStream.Close()
        ' No further logging happens, whether to the log file, or to LogLines waiting for the file to be available.
    End Sub


    Private Sub WaitingStart(Optional ByVal WaitingText As String = "Please wait....")
        ' This should be charged with performing a wait message on the screen for any potentially lengthy operation.
        Me.Cursor = Cursors.WaitCursor()
        lblWait.Text = WaitingText
        ' Make sure we're shown before the start of a lengthy task.
        Me.Refresh()
    End Sub

    Private Sub WaitingEnd()
        ' Conclude a waiting message.
        Me.Cursor = Cursors.Default
    End Sub


    Public Sub ProgressStart(Optional ByVal MaxSteps As Integer = 100, Optional ByVal Prompt As String = "Working...")
        ' Initialize the progress bar.
        lblProgressBar.Text = Prompt
        progressBar.Maximum = MaxSteps
        progressBar.Value = 0
        progressBar.Visible = True
        lblProgressBar.Visible = True
        lblProgressBar.Refresh()
    End Sub

    Public Sub ProgressAdd(ByVal Steps As Integer)
        ' Increase the progress bar.
        If progressBar.Value + Steps > progressBar.Maximum Then
            progressBar.Value = progressBar.Maximum
        Else
            progressBar.Value += Steps
        End If
    End Sub

    Public Function ProgressValue() As Integer
        ' Return the current progress step. Callers should know if it has been hidden by ProgressEnd (or never shown).
        Return progressBar.Value
    End Function

    Public Function ProgressMax() As Integer
        ' Return the maximum progress steps. Callers should know if it has been hidden by ProgressEnd (or never shown).
        Return progressBar.Maximum
    End Function


    Public Sub ProgressEnd()
        ' Hides the progress bar.
        progressBar.Visible = False
        lblProgressBar.Visible = False
    End Sub


    Public Sub ReturnFileNameAndPath(ByVal FileNameWithPath As String,
                                     ByRef FileName As String,
                                     ByRef FilePath As String)

        ' Given a filename with path, return the file name (no path) and the path for it.
        Dim FileStartLoc As Integer
        FileStartLoc = InStrRev(FileNameWithPath, "\")
        If FileStartLoc > 0 Then
            FileName = Mid(FileNameWithPath, FileStartLoc + 1)
            FilePath = Mid(FileNameWithPath, 1, FileStartLoc)
        Else
            FileName = FileNameWithPath
            FilePath = ""
        End If
        Return
    End Sub

End Class
