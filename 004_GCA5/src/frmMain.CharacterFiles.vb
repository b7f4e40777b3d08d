#Region " Imports "

Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Xml.Schema
Imports System.IO
Imports System.Drawing.Drawing2D


#End Region


Partial Public Class frmMain
    Inherits System.Windows.Forms.Form
    Implements GCA5Engine.INotify

#Region "Member Variables"

#Region "SubClassed Form Variables"
    Dim WorkFormShowCount As Integer = 0
#End Region

    '=============WINDOW SETTINGS================
    Friend MyDocsFolder As String = ""
    Friend MyCharsFolder As String = ""
    Friend MyExportFolder As String = ""
    Friend MyCustomBook As String = "My Custom Data.gdf"

    '=============MRU LISTS================

    '=============SNAP IN VARIABLES================
    Dim MyCurrentListType As GCA5Engine.TraitTypes = GCA5Engine.TraitTypes.None  'the type of item that is being displayed

    '=============FORM STATE VARIABLES================
    Private Loading As Boolean = False  'Are we currently loading a character?
    Private TooBusyForLoadingCharacters As Boolean = False  'Can we load characters right now?
    Private SystemStartup As Boolean = False  'Have we already initialized the data?
    Private RunPortable As Boolean = False  'are we running in portable mode?

    '=============SNAP IN STORAGE================
    Dim CurCatSelected() As String = New String(0) {}          'The current sub category of traits selected
    ''' <summary>
    ''' Index of the sub snap-in that had focus when the list was last active.
    ''' </summary>
    Dim CurTraitList As Integer = 0               'The index of the current sub Snapin selected when focus is with the list
    Private ActivePageSettings As New C1.C1Preview.C1PageSettings
    Private SafeMode As Boolean = False


#End Region


#Region " Sheet/Form View Pane Functions  "

    Private Sub MiserPreviewPane1_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        If e.Data.GetDataPresent("GCA5.SystemTrait") Then
            ' The dropped array is copied into a Collection because AddLibraryItemsToCharacter
            ' takes one.
            Dim traits As GCA5Engine.SystemTrait() = e.Data.GetData("GCA5.SystemTrait")
            'now add list of traits to character
            Dim choicesListing As New Collection
            Dim i As Integer = 0

            'init method of adding items
            For i = 0 To UBound(traits)
                choicesListing.Add(traits(i))
            Next
            Dim autoAddChildren As Boolean = False
            ' KeyState bit 8 is the Ctrl key; holding Ctrl during the drop sets autoAddChildren to
            ' True, and releasing it leaves it False.
            If (e.KeyState And 8) Then
                'keyboard modifier "CTRL" indicates to NOT add children
                autoAddChildren = True
            End If
            'add the traits to the character
            Me.AddLibraryItemsToCharacter(choicesListing, autoAddChildren)
        End If

    End Sub

    Private Sub MiserPreviewPane1_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        If e.Data.GetDataPresent("GCA5.SystemTrait") Then
            ' Only the GCA5.SystemTrait format is accepted; any other data gets None, so no drop
            ' event fires for it.
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
        End If

    End Sub

    Private Sub MiserPreviewPane1_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        If e.Data.GetDataPresent("GCA5.SystemTrait") Then
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub MiserPreviewPane1_ZoomChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        UpdateZoomFactorText()
    End Sub


    Private Sub MiserPreviewPane1_EditingEnded(ByVal sender As Object, ByVal e As System.EventArgs)
        toolbitPreviewEndEdit.Visible = False
    End Sub

    Private Sub MiserPreviewPane1_EditingStarted(ByVal sender As Object, ByVal e As System.EventArgs)
        toolbitPreviewEndEdit.Visible = True
    End Sub

    Private Sub toolbitPreviewEndEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolbitPreviewEndEdit.Click
        ' No pane may have been set yet, so a click then does nothing.
        If (SheetViewPane IsNot Nothing) Then
            SheetViewPane.EndEditing()
        End If
    End Sub

#End Region


#Region " Character Loading and main sub-controls  "
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        'set up the array per the number of categories for skills
        ReDim CurCatSelected(12)
        ' There are 13 slots, 0 to 12, one per skill category; an empty string means no sub
        ' category is selected.
        For iCounter As Int32 = 0 To 12
            CurCatSelected(iCounter) = ""
        Next
        ' The highlight pen is 4 pixels wide, hatched green over lime at alpha 128 of 255, which
        ' is about half transparent.
        Dim edge As New HatchBrush(HatchStyle.WideDownwardDiagonal, Color.Green, Color.FromArgb(128, Color.Lime))
        _hilitePen = New Pen(edge, 4)
        'link the MRU lists to the class
        MRUFiles = New ArrayList()
        GCALinks = New ArrayList()
        MyConsoleManager = New GCA5Engine.GMConsoleManager

    End Sub
    ''' <summary>
    ''' creates a new character and shows it
    ''' in its own character tab
    ''' </summary>
    ''' <param name="DesiredLibrary">If specified, as the character is created an attempt
    ''' will be made to have it link to this library.  This is a list of one or
    ''' more exact library file names (no paths) separated by the modGlobals.PartyListSeparator.</param>
    ''' <param name="IgnoreCampaign">Should we ask the user if this is a new campaign?</param>
    ''' <returns>INT the index of the character created, -1 is failure</returns>
    ''' <remarks></remarks>
    Friend Function CharacterNew(ByVal DesiredLibrary As String, Optional ByVal IgnoreCampaign As Boolean = False) As Integer

        Dim NewIndex As Integer = 0

        Me.Cursor = Cursors.WaitCursor

        'open a new blank character sheet
        frmWorking.Font = Me.DisplayConfig.DisplayFont
        ' The working form is shown owned by this form and is closed on both the success and
        ' failure paths.
        frmWorking.Show(Me)
        NewIndex = Sys.AddCharacterWithLibrary(DesiredLibrary)

        ' The index is 1-based and 0 or less means failure. Tab positions are 0-based, so NewIndex
        ' 3 selects tab 2.
        If NewIndex > 0 Then
            ' Handlers go to Sys.CurChar, so this relies on the add call leaving the new character
            ' current. Each handler is attached once here; adding it again would run every dialog
            ' twice.
            AddHandler Sys.CurChar.RefreshDisplay, AddressOf RefreshCharacterDisplay

            'connecting the myCharacter's events to complimentary methods here
            AddHandler Sys.CurChar.ItemsChanged, AddressOf MyEvent_ItemsChanged
            AddHandler Sys.CurChar.DuplicateItemAdded, AddressOf Dialog_AddNewItemsDupe
            AddHandler Sys.CurChar.Message, AddressOf Dialog_SysMessage

            'add need support
            AddHandler Sys.CurChar.BuildCombo, AddressOf Dialog_BuildCombo
            AddHandler Sys.CurChar.BuildItem, AddressOf Dialog_BuildItem
            AddHandler Sys.CurChar.EditItem, AddressOf Dialog_EditItem
            AddHandler Sys.CurChar.ItemChoiceNeeded, AddressOf Dialog_ChooseItem
            AddHandler Sys.CurChar.MultiChoiceNeeded, AddressOf Dialog_MultiChoice
            AddHandler Sys.CurChar.SelectXNeeded, AddressOf Dialog_SelectX
            AddHandler Sys.CurChar.StillNeededItems, AddressOf Dialog_StillNeededItems
            AddHandler Sys.CurChar.ConfirmationNeeded, AddressOf Dialog_ConfirmationNeeded

            Me.UpdateTabs(NewIndex, False)
            Me.UpdateUI(NewIndex)

            'turn on UI
            Me.UnlockUI()

            tabCharacters.SelectedIndex = NewIndex - 1
        Else
            Notify("Something went wrong. Character was NOT created.", GCA5Engine.Priority.Critical)
        End If
        frmWorking.Close()
        Me.Cursor = Cursors.Default
        ' Campaign settings open only after a successful create, and only after the working form
        ' has closed. IgnoreCampaign skips them.
        If (Not IgnoreCampaign) AndAlso (NewIndex > 0) AndAlso (UIConfig.CampaignOnNewChar) Then
            ShowCampaignSettings()
        End If

        Return NewIndex
    End Function

    ''' <summary>
    ''' creates a new character and shows it
    ''' in its own character tab
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub CharacterNew(Optional ByVal ChooseLib As Boolean = False)

        Dim NewIndex As Integer = 0

        Me.Cursor = Cursors.WaitCursor

        'open a new blank character sheet
        frmWorking.Font = Me.DisplayConfig.DisplayFont
        frmWorking.Show(Me)
        NewIndex = Sys.AddCharacter(ChooseLib)

        If NewIndex > 0 Then
            AddHandler Sys.CurChar.RefreshDisplay, AddressOf RefreshCharacterDisplay

            'connecting the myCharacter's events to complimentary methods here
            AddHandler Sys.CurChar.ItemsChanged, AddressOf MyEvent_ItemsChanged
            AddHandler Sys.CurChar.DuplicateItemAdded, AddressOf Dialog_AddNewItemsDupe
            AddHandler Sys.CurChar.Message, AddressOf Dialog_SysMessage

            'add need support
            AddHandler Sys.CurChar.BuildCombo, AddressOf Dialog_BuildCombo
            AddHandler Sys.CurChar.BuildItem, AddressOf Dialog_BuildItem
            AddHandler Sys.CurChar.EditItem, AddressOf Dialog_EditItem
            AddHandler Sys.CurChar.ItemChoiceNeeded, AddressOf Dialog_ChooseItem
            AddHandler Sys.CurChar.MultiChoiceNeeded, AddressOf Dialog_MultiChoice
            AddHandler Sys.CurChar.SelectXNeeded, AddressOf Dialog_SelectX
            AddHandler Sys.CurChar.StillNeededItems, AddressOf Dialog_StillNeededItems
            AddHandler Sys.CurChar.ConfirmationNeeded, AddressOf Dialog_ConfirmationNeeded

            Me.UpdateTabs(NewIndex, False)
            Me.UpdateUI(NewIndex)

            'turn on UI
            Me.UnlockUI()

            tabCharacters.SelectedIndex = NewIndex - 1
        Else
            Notify("Something went wrong. Character was NOT created.", GCA5Engine.Priority.Critical)
        End If
        frmWorking.Close()
        Me.Cursor = Cursors.Default

        ' Same rule as the library overload, but with no way to skip the campaign prompt.
        If (NewIndex > 0) AndAlso (UIConfig.CampaignOnNewChar) Then
            ShowCampaignSettings()
        End If

    End Sub

    Friend Sub CharacterOpenFiles() Handles menuFileOpen.Click, toolbitOpen.ButtonClick
        Dim dialog As New OpenFileDialog
        Dim bIsReadOnly As Boolean = False
        Dim PathFinder As String
        dialog.InitialDirectory = MyCharsFolder
        dialog.Filter = "GCA Character and Party Files (*.gca5;*.gca4;*.gca5base;*.gca4base;*.gca5party;*.gca4party)|*.gca5;*.gca4;*.gca5base;*.gca4base;*.gca5party;*.gca4party|" & _
                        "GCA Character Files (*.gca5;*.gca4;*.gca5base;*.gca4base)|*.gca5;*.gca4;*.gca5base;*.gca4base|GCA Party Files (*.gca5party;*.gca4party)|*.gca5party;*.gca4party|" & _
                        "GCA5 files (*.gca5;*.gca5base;*.gca5party)|*.gca5;*.gca5base;*.gca5party|GCA4 files (*.gca4;*.gca4base;*.gca4party)|*.gca4;*.gca4base;*.gca4party|" & _
                        "All files (*.*)|*.*"
        dialog.FilterIndex = 1
        dialog.Multiselect = True
        dialog.RestoreDirectory = True
        dialog.ShowReadOnly = True
        If (dialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK) Then
            ' With multiselect, FileName is the first selected file; removing its SafeFileName
            ' leaves the folder, so "...\Chars\Bob.gca5" gives "...\Chars\".
            MyCharsFolder = GCA5Engine.modTools.RemoveFromEnd(dialog.FileName, dialog.SafeFileName, True)
            bIsReadOnly = dialog.ReadOnlyChecked
            Dim fileNames As New Collection
            For Each PathFinder In dialog.FileNames
                fileNames.Add(PathFinder)
            Next PathFinder
            Me.LoadCharacterFilesNEW(fileNames, False, bIsReadOnly)
        End If
    End Sub

    ''' <summary>
    ''' allows load of a new set of characters and in some circumstances restore
    ''' characters from a backup file
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub CharactersLoaded(ByVal NewChars As GCA5Engine.Party, ByVal FromBackup As Boolean, ByVal LoadedFilenames As Collection, ByVal PartyDataIncluded As Boolean)

        Dim itemExists As Boolean = False
        Dim aFilename As String
        Dim curChar As GCA5Engine.GCACharacter
        If LoadedFilenames IsNot Nothing AndAlso LoadedFilenames.Count > 0 Then
            'save the filenames
            For Each aFilename In LoadedFilenames
                ' Every loaded file is pushed into the recently used list, even those that only
                ' supply party data.
                Me.InsertMRUItem(aFilename)
            Next
        End If
        'connect delegates..have to do this before adding characters or it is too late
        For Each curChar In NewChars.Characters
            AddHandler curChar.RefreshDisplay, AddressOf RefreshCharacterDisplay
            AddHandler curChar.ItemsChanged, AddressOf MyEvent_ItemsChanged
            AddHandler curChar.DuplicateItemAdded, AddressOf Dialog_AddNewItemsDupe
            AddHandler curChar.Message, AddressOf Dialog_SysMessage

            AddHandler curChar.BuildCombo, AddressOf Dialog_BuildCombo
            AddHandler curChar.BuildItem, AddressOf Dialog_BuildItem
            AddHandler curChar.EditItem, AddressOf Dialog_EditItem
            AddHandler curChar.ItemChoiceNeeded, AddressOf Dialog_ChooseItem
            AddHandler curChar.MultiChoiceNeeded, AddressOf Dialog_MultiChoice
            AddHandler curChar.SelectXNeeded, AddressOf Dialog_SelectX
            AddHandler curChar.StillNeededItems, AddressOf Dialog_StillNeededItems
            AddHandler curChar.ConfirmationNeeded, AddressOf Dialog_ConfirmationNeeded
        Next

        'get loaded list from character group
        'first add the characters to the display if need be
        For Each curChar In NewChars.Characters
            itemExists = False
            ' Only the party's current character gets its tab made active; every other character's
            ' tab is added in the background.
            If curChar.CharacterKey = NewChars.Current.CharacterKey Then
                itemExists = True
            End If

            'add the formsheet tab
            MyConsoleManager.AddCharacterCard(curChar)
            Me.NewCharTab(curChar, itemExists)
        Next
        Me.tabCharacters.Enabled = True
        'revise the console lists for the char to make sure they are pointing to the correct new character
        If PartyDataIncluded Then
            'get rid of current results
            For Each curChar In NewChars.Characters

                'remove all results from this character's console; we do this to
                'allow GM Info restore of a results only party file w/o changing character
                MyConsoleManager.RemoveAllCardsForCharacter(curChar)
            Next

            'restore party console if data present
            Dim sFileName As String = ""
            If LoadedFilenames IsNot Nothing AndAlso LoadedFilenames.Count > 0 Then
                Dim ReaderForXML As XmlReader
                Dim XMLChars As StringReader
                Dim xmlSetting As New XmlReaderSettings()
                'items are read as xml fragments
                xmlSetting.ConformanceLevel = ConformanceLevel.Fragment
                xmlSetting.ValidationFlags = XmlSchemaValidationFlags.None
                xmlSetting.ValidationType = ValidationType.Schema
                Dim aTag As String
                ' Each loaded name is used as a key into Sys.PartyXMLBlocks. The value found is
                ' parsed as XML text, not opened as a file; names with no block are skipped.
                For Each aTag In LoadedFilenames
                    If Sys.PartyXMLBlocks.Contains(aTag) Then
                        sFileName = Sys.PartyXMLBlocks(aTag)
                        'attempt to read the canned input in
                        XMLChars = New StringReader(sFileName)
                        ReaderForXML = XmlReader.Create(XMLChars, xmlSetting)
                        ' Each block gets its own reader, which is disposed after the console
                        ' read.
                        Using ReaderForXML
                            MyConsoleManager.XMLRead(ReaderForXML)
                        End Using
                    End If
                Next
            End If


            'Now update the links
            Dim sCurCharName As String
            Dim thisCharSheet As GCA5Engine.GMConsoleContainer
            For Each curChar In NewChars.Characters
                'update the new charsheet's links to point to the right character(s)
                sCurCharName = curChar.FileName
                sCurCharName = GCA5Engine.modHelperFunctions.ReturnFileNameWithShorterPath(GCA5Engine.DFTypes.kGCACharFile, sCurCharName)

                'now sync all charsheets that equal sCurCharName
                For Each thisCharSheet In MyConsoleManager.Cards
                    ' Cards are matched by CharIdentifier against the shortened file name, so a
                    ' card is relinked only if its identifier was stored in that same shortened
                    ' form.
                    If thisCharSheet.CharIdentifier = sCurCharName Then
                        thisCharSheet.Character = curChar
                    End If
                Next
            Next
            'now resync the currently displayed sheet
            If Me.DisplayConfig.UserDisplayMode = DisplayModes.Party Then
                UpdateUI()
            End If
        End If

        Me.RefreshAllTabNames()

        ' The selection is cleared so no snap-in edit keeps pointing at traits from before the
        ' load.
        MyCurrentlySelectedItems = Nothing
        MyCurrentListType = GCA5Engine.TraitTypes.None

        'turn on UI
        Me.UnlockUI()


    End Sub


    ''' <summary>
    ''' Saves the passed in character to its file, or asks
    ''' for a new file if it has none yet
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CharacterSave(ByVal Character As GCA5Engine.GCACharacter)
        If Character Is Nothing Then Return

        ' A blank or whitespace file name sends the first save of a new character through Save As,
        ' which sets the file name.
        If String.IsNullOrWhiteSpace(Character.FileName) Then
            'throw "save as" command  
            CharacterSaveAs(Character)
            Exit Sub
        End If
        Character.FileWriteGCA5(Character.FileName, True)

        InsertMRUItem(Character.FileName)

    End Sub

    Friend Sub CharacterSave() Handles menuFileSave.Click, toolbitSave.Click
        CharacterSave(Sys.CurChar)
    End Sub

    ''' <summary>
    ''' Saves the character as a new character file
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CharacterSaveAs(ByVal Character As GCA5Engine.GCACharacter)
        Dim FileFilterString As String
        Dim PathFinder As String
        Dim PathName As String

        Dim FileFindName As String

        Dim filePicker As New System.Windows.Forms.SaveFileDialog

        PathName = ""
        PathFinder = ""
        'handle the empty filename case
        GCA5Engine.modHelperFunctions.ReturnFileNameAndPath(Character.FileName, PathName, PathFinder)

        ' The suggested name falls back from the file name to the character's full name, then to
        ' "UNNAMED".
        If PathName = "" Then
            'we have a blank name or name = unnamed  this would error out
            'on the save routine and we don't want to save someone as unnamed
            'try to come up with a better name
            PathName = Character.FullName
            If Trim(PathName) = "" Then
                PathName = "UNNAMED"
            End If
        End If


        ' Illegal characters are stripped because the name becomes the dialog's default file name.
        GCA5Engine.modTools.FilterIllegalCharacters(PathName)

        PathFinder = ""
        ' The extension is dropped so the chosen filter decides it, for example "Bob.gca5" becomes
        ' "Bob".
        GCA5Engine.modHelperFunctions.SepFileNameAndExtension(PathName, PathName, PathFinder)
        FileFilterString = "GCA5 character files (*.gca5)|*.gca5|GCA5 character base (*.gca5base)|*.gca5base|All files (*.*)|*.*"
        filePicker.Filter = FileFilterString

        ' Handle the file name that is given in the method call
        filePicker.FileName = PathName

        ' Request that if no file name is given, to use the default
        filePicker.AddExtension = True
        filePicker.DefaultExt = "gca5"

        ' Use the most recently used path
        filePicker.InitialDirectory = MyCharsFolder
        filePicker.RestoreDirectory = True

        ' Process the user request
        If (filePicker.ShowDialog(Me) = Windows.Forms.DialogResult.OK) Then

            PathName = filePicker.FileName
            'The user did NOT cancel out of the method call
            Select Case filePicker.FilterIndex
                Case 1
                    'make sure the file name ends in .gca5
                    PathFinder = ""
                    GCA5Engine.modHelperFunctions.SepFileNameAndExtension(PathName, PathName, PathFinder)
                    PathFinder = ".gca5"
                    PathName = PathName & PathFinder
                Case 2
                    'make sure the file name ends in .GCA5Base
                    PathFinder = ""
                    GCA5Engine.modHelperFunctions.SepFileNameAndExtension(PathName, PathName, PathFinder)
                    PathFinder = ".GCA5Base"
                    PathName = PathName & PathFinder

            End Select

            ' Do the save
            Me.Cursor = Cursors.WaitCursor
            ' The new path is stored on the character before writing, so later plain saves go to
            ' the same file.
            Character.FileName = PathName
            Character.FileWriteGCA5(Character.FileName, True)

            InsertMRUItem(Character.FileName)

            Me.Cursor = Cursors.Default
            'save the directory for later opens
            FileFindName = ""
            PathFinder = ""

            ' Here we want to isolate the filename from the path 
            'in the user's filename and only save the path to 
            'prompt the user from here in the future.
            GCA5Engine.modHelperFunctions.ReturnFileNameAndPath(PathName, FileFindName, PathFinder)
            MyCharsFolder = PathFinder

        End If

    End Sub

    Private Sub CharacterSaveAs() Handles menuFileSaveAs.Click
        CharacterSaveAs(Sys.CurChar)
    End Sub

    Friend Sub CharacterSaveAll() Handles menuFileSaveAll.Click

        'New method to save each open character.. 

        'get rid of the UI stuff to reduce lag
        Me.LockUI()
        Dim iLcv As Integer

        ' Each unsaved character opens its own Save As dialog during this loop.
        For iLcv = 0 To Sys.Characters.Count - 1
            Me.CharacterSave(Sys.Characters(iLcv))
        Next

        Me.RefreshAllTabNames()
        'turn on UI
        Me.UnlockUI()

    End Sub

    Friend Sub CharacterSaveAsTemplate() Handles menuFileSaveAsTemplate.Click
        'bring up the import template options dialog
        If (Sys.CurChar Is Nothing) Then Exit Sub

        Dim myDialog As frmTemplateOptions
        Dim myDialogData As New GCA5Engine.DialogOptions_Templates

        myDialogData.ReadSettings(Me.MyUserSettings)
        myDialogData.CurrentCharacter = Sys.CurChar

        myDialogData.Name = Sys.CurChar.Name

        myDialog = New frmTemplateOptions
        If DisplayConfig.InTabletMode Then myDialog.MaximizeBox = False

        TooBusyForLoadingCharacters = True
        Me.Cursor = Cursors.WaitCursor
        myDialog.Hide()
        myDialog.Options = myDialogData
        myDialog.Font = DisplayConfig.DisplayFont
        Me.Cursor = Cursors.Default
        myDialog.ShowDialog(Me)
        TooBusyForLoadingCharacters = False

        ' On cancel the dialog settings are not saved and nothing is written.
        If myDialog.Canceled Then
            'we should do nothing
            Exit Sub
        End If

        
        ' Settings are stored only after the user confirms, so a canceled dialog never changes
        ' them.
        myDialogData.SaveSettings(Me.MyUserSettings)

        Dim ExportText As String
        ExportText = GCA5Engine.modHelperFunctions.MakeTemplateFromCharacter(myDialogData)

        Dim filePicker As New System.Windows.Forms.SaveFileDialog
        Dim FileFilterString As String
        Dim PathName As String = "My Custom Data.gdf"

        With filePicker
            FileFilterString = "Book files (*.gdf)|*.gdf|All files (*.*)|*.*"
            .Filter = FileFilterString
            .FileName = PathName
            .AddExtension = True
            .DefaultExt = "gdf"
            .InitialDirectory = EngineConfig.UserBookBin
            .RestoreDirectory = True
            ' A new book name asks before it is created. Choosing an existing book raises no
            ' overwrite warning.
            .CreatePrompt = True
            .OverwritePrompt = False

            If (.ShowDialog(Me) = Windows.Forms.DialogResult.OK) Then
                Me.Cursor = Cursors.WaitCursor
                PathName = .FileName
                GCA5Engine.modHelperFunctions.WriteTemplateTextToGDF(PathName, ExportText, myDialogData.Category)


                ' Libraries that use this book are reloaded so they show the new entries.
                ReloadLibrariesAffectedByBookChange(PathName)
                Me.Cursor = Cursors.Default

            End If
        End With

    End Sub


