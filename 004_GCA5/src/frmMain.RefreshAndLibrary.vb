' Keeps the main window's character display in step with the engine, and answers the engine's
' library and trait requests through dialogs. Change notices arrive through ListsChanged and
' RefreshCharacterDisplay. They are filtered by the current character and the shared WaitOnEvents
' flag, then passed to a worker for the current display mode (compact, classic, sheet or party),
' after which the points bar and the character tab caption and image are updated. Trait deletion
' and addition set WaitOnEvents around their batch work so that each single change doesn't redraw,
' then run one rebuild and refresh at the end. The Library_ and Dialog_ handlers show message
' boxes or file dialogs and write the user's choice back into the options object they were passed.
Imports GCA5Engine
Imports GCA5.Interfaces
Imports System.Text
Imports C1.Win.C1Report

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form
    Implements INotify

    ''' <summary>
    ''' Notices can come from any open character, so the IDKey comparison limits the rebuild to the
    ''' character whose display is showing; notices for other characters are dropped.
    ''' </summary>
    Public Sub ListsChanged(ByVal sender As GCACharacter, Optional ByVal IgnoreWait As Boolean = False) _
  Implements INotify.ListsChanged
        'THIS ONE calls the one below only if this is the current character
        'Called, so far, by a couple of dialogs, but probably more general code later
        If sender.IDKey = Sys.CurChar.IDKey Then ListsChanged(IgnoreWait)
    End Sub
    ''' <summary>
    ''' Rebuilds the trait lists of the active view. The WaitOnEvents check lets batch operations
    ''' suppress repeated rebuilds, while IgnoreWait = True forces a rebuild even during such a
    ''' batch, as AddLibraryItemsToCharacter does.
    ''' </summary>
    Public Sub ListsChanged(Optional ByVal IgnoreWait As Boolean = False) _
    Implements INotify.ListsChanged

        ' -------------------------------------------------------------------------
        ' 08-17-08: I *think* this is where the State Engine stuff starts
        ' ReBuildCharItems causes TraitChanged events to fire if anything
        ' changes. That's the Fire-n-Forget state engine concept at work.
        ' -------------------------------------------------------------------------

        If WaitOnEvents AndAlso IgnoreWait = False Then Exit Sub

        ' Party mode has no case here, so in that mode only the points bar and the tab image are
        ' updated.
        Select Case DisplayConfig.UserDisplayMode
            Case DisplayModes.Compact : ListsChangedUnifiedView()
            Case DisplayModes.Classic : ListsChangedClassicView()
            Case DisplayModes.Sheet : ListsChangedSheetView()
        End Select
        ShowPointsBar() 'always be prepared to show points bar
        RefreshCharacterTabImages()
    End Sub
    ''' <summary>
    ''' The scroll position is saved first so that the regenerated sheet can be returned to the same
    ''' place.
    ''' </summary>
    Public Sub ListsChangedSheetView()
        SaveCharSheetViewPosition()
        RefreshCharDisplaySheetView()
    End Sub
    Public Sub ListsChangedClassicView()
        ' The Tag of the selected classic tab page holds the list identifier that is passed to the
        ' character. Tab 0 is served by the attributes control and every other tab by the shared
        ' usrTraits control.
        If Sys.CurChar.ListChanged(CInt(CType(tabTraits.TabPages.Item(DisplayConfig.CurrentClassicViewTraitTab), Control).Tag)) = True Then
            If DisplayConfig.CurrentClassicViewTraitTab = 0 Then
                usrTraitAttributes.ReBuildCharItems()
            Else
                usrTraits.ReBuildCharItems(False)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Each active control plugin is cast with DirectCast, so a plugin control that doesn't
    ''' implement IUnifiedViewBox raises InvalidCastException here.
    ''' </summary>
    Public Sub ListsChangedUnifiedView()
        'Call this one when I'm streamlining...
        Dim iUnified As IUnifiedViewBox
        ' Layout is suspended while every box rebuilds, so the flow panel lays out once at
        ' ResumeLayout instead of once per box.
        flowUnified.SuspendLayout()
        For Each V As KeyValuePair(Of String, ActivePluginControl) In ActiveControlPlugins
            Dim Found As Windows.Forms.Control = V.Value.Instance
            iUnified = DirectCast(Found, IUnifiedViewBox)

            iUnified.RebuildDisplay()
        Next
        flowUnified.ResumeLayout()
        RefreshCharDisplay() 'make sure everything is displayed.
    End Sub
    ''' <summary>
    ''' Tab pages are matched to Sys.Characters by index, so both must be in the same order and of
    ''' the same size. A dirty character gets an asterisk after its name and image 1; a clean one
    ''' gets image 0.
    ''' </summary>
    Public Sub RefreshAllTabNames()
        Dim I As Integer

        For I = 0 To Sys.Characters.Count - 1
            If Sys.Characters(I).Dirty Then
                tabCharacters.TabPages(I).Text = Sys.Characters(I).FullName & "*"
                tabCharacters.TabPages(I).ImageIndex = 1
            Else
                tabCharacters.TabPages(I).Text = Sys.Characters(I).FullName
                tabCharacters.TabPages(I).ImageIndex = 0
            End If
        Next
    End Sub
    ''' <summary>
    ''' Only the selected tab is updated, on the assumption that the selected tab shows Sys.CurChar.
    ''' </summary>
    Private Sub RefreshCharacterTabImages()
        'Sets the image of the tabs associated for dirty / not dirty
        If Sys.CurChar.Dirty = True Then
            tabCharacters.TabPages(tabCharacters.SelectedIndex).Text = Sys.CurChar.FullName & "*"
            tabCharacters.TabPages(tabCharacters.SelectedIndex).ImageIndex = 1
        Else
            tabCharacters.TabPages(tabCharacters.SelectedIndex).Text = Sys.CurChar.FullName
            tabCharacters.TabPages(tabCharacters.SelectedIndex).ImageIndex = 0
        End If
    End Sub
    ''' <summary>
    ''' Engine entry point for display refresh. It also checks that a current character exists
    ''' before comparing IDKeys, then refreshes only when the request is for that character.
    ''' </summary>
    Public Sub RefreshCharacterDisplay(ByVal RequestingChar As GCACharacter) _
    Implements INotify.RefreshDisplay
        If WaitOnEvents = True Then Exit Sub 'Only here b/c this gets called by way too may places.

        If Sys.CurChar Is Nothing Then Exit Sub
        If RequestingChar.IDKey = Sys.CurChar.IDKey Then RefreshCharDisplay()

    End Sub
    ''' <summary>
    ''' Unlike ListsChanged, this path only updates items already shown (dirty items, party view,
    ''' sheet) and does not rebuild the lists.
    ''' </summary>
    Public Sub RefreshCharDisplay()
        If WaitOnEvents Then Exit Sub 'Only here b/c this gets called by way too may places.

        If Sys.CurChar Is Nothing Then Exit Sub

        RefreshCharacterTabImages()

        Select Case DisplayConfig.UserDisplayMode
            Case DisplayModes.Compact : RefreshCharDisplayUnifiedView()
            Case DisplayModes.Classic : RefreshCharDisplayClassicView()
            Case DisplayModes.Sheet : RefreshCharDisplaySheetView()
            Case DisplayModes.Party : RefreshCharDisplayPartyView()
        End Select

        ShowPointsBar() 'always be prepared to show points bar

        ' Called after every view update, so the views read the touched state before the character
        ' scrubs it.
        Sys.CurChar.ScrubTouchedItems()
    End Sub

    Public Sub RefreshCharDisplayPartyView()
        partyDisplay.UpdateYourDirtyItems()
    End Sub
    ''' <summary>
    ''' Regenerates the printable sheet for the current party and shows it in the preview pane. If
    ''' the named sheet plugin can't be found, it resumes the pane and leaves without changing the
    ''' cursor. Otherwise each option step runs in its own Try, so one failing step is reported and
    ''' the later steps still run.
    ''' </summary>
    Public Sub RefreshCharDisplaySheetView(Optional ByVal SheetChanged As Boolean = False)
        If SheetViewPane Is Nothing Then Exit Sub

        'wor does c1 preview have the concept of a cursor?
        'perhaps some other way to see if it's busy?
        Dim oldPosition As PointF
        ' The pane's own position is the fallback. When there is a current character, its stored
        ' SheetViewPosition replaces it, and the result is applied after the new document is
        ' assigned.
        oldPosition = SheetViewPane.PreviewScrollPosition

        If Sys.CurChar IsNot Nothing Then 'make sure we only do the rest if we're actually dealing with a real current character
            SheetViewPane.ZoomFactor = Sys.CurChar.SheetViewZoomFactor
            UpdateZoomFactorText()
            If oldPosition <> Sys.CurChar.SheetViewPosition Then
                oldPosition = Sys.CurChar.SheetViewPosition
            End If
        End If
        '-----------

        SheetViewPane.SuspendUpdates()

        Dim MyP As Party = Sys.GetParty()
        Dim foundSheetPlugin As Integer = -1

        'Using a plugin by this name. Check to make sure it's still valid.
        If SheetPlugins IsNot Nothing Then
            ' SheetPlugins is read 1-based here, so foundSheetPlugin stays -1 when nothing matches
            ' and the < 1 test below means "not found".
            For I As Integer = 1 To SheetPlugins.Count
                If SheetPlugins(I).PluginName = curPrinterSheetProfile.SheetName Then
                    foundSheetPlugin = I
                    Exit For
                End If
            Next
        End If
        If foundSheetPlugin < 1 Then
            'Not valid... so don't break everything.
            SheetViewPane.ResumeUpdates()
            Exit Sub
        End If

        ' The wait cursor is set only after the early exit, so that exit never leaves it set.
        Me.Cursor = Cursors.WaitCursor

        Dim iSheet As IPrinterSheet = CType(SheetPlugins(foundSheetPlugin).PluginObject, IPrinterSheet)
        'Select the printer sheet plugin
        Dim SheetName As String
        SheetName = curPrinterSheetProfile.FullName
        ' The plugin name and version are announced only on a sheet change or during startup, not
        ' on every refresh.
        If SheetChanged OrElse SystemStartup Then
            Notify(iSheet.PluginName & " " & iSheet.PluginVersion, Priority.Information)
        End If
        ' The outer Try covers SheetOptionsAdded and SheetOptionsUpgrade. The inner Try isolates
        ' the home-folder assignment, so a failure there still lets the upgrade run.
        Try
            If PrinterSheets.SheetOptionsAdded(SheetName) Then
                'If this isn't the first time the user's opened this profile, make
                'sure it knows where it lives. (This should fix the relocatable plugin aspect.)
                Try
                    ' This sets the plugin's current folder on the stored options each time, so
                    ' saved options still point to the right place if the plugin moves.
                    Dim MyPlugin As PluginReference = DirectCast(SheetPlugins.Item(foundSheetPlugin), PluginReference)
                    PrinterSheets.OptionsSheet(SheetName).PluginHomeFolder = MyPlugin.PluginPath
                Catch ex As Exception
                    Notify(SheetName & ": Failed 'Home' attempt.", Priority.Warning)
                    Notify(SheetName & ":" & Err.Number & ": " & ex.Message & vbCrLf & "Stack Trace: " & vbCrLf & ex.StackTrace, Priority.Standard)
                End Try

                'If the user has upgraded the plugin, then we need to cleanup the sheet options.
                PrinterSheets.SheetOptionsUpgrade(SheetName, iSheet)
            End If
        Catch ex As Exception
            Notify(SheetName & ": Failed 'SheetOptionsUpgrade' attempt.", Priority.Warning)
            Notify(SheetName & ":" & Err.Number & ": " & ex.Message & vbCrLf & "Stack Trace: " & vbCrLf & ex.StackTrace, Priority.Standard)
        End Try
        ' Options are loaded after any upgrade, so the loaded options have gone through
        ' SheetOptionsUpgrade first.
        Try
            PrinterSheets.SheetOptionsLoad(SheetName, iSheet)
        Catch ex As Exception
            Notify(SheetName & ": Failed 'SheetOptionsLoad' attempt.", Priority.Warning)
            Notify(SheetName & ":" & Err.Number & ": " & ex.Message & vbCrLf & "Stack Trace: " & vbCrLf & ex.StackTrace, Priority.Standard)
        End Try
        Try
            PrinterSheets.SheetOptionsGetPrefs(SheetName, "", "", "")
        Catch ex As Exception
            Notify(SheetName & ": Failed 'SheetOptionsGetPrefs' attempt.", Priority.Warning)
            Notify(SheetName & ":" & Err.Number & ": " & ex.Message & vbCrLf & "Stack Trace: " & vbCrLf & ex.StackTrace, Priority.Standard)
        End Try
        Try
            PrinterSheets.OptionsSheet(SheetName).InSheetView = True
        Catch ex As Exception
            Notify(SheetName & ": Unable to set InSheetView = True.", Priority.Warning)
            Notify(SheetName & ":" & Err.Number & ": " & ex.Message & vbCrLf & "Stack Trace: " & vbCrLf & ex.StackTrace, Priority.Standard)
        End Try

        ' Failures here are shown in a message box as well as through Notify, but the scroll
        ' restore and ResumeUpdates below still run.
        Try
            'Just in case we've got an old one
            Dim OldDoc = ActivePrintDocument

            ' The document is built from the whole party, with the current page settings and the
            ' options prepared above.
            ActivePrintDocument = iSheet.GeneratePrinterDocument(MyP, ActivePageSettings, PrinterSheets.OptionsSheet(SheetName))
            ActivePrintDocument.DocumentInfo.Author = "GURPS Character Assistant"
            ActivePrintDocument.DocumentInfo.Company = "Northwind Publishing"
            ActivePrintDocument.DocumentInfo.CreationTime = Now
            ActivePrintDocument.DocumentInfo.RevisionTime = Now
            ActivePrintDocument.DocumentInfo.Creator = "GURPS Character Assistant"
            ActivePrintDocument.DocumentInfo.Producer = "GURPS Character Assistant"
            If Sys.CurChar IsNot Nothing Then
                Dim MyStr = Sys.CurChar.FullName
                ' The character's full name is passed through FilterIllegalCharacters before it
                ' becomes the document title.
                FilterIllegalCharacters(MyStr)
                ActivePrintDocument.DocumentInfo.Title = MyStr
                ActivePrintDocument.DocumentInfo.Subject = "Character Sheet"
            Else
                ActivePrintDocument.DocumentInfo.Title = "No Character"
                ActivePrintDocument.DocumentInfo.Subject = "No Sheet"
            End If
            SheetViewPane.Document = ActivePrintDocument
        Catch ex As Exception
            MsgBox("UpdateUISheetView: " & Err.Number & ": " & ex.Message & vbCrLf & "Stack Trace: " & vbCrLf & ex.StackTrace)
            Notify("UpdateUISheetView: " & Err.Number & ": " & ex.Message & vbCrLf & "Stack Trace: " & vbCrLf & ex.StackTrace, Priority.Standard)
        End Try


        ' The position is restored only after the new document has been assigned to the pane.
        SheetViewPane.PreviewScrollPosition = oldPosition


        SheetViewPane.ResumeUpdates()
        ' The empty loop spins until the pane reports it is no longer busy, so the cursor returns
        ' to default only after rendering finishes.
        Do
        Loop While SheetViewPane.Busy
        Me.Cursor = Cursors.Default

        ' The favorite button is reset to gray and turns colored only when the current character's
        ' print sheet matches the configured preview sheet.
        toolbitPreviewFavorite.Image = New Bitmap(My.Resources.alpha_24_favorites_gray)

        If Sys.CurChar IsNot Nothing Then
            If Sys.CurChar.PrintSheet = UIConfig.PreviewSheetName Then
                toolbitPreviewFavorite.Image = New Bitmap(My.Resources.alpha_24_favorites)
            End If
        End If
        SheetViewPane.ActivatePermanentObjects()

    End Sub
    ''' <summary>
    ''' A tab whose Tag equals 1 is refreshed every time. Any other tab is refreshed only when the
    ''' character reports that its list needs it. Tab 0 again goes to the attributes control.
    ''' </summary>
    Public Sub RefreshCharDisplayClassicView()
        If Sys.CurChar.RefreshList(CInt(CType(tabTraits.TabPages.Item(DisplayConfig.CurrentClassicViewTraitTab), Control).Tag)) _
      OrElse CType(tabTraits.TabPages.Item(DisplayConfig.CurrentClassicViewTraitTab), Control).Tag = 1 Then
            If DisplayConfig.CurrentClassicViewTraitTab = 0 Then
                usrTraitAttributes.RefreshCharList()
            Else
                usrTraits.RefreshCharList()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Each plugin box updates only its dirty items in place. This is cheaper than the full
    ''' RebuildDisplay used by ListsChangedUnifiedView.
    ''' </summary>
    Public Sub RefreshCharDisplayUnifiedView()
        Dim iUnified As IUnifiedViewBox
        For Each V As KeyValuePair(Of String, ActivePluginControl) In ActiveControlPlugins
            Dim Found As Windows.Forms.Control = V.Value.Instance
            iUnified = DirectCast(Found, IUnifiedViewBox)
            iUnified.UpdateDirtyItems()
        Next
    End Sub
    ''' <summary>
    ''' Drops the shared selection and disables every toolbar action that needs one, so the buttons
    ''' can't act on items that no longer exist.
    ''' </summary>
    Public Sub ClearMySelections()
        MyCurrentlySelectedItems = Nothing
        rtfViewInfo.Clear()
        toolbitEdit.Enabled = False
        toolbitModifiers.Enabled = False
        toolbitDecrement.Enabled = False
        toolbitIncrement.Enabled = False
        toolbitDelete.Enabled = False
    End Sub
    ''' <summary>
    ''' Points the compact library list at the configured trait list and sets its two explainer
    ''' panels from the user settings. When a panel is shown, its "hide" checkbox is cleared.
    ''' </summary>
    Public Sub UpdateLibraryList()
        usrCompactViewLibraryList.TraitList = DisplayConfig.CurrentUnifiedViewList

        If UIConfig.HideLibraryExplainer Then
            usrCompactViewLibraryList.blockLibraryExplainer.Hide()
        Else
            usrCompactViewLibraryList.blockLibraryExplainer.Show()
            usrCompactViewLibraryList.CheckBox1.Checked = False
        End If

        If UIConfig.HideAddExplainer Then
            usrCompactViewLibraryList.blockAddExplainer.Hide()
        Else
            usrCompactViewLibraryList.blockAddExplainer.Show()
            usrCompactViewLibraryList.CheckBox2.Checked = False
        End If

        ' The character is assigned last, after the list and explainer settings are in place.
        usrCompactViewLibraryList.Character = Sys.CurChar
    End Sub
    ''' <summary>
    ''' Asks the user how to handle a library mismatch and writes the result into lno. ResultChosen
    ''' is 0 unless the dialog was confirmed, and Canceled is changed only when it was confirmed.
    ''' </summary>
    Public Sub Library_MismatchedLibrary(ByVal lno As LibraryNeededOptions)

        Dim Form As New frmCharLibNotFound
        Dim Picked As String = ""

        Form.Hide()
        Form.Font = DisplayConfig.DisplayFont
        Form.Message = lno.Message
        Form.OptionFlags = lno.OptionsFlag
        Form.ShowDialog(Me)

        lno.ResultChosen = 0
        If Form.Canceled = False Then
            lno.Canceled = False
            lno.ResultChosen = Form.SelectedOption
        End If

        Form.Dispose()
    End Sub
    ''' <summary>
    ''' ShowLibrary's result is passed straight back as the requested file name.
    ''' </summary>
    Public Sub LibraryRequested(ByVal fno As GCA5Engine.FileNeededOptions)
        fno.FileName = ShowLibrary(True)
    End Sub

    ''' <summary>
    ''' Handles a book file the engine couldn't find. Cancel on the message box or on the file
    ''' dialog sets fno.Canceled. OK sets the picked path and clears Canceled.
    ''' </summary>
    Public Sub Library_BookNotFound(ByVal Library As GCALibrary,
                                    ByVal fno As FileNeededOptions)
        Dim myOFD As New OpenFileDialog
        Dim MyResponse As Integer = 0
        Dim MyResponse2 As Integer = 0
        Dim MyResponse3 As Integer = 0
        Dim MySource As String = ""
        Dim MyPath As String = ""


        Dim MyMessage As String = "The Book to be loaded: " & vbLf &
          vbLf & "{0} ({1})" & vbLf & vbLf & "doesn't seem to exist. Please select one that does exist from the next dialog box. (Press Cancel to skip loading the Book.)"
        Dim MyFile As String = fno.FileName

        ' The stored path is split so that the message shows the file name and, in brackets, its
        ' folder.
        ReturnFileNameAndPath(MyFile, MySource, MyPath)

        If MsgBox(String.Format(MyMessage, MySource, MyPath), MsgBoxStyle.OkCancel + MsgBoxStyle.Critical, "Missing Book") = vbCancel Then
            fno.Canceled = True
        Else
            Dim mydir As String = ""
            ' The case-insensitive prefix test opens the dialog in the system book folder when the
            ' missing file lived there. Otherwise it opens in the user book folder.
            If MyFile.ToLower.StartsWith(EngineConfig.SystemBookBin.ToLower) Then
                mydir = EngineConfig.SystemBookBin
            Else
                mydir = EngineConfig.UserBookBin
            End If
            With myOFD
                .InitialDirectory = mydir
                .Filter = "GCA Book files (*.gdf)|*.gdf|All files (*.*)|*.*"
                .FilterIndex = 1
                .Multiselect = False
                .RestoreDirectory = True
                .Title = "Find missing book: " & MySource
            End With
            If myOFD.ShowDialog(Me) = DialogResult.OK Then
                fno.FileName = myOFD.FileName 'Returns
                fno.Canceled = False
            Else
                fno.Canceled = True
            End If
        End If

    End Sub
    ''' <summary>
    ''' Same flow as Library_BookNotFound but for .gds library files. The dialog always starts in
    ''' the user library folder, whatever folder the missing file was in.
    ''' </summary>
    Public Sub Library_FileNotFound(ByVal Sender As GCALibrary,
                                    ByVal fno As FileNeededOptions)
        'Probably should be a dialog box
        'Returns the fullpathname of the library
        Dim myOFD As New OpenFileDialog
        Dim MyResponse As Integer = 0
        Dim MyResponse2 As Integer = 0
        Dim MyResponse3 As Integer = 0
        Dim MySource As String = ""
        Dim MyPath As String = ""

        Dim MyMessage As String = "The Library to be loaded: " & vbLf &
          vbLf & "{0} ({1})" & vbLf & vbLf & "doesn't seem to exist. Please select one that does exist from the next dialog box. (Press Cancel to skip loading the Library.)"
        Dim MyFile As String = fno.FileName

        ReturnFileNameAndPath(MyFile, MySource, MyPath)

        MyResponse = MsgBox(String.Format(MyMessage, MySource, MyPath), MsgBoxStyle.OkCancel + MsgBoxStyle.Critical, "Missing Library")

        If MyResponse = vbCancel Then
            fno.Canceled = True
        Else
            myOFD.InitialDirectory = EngineConfig.UserLibraryBin
            myOFD.Filter = "GCA Library files (*.gds)|*.gds|All files (*.*)|*.*"
            myOFD.FilterIndex = 1
            myOFD.Multiselect = False
            myOFD.RestoreDirectory = True
            If myOFD.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                fno.FileName = myOFD.FileName
                fno.Canceled = False
            Else
                fno.Canceled = True
            End If
        End If

    End Sub
    ''' <summary>
    ''' Stores the caller's selection in the shared MyCurrentlySelectedItems before deleting,
    ''' because DeleteSelectedTraits works only from that field.
    ''' </summary>
    Public Sub DeleteItems(ByVal SelectedItems As SortedTraitCollection)
        If SelectedItems Is Nothing Then
            Exit Sub
        End If

        MyCurrentlySelectedItems = SelectedItems
        DeleteSelectedTraits()
    End Sub
    ''' <summary>
    ''' Removes every selected trait, with progress reporting, while WaitOnEvents holds back
    ''' per-item refreshes. Locked traits are skipped. Attributes need a Yes from the user, and No
    ''' or Cancel leaves that attribute and moves on to the next item.
    ''' </summary>
    Public Sub DeleteSelectedTraits()
        If MyCurrentlySelectedItems Is Nothing Then
            Exit Sub
        End If
        Dim MyCT As GCATrait
        Dim IWasCalled As Boolean = False
        Dim MyResponse As MsgBoxResult
        Dim str As String
        Dim I As Integer
        Dim ct As GCATrait
        ' Set before any removal so that events raised by RemoveItem don't redraw the display
        ' between items.
        WaitOnEvents = True

        EngineConfig.WorkingStart("toolDelete", MyCurrentlySelectedItems.Count, "Deleting traits...")

        For Each MyCT In MyCurrentlySelectedItems
            ' Any non-empty "locked" tag blocks removal. Only an alert is raised, and the progress
            ' step still advances.
            If MyCT.TagItem("locked") <> "" Then
                Notify(MyCT.FullNameTL & " is locked and can't be removed.", Priority.Alert)
            ElseIf MyCT.ItemType = TraitTypes.Attribute Then
                'if key = attributes then can't be deleted
                str = "Are you sure you want to delete " & MyCT.FullName & "?"
                str &= vbCrLf & vbCrLf & MyCT.FullName & " is an attribute, and it is recommended that you do not delete attributes."

                If MyCT.Affects.Count > 0 Then
                    str &=
                      vbCrLf & vbCrLf & "This attribute appears to *directly* affect these traits:"

                    ' At most ten affected traits are listed. For example, 14 affected traits give
                    ' ten names and then "...and 4 others". Affects is indexed from 1 here.
                    If MyCT.Affects.Count > 10 Then
                        For I = 1 To 10
                            ct = MyCT.Affects(I)
                            str &= vbCrLf & "  " & ct.FullName
                        Next
                        str &=
                          vbCrLf & "...and " & MyCT.Affects.Count - 10 & " others."
                    Else
                        For Each ct In MyCT.Affects
                            str &= vbCrLf & "  " & ct.FullName
                        Next
                    End If
                End If
                ' MsgBox can return Yes, No or Cancel, and only Yes removes the attribute.
                MyResponse = MsgBox(str, CType(MsgBoxStyle.YesNoCancel + MsgBoxStyle.Exclamation, MsgBoxStyle), "Delete Attribute?")
                If MyResponse = MsgBoxResult.Yes Then
                    Sys.CurChar.RemoveItem(MyCT.CollectionKey)
                    IWasCalled = True
                End If
            Else
                Sys.CurChar.RemoveItem(MyCT.CollectionKey)
                IWasCalled = True
            End If
            EngineConfig.WorkingNextStep()
        Next
        ClearMySelections()

        EngineConfig.WorkingEnd()
        WaitOnEvents = False

        ' If nothing was removed, no refresh runs. The selection is still cleared and the progress
        ' ended.
        If Not IWasCalled Then
            Exit Sub
        End If

        ' WaitOnEvents is already False here, so this rebuild runs, followed by a refresh of what
        ' is shown.
        ListsChanged(IgnoreWait:=False)
        RefreshCharDisplay()
    End Sub
    ''' <summary>
    ''' Adds each selected library trait except attributes to the current character. It returns the
    ''' added traits keyed by CollectionKey, with each key stored at most once. ForceAdd is passed
    ''' through to the engine.
    ''' </summary>
    Public Function AddLibraryItemsToCharacter(ByVal SelectedItems As Microsoft.VisualBasic.Collection, Optional ByVal ForceAdd As Boolean = False) As Collection

        Dim MySelectedTrait As SystemTrait
        Dim SkillAdded As GCATrait
        Dim myCol As New Microsoft.VisualBasic.Collection

        WorkingStart(SelectedItems.Count, "Adding " & CStr(SelectedItems.Count) & " items")

        WaitOnEvents = True
        For Each MySelectedTrait In SelectedItems
            If MySelectedTrait.ItemType = TraitTypes.Attribute Then
                Notify("Attributes can't be added to the character this way.", Priority.Attention)
            Else
                'Add it to the apporopriate system list
                Dim SK As Long
                SK = Sys.CurChar.AddItemFromSystem(MySelectedTrait.CollectionKey, "", False, False, ForceAdd)

                ' The engine returns a numeric ID and items are keyed "k" plus that ID; for
                ' example, ID 42 gives key "k42". A Nothing result is skipped.
                SkillAdded = Sys.CurChar.Items("k" & SK)
                If SkillAdded IsNot Nothing Then
                    ' The Contains check comes first because a VB Collection raises an error when
                    ' Add is given a key it already holds.
                    If myCol.Contains(SkillAdded.CollectionKey) = False Then
                        myCol.Add(SkillAdded, SkillAdded.CollectionKey)
                    End If
                End If


            End If
            WorkingNextStep()
        Next
        WorkingEnd()
        ' IgnoreWait:=True makes the lists rebuild even though WaitOnEvents is still True at this
        ' point.
        ListsChanged(IgnoreWait:=True)
        ' The flag is subtracted only when its bit is set. Subtracting it when clear would change
        ' other bits of Flags.
        If (Sys.CurChar.Flags And GCACharacter.AddItemFlags.AddItemFromTreeList) <> 0 Then
            Sys.CurChar.Flags -= GCACharacter.AddItemFlags.AddItemFromTreeList
        End If
        WaitOnEvents = False

        RefreshCharDisplay()
        Return myCol
    End Function
    ''' <summary>
    ''' Runs when an added item duplicates one already on the character. Nothing is asked while
    ''' TemplatePrereqs is set. A kept component gets only a notice, unless
    ''' NeverAskAboutTemplateDuplicates is set, in which case it gets nothing. Any other duplicate
    ''' can be removed on Yes.
    ''' </summary>
    Private Sub Dialog_AddNewItemsDupe(ByVal sender As GCACharacter, IDKey As Long)
        Dim SubKey = "k" & IDKey
        Dim PickedOne As MsgBoxResult
        Dim Message As String

        If (sender.Flags And GCACharacter.AddItemFlags.TemplatePrereqs) <> 0 Then Exit Sub
        If sender.Items(SubKey) IsNot Nothing Then
            ' A non-empty "keep" tag holds the ID of the item that owns this component. The
            ' message looks that owner up as "k" plus the tag value.
            If sender.Items(SubKey).TagItem("keep") <> "" Then
                If EngineConfig.NeverAskAboutTemplateDuplicates = False Then
                    'This is a "always keep this one" trait that's already on
                    'the character.

                    '----- What's the added part for?
                    Dim keepsubkey = "k" & sender.Items(SubKey).TagItem("keep")
                    Message = ""
                    Message &= ("Duplicate item." & vbCrLf & vbCrLf)
                    Message &= ("There is already an item '" & sender.Items(SubKey).FullName & "' on the character.")
                    Message &= (" The existing item is a component of item '" & sender.Items(keepsubkey).FullName & "'.")
                    PickedOne = MsgBox(Message, MsgBoxStyle.Information)
                End If
            Else 'Expected action when an item is added
                Message = ""
                Message &= ("Remove existing duplicate item?" & vbCrLf & vbCrLf)
                Message &= ("Item '" & sender.Items(SubKey).FullName & "' already exists on the character.")
                Message &= (" Should I delete the existing copy in favor of the item being added now? (If No, you should do so manually later.)")
                ' DefaultButton2 makes No the default, so pressing Enter keeps the existing copy.
                PickedOne = MsgBox(Message, MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2 + MsgBoxStyle.Question)
                If PickedOne = MsgBoxResult.Yes Then
                    sender.RemoveItem(SubKey)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds an RTF list of items whose requirements are still unmet and shows it in a modal
    ''' message form. TooBusyForLoadingCharacters is True for the whole time the list is built and
    ''' shown. The header is taken from the first item, so the collection must not be empty.
    ''' </summary>
    Private Sub Dialog_StillNeededItems(ByVal sender As GCACharacter, ByVal FormOptions As DialogOptions_StillNeeded)
        Dim MyCNS As StillNeedsItem
        Dim SpellsOK As New frmMessageRTF

        If DisplayConfig.InTabletMode Then
            SpellsOK.MaximizeBox = False
        End If
        If DisplayConfig.InTabletMode Then
            SpellsOK.MaximizeBox = False
        End If

        Dim I, J As Integer
        Dim ItemLine, OR_Message As String
        Dim MyMessage As StringBuilder = New StringBuilder

        TooBusyForLoadingCharacters = True

        ' The RTF header is built from the first item only, even when several items are listed.
        MyMessage.Append(ViewInfoRTFHeader(FormOptions.AllItemsWithNeeds.Item(1)))

        For I = 1 To FormOptions.AllItemsWithNeeds.Count
            MyCNS = CType(FormOptions.AllItemsWithNeeds.Item(I), StillNeedsItem)
            ' A \par goes between items but not before the first one, so the list starts directly
            ' under the header.
            If I <> 1 Then MyMessage.Append("\par ")
            '-----
            'Check to see if the user wants us to pre-pend the skill type
            ItemLine = MyCNS.ItemWithNeeds.FullNameTL

            If FormOptions.IncludePrefixes Then
                ItemLine = ReturnListPrefix(MyCNS.ItemWithNeeds.ItemType) & ":" & ItemLine
            End If

            MyMessage.Append("{\b\f1\cf2 " & ItemLine & " still needs:}")
            MyMessage.Append("\par ")
            ' Each OR block goes on its own tabbed line, and every block after the first is
            ' prefixed with a bold "or". For example, blocks A and B give "still needs:", then a
            ' tab and A, then "or", a tab and B.
            For J = 1 To MyCNS.ORBlocksNeeded.Count
                OR_Message = CStr(MyCNS.ORBlocksNeeded.Item(J))
                If J = 1 Then
                    MyMessage.Append("{\f1\cf1\b\tab }" & OR_Message)
                Else
                    MyMessage.Append("{\f1\cf1\b or\tab }" & OR_Message)
                End If
                MyMessage.Append("\par ")
            Next J
        Next
        ' Every group the body opens is closed again within the body, so this brace closes the
        ' group left open by the header.
        MyMessage.Append("}")

        SpellsOK.Hide()
        SpellsOK.Font = DisplayConfig.DisplayFont
        SpellsOK.Message = MyMessage.ToString
        SpellsOK.Caption = FormOptions.FormExplainer
        SpellsOK.Text = FormOptions.FormTitle
        SpellsOK.ConfirmOK = False
        ' The dialog is modal, so Dispose and the reset of the busy flag run only after the user
        ' closes it.
        SpellsOK.ShowDialog(Me)
        SpellsOK.Dispose()
        TooBusyForLoadingCharacters = False
    End Sub


End Class
