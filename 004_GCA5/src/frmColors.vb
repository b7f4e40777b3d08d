' Lets the user edit a ColorSettings object in place, previewing each change in the main window,
' and restores it on cancel. The caller assigns ColorSettings, which snapshots its state into
' RollbackColorSettings. The list box holds the settings blocks, and the property grid edits
' whichever block is selected, with frmMain.RefreshColors called afterwards. Closing keeps the
' edits only after OK; every other close copies the snapshot back. Import and export move named
' profiles between .prefs files through SettingsManager, with each profile named by the text after
' a colon in its section names.
Option Strict On
Imports GCA5Engine

Public Class frmColors
    ''' <summary>
    ''' The object being edited; the property setter replaces this initial instance with the
    ''' caller's.
    ''' </summary>
    Private MyColorSettings As New ColorSettings
    ''' <summary>
    ''' Snapshot used by RollBack; it only holds the caller's values if ColorSettings was assigned
    ''' before the form closes.
    ''' </summary>
    Private RollbackColorSettings As New ColorSettings
    ''' <summary>
    ''' The block currently shown in the property grid, set from the list selection.
    ''' </summary>
    Private CurrentBoxSettings As BoxSettingsBasic
    ''' <summary>
    ''' Starts True, so closing with the window's close box counts as a cancel and rolls back.
    ''' </summary>
    Public Property Canceled As Boolean = True
#Region "   Form Opens and Closes"
    ''' <summary>
    ''' Must be set before the form loads, because Load calls CreateList, which reads
    ''' MyColorSettings. Setting it also takes the rollback snapshot of the incoming values.
    ''' </summary>
    Public Property ColorSettings As ColorSettings
        Set(value As ColorSettings)
            MyColorSettings = value
            MyColorSettings.CopyTo(RollbackColorSettings)
        End Set
        Get
            Return MyColorSettings
        End Get
    End Property
    ''' <summary>
    ''' Window placement is saved only outside tablet mode. Location and size are saved only in the
    ''' Normal state, so maximized or minimized bounds don't replace the restore bounds.
    ''' </summary>
    Private Sub frmColors_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Not frmMain.DisplayConfig.InTabletMode Then
            frmMain.WindowsConfig.UIPrefsState = WindowState
            If WindowState = FormWindowState.Normal Then
                frmMain.WindowsConfig.UIPrefsLocation = Location
                frmMain.WindowsConfig.UIPrefsSize = Size
            End If
        End If
        ' OK clears Canceled before calling Close, so only that path skips the rollback. Any close
        ' reason other than UserClosing always rolls back, even after OK.
        Select Case e.CloseReason
            Case CloseReason.UserClosing
                If Canceled Then RollBack()
            Case Else
                RollBack()
        End Select
        Return
    End Sub
    Private Sub frmColors_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Tablet mode overlays the form exactly on the main window instead of using saved
        ' placement.
        If frmMain.DisplayConfig.InTabletMode Then
            WindowState = FormWindowState.Normal
            Location = frmMain.Location
            Size = frmMain.Size
        Else
            ' A zero width or height means nothing was saved, so the designer bounds stay. The
            ' saved window state is applied either way.
            If frmMain.WindowsConfig.UIPrefsSize.Width > 0 AndAlso frmMain.WindowsConfig.UIPrefsSize.Height > 0 Then
                Location = frmMain.WindowsConfig.UIPrefsLocation
                Size = frmMain.WindowsConfig.UIPrefsSize
            End If
            WindowState = frmMain.WindowsConfig.UIPrefsState
        End If

        If UIConfig.HideSystemColorsExplainer Then blockExplainer.Hide()

        CreateList()
    End Sub
