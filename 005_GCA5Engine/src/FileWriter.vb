''' <summary>
''' Collects text pieces in memory and writes them to disk in one step when FileClose is called.
''' FileOpen must come first: it records the target path and mode and creates the collection that
''' Write, AddText, WriteLine and Paragraph add to, so none of those can be called before it.
''' FileClose joins the pieces in the order they were added, then either replaces or extends the
''' file as UTF-8, and reports any write error in a message box.
''' </summary>
<Serializable()> Public Class FileWriter
    Private FileMode As Integer
    Public Enum WriteMode
        Overwrite = 0
        Append = 1
        ' The names the program also uses for starting the file afresh.
        STARTFROMBEGINNING = 0
        Write = 0
    End Enum

    Private FileLines As Collection
    Private FileToWrite As String

    Private myNewLine As String = vbCrLf
    Public ReadOnly Property NewLine() As String
        Get
            Return myNewLine
        End Get
    End Property


    ''' <summary>
    ''' Counts added pieces rather than text lines, so a Write without a line ending still raises
    ''' the count by one.
    ''' </summary>
    Public Function CurrentLineNumber() As Integer
        Return FileLines.Count
    End Function

    Public Sub Write(ByVal Text As String)
        FileLines.Add(Text)
    End Sub

    Public Sub AddText(ByVal TextLine As String)
        FileLines.Add(TextLine)
    End Sub

    Public Sub WriteLine(ByVal TextLine As String)
        FileLines.Add(TextLine & myNewLine)
    End Sub

    Public Sub WriteLine()
        FileLines.Add(myNewLine)
    End Sub

    Public Sub Paragraph(ByVal TextLine As String)
        FileLines.Add(TextLine & myNewLine)
    End Sub

    Public Sub Paragraph()
        FileLines.Add(myNewLine)
    End Sub

    Public Sub FileOpen(ByVal FileName As String, Optional ByVal WriteMode As WriteMode = WriteMode.Overwrite)
        FileMode = WriteMode
        FileToWrite = FileName
        ' Each open starts a fresh buffer, so text from an earlier open that was never closed is
        ' dropped.
        FileLines = New Collection
    End Sub

    Public Sub FileClose()
        Dim textout, part As String
        Dim SBuilder As New System.Text.StringBuilder
        ' Do not emit BOM in the intro characters.
        Dim utf8Encoding As New System.Text.UTF8Encoding(False)

        For Each part In FileLines
            SBuilder.Append(part)
        Next
        textout = SBuilder.ToString

        ' Overwrite, STARTFROMBEGINNING and Write all equal 0 and take this branch; any other mode
        ' value appends.
        If FileMode = WriteMode.Overwrite Then
            Try
                System.IO.File.WriteAllText(FileToWrite, textout, utf8Encoding)
            Catch ex As Exception
                MsgBox(String.Concat("clsFileWriter.FileClose: ", Err.Number, ": ", ex.Message, vbNewLine, "Stack Trace: ", vbNewLine, ex.StackTrace))
            End Try
        Else
            Try
                System.IO.File.AppendAllText(FileToWrite, textout, utf8Encoding)
            Catch ex As Exception
                MsgBox(String.Concat("clsFileWriter.FileClose: ", Err.Number, ": ", ex.Message, vbNewLine, "Stack Trace: ", vbNewLine, ex.StackTrace))
            End Try
        End If
    End Sub

End Class
