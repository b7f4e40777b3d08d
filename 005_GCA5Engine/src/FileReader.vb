''' <summary>
''' Holds a text file split into lines for reading one line at a time or by index range. Indexes are
''' 0-based, and MaxLines is the last valid index, not the number of lines.
''' </summary>
<Serializable()> Public Class FileReader
    Private FileArray() As String
    Private LineIndex As Long
    Private MaxLines As Long
    Private EndOfFile As Boolean

    ''' <summary>
    ''' Index of the line most recently returned by FileNextLine, or -1 before the first read.
    ''' </summary>
    Public Function CurrentLineIndex() As Long
        Return LineIndex - 1
    End Function

    Public Sub SetNextLineIndex(ByVal value As Long)
        LineIndex = value
    End Sub

    Public Sub FileClose()
        ReDim FileArray(0)
        LineIndex = 0
        MaxLines = 0
        EndOfFile = True
    End Sub

    Public Function FileEOF() As Boolean
        Return EndOfFile
    End Function

    ''' <summary>
    ''' Returns UBound of the line array, which is one less than the number of lines. A 3-line file
    ''' gives 2.
    ''' </summary>
    Public Function LineCount() As Long
        Return MaxLines
    End Function

    Public Function NextLineIndex() As Long
        Return LineIndex
    End Function

    ''' <summary>
    ''' Returns a string array containing the number of lines requested, starting at StartIndex.
    ''' </summary>
    ''' <param name="StartIndex">Starting index for lines to return</param>
    ''' <param name="NumLines">Number of lines to read.</param>
    Public Function GetNumLines(ByVal StartIndex As Long, ByVal NumLines As Integer) As String()
        ' No bounds check. StartIndex + NumLines - 1 must not exceed MaxLines, or the array access
        ' throws.
        Dim tmpArray() As String
        Dim i As Integer

        ReDim tmpArray((NumLines - 1))
        For i = 0 To (NumLines - 1)
            tmpArray(i) = FileArray(StartIndex + i)
        Next
        Return tmpArray
    End Function

    ''' <summary>
    ''' Returns a string array containing the lines from FromIndex up to, but not including, ToIndex.
    ''' </summary>
    ''' <param name="FromIndex">Beginning line</param>
    ''' <param name="ToIndex">Line after the last line returned</param>
    ''' <returns>String()</returns>
    Public Function GetLines(ByVal FromIndex As Long, ByVal ToIndex As Long) As String()
        Dim tmpArray() As String
        Dim i, lmax As Long

        If FromIndex > MaxLines + 1 Then FromIndex = MaxLines + 1
        If ToIndex > MaxLines + 1 Then ToIndex = MaxLines + 1
        If FromIndex > ToIndex Then FromIndex = ToIndex

        ' An empty range makes lmax -1, so ReDim creates a zero-length array and the loop does not
        ' run.
        lmax = ToIndex - FromIndex - 1
        ReDim tmpArray(lmax)
        For i = 0 To lmax
            tmpArray(i) = FileArray(FromIndex + i)
        Next
        Return tmpArray
    End Function
    Public Function GetLine(ByVal Index As Long) As String
        If Index > MaxLines Then Return ""
        If Index < 0 Then Return ""
        Return FileArray(Index)
    End Function

    Public Function FileNextLine() As String
        ' Past the end this returns "" and does not change EndOfFile.
        If LineIndex > MaxLines Then
            Return ""
        Else
            FileNextLine = FileArray(LineIndex)
            LineIndex += 1
            ' EndOfFile turns True as soon as the last line has been handed out, so a FileEOF loop
            ' reads every line once.
            If LineIndex > MaxLines Then EndOfFile = True
        End If
    End Function

    Public Sub FileOpen(ByVal FileToLoad As String, Optional ByVal LimitLen As Long = 0, Optional ByVal ValidateEncoding As Boolean = False)
        Dim txt As String = ""
        If System.IO.File.Exists(FileToLoad) Then
            Try
                ' If the read fails, the reader is left empty and at end of file, as for a missing
                ' file.
                txt = System.IO.File.ReadAllText(FileToLoad, System.Text.Encoding.UTF8)
            Catch ex As Exception
                MsgBox(String.Concat("clsFileReader.FileOpen: ", Err.Number, ": ", ex.Message, vbNewLine, "Stack Trace: ", vbNewLine, ex.StackTrace))
                FileClose()
                LineIndex = 1
                Exit Sub
            End Try

            If LimitLen > 0 Then
                ' The limit counts characters before line endings are normalized, so a CRLF counts
                ' as two.
                If Len(txt) > LimitLen Then txt = Left(txt, LimitLen)
            End If

            ' Normalize string with LF line endings
            txt = Replace(txt, vbCrLf, vbLf)
            If InStr(txt, vbCr) <> 0 Then txt = Replace(txt, vbCr, vbLf)

            ' Split always gives at least one element, and a trailing newline yields a final empty
            ' line.
            FileArray = Split(txt, vbLf)
            LineIndex = 0
            MaxLines = UBound(FileArray)
            EndOfFile = False
        Else
            ReDim FileArray(0)
            ' A missing file sets LineIndex 1 against MaxLines 0, so FileNextLine returns "" at
            ' once.
            LineIndex = 1
            MaxLines = UBound(FileArray)
            EndOfFile = True
        End If
    End Sub


End Class