#End Region
    ''' <summary>
    ''' The grid edits CurrentBoxSettings directly, so only the main window needs repainting.
    ''' </summary>
    Private Sub PropertyGrid_PropertyValueChanged(s As Object, e As System.Windows.Forms.PropertyValueChangedEventArgs) Handles PropertyGrid.PropertyValueChanged
        frmMain.RefreshColors()
    End Sub
    Private Sub lblInfo_SizeChanged(sender As Object, e As EventArgs) Handles lblInfo.SizeChanged
        ' Sizes the button panel to end just below lblInfo, so a wrapped or resized label stays
        ' fully visible.
        pnlButtons.Height = lblInfo.Top + lblInfo.Height + lblInfo.Margin.Bottom + pnlButtons.Margin.Bottom
        RefreshForm()
    End Sub
    Private Sub chkExplainer_CheckedChanged(sender As Object, e As EventArgs) Handles chkExplainer.CheckedChanged
        blockExplainer.Hide()
        UIConfig.HideSystemColorsExplainer = True
        Return
    End Sub
    ''' <summary>
    ''' Colons are swapped for hyphens because profile names are parsed from the text after a colon
    ''' in section names.
    ''' </summary>
    Private Sub txtName_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtName.KeyPress
        Select Case CStr(e.KeyChar)
            Case ":"
                e.KeyChar = "-"c
        End Select
        Return
    End Sub
    Private Sub txtName_TextChanged(sender As Object, e As EventArgs) Handles txtName.TextChanged
        If MyColorSettings Is Nothing Then Return
        MyColorSettings.Name = txtName.Text
    End Sub
    Private Sub lstBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstBox.SelectedIndexChanged
        If lstBox.SelectedIndex < 0 Then Return
        If lstBox.SelectedIndex > lstBox.Items.Count - 1 Then Return

        ' Every item comes from CreateList, so each one is treated as a BoxSettingsBasic.
        CurrentBoxSettings = DirectCast(lstBox.SelectedItem, BoxSettingsBasic)
        ShowSettings()
        frmMain.RefreshColors()
        Return
    End Sub
    Private Sub toolbitDefaults_Click(sender As Object, e As EventArgs) Handles toolbitDefaults.Click
        ' After the reset the list is rebuilt from MyColorSettings. Selecting index 0 raises
        ' SelectedIndexChanged, which loads that block into the grid.
        MyColorSettings.SetDefaults()
        CreateList()
        lstBox.SetSelected(0, True)
        frmMain.RefreshColors()
    End Sub
    Private Sub toolbitDarks_Click(sender As Object, e As EventArgs) Handles toolbitDarks.Click
        ' Same sequence as the defaults button, but using the dark preset.
        MyColorSettings.SetDarks()
        CreateList()
        lstBox.SetSelected(0, True)
        frmMain.RefreshColors()
    End Sub
    Private Sub toolbitImport_Click(sender As Object, e As EventArgs) Handles toolbitImport.Click
        ImportColors()
    End Sub
    Private Sub toolbitExport_Click(sender As Object, e As EventArgs) Handles toolbitExport.Click
        ExportColors()
    End Sub
    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        Canceled = True
        Close()
        Return
    End Sub
    Private Sub btnOK_Click(sender As System.Object, e As System.EventArgs) Handles btnOK.Click
        Canceled = False
        Close()
        Return
    End Sub
    Public Sub ShowSettings()
        ' The grid binds to the block object itself, so its edits change MyColorSettings without
        ' any copy step.
        PropertyGrid.SelectedObject = CurrentBoxSettings
        Return
    End Sub
    Private Sub RollBack()
        ' Copies the snapshot into the same object the caller holds, undoing grid edits, presets
        ' and imports.
        RollbackColorSettings.CopyTo(MyColorSettings)
        Return
    End Sub
    ''' <summary>
    ''' Builds 16 entries in a fixed order: library form, library trait, character form, the twelve
    ''' character trait blocks (indexed 1 to 12), then other traits. Index 0 is the library form
    ''' block, which the preset and import handlers select.
    ''' </summary>
    Private Sub CreateList()
        lstBox.SuspendLayout()
        lstBox.Items.Clear()
        lstBox.Items.Add(MyColorSettings.LibraryFormColors)
        lstBox.Items.Add(MyColorSettings.LibraryTraitColors)
        lstBox.Items.Add(MyColorSettings.CharacterFormColors)
        For i As Integer = 1 To 12
            lstBox.Items.Add(MyColorSettings.CharacterTraitColors(i))
        Next i
        lstBox.Items.Add(MyColorSettings.CharacterOtherTraitColors)
        lstBox.ResumeLayout()
        Return
    End Sub
    ''' <summary>
    ''' Lists the profiles found in a chosen .prefs file, lets the user pick exactly one, and reads
    ''' it into MyColorSettings.
    ''' </summary>
    Private Sub ImportColors()
        Dim colList As New Collection
        Dim colSettingsNames As Collection = MyColorSettings.AllSettingsBlockNames
        Dim oDlg As New OpenFileDialog
        With oDlg
            .InitialDirectory = modConstants.EngineConfig.BaseMyDocsFolder
            .Filter = "Preferences files (*.prefs)|*.prefs|All files (*.*)|*.*"
            .FilterIndex = 1
            .Multiselect = False
            .RestoreDirectory = True
            .ShowReadOnly = True
        End With
        Dim sPath As String
        If oDlg.ShowDialog(frmMain) = DialogResult.OK Then
            sPath = oDlg.FileName
            Dim colonPos As Integer
            Dim oManager As New SettingsManager(sPath)
            Dim colAllSections As Collection = oManager.AllSectionNames
            ' A file with no sections at all is rejected before any profile scan.
            If colAllSections.Count = 0 Then
                MsgBox("That doesn't appear to be a valid Preferences file.")
                Return
            End If
            Dim found As Boolean = False
            ' Each section whose name starts with a block name, ignoring case, yields a profile.
            ' For a section named "<block>: My Theme", the text after the colon is trimmed to "My
            ' Theme" and keyed as "my theme", so other blocks of the same profile add nothing new.
            ' A section with no colon becomes the "(No profile name)" entry.
            For Each basename As String In colSettingsNames
                Dim name As String
                For Each sectionname As String In colAllSections
                    If sectionname.ToLower.StartsWith(basename.ToLower) Then
                        found = True
                        colonPos = InStr(sectionname, ":")
                        If colonPos > 0 Then
                            name = Mid(sectionname, colonPos + 1).Trim
                            If colList.Contains(name.ToLower) Then Continue For
                            colList.Add(name, name.ToLower)
                        Else
                            name = "(No profile name)"
                            If colList.Contains(name.ToLower) Then Continue For
                            colList.Add(name, name.ToLower)
                        End If
                    End If
                Next sectionname
            Next basename
            If found = False Then
                MsgBox("That file doesn't appear to contain any color settings.")
                Return
            End If

            ' The chooser allows exactly one selection; the collected names serve as display name,
            ' name and source object.
            Dim oChooseDialog As New frmChoose
            Dim Options As New DialogOptions_Choose
            Options.FormTitle = "Import Which Profile?"
            Options.FormExplainer = "Please select the system colors profile you wish to import."
            Options.MaxNumber = 1
            Options.MinNumber = 1
            Dim colListItems As New Collection
            For i As Integer = 1 To colList.Count
                Dim oListItem As New ChooseListItem
                oListItem.DisplayName = CStr(colList(i))
                oListItem.Name = CStr(colList(i))
                oListItem.SourceIndex = i
                oListItem.SourceObject = colList(i)
                colListItems.Add(oListItem)
            Next
            Options.ListItems = colListItems
            oChooseDialog.Options = Options
            oChooseDialog.Font = Font
            oChooseDialog.ShowDialog(frmMain)
            ' The dialog's Options are read back to get the selection and cancel state.
            Options = oChooseDialog.Options
            oChooseDialog.Close()
            oChooseDialog.Dispose()

            If Options.WasCanceled Then Return

            Dim sProfileName As String = ""
            Dim oitemC As ChooseListItem
            For Each oitemC In Options.ListItems
                If oitemC.Selected Then sProfileName = oitemC.Name : Exit For
            Next
            ' With no item selected, nothing is imported.
            If sProfileName = "" Then Return
            ' The placeholder maps back to an empty profile name, which is how unnamed sections
            ' are looked up.
            If sProfileName = "(No profile name)" Then sProfileName = ""

            ' The imported name replaces the current one and is shown in the name box. The list is
            ' then rebuilt and reselected so the grid and main window show the new colors.
            MyColorSettings.ReadSettings(oManager, sProfileName)
            MyColorSettings.Name = sProfileName
            txtName.Text = MyColorSettings.Name
            CreateList()
            lstBox.SetSelected(0, True)
            frmMain.RefreshColors()
        Else
            Return
        End If
        Return
    End Sub
    ''' <summary>
    ''' Writes the current colors as a named profile into a chosen .prefs file, confirming before it
    ''' replaces data.
    ''' </summary>
    Private Sub ExportColors()

        ' Export requires a name, since it becomes the profile part of the section names.
        If MyColorSettings.Name = "" Then
            MsgBox("You must set a profile name to export these colors.", MsgBoxStyle.Information)
            Return
        End If

        Dim colExistingProfiles As New Collection
        Dim sPath As String = ""
        Dim colonPos As Integer
        Dim oDlg As New SaveFileDialog
        sPath = "Exported System Colors.prefs"
        With oDlg
            ' Overwrite prompting is turned off because adding a profile to an existing prefs file
            ' is expected. Risky cases are confirmed below instead.
            .OverwritePrompt = False
            .CheckPathExists = True
            .Title = "Export Profile"
            .Filter = "Preferences files (*.prefs)|*.prefs|All files (*.*)|*.*"
            .FileName = sPath
            .AddExtension = True
            .DefaultExt = "prefs"
            .InitialDirectory = modConstants.EngineConfig.BaseMyDocsFolder
            .RestoreDirectory = True
        End With
        If oDlg.ShowDialog(frmMain) = DialogResult.OK Then
            sPath = oDlg.FileName
            Dim oManager As New SettingsManager(sPath)
            Dim sProfileName As String = MyColorSettings.Name
            If InStr(sProfileName, ":") > 0 Then ReplaceAll(sProfileName, ":", "-") : txtName.Text = sProfileName

            If FileExists(sPath) Then
                Dim colAllSections As Collection = oManager.AllSectionNames
                ' An existing file with no sections might not be a prefs file, so the user must
                ' answer Yes before it is written over. No and Cancel both abort.
                If colAllSections.Count = 0 Then
                    Dim oResult As MsgBoxResult
                    oResult = MsgBox("Are you sure you want to save to this file?" & vbLf & vbLf & "If the file is not already a Prefs file, " & _
                                     "all other data in the file will be lost.", _
                                     MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNoCancel, "Save to File")
                    If oResult <> MsgBoxResult.Yes Then Exit Sub
                End If

                ' Collects the file's existing profile names with the same prefix-and-colon scan
                ' as ImportColors, keyed in lower case.
                Dim found As Boolean = False
                Dim colSettingsNames As Collection = MyColorSettings.AllSettingsBlockNames
                For Each basename As String In colSettingsNames
                    Dim name As String
                    For Each sectionname As String In colAllSections
                        If sectionname.ToLower.StartsWith(basename.ToLower) Then
                            found = True
                            colonPos = InStr(sectionname, ":")
                            If colonPos > 0 Then
                                name = Mid(sectionname, colonPos + 1).Trim
                                If colExistingProfiles.Contains(name.ToLower) Then Continue For
                                colExistingProfiles.Add(name, name.ToLower)
                            Else
                                name = "(No profile name)"
                                If colExistingProfiles.Contains(name.ToLower) Then Continue For
                                colExistingProfiles.Add(name, name.ToLower)
                            End If
                        End If
                    Next sectionname
                Next basename
                If found Then
                    sProfileName = MyColorSettings.Name
                    ' The lower-cased current name is checked against those keys, so profiles
                    ' differing only in case count as the same. Overwriting needs an explicit Yes.
                    If colExistingProfiles.Contains(sProfileName.ToLower) Then
                        Dim oResult As MsgBoxResult
                        oResult = MsgBox("Overwrite existing profile?" & vbLf & vbLf & _
                                         "This file already contains a profile named '" & sProfileName & "'. Are you sure you want to overwrite it?", _
                                         MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNoCancel, "Overwrite Profile?")
                        If oResult <> MsgBoxResult.Yes Then Exit Sub
                    End If
                End If
            End If
            'Now, save to the file!
            oManager = New SettingsManager(sPath)
            ' SaveSettings writes the profile into the SettingsManager freshly opened on the path,
            ' and Save then writes the file.
            MyColorSettings.SaveSettings(oManager, sProfileName)
            oManager.Save()
        Else
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Repeats the lblInfo-based height calculation so it also runs when the panel itself is
    ''' resized.
    ''' </summary>
    Public Sub RefreshForm()
        pnlButtons.Height = lblInfo.Top + lblInfo.Height + lblInfo.Margin.Bottom + pnlButtons.Margin.Bottom
        Return
    End Sub
    Private Sub pnlButtons_SizeChanged(sender As Object, e As EventArgs) Handles pnlButtons.SizeChanged
        RefreshForm()
        Return
    End Sub
End Class