#End Region

#Region " Write method to update character tab names, could probably incorporate "
    ''' <summary>
    ''' creates a new sheet onscreen and tab on
    ''' the tab control for a character.
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub NewCharTab(ByVal NewChar As GCA5Engine.GCACharacter, ByVal MakeActiveTab As Boolean)


        Dim CharName As String = NewChar.FullName

        ' Tab count is taken before the new tab is added, so with 2 tabs open the name becomes
        ' "Character 2".
        If String.IsNullOrWhiteSpace(CharName) Then CharName = "Character " & CStr(tabCharacters.TabPages.Count)

        ' If the character has a filename of ""
        ' Then we let the user know this is a new character.
        If NewChar.FileName = "" Then
            CharName = CharName & "*"
        End If


        Dim NewTabIndex As Integer
        Dim tabPageCharacter2 As New C1.Win.C1Command.C1DockingTabPage
        tabPageCharacter2.ImageIndex = 0

        ' A first tab with no Tag is a placeholder; it is cleared before the first real character
        ' tab is added.
        If tabCharacters.TabPages.Item(0).Tag Is Nothing Then
            tabCharacters.TabPages.Clear()

            tabPageCharacter2.Text = CharName

            tabPageCharacter2.Tag = NewChar   'set the tag to this tab's character

            tabCharacters.TabPages.Add(tabPageCharacter2)
            NewTabIndex = tabCharacters.TabPages.IndexOf(tabPageCharacter2)
        Else
            tabPageCharacter2.Text = CharName

            tabPageCharacter2.Tag = NewChar   'set the tag to this tab's character

            tabCharacters.TabPages.Add(tabPageCharacter2)
            NewTabIndex = tabCharacters.TabPages.IndexOf(tabPageCharacter2)

        End If


        If MakeActiveTab Then
            tabCharacters.SelectedIndex = NewTabIndex
        End If

    End Sub


#End Region

#Region " Writes new char sheet data as text to a file "

    Public Sub SaveItemsToDataFile(ByVal SaveItems As Collection)

        ' A missing or empty collection returns before any dialog opens.
        If SaveItems Is Nothing Then Exit Sub
        If SaveItems.Count = 0 Then Exit Sub

        Dim filePicker As New System.Windows.Forms.SaveFileDialog
        Dim FileFilterString As String
        Dim PathName As String = "My Custom Data.gdf"

        FileFilterString = "Book files (*.gdf)|*.gdf|All files (*.*)|*.*"
        filePicker.Filter = FileFilterString

        ' Handle the file name that is given in the method call
        filePicker.FileName = PathName

        ' Request that if no file name is given, to use the default
        filePicker.AddExtension = True
        filePicker.DefaultExt = "gdf"

        filePicker.InitialDirectory = EngineConfig.UserBookBin

        'handled the initial directory issue...deliberately removing it makes things easier and this
        'will default to the standard directory.
        filePicker.RestoreDirectory = True
        ' Same prompt rules as the template save: a new book asks before creating, and an existing
        ' one gives no warning.
        filePicker.CreatePrompt = True
        filePicker.OverwritePrompt = False
        ' Process the user request
        If (filePicker.ShowDialog(Me) = Windows.Forms.DialogResult.OK) Then
            Me.Cursor = Cursors.WaitCursor
            'The user did NOT cancel out of the method call
            PathName = filePicker.FileName

            ' Collections are 1-based, and the first item alone picks the writer for the whole
            ' set. A mixed set of modifiers and traits would be written as if all were the first
            ' item's kind.
            If TypeOf SaveItems(1) Is GCA5Engine.GCAModifier Then
                GCA5Engine.modHelperFunctions.WriteModifiersToGDF(PathName, SaveItems)
            Else
                GCA5Engine.modHelperFunctions.WriteTraitsToGDF(PathName, SaveItems)
            End If

            Me.Cursor = Cursors.Default

            ' The reload happens after the cursor is reset, so a slow reload shows the default
            ' cursor.
            ReloadLibrariesAffectedByBookChange(PathName)
        End If

    End Sub

#End Region

#Region "Writes the current list of characters to a party file"

    Public Sub SavePartyList() Handles mnuPartySave.Click
        If Sys.CurChar Is Nothing Then Exit Sub

        Dim index As Integer, CharName As String

        ' Every character needs a file name before anything is written, because party files refer
        ' to characters by file name. One unsaved character aborts the whole save.
        For index = 0 To Sys.Characters.Count - 1
            'do a quick validation to see if all characters have filenames
            If Sys.Characters(index).FileName = "" Then

                MsgBox("Not all characters have saved filenames yet. Please save all the loaded characters before trying to save the party.", MsgBoxStyle.Exclamation, "Save Party Members")
                Exit Sub
            End If
        Next

        Dim List As New Collection

        Dim filePicker As New System.Windows.Forms.SaveFileDialog
        Dim FileFilterString As String

        Dim PathName As String = "Unnamed"

        FileFilterString = "GCA5 party files (*.gca5party)|*.gca5party|GCA4 party files (*.gca4party)|*.gca4party|All files (*.*)|*.*"
        filePicker.Filter = FileFilterString

        ' Handle the file name that is given in the method call
        filePicker.FileName = PathName

        ' Request that if no file name is given, to use the default
        filePicker.AddExtension = True
        filePicker.DefaultExt = "gca5party"
        ' Use the most recently used path
        filePicker.InitialDirectory = MyCharsFolder
        filePicker.RestoreDirectory = True

        Dim iFilter As Integer

        ' Process the user request
        If (filePicker.ShowDialog(Me) = Windows.Forms.DialogResult.OK) Then
            'The user did NOT cancel out of the method call
            PathName = filePicker.FileName
            iFilter = filePicker.FilterIndex
            Select Case iFilter
                ' A GCA4 party file is plain text: one character file name per line, in the order
                ' of Sys.Characters, with no console data.
                Case 2   'gca4 file

                    'generate a collection of the filenames
                    For index = 0 To Sys.Characters.Count - 1
                        CharName = Sys.Characters(index).filename
                        List.Add(CharName)
                    Next
                    'take that list and write it to the disk
                    Dim LoadFileText As New GCA5Engine.FileWriter
                    LoadFileText.FileOpen(PathName, GCA5Engine.FileWriter.WriteMode.Write)
                    Dim curFile As String 'a single file in the filelist
                    'write out each line of text in the array
                    For Each curFile In List
                        LoadFileText.WriteLine(curFile)
                    Next
                    LoadFileText.FileClose()
                ' Every other filter choice, including All files, writes the GCA5 party format,
                ' which also stores the GM console cards.
                Case Else   'all gca5 file types
                    Sys.WriteGCA5PartyFile(PathName, MyConsoleManager)
            End Select

            InsertMRUItem(PathName)

        End If


    End Sub
#End Region


    ''' <summary>
    ''' loads a list of "GCA" filenames into memory
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadCharacterFilesNEW(ByVal FilesToLoad As Collection, Optional ByVal FromBackup As Boolean = False, Optional ByVal AsReadOnly As Boolean = False)
        ' An empty list shows no working form and loads nothing.
        If FilesToLoad.Count <= 0 Then Exit Sub

        frmWorking.Font = Me.DisplayConfig.DisplayFont

        frmWorking.Show(Me)
        Sys.FileOpen(FilesToLoad, FromBackup, AsReadOnly)
        frmWorking.Close()

        'now update the sheet views for those views that are newly "refreshed"...this
        'is normally done by the refreshsheet call, but since we aren't calling a refresh
        'we do it manually here
        Dim ThisParty As GCA5Engine.Party = Sys.GetParty

        'create a new collection of just the newly loaded data
        Dim DisplayCharacters As New Collection
        For Each Avatar As GCA5Engine.GCACharacter In ThisParty.Characters
            ' kJustLoaded marks characters brought in by the FileOpen call above. Subtracting the
            ' flag clears only that bit, and only because it was checked as set first; subtracting
            ' an unset flag would corrupt Flags.
            If (Avatar.Flags And GCA5Engine.CharacterFlags.kJustLoaded) <> 0 Then
                DisplayCharacters.Add(Avatar)
                Avatar.Flags = Avatar.Flags - GCA5Engine.CharacterFlags.kJustLoaded
            End If
        Next

        'resynch the new data
        If DisplayCharacters.Count > 0 Then
            Dim PrimeCharAffected As Boolean = False

            For Each aCharacter As GCA5Engine.GCACharacter In DisplayCharacters
                If aCharacter IsNot Nothing Then
                    ' Cross-character refreshes wait until each sheet has resynced, then resume.
                    Me.WaitOnEvents = True 'pause cross character refreshes until ALL sheets are updated
                    Me.Resync(aCharacter, True)
                    Me.WaitOnEvents = False
                    If aCharacter.IDKey = Sys.CurChar.IDKey Then
                        PrimeCharAffected = True
                    End If
                End If
            Next
            'done with the resync..if they changed the main one we need to refresh them
            '(charsheet refresh)
            If (PrimeCharAffected) Then
                UpdateUI()
                RefreshCharDisplay()
            End If
        End If

    End Sub

End Class
