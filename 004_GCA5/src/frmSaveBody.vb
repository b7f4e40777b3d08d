' Collects a name for a body layout and a destination .gdf file, then saves the layout's items and
' its image file into that file under [Body] and [BodyImages] sections. The DestinationFile
' property keeps a shortened path in MyDestinationFile and expands it on read, and RefreshForm
' copies these values into the text boxes. Name validation in txtBodyName_TextChanged turns the OK
' button on or off, and OK runs SaveData before closing. SaveData copies an existing file line by
' line, adding the new entries to the first matching sections, or writes a header block and both
' sections into a new file.
Imports GCA5Engine

Public Class frmSaveBody

#Region "Form Properties"
    Private MyDestinationFile As String = "My Custom Data.gdf"

    ''' <summary>
    ''' Starts True, so any close other than through OK reports the form as canceled.
    ''' </summary>
    Property Canceled As Boolean = True

    Property BodyName As String = "My Custom Body Layout"

    Property BodyImageFile As String = ""

    Property Body As Body

    ''' <summary>
    ''' The getter expands the stored short name to a full path in the user book folder; the setter
    ''' shortens the given path. If the short form is "%user%\Custom.gdf", the seven-character
    ''' prefix is dropped to leave "Custom.gdf"; "%user%\sub\Custom.gdf" keeps its prefix because a
    ''' backslash remains after it.
    ''' </summary>
    Property DestinationFile() As String
        Get
            Return ReturnFileNameWithFullyQualifiedPath(DFTypes.BookUserFolder, UserOrSysTypes.User, MyDestinationFile)
        End Get
        Set(ByVal value As String)
            MyDestinationFile = value
            MyDestinationFile = ReturnFileNameWithShorterPath(DFTypes.BookUserFolder, MyDestinationFile)
            If MyDestinationFile.StartsWith("%user%\") = True Then
                Dim tmpString As String = MyDestinationFile.Remove(0, 7)
                If InStr(tmpString, "\") <= 0 Then
                    MyDestinationFile = tmpString
                End If
            End If
        End Set
    End Property
#End Region

    Private Sub frmSaveBody_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call RefreshForm()
    End Sub

    ''' <summary>
    ''' The form is 402 pixels tall without the error list and grows by the list's height plus its
    ''' top and bottom margins while the list is shown.
    ''' </summary>
    Private Sub ErrorLister_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ErrorLister.VisibleChanged
        If ErrorLister.Visible = True Then
            Me.Size = New Size(Me.Width, ErrorLister.Height + ErrorLister.Margin.Top + ErrorLister.Margin.Bottom + 402)
        Else
            Me.Size = New Size(Me.Width, 402)
        End If
    End Sub

    ''' <summary>
    ''' Angle brackets are rejected because the name is written into the file between &lt; and &gt;,
    ''' where it marks an entry. Both error messages are cleared only when the name passes both
    ''' checks.
    ''' </summary>
    Private Sub txtBodyName_TextChanged(sender As Object, e As EventArgs) Handles txtBodyName.TextChanged
        BodyName = txtBodyName.Text.Trim
        'Make sure the name doesn't have any illegal characters
        If InStr(Me.BodyName, ">") > 0 OrElse InStr(Me.BodyName, "<") > 0 Then
            Me.ErrorLister.AddError("Name of Body Type: Please don't use these characters: < >", txtBodyName)
            btnOK.Enabled = False
            Exit Sub
        End If

        'Make sure the name isn't blank
        If BodyName = "" Then
            Me.ErrorLister.AddError("Name of Body Type: Name can't be blank.", txtBodyName)
            btnOK.Enabled = False
            Exit Sub
        Else
            btnOK.Enabled = True
            txtBodyName.BackColor = Nothing
            Me.ErrorLister.ClearError("Name of Body Type: Please don't use these characters: < >")
            Me.ErrorLister.ClearError("Name of Body Type: Name can't be blank.")
        End If
    End Sub

    ''' <summary>
    ''' SaveData shows its own messages and returns on failure; the form closes with Canceled False
    ''' either way.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.Canceled = False
        Call SaveData()
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Canceled = True
        Me.Close()
    End Sub

    Private Sub btnBrowse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        Call FindFile()

    End Sub

#Region "Private Functions"

    ''' <summary>
    ''' An existing file is taken as the destination at once. A missing file is taken only if the
    ''' user answers Yes; No or Cancel keeps the previous destination. The form is refreshed in
    ''' every case.
    ''' </summary>
    Private Sub FindFile()
        Dim tmpNewFileName As String
        Dim OFD As New OpenFileDialog()
        OFD.InitialDirectory = EngineConfig.UserBookBin
        OFD.Filter = "Book files (*.gdf)|*.gdf|All files (*.*)|*.*"
        OFD.Multiselect = False
        OFD.RestoreDirectory = True
        OFD.FileName = DestinationFile
        OFD.CheckPathExists = True
        OFD.CheckFileExists = False
        ' {0} is filled with the chosen path by String.Format below.
        Dim ErrorMessage As String = "The file you have chosen: " & vbCr & vbCr & "{0}" & vbCr & vbCr & "does not exist. Would you like me to create it?"

        If OFD.ShowDialog(frmMain) = Windows.Forms.DialogResult.OK Then
            tmpNewFileName = OFD.FileName
            If Not FileExists(tmpNewFileName) Then
                If MsgBox(String.Format(ErrorMessage, tmpNewFileName), CType(MsgBoxStyle.Critical + MsgBoxStyle.YesNoCancel, MsgBoxStyle), "File Not Found") = MsgBoxResult.Yes Then
                    DestinationFile = tmpNewFileName
                End If
            Else
                DestinationFile = tmpNewFileName
            End If
        End If
        Call RefreshForm()
    End Sub

    Private Sub RefreshForm()
        txtBodyName.Text = BodyName
        ' Shows the shortened stored name rather than the full path that DestinationFile returns.
        txtDestFile.Text = MyDestinationFile
    End Sub

    ''' <summary>
    ''' The name is read again from the text box so the saved name matches what is shown.
    ''' </summary>
    Private Sub SaveData()
        Dim tmpFile As String = DestinationFile
        Dim tmpString As String
        Dim fr As New FileReader
        Dim fw As New FileWriter

        Dim bodyexists As Boolean = False
        Dim bodyfound As Boolean = False

        Dim bimagefound As Boolean = False
        Dim imageexists As Boolean = False

        ' With no image file, the image entry counts as already written, so no [BodyImages] entry
        ' or header is added.
        If BodyImageFile = "" Then
            imageexists = True
        End If

        BodyName = txtBodyName.Text.Trim

        If FileExists(tmpFile) Then
            'File Exists
            Try
                ' Both the reader and the writer must open; a failure in either reports the
                ' problem and stops before any line is written.
                fr.FileOpen(tmpFile, 0, False)
            Catch ex As Exception
                MsgBox("There was a problem accessing the destination file (" & tmpFile & "). Your data was not saved." & vbNewLine & vbNewLine & _
                       "Error: " & Err.Number & ": " & ex.Message & vbNewLine & "Stack Trace: " & vbNewLine & ex.StackTrace)
                Notify("There was a problem accessing the destination file (" & tmpFile & "). Your data was not saved." & vbNewLine & vbNewLine & _
                       "Error: " & Err.Number & ": " & ex.Message & vbNewLine & "Stack Trace: " & vbNewLine & ex.StackTrace, Priority.High)
                Exit Sub
            End Try

            Try
                fw.FileOpen(tmpFile, FileWriter.WriteMode.Overwrite)
            Catch ex As Exception
                MsgBox("There was a problem accessing the destination file (" & tmpFile & "). Your data was not saved." & vbNewLine & vbNewLine & _
                       "Error: " & Err.Number & ": " & ex.Message & vbNewLine & "Stack Trace: " & vbNewLine & ex.StackTrace)
                Notify("There was a problem accessing the destination file (" & tmpFile & "). Your data was not saved." & vbNewLine & vbNewLine & _
                       "Error: " & Err.Number & ": " & ex.Message & vbNewLine & "Stack Trace: " & vbNewLine & ex.StackTrace, Priority.High)
                Exit Sub
            End Try
            Me.Cursor = Cursors.WaitCursor

            ' Each line is copied through unchanged. A [Body] or [BodyImages] line starts tracking
            ' that section, and the next section line or blank line closes it, and the new entry
            ' is written just before that line. Given "[Body]", "<Old>", "x", "", the new entry
            ' goes after "x" and before the blank line. Only the first section of each kind
            ' receives the entry.
            Do Until fr.FileEOF = True
                tmpString = fr.FileNextLine

                If tmpString.StartsWith("[") OrElse tmpString = "" Then
                    If bodyfound = True Then
                        Call WriteBodyData(fw, False)
                        bodyexists = True
                        bodyfound = False
                    End If

                    If bimagefound = True Then
                        Call WriteBodyImageData(fw, False)
                        imageexists = True
                        bimagefound = False
                    End If
                End If

                ' Section names are matched without regard to case.
                If tmpString.ToLower = "[body]" Then
                    If Not bodyexists Then
                        bodyfound = True
                    End If
                ElseIf tmpString.ToLower = "[bodyimages]" Then
                    If Not imageexists Then
                        bimagefound = True
                    End If
                End If
                fw.WriteLine(tmpString)
            Loop

            ' Sections that were not closed by a later line are appended with their own header,
            ' image data first and body data second, the same order as in a new file.
            If imageexists = False Then Call WriteBodyImageData(fw, True)
            If bodyexists = False Then Call WriteBodyData(fw, True)
            Me.Cursor = Cursors.Default

            fw.FileClose()
            fr.FileClose()

        Else
            'File Doesn't exist
            Try
                ' A new file gets the data-file header block and then both sections with headers.
                fw.FileOpen(tmpFile, FileWriter.WriteMode.Overwrite)
            Catch ex As Exception
                MsgBox("There was a problem accessing the destination file (" & tmpFile & "). Your data was not saved." & vbNewLine & vbNewLine & _
                       "Error: " & Err.Number & ": " & ex.Message & vbNewLine & "Stack Trace: " & vbNewLine & ex.StackTrace)
                Notify("There was a problem accessing the destination file (" & tmpFile & "). Your data was not saved." & vbNewLine & vbNewLine & _
                       "Error: " & Err.Number & ": " & ex.Message & vbNewLine & "Stack Trace: " & vbNewLine & ex.StackTrace, Priority.High)
                fw.FileClose()
                Exit Sub
            End Try

            'I should write the default header, then the data.

            fw.WriteLine(ReturnDataFileHeaderBlock)
            Call WriteBodyImageData(fw, True)
            Call WriteBodyData(fw, True)
            fw.FileClose()
        End If
    End Sub

    ''' <summary>
    ''' Writes an entry as a "&lt;name&gt;" line followed by the image file path. With WriteHeader,
    ''' a blank line and the section header come first.
    ''' </summary>
    Private Sub WriteBodyImageData(ByVal fw As FileWriter, Optional ByVal WriteHeader As Boolean = False)
        If WriteHeader Then
            fw.WriteLine("")
            fw.WriteLine("[BodyImages]")
        End If
        fw.WriteLine("<" & BodyName & ">")
        fw.WriteLine(BodyImageFile)
    End Sub

    ''' <summary>
    ''' Writes a "&lt;name&gt;" line, then one line per item of Body, counting from 1. An item named
    ''' Torso in group Body with Display True, PosX 10, PosY 0, zero size and every base value "0"
    ''' gives "name(Torso), group(Body), display(-1), posx(10), posy(0)".
    ''' </summary>
    Private Sub WriteBodyData(ByVal fw As FileWriter, Optional ByVal WriteHeader As Boolean = False)
        Dim tmpI As Integer
        Dim tb As BodyItem
        Dim tmpString As String

        If WriteHeader Then
            fw.WriteLine("")
            fw.WriteLine("[Body]")
        End If

        fw.WriteLine("<" & BodyName & ">")
        For tmpI = 1 To Me.Body.Count
            tb = Me.Body.Item(tmpI)
            tmpString = "name(" & tb.Name & "), group(" & tb.Group & ")"
            If tb.Display = True Then
                tmpString = tmpString & ", display(-1)"
            End If
            If tb.Expanded = True Then
                tmpString = tmpString & ", expanded(-1)"
            End If
            ' Position and size are each written as a pair whenever either value in the pair is
            ' nonzero.
            If tb.PosX <> 0 OrElse tb.PosY <> 0 Then
                tmpString = tmpString & ", posx(" & CStr(tb.PosX) & ")"
                tmpString = tmpString & ", posy(" & CStr(tb.PosY) & ")"
            End If
            If tb.Width <> 0 OrElse tb.Height <> 0 Then
                tmpString = tmpString & ", width(" & CStr(tb.Width) & ")"
                tmpString = tmpString & ", height(" & CStr(tb.Height) & ")"
            End If
            ' Base values are compared as text, so they are left out only when they are exactly
            ' "0".
            If tb.BaseDB <> "0" Then
                tmpString = tmpString & ", basedb(" & tb.BaseDB & ")"
            End If
            If tb.BaseDR <> "0" Then
                tmpString = tmpString & ", basedr(" & tb.BaseDR & ")"
            End If
            If tb.BaseHP <> "0" Then
                tmpString = tmpString & ", basehp(" & tb.BaseHP & ")"
            End If
            fw.WriteLine(tmpString)
        Next
    End Sub

#End Region


End Class
