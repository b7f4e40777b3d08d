Imports GCA5Engine

''' <summary>
''' Dialog for editing the base folder and the five user folders. Callers read the properties back
''' and check Canceled.
''' </summary>
Public Class frmFolders

    ''' <summary>
    ''' Starts as True, so closing by the title bar or Escape counts as a cancel. Only OK sets it
    ''' False.
    ''' </summary>
    Public Canceled As Boolean = True
    Public Property BaseMyDocsFolder As String = ""
    Public Property UserPluginBin As String = ""
    Public Property UserLibraryBin As String = ""
    Public Property UserBookBin As String = ""
    Public Property UserCharacterBin As String = ""
    Public Property UserImageBin As String = ""
    Dim oldBasePath As String = ""
    Dim ActualMyDocsFolder As String = ""

    Private Sub frmFolders_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If frmMain.DisplayConfig.InTabletMode Then
        End If
    End Sub

    Private Sub frmFolders_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        If frmMain.DisplayConfig.InTabletMode Then
        End If

        ' Stays hidden unless ChangePath finds something to warn about.
        blockWarning.Visible = False

        ' Get the My Documents location
        ActualMyDocsFolder = Environment.GetFolderPath(Environment.SpecialFolder.Personal)

        ' Make sure the path ends with a backslash
        If Not ActualMyDocsFolder.EndsWith("\") Then
            ' A trailing backslash matches the paths BrowseForFolder returns, so the StartsWith
            ' and ReplaceAll checks in ChangePath line up.
            ActualMyDocsFolder &= "\"
        End If

        ' Display the path data for the folders
        ChangePath()
    End Sub

    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        Canceled = True
        Me.Close()
    End Sub

    Private Sub btnOK_Click(sender As System.Object, e As System.EventArgs) Handles btnOK.Click
        Canceled = False
        Me.Close()
    End Sub

    Private Sub lblBaseBin_SizeChanged(sender As Object, e As System.EventArgs) Handles lblBaseBin.SizeChanged
        ' Keeps pnlPath sized to the auto-height path label plus the info label, with 3-pixel
        ' gaps. The block then grows by one pixel on each resize.
        pnlPath.Height = lblBaseBin.Height + 3 + lblPathInfo.Height + 3
        blockBase.Height += 1
    End Sub

    Private Sub btnBrowseCharacters_Click(sender As Object, e As System.EventArgs) Handles btnBrowseCharacters.Click
        ' Have the user browse for the folder
        Dim theFolder As String = BrowseForFolder("Select the new characters folder:", UserCharacterBin)

        ' Have they made a choice?
        If theFolder = "" Then Exit Sub

        ' Yes. Change the path to this new folder
        UserCharacterBin = theFolder

        ' Display the path data for the folders
        ChangePath()
    End Sub

    Private Sub btnBrowseLibraries_Click(sender As Object, e As System.EventArgs) Handles btnBrowseLibraries.Click
        ' Have the user browse for the folder
        Dim theFolder As String = BrowseForFolder("Select the new libraries folder:", UserLibraryBin)

        ' Have they made a choice?
        If theFolder = "" Then Exit Sub

        ' Yes. Change the path to this new folder
        UserLibraryBin = theFolder

        ' Display the path data for the folders
        ChangePath()
    End Sub

    Private Sub btnBrowseBooks_Click(sender As Object, e As System.EventArgs) Handles btnBrowseBooks.Click
        ' Have the user browse for the folder
        Dim theFolder As String = BrowseForFolder("Select the new books folder:", UserBookBin)

        ' Have they made a choice?
        If theFolder = "" Then Exit Sub

        ' Yes. Change the path to this new folder
        UserBookBin = theFolder

        ' Display the path data for the folders
        ChangePath()
    End Sub

    Private Sub btnBrowseImages_Click(sender As Object, e As System.EventArgs) Handles btnBrowseImages.Click
        ' Have the user browse for the folder
        Dim theFolder As String = BrowseForFolder("Select the new images folder:", UserImageBin)

        ' Have they made a choice?
        If theFolder = "" Then Exit Sub

        ' Yes. Change the path to this new folder
        UserImageBin = theFolder

        ' Display the path data for the folders
        ChangePath()
    End Sub

    Private Sub btnBrowsePlugins_Click(sender As Object, e As System.EventArgs) Handles btnBrowsePlugins.Click
        ' Have the user browse for the folder
        Dim theFolder As String = BrowseForFolder("Select the new plugins folder:", UserPluginBin)

        ' Have they made a choice?
        If theFolder = "" Then Exit Sub

        ' Yes. Change the path to this new folder
        UserPluginBin = theFolder

        ' Display the path data for the folders
        ChangePath()
    End Sub

    Private Sub btnBrowse_Click(sender As Object, e As System.EventArgs) Handles btnBrowse.Click
        ' Have the user browse for the folder
        oldBasePath = BaseMyDocsFolder
        ' The old base is saved before the dialog so ChangePath can rebase the other folders. If
        ' the dialog is cancelled, ChangePath is not called here.
        Dim theFolder As String = BrowseForFolder("Select the new base folder:", BaseMyDocsFolder)

        ' Have they made a choice?
        If theFolder = "" Then Exit Sub

        ' Yes. Change the path to this new folder
        BaseMyDocsFolder = theFolder

        ' Display the path data for the folders
        ChangePath()
    End Sub

    ''' <summary>
    ''' Rebuilds every path label and the warning block from the properties, so it can be called
    ''' after any change. It needs ActualMyDocsFolder, which is set in Load.
    ''' </summary>
    Private Sub ChangePath()
        Dim newFolderText As String
        Dim newFilterText As String
        Dim basePrefix As String = "%base%\"

        ' Set the warning block invisible until we find out otherwise
        blockWarning.Visible = False
        ' Removes and disposes the labels from earlier calls, and the designer's lblWarning, so
        ' warnings don't pile up; each call rebuilds them.
        Do While blockWarning.Controls.Count > 0
            Dim oldLabel As Control = blockWarning.Controls(0)
            Dim oldWarning As MiserWarningLabel = TryCast(oldLabel, MiserWarningLabel)
            Dim oldImage As Image = Nothing
            If oldWarning IsNot Nothing Then oldImage = oldWarning.Image
            oldLabel.Dispose()
            If oldImage IsNot Nothing Then oldImage.Dispose()
        Loop
        blockWarning.Controls.Clear()


        ' Warn if it's My Docuements
        Dim lblWarning As MiserWarningLabel
        ' This is an exact string match. BrowseForFolder appends a backslash, so picking My
        ' Documents itself matches ActualMyDocsFolder.
        If BaseMyDocsFolder = ActualMyDocsFolder Then
            blockWarning.Visible = True
            lblWarning = New MiserWarningLabel()
            lblWarning.Image = New Bitmap(My.Resources.alpha_24_warning)

            lblWarning.Text = "Avoid using My Documents as the base folder if possible. Instead, use another folder within My Documents, such as 'GURPS Character Assistant 5' or 'GCA5'."
            lblWarning.BackColor = Color.NavajoWhite
            blockWarning.Controls.Add(lblWarning)
        End If

        ' oldBasePath is set only when the base folder is browsed. Any folder under the old base
        ' is moved to the same place under the new one. For example, with old base C:\Docs\Old\
        ' and new base C:\Docs\New\, C:\Docs\Old\Plugins\ becomes C:\Docs\New\Plugins\.
        If oldBasePath <> "" Then

            ' Check any folder paths that start with oldBasePath
            Dim folderPath As String

            folderPath = UserPluginBin
            If folderPath.StartsWith(oldBasePath) Then
                ReplaceAll(folderPath, oldBasePath, BaseMyDocsFolder)
            End If
            UserPluginBin = folderPath

            folderPath = UserLibraryBin
            If folderPath.StartsWith(oldBasePath) Then
                ReplaceAll(folderPath, oldBasePath, BaseMyDocsFolder)
            End If
            UserLibraryBin = folderPath

            folderPath = UserBookBin
            If folderPath.StartsWith(oldBasePath) Then
                ReplaceAll(folderPath, oldBasePath, BaseMyDocsFolder)
            End If
            UserBookBin = folderPath

            folderPath = UserCharacterBin
            If folderPath.StartsWith(oldBasePath) Then
                ReplaceAll(folderPath, oldBasePath, BaseMyDocsFolder)
            End If
            UserCharacterBin = folderPath

            folderPath = UserImageBin
            If folderPath.StartsWith(oldBasePath) Then
                ReplaceAll(folderPath, oldBasePath, BaseMyDocsFolder)
            End If
            UserImageBin = folderPath

            ' Cleared so that later calls, such as those from the other Browse buttons, don't
            ' rebase the folders a second time.
            oldBasePath = ""
        End If

        ' Display Base folder location
        newFolderText = BaseMyDocsFolder
        ' ActualMyDocsFolder always ends with a backslash, so the replacement keeps one separator.
        ' For example, ...\Documents\GCA5\ shows as My Documents\GCA5\.
        If newFolderText.StartsWith(ActualMyDocsFolder) Then
            ReplaceAll(newFolderText, ActualMyDocsFolder, "My Documents\")
        End If

        newFilterText = newFolderText
        ' A single & in label text is taken as a mnemonic marker, so it is doubled to show as
        ' typed. For example, "Books & Maps" displays unchanged.
        ReplaceAll(newFilterText, "&", "&&")

        ' Display in label
        lblBaseBin.Text = newFilterText

        ' Does the folder exist?
        lblBaseBin.BackColor = Nothing
        ' The existence check uses the real path, while the message shows the shortened display
        ' text.
        If Not FolderExists(BaseMyDocsFolder) Then
            lblBaseBin.BackColor = Color.MistyRose
            blockWarning.Visible = True
            Dim lblError As New MiserWarningLabel
            lblError.Image = New Bitmap(My.Resources.alpha_24_error)
            lblError.Text = "Folder does not exist: " & newFolderText
            lblError.BackColor = Color.MistyRose
            blockWarning.Controls.Add(lblError)
        End If


        ' Display plugins location
        newFolderText = UserPluginBin
        If newFolderText.StartsWith(BaseMyDocsFolder) Then
            ' The base path ends with a backslash, so that backslash is swallowed here and
            ' basePrefix supplies it. For example, base C:\Docs\GCA5\ and C:\Docs\GCA5\plugins\
            ' shows as %base%\plugins\.
            ReplaceAll(newFolderText, BaseMyDocsFolder, basePrefix)
        End If

        newFilterText = newFolderText
        ReplaceAll(newFilterText, "&", "&&")

        ' Display in label
        lblPluginBin.Text = newFilterText

        ' Does the folder exist?
        lblPluginBin.BackColor = Nothing
        If Not FolderExists(UserPluginBin) Then
            lblPluginBin.BackColor = Color.MistyRose
            blockWarning.Visible = True
            Dim lblError As New MiserWarningLabel
            lblError.Image = New Bitmap(My.Resources.alpha_24_error)
            lblError.Text = "Folder does not exist: " & newFolderText
            lblError.BackColor = Color.MistyRose
            blockWarning.Controls.Add(lblError)
        End If

        ' Display library location
        newFolderText = UserLibraryBin
        If newFolderText.StartsWith(BaseMyDocsFolder) Then
            ReplaceAll(newFolderText, BaseMyDocsFolder, basePrefix)
        End If

        newFilterText = newFolderText
        ReplaceAll(newFilterText, "&", "&&")

        ' Display in label
        lblLibraryBin.Text = newFilterText

        ' Does the folder exist?
        lblLibraryBin.BackColor = Nothing
        If Not FolderExists(UserLibraryBin) Then
            lblLibraryBin.BackColor = Color.MistyRose
            blockWarning.Visible = True
            Dim lblError As New MiserWarningLabel
            lblError.Image = New Bitmap(My.Resources.alpha_24_error)
            lblError.Text = "Folder does not exist: " & newFolderText
            lblError.BackColor = Color.MistyRose
            blockWarning.Controls.Add(lblError)
        End If

        ' Display book location
        newFolderText = UserBookBin
        If newFolderText.StartsWith(BaseMyDocsFolder) Then
            ReplaceAll(newFolderText, BaseMyDocsFolder, basePrefix)
        End If

        newFilterText = newFolderText
        ReplaceAll(newFilterText, "&", "&&")

        ' Display in label
        lblBookBin.Text = newFilterText

        ' Does the folder exist?
        lblBookBin.BackColor = Nothing
        If Not FolderExists(UserBookBin) Then
            lblBookBin.BackColor = Color.MistyRose
            blockWarning.Visible = True
            Dim lblError As New MiserWarningLabel
            lblError.Image = New Bitmap(My.Resources.alpha_24_error)
            lblError.Text = "Folder does not exist: " & newFolderText
            lblError.BackColor = Color.MistyRose
            blockWarning.Controls.Add(lblError)
        End If

        ' Display characters location
        newFolderText = UserCharacterBin
        If newFolderText.StartsWith(BaseMyDocsFolder) Then
            ReplaceAll(newFolderText, BaseMyDocsFolder, basePrefix)
        End If

        newFilterText = newFolderText
        ReplaceAll(newFilterText, "&", "&&")

        ' Display in label
        lblCharacterBin.Text = newFilterText

        ' Does the folder exist?
        lblCharacterBin.BackColor = Nothing
        If Not FolderExists(UserCharacterBin) Then
            lblCharacterBin.BackColor = Color.MistyRose
            blockWarning.Visible = True
            Dim lblError As New MiserWarningLabel
            lblError.Image = New Bitmap(My.Resources.alpha_24_error)
            lblError.Text = "Folder does not exist: " & newFolderText
            lblError.BackColor = Color.MistyRose
            blockWarning.Controls.Add(lblError)
        End If

        ' Display images location
        newFolderText = UserImageBin
        If newFolderText.StartsWith(BaseMyDocsFolder) Then
            ReplaceAll(newFolderText, BaseMyDocsFolder, basePrefix)
        End If

        newFilterText = newFolderText
        ReplaceAll(newFilterText, "&", "&&")

        ' Display in label
        lblImageBin.Text = newFilterText

        ' Does the folder exist?
        lblImageBin.BackColor = Nothing
        If Not FolderExists(UserImageBin) Then
            lblImageBin.BackColor = Color.MistyRose
            blockWarning.Visible = True
            Dim lblError As New MiserWarningLabel
            lblError.Image = New Bitmap(My.Resources.alpha_24_error)
            lblError.Text = "Folder does not exist: " & newFolderText
            lblError.BackColor = Color.MistyRose
            blockWarning.Controls.Add(lblError)
        End If
    End Sub


    Private Function BrowseForFolder(Prompt As String, CurrentFolderLocation As String) As String
        ' Have the user browse for the folder
        Dim newFolder As String = CurrentFolderLocation
        Dim theBrowseDialog As New FolderBrowserDialog

        ' Make sure we use the current or My Documents folder as the default
        If Not FolderExists(newFolder) Then
            ' Not exist. Get the My Documents folder
            If FolderExists(BaseMyDocsFolder) Then
                ' Falls back to the base folder only if it exists. Otherwise the dialog opens on
                ' the missing path as given.
                newFolder = BaseMyDocsFolder
            End If
        End If
        theBrowseDialog.SelectedPath = newFolder
        ' A Desktop root lets the user reach any drive. SelectedPath picks the starting folder
        ' inside it.
        theBrowseDialog.RootFolder = Environment.SpecialFolder.Desktop
        theBrowseDialog.Description = Prompt

        ' Get the folder
        If theBrowseDialog.ShowDialog(frmMain) = Windows.Forms.DialogResult.OK Then
            ' Setting this form's DialogResult to None keeps the modal Folder Locations form open
            ' after the browse dialog returns.
            DialogResult = Windows.Forms.DialogResult.None
            newFolder = theBrowseDialog.SelectedPath

            ' Make sure it ends with a backslash
            If Not newFolder.EndsWith("\") Then
                newFolder &= "\"
            End If
        Else
            DialogResult = Windows.Forms.DialogResult.None
            newFolder = ""
        End If
        theBrowseDialog.Dispose()

        ' Returns "" when the dialog is cancelled, which the callers treat as no choice. Otherwise
        ' the path always ends with a backslash.
        Return newFolder
    End Function

End Class
