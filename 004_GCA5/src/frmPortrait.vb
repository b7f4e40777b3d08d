''' <summary>
''' Lets the user pick a character's portrait by browsing for a file, dropping image files on the
''' form, or clearing it. The chosen path is held in pPortrait and copied to the character's
''' Portrait only when OK is clicked. The Character property must be set before showing the dialog.
''' Setting it displays either the character's embedded image or the file its Portrait names.
''' ShowImage, ShowEmbedded and ClearImage update the picture, caption and pending path together.
''' Window state, location and size are restored on load and saved on closing through frmMain's
''' settings, except in tablet mode.
''' </summary>
Public Class frmPortrait

#Region "Variables"
    Private MyCharacter As GCA5Engine.GCACharacter
    Private MyMessages As Collection
    ''' <summary>
    ''' Path that OK will write to the character; an empty string means no portrait.
    ''' </summary>
    Private pPortrait As String = ""
#End Region

#Region "Exposed Properties"
    ''' <summary>
    ''' Starts True and is set False only by btnOK; nothing here sets it back to True.
    ''' </summary>
    Public Property Canceled As Boolean = True

    Public Property Character As GCA5Engine.GCACharacter
        Get
            Return MyCharacter
        End Get
        Set(value As GCA5Engine.GCACharacter)
            ' The value must not be Nothing, because its members are read right away.
            MyCharacter = value

            'If this Character has an embedded Portrait, load it
            If MyCharacter.PortraitImage IsNot Nothing Then
                ' An embedded image takes precedence over the file path, and returning here keeps
                ' a missing file from clearing it.
                ShowEmbedded()
                Return
            End If

            'If this Character does not specify a Portrait, or the file does not exist, load no portrait
            ShowImage(MyCharacter.Portrait)
        End Set
    End Property
#End Region

#Region "Dialog Event Handlers"
    Private Sub frmPortrait_DragDrop(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            Dim Messages As Collection
            Dim FileNames() As String = DirectCast(e.Data.GetData(DataFormats.FileDrop), String())

            Messages = New Collection

            ' Keeps only paths with supported image extensions, matched case-insensitively through
            ' ToLower.
            Dim NewMessages As New Collection
            For Each MyFile As String In FileNames
                If MyFile.ToLower.EndsWith(".bmp") _
                  OrElse MyFile.ToLower.EndsWith(".gif") _
                  OrElse MyFile.ToLower.EndsWith(".jpg") _
                  OrElse MyFile.ToLower.EndsWith(".png") _
                  OrElse MyFile.ToLower.EndsWith(".tif") _
                Then
                    NewMessages.Add(MyFile)
                End If
            Next

            If NewMessages.Count > 0 Then

                Dim newFile As String = ""

                Dim index As Integer
                ' Walks backwards so the last loadable dropped image wins. For example, dropping
                ' a.png, b.txt and c.jpg tries c.jpg first, and uses a.png only if c.jpg can't be
                ' read as a bitmap.
                For index = NewMessages.Count To 1 Step -1
                    newFile = CStr(NewMessages(index))
                    Dim MyImage As Bitmap = GCA5Engine.modHelperFunctions.GetBitmapImage(newFile)
                    If MyImage IsNot Nothing Then
                        ' The bitmap only proves the file can be read and is disposed at once;
                        ' ShowImage loads the file again. If no file loads, the display is
                        ' unchanged.
                        MyImage.Dispose()
                        ShowImage(newFile)
                        Exit Sub
                    End If
                Next

            End If
        End If
    End Sub

    Private Sub frmPortrait_DragEnter(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            Dim FileNames() As String = DirectCast(e.Data.GetData(DataFormats.FileDrop), String())

            For Each MyFile As String In FileNames
                If MyFile.ToLower.EndsWith(".bmp") _
                  OrElse MyFile.ToLower.EndsWith(".gif") _
                  OrElse MyFile.ToLower.EndsWith(".jpg") _
                  OrElse MyFile.ToLower.EndsWith(".png") _
                  OrElse MyFile.ToLower.EndsWith(".tif") _
                Then
                    ' One matching file is enough to accept the drag; if none match, Effect is
                    ' left as it was.
                    e.Effect = DragDropEffects.Copy
                    Exit For
                End If
            Next
        End If
    End Sub

    Private Sub frmPortrait_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Tablet mode lays the dialog over the main form and ignores the saved window settings.
        If frmMain.DisplayConfig.InTabletMode Then
            'Make sure the dialog takes up the main form's space.
            Me.WindowState = FormWindowState.Normal
            Me.Location = frmMain.Location
            Me.Size = frmMain.Size
        Else

            'Get Size/Location values from the saved window settings
            If frmMain.WindowsConfig.PortraitSize.Width > 0 AndAlso frmMain.WindowsConfig.PortraitSize.Height > 0 Then
                Me.Location = frmMain.WindowsConfig.PortraitLocation
                Me.Size = frmMain.WindowsConfig.PortraitSize
            End If

            Me.WindowState = frmMain.WindowsConfig.PortraitState
        End If

        ' Required for the DragEnter and DragDrop handlers to receive events.
        Me.AllowDrop = True

    End Sub

    Private Sub frmPortrait_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Tablet geometry is copied from the main form, so it isn't saved.
        If frmMain.DisplayConfig.InTabletMode Then
            Return
        End If

        frmMain.WindowsConfig.PortraitState = Me.WindowState
        ' The state is saved first. Bounds are saved only in the Normal state, so a maximized or
        ' minimized window doesn't overwrite the restored size.
        If Me.WindowState <> FormWindowState.Normal Then Return

        frmMain.WindowsConfig.PortraitLocation = Me.Location
        frmMain.WindowsConfig.PortraitSize = Me.Size

    End Sub

#End Region

#Region "Button Event Handlers"

    Private Sub btnCancel_Click(sender As Object, e As System.EventArgs) Handles btnCancel.Click
        ' The character is left untouched and the pending path is discarded.
        Me.Hide()
    End Sub

    Private Sub btnOK_Click(sender As Object, e As System.EventArgs) Handles btnOK.Click
        ' An empty pending path clears the character's portrait.
        MyCharacter.Portrait = pPortrait
        Canceled = False
        Me.Hide()
    End Sub

    Private Sub btnNone_Click(sender As Object, e As System.EventArgs) Handles btnNone.Click
        ' Clears any missing-file warning, since the choice is now deliberately no portrait.
        pnlWarningContainer.Visible = False
        ClearImage()
    End Sub

    Private Sub btnLoad_Click(sender As Object, e As System.EventArgs) Handles btnLoad.Click
        LoadImage()
    End Sub

#End Region

#Region "Helper Functions"
    Private Sub LoadImage()

        Dim dlg As New OpenFileDialog
        Dim newFile As String = ""
        dlg.InitialDirectory = ""
        dlg.Filter = "Image Files (*.BMP;*.GIF;*.JPG;*.PNG;*.TIF)|*.BMP;*.GIF;*.JPG;*.PNG;*.TIF|All files (*.*)|*.*"
        dlg.FilterIndex = 0
        dlg.RestoreDirectory = True

        ' Opens the file dialog owned by the main form. ShowImage handles a chosen file that turns
        ' out not to be an image.
        If dlg.ShowDialog(frmMain) = DialogResult.OK Then
            newFile = dlg.FileName
            ShowImage(newFile)
        End If

    End Sub

    Private Sub ShowEmbedded()
        'Duplicates code from ShowImage for embedded Portraits.
        If MyCharacter.PortraitImage Is Nothing Then Return
        Dim newFile As String = ""
        Dim FilePath As String = MyCharacter.Portrait
        picPicture.Image = MyCharacter.PortraitImage
        If GCA5Engine.modTools.FileExists(FilePath) = False Then
            lblWarning.Text = "The file '" & FilePath & "' does not appear to exist. You may lose access to the displayed image if you use the Load or None buttons and do not Cancel to close the dialog."
            pnlWarningContainer.Visible = True
        End If
        ' With an empty path, pPortrait and the caption keep their previous values.
        If FilePath <> "" Then
            pPortrait = FilePath
            newFile = pPortrait
            If picPicture.Image IsNot Nothing Then
                ' Builds a caption such as "x.png (640 × 480)", with no-break spaces around the
                ' multiplication sign.
                newFile &= " (" _
                    & picPicture.Image.Width _
                    & ChrW(&HA0) & ChrW(&HD7) & ChrW(&HA0) _
                    & picPicture.Image.Height _
                    & ")"
            End If
            lblCaption.Text = newFile
        End If
    End Sub

    Private Sub ShowImage(newFile As String)
        Dim sFile As String = ""
        ' A whitespace-only path counts as no portrait.
        If newFile.Trim = "" Then
            ClearImage()
            Exit Sub
        End If
        ' Hides any earlier warning before this file is checked.
        pnlWarningContainer.Visible = False
        If GCA5Engine.modTools.FileExists(newFile) = False Then
            lblWarning.Text = "The file '" & newFile & "' does not appear to exist."
            pnlWarningContainer.Visible = True
            ClearImage()
            Exit Sub
        End If

        'load file
        Try
            picPicture.Load(newFile)
        Catch ex As Exception
            ' Shortens the message to the file name, then blanks newFile so the block below takes
            ' the failure branch.
            newFile = My.Computer.FileSystem.GetName(newFile)
            lblWarning.Text = newFile & " does not appear to be a graphics file that I understand."
            pnlWarningContainer.Visible = True
            newFile = ""
            picPicture.Image = Nothing
        End Try

        'show the image's file name and dimensions in the caption
        If newFile <> "" Then
            pPortrait = newFile
            sFile = pPortrait
            If picPicture.Image IsNot Nothing Then
                sFile &= " (" _
                    & picPicture.Image.Width _
                    & ChrW(&HA0) & ChrW(&HD7) & ChrW(&HA0) _
                    & picPicture.Image.Height _
                    & ")"
            End If
            lblCaption.Text = sFile
        Else
            ' On failure the pending path becomes empty, so OK would remove the portrait, while
            ' the warning stays visible.
            ClearImage()
        End If
    End Sub

    ''' <summary>
    ''' Leaves the warning panel alone, so each caller decides whether it stays shown.
    ''' </summary>
    Private Sub ClearImage()
        picPicture.Image = Nothing
        lblCaption.Text = "No portrait."
        pPortrait = ""
    End Sub
#End Region

End Class
