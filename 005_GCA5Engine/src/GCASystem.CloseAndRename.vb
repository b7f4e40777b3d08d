Partial Public Class GCASystem
    ''' <summary>
    ''' The 1-based position of the current character in Characters; 0 when there is none.
    ''' </summary>
    Public ReadOnly Property ActiveCharacterNumber As Integer
        Get
            Return Characters.IndexOf(CurChar) + 1
        End Get
    End Property

    ''' <summary>
    ''' Closes the current character (its backup copy is deleted) and makes the last one current.
    ''' Returns the closed character's 1-based position, or -1 when there is none.
    ''' </summary>
    Public Function CloseActiveCharacter() As Integer
        Dim Index As Integer = ActiveCharacterNumber
        If Index = 0 Then Return -1
        If CurChar.TempBackupFileName <> "" AndAlso FileExists(CurChar.TempBackupFileName) Then IO.File.Delete(CurChar.TempBackupFileName)
        Characters.RemoveAt(Index - 1)
        CurChar = If(Characters.Count > 0, Characters(Characters.Count - 1), Nothing)
        Return Index
    End Function

    ''' <summary>
    ''' Tells the system that a library file was renamed: a loaded library takes the new name, and
    ''' the default library follows it.
    ''' </summary>
    Public Sub ChangeLibraryName(ByVal OldFileName As String, ByVal NewFileName As String)
        Dim OldKey As String = LibraryKey(OldFileName)
        If Libraries.Contains(OldKey) Then
            Dim Renamed As GCALibrary = CType(Libraries(OldKey), GCALibrary)
            Libraries.Remove(OldKey)
            Renamed.Rename(NewFileName)
            Libraries.Add(Renamed, LibraryKey(NewFileName))
        End If
        If LibraryKey(EngineConfig.DefaultLibrary) = OldKey Then EngineConfig.DefaultLibrary = ReturnFileNameWithShorterPath(DFTypes.fDataSet, NewFileName)
    End Sub
End Class

Partial Public Class GCALibrary
    Friend Sub Rename(ByVal NewFileName As String)
        Name = NewFileName
        ReturnFileNameAndPath(NewFileName, MyLibraryFile, MyLibraryPath)
    End Sub
End Class
