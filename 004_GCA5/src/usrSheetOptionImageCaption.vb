' A sheet option caption with an image. The prompt reads "[image=file]caption text": the file (a path, or a name in
' the program folder) is shown above the caption text. It holds no value.
Public Class usrSheetOptionImageCaption
    Implements Interfaces.ISheetOptionControl

    Public Event ValueChanged(ByVal sender As Interfaces.ISheetOptionControl) Implements Interfaces.ISheetOptionControl.ValueChanged

    Private MyOption As New GCA5Engine.SheetOption

    Public Property SheetOption() As GCA5Engine.SheetOption Implements Interfaces.ISheetOptionControl.SheetOption
        Get
            Return MyOption
        End Get
        Set(ByVal value As GCA5Engine.SheetOption)
            MyOption = value
            Me.ForeColor = MyOption.DisplayFormat.ForeColor
            Me.BackColor = MyOption.DisplayFormat.BackColor
            Me.BorderStyle = MyOption.DisplayFormat.BorderStyle
            Dim prompt As String = MyOption.UserPrompt
            Dim fileName As String = ""
            ' The file name is read from character 6 up to the closing bracket. For
            ' "[image=pic.png]Hello", closeAt is 14, Substring(6, 8) gives "=pic.png", the leading
            ' "=" is removed, and the caption becomes "Hello".
            Dim closeAt As Integer = prompt.IndexOf("]")
            If closeAt > 0 Then
                fileName = prompt.Substring(6, closeAt - 6).Trim
                If fileName.StartsWith("=") Then fileName = fileName.Substring(1).Trim
                prompt = prompt.Substring(closeAt + 1).Trim
            End If
            lblCaption.Text = prompt
            ' The old image is cleared first, so a missing or unloadable file leaves no picture
            ' rather than the previous one.
            picImage.Image = Nothing
            If fileName <> "" Then
                ' Relative names are resolved against the application's startup folder.
                If Not IO.Path.IsPathRooted(fileName) Then fileName = IO.Path.Combine(Application.StartupPath, fileName)
                If IO.File.Exists(fileName) Then
                    Try
                        picImage.Image = Image.FromFile(fileName)
                    Catch ex As Exception
                        ' A load failure is only reported at low priority; the caption is still
                        ' shown.
                        GCA5Engine.Notify("Sheet option image " & fileName & " could not be loaded: " & ex.Message, GCA5Engine.Priority.Low)
                    End Try
                End If
            End If
            SetHeight()
        End Set
    End Property

    Private Sub SetHeight()
        Dim w As Integer = Math.Max(10, ClientSize.Width - 6)
        If picImage.Image Is Nothing Then
            picImage.Size = New Size(0, 0)
        Else
            ' The image is scaled to width w and keeps its aspect ratio, but its height is capped
            ' at its natural height. With w 194, a 400x200 image gets height 97, while a 100x50
            ' image stays 50 high. Max(1, ...) keeps a zero width from dividing by zero.
            picImage.Size = New Size(w, Math.Min(picImage.Image.Height, CInt(picImage.Image.Height * w / Math.Max(1, picImage.Image.Width))))
        End If
        ' The caption sits 3 pixels below the picture box, which is 0 by 0 when there is no image.
        lblCaption.Location = New Point(3, picImage.Bottom + 3)
        lblCaption.Width = w
        lblCaption.Height = lblCaption.GetPreferredSize(New Size(w, 0)).Height
        Dim h As Integer = lblCaption.Bottom + 4
        If ClientSize.Height <> h Then ClientSize = New Size(ClientSize.Width, h)
    End Sub

    Private Sub usrSheetOptionImageCaption_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize, Me.FontChanged
        SetHeight()
    End Sub
End Class
