Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Module modPublic
    Public Sub NotifyRefresh()
        Call frmMain.rtfLog.Refresh()
    End Sub

    ''' <summary>
    ''' Appends a line to the log and colours only that line. The selection is then collapsed to the
    ''' end and set back to black so later text does not inherit the colour.
    ''' </summary>
    Public Sub Notify(ByVal LogText As String, Optional ByVal Priority As Priority = Priority.None, Optional ByVal WithLineFeed As Boolean = True)
        Dim TextStart As Integer = 0
        Dim TextLength As Integer = 0
        If WithLineFeed Then LogText &= vbCrLf
        frmMain.rtfLog.SelectionStart = frmMain.rtfLog.TextLength
        ' The start must be captured before AppendText so the selection covers exactly the
        ' appended span.
        TextStart = frmMain.rtfLog.TextLength
        TextLength = LogText.Length
        frmMain.rtfLog.AppendText(LogText)
        frmMain.rtfLog.SelectionStart = TextStart
        frmMain.rtfLog.SelectionLength = TextLength
        ' Colourize
        Select Case Priority
            Case Priority.Red
                frmMain.rtfLog.SelectionColor = Color.Red
            Case Priority.Green
                frmMain.rtfLog.SelectionColor = Color.Green
            Case Priority.Blue
                frmMain.rtfLog.SelectionColor = Color.Blue
            Case Priority.Orange
                frmMain.rtfLog.SelectionColor = Color.Orange
            Case Else
                frmMain.rtfLog.SelectionColor = Color.Black
        End Select
        frmMain.rtfLog.SelectionStart = frmMain.rtfLog.TextLength
        frmMain.rtfLog.SelectionLength = 0
        frmMain.rtfLog.SelectionColor = Color.Black
        ' Show the new line
        frmMain.rtfLog.ScrollToCaret()
        ' Refresh screen info if necessary
        If Priority <> Priority.None Then frmMain.Refresh()
    End Sub


    ''' <summary>
    ''' Encrypts with Windows DPAPI under the current user, so only the same Windows user can
    ''' decrypt. Empty input throws. Because a non-empty input always produces output, an empty
    ''' return means encryption failed.
    ''' </summary>
    Public Function ProtectString(ByVal ClearString As String, Optional ByVal OptEntropy As String = "") As String
        ' Take Plaintext in, and return an encrypted string.
        Dim ClearBytes As Byte()
        Dim ProtectedBytes As Byte()
        Dim EntropyBytes As Byte()
        Dim ProtectionScope As DataProtectionScope = DataProtectionScope.CurrentUser
        If ClearString = "" Then Throw New ArgumentException("ClearString")
        ' UnprotectString applies the same default entropy. Both defaults must stay identical,
        ' otherwise decryption fails and returns an empty string.
        If OptEntropy = "" Then OptEntropy = "notastring"
        ClearBytes = Encoding.UTF8.GetBytes(ClearString)
        EntropyBytes = Encoding.UTF8.GetBytes(OptEntropy)
        Try
            ' Encrypt the data and constrain it to the current user.
            ProtectedBytes = ProtectedData.Protect(ClearBytes, EntropyBytes, ProtectionScope)
        Catch ex As Exception
            ' If the encryption failed, return an empty string.
            ProtectedBytes = Encoding.UTF8.GetBytes("")
        End Try
        Return Convert.ToBase64String(ProtectedBytes)
    End Function


    Public Function UnprotectString(ByVal EncryptedString As String, Optional ByVal OptEntropy As String = "") As String
        ' Take ciphertext in, return the plaintext
        Dim ClearBytes As Byte()
        Dim ProtectedBytes As Byte()
        Dim EntropyBytes As Byte()
        Dim ProtectionScope As DataProtectionScope = DataProtectionScope.CurrentUser
        If EncryptedString = "" Then Throw New ArgumentException("EncryptedString")
        If OptEntropy = "" Then OptEntropy = "notastring"
        ' Invalid Base64 throws a FormatException here, outside the Try, so it reaches the caller
        ' instead of giving an empty string.
        ProtectedBytes = Convert.FromBase64String(EncryptedString)
        EntropyBytes = Encoding.UTF8.GetBytes(OptEntropy)
        Try
            ' Decrypt the data and constrain it to the user that encrypted it
            ClearBytes = ProtectedData.Unprotect(ProtectedBytes, EntropyBytes, ProtectionScope)
        Catch ex As Exception
            ' If the decryption failed, return an empty string
            ClearBytes = Encoding.UTF8.GetBytes("")
        End Try
        ' An empty string means decryption failed or the data was stored for another user or
        ' entropy.
        Return Encoding.UTF8.GetString(ClearBytes)
    End Function

    ''' <summary>
    ''' A missing file gives Hash "" and Size 0 rather than an exception.
    ''' </summary>
    Public Function GenerateBinaryFileHash(ByVal FileNameWithPath As String) As clsHashAndSize
        ' Returns the file's SHA-256 hash (Base64) and its size in bytes.
        Dim ReturnValue As New clsHashAndSize
        Dim MyFileStream As FileStream
        Dim MyHasher As SHA256CryptoServiceProvider = Nothing
        Dim FileHash() As Byte

        If My.Computer.FileSystem.FileExists(FileNameWithPath) Then
            ' Hash the app file
            MyFileStream = New FileStream(FileNameWithPath, FileMode.Open, FileAccess.Read, FileShare.Read, 8192)
            Try
                MyFileStream.Position = 0
                MyHasher = New SHA256CryptoServiceProvider
                FileHash = MyHasher.ComputeHash(MyFileStream)
                ReturnValue.Hash = Convert.ToBase64String(FileHash)
                ' CInt throws an OverflowException for files larger than 2,147,483,647 bytes.
                ReturnValue.Size = CInt(MyFileStream.Length)
            Finally
                ' Then close the file so it's not locked.
                MyFileStream.Close()
                If MyHasher IsNot Nothing Then MyHasher.Clear()
            End Try
        End If

        Return ReturnValue
    End Function


    ''' <summary>
    ''' Removes one trailing occurrence only. For example, "Setup.EXE" with ".exe" returns "Setup".
    ''' An empty target leaves the string unchanged.
    ''' </summary>
    Public Function RemoveFromEnd(ByVal FromThisString As String, _
        ByVal RemoveThisFromTheEnd As String, _
        Optional ByVal IgnoreCase As Boolean = True) As String
        ' Return the passed string after trimming off the passed 'target' substring from the end.
        ' If the target string was not present, simply return FROM unmodified.
        Dim HaystackLCase As String
        Dim NeedleLCase As String
        If IgnoreCase Then
            NeedleLCase = LCase(RemoveThisFromTheEnd)
            HaystackLCase = LCase(FromThisString)
        Else
            NeedleLCase = RemoveThisFromTheEnd
            HaystackLCase = FromThisString
        End If
        If HaystackLCase.EndsWith(NeedleLCase) Then
            ' The lengths come from the original strings, so the original casing is kept in the
            ' result.
            Return Left(FromThisString, Len(FromThisString) - Len(RemoveThisFromTheEnd))
        End If
        Return FromThisString
    End Function

    ''' <summary>
    ''' Extracts the filename and the path.
    ''' </summary>
    ''' <param name="FileNameWithPath">What to process</param>
    ''' <param name="FileName">The returned filename</param>
    ''' <param name="FilePath">The returned filepath</param>
    Public Sub ReturnFileNameAndPath(ByVal FileNameWithPath As String, _
        ByRef FileName As String, _
        ByRef FilePath As String)
        ' Only backslashes count as separators. The path keeps its trailing backslash, so
        ' "C:\a\b.txt" gives "b.txt" and "C:\a\".
        Dim LastSlash As Integer = InStrRev(FileNameWithPath, "\")
        If LastSlash > 0 Then
            FileName = Mid(FileNameWithPath, LastSlash + 1)
            FilePath = Mid(FileNameWithPath, 1, LastSlash)
        Else
            FileName = FileNameWithPath
            FilePath = ""
        End If
    End Sub

    ''' <summary>
    ''' Return whether or not TestVersionString is a newer version than ProgramVersion.
    ''' </summary>
    Public Function VersionIsNewer(ByVal TestVersionString As String, ByVal ProgramVersion As Version) As Boolean
        ' Is the update newer than the program?
        Dim StoredVersion As Version
        Try
            ' Is the upstream version a real one?
            StoredVersion = Version.Parse(TestVersionString)
        Catch ex As Exception
            ' An unparsable or empty version string is never treated as newer.
            Return False
        End Try
        If ProgramVersion.Major <> StoredVersion.Major Then Return StoredVersion.Major > ProgramVersion.Major
        If ProgramVersion.Minor <> StoredVersion.Minor Then Return StoredVersion.Minor > ProgramVersion.Minor
        If ProgramVersion.Build <> StoredVersion.Build Then Return StoredVersion.Build > ProgramVersion.Build
        Return StoredVersion.Revision > ProgramVersion.Revision
    End Function

End Module
