''' <summary>
''' Shows the three folders a GCA install uses and lets the user send the user-data and program-data
''' folders to the Recycle Bin. The load handler works out the folder paths once and stores them in
''' the form's fields. RefreshData then shows those paths and enables each clean button only while
''' its folder exists. Each clean handler asks for confirmation, deletes its folder, and calls
''' RefreshData again. A portable install, marked by a prefs file beside the executable, skips all
''' of this and only shows a message.
''' </summary>
Public Class frmMain

    Dim AppPath As String = ""
    Dim AppDataPath As String = ""
    Dim RunPortable As Boolean = False

    Dim BaseProgramFolder As String = ""
    Dim BaseUserDataFolder As String = ""
    Dim BaseProgramDataFolder As String = "'"

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AppPath = Application.StartupPath
        ' Later paths are built by plain concatenation, so every base folder must end in a
        ' backslash; the same check is repeated for the other two folders.
        If Not AppPath.EndsWith("\") Then
            AppPath = AppPath & "\"
        End If
        ' A gca5.prefs file next to the executable is taken to mean everything lives in this one
        ' folder.
        If My.Computer.FileSystem.FileExists(AppPath & "gca5.prefs") Then
            RunPortable = True
        End If
        AppDataPath = Application.UserAppDataPath
        Dim iPos As Integer = InStrRev(AppDataPath, "\Roaming\")
        If iPos > 0 Then
            AppDataPath = Mid(AppDataPath, 1, iPos)
            AppDataPath = AppDataPath & "Roaming\Example Press\GURPS Character Assistant 5\"
        End If
        If Not AppDataPath.EndsWith("\") Then
            AppDataPath = AppDataPath & "\"
        End If
        BaseProgramFolder = AppPath
        BaseUserDataFolder = AppDataPath
        BaseProgramDataFolder = My.Computer.FileSystem.SpecialDirectories.AllUsersApplicationData
        ' InStr takes the first match. For example, "C:\ProgramData\thecleaner\x\1.0" is cut to
        ' "C:\ProgramData\" before the GCA suffix is appended.
        iPos = InStr(BaseProgramDataFolder, "\thecleaner\")
        If iPos > 0 Then
            BaseProgramDataFolder = Mid(BaseProgramDataFolder, 1, iPos)
            BaseProgramDataFolder = BaseProgramDataFolder & "Example Press\GURPS Character Assistant 5\"
        End If
        If Not BaseProgramDataFolder.EndsWith("\") Then
            BaseProgramDataFolder = BaseProgramDataFolder & "\"
        End If

        lblSpacer1.BackColor = Nothing
        lblSpacer2.BackColor = Nothing
        lblSpacer3.BackColor = Nothing

        If RunPortable Then
            txtProgramFolder.Text = "This appears to be a portable install, where all GCA files are in a single folder. Just close this program, and the delete the folder where you found it, and all should be cleaned up!"
            txtUserDataFolder.Text = ""
            txtProgramDataFolder.Text = ""
        Else
            RefreshData()
        End If
    End Sub

    ''' <summary>
    ''' Runs after load and after each delete attempt. Re-checking DirectoryExists turns off the
    ''' button of a folder that has gone, so it can't be deleted twice.
    ''' </summary>
    Private Sub RefreshData()
        txtProgramFolder.Text = BaseProgramFolder
        txtUserDataFolder.Text = BaseUserDataFolder
        txtProgramDataFolder.Text = BaseProgramDataFolder

        ' The program folder is never deleted by this form, so its label always points to the
        ' system uninstaller.
        lblProgramFolderExists.Text = "Use Add or Remove Programs to remove the program and this data AFTER you have finished with The Cleaner."
        lblProgramFolderExists.ForeColor = Color.Red

        If My.Computer.FileSystem.DirectoryExists(BaseUserDataFolder) Then
            lblUserDataExists.Text = "This folder exists."
            lblUserDataExists.ForeColor = Color.Green
            btnCleanUserData.Enabled = True
        Else
            lblUserDataExists.Text = "This folder does NOT exist."
            lblUserDataExists.ForeColor = Color.Red
            btnCleanUserData.Enabled = False
        End If

        If My.Computer.FileSystem.DirectoryExists(BaseProgramDataFolder) Then
            lblProgramDataExists.Text = "This folder exists."
            lblProgramDataExists.ForeColor = Color.Green
            btnCleanProgramData.Enabled = True
        Else
            lblProgramDataExists.Text = "This folder does NOT exist."
            lblProgramDataExists.ForeColor = Color.Red
            btnCleanProgramData.Enabled = False
        End If

    End Sub

    Private Sub CleanIt()

    End Sub

    Private Sub btnOkay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOkay.Click
        Me.Close()
    End Sub

    Private Sub btnCleanUserData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCleanUserData.Click
        ' The button flags add up to 3, the YesNoCancel value, so only a Yes answer goes on to the
        ' delete.
        If MsgBox("This folder will be deleted (and sent to the Recycle Bin):" & vbNewLine & vbNewLine & BaseUserDataFolder & vbNewLine & vbNewLine & "Are you sure?", CType(MsgBoxStyle.OkCancel + MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.Critical + MsgBoxStyle.Question, MsgBoxStyle), "Delete Folder") <> MsgBoxResult.Yes Then
            Exit Sub
        End If
        Try
            ' A cancelled or failed delete is ignored. RefreshData still runs, so the labels match
            ' whatever is actually left on disk.
            My.Computer.FileSystem.DeleteDirectory(BaseUserDataFolder, Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.SendToRecycleBin)
        Catch ex As OperationCanceledException
        Catch ex As System.IO.IOException
        End Try
        RefreshData()
    End Sub

    Private Sub btnCleanProgramData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCleanProgramData.Click
        ' Same confirmation and delete flow as the user-data button, but for the program-data
        ' folder.
        If MsgBox("This folder will be deleted (and sent to the Recycle Bin):" & vbNewLine & vbNewLine & BaseProgramDataFolder & vbNewLine & vbNewLine & "Are you sure?", CType(MsgBoxStyle.OkCancel + MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.Critical + MsgBoxStyle.Question, MsgBoxStyle), "Delete Folder") <> MsgBoxResult.Yes Then
            Exit Sub
        End If
        Try
            My.Computer.FileSystem.DeleteDirectory(BaseProgramDataFolder, Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.SendToRecycleBin)
        Catch ex As OperationCanceledException
        Catch ex As System.IO.IOException
        End Try
        RefreshData()
    End Sub

End Class
