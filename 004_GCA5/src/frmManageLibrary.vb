' Provides a window for managing library files (.gds), each of which lists data books (.gdf) in
' load order: choosing a library, creating, duplicating, renaming and deleting it, and adding,
' removing and reordering its books. Selecting a library reads its files(...) list into
' CurrentBooks, a keyed collection of BookInfo records. Each add, remove and move then marks the
' library changed, rewrites the whole file through WriteLibraryFile and redraws through
' RefreshCurrentLibrary, which reruns the load-order checks. A side pane lists books from a system
' folder and a user folder, with a stack of previous folders for browsing back. Header lines of
' each book supply flags that VerifyBookOrder compares to post warnings, whose details appear on
' double-click, while window layout and pane choices are restored on load and saved on close.
Imports GCA5Engine

Public Class frmManageLibrary

    ''' <summary>
    ''' Holds one entry of either list: a book file, a subfolder, or a link back to the previous
    ''' folder, plus the header flags read from the book. Instances are stored both as ListViewItem
    ''' tags and in the keyed collections, so setting IsSelected through a tag changes the same
    ''' record the collection holds.
    ''' </summary>
    Private Class BookInfo
        ''' <summary>
        ''' Starts every string as empty and every flag as False, so the checks in VerifyBookOrder
        ''' and WriteLibraryFile can compare against "" without meeting Nothing.
        ''' </summary>
        Public Sub New()
            Name = ""
            NameFullPath = ""
            NameShortPath = ""
            NameSavableShortPath = ""
            IsSystemFile = False
            IsMissing = False
            IsSelected = False
            IsFolder = False
            IsReturnFolder = False
            IsIncomplete = False
            WorldBook = ""
            Taboo = ""
            Requires = ""
            LoadAfter = ""
            Description = ""
            Program = ""
        End Sub

        Public Property Name() As String
        Public Property NameFullPath() As String
        Public Property NameShortPath() As String
        Public Property NameSavableShortPath() As String
        Public Property IsSystemFile() As Boolean
        Public Property IsMissing() As Boolean
        Public Property IsSelected() As Boolean
        Public Property IsFolder() As Boolean
        Public Property IsReturnFolder() As Boolean
        Public Property IsIncomplete() As Boolean
        Public Property WorldBook() As String
        Public Property Taboo() As String
        Public Property Requires() As String
        Public Property LoadAfter() As String
        Public Property Description() As String
        Public Property Program() As String

        ''' <summary>
        ''' Copies every property into an existing object instead of returning a new one. The shift
        ''' routines rely on this to swap the contents of two records in place, and
        ''' AddBooksToLibrary uses it to give the library its own record, separate from the
        ''' available-pane entry.
        ''' </summary>
        Public Sub CopyTo(ByVal TargetBook As BookInfo)
            TargetBook.Name = Name
            TargetBook.NameFullPath = NameFullPath
            TargetBook.NameShortPath = NameShortPath
            TargetBook.NameSavableShortPath = NameSavableShortPath
            TargetBook.IsSystemFile = IsSystemFile
            TargetBook.IsMissing = IsMissing
            TargetBook.IsSelected = IsSelected
            TargetBook.IsFolder = IsFolder
            TargetBook.IsReturnFolder = IsReturnFolder
            TargetBook.IsIncomplete = IsIncomplete
            TargetBook.WorldBook = WorldBook
            TargetBook.Taboo = Taboo
            TargetBook.Requires = Requires
            TargetBook.LoadAfter = LoadAfter
            TargetBook.Description = Description
            TargetBook.Program = Program
        End Sub
    End Class

    ''' <summary>
    ''' Books of the selected library in load order, keyed by NameFullPath, so the same resolved
    ''' file can appear only once.
    ''' </summary>
    Private CurrentBooks As Collection
    ''' <summary>
    ''' Entries of the available-books pane, rebuilt from scratch on every folder or filter change.
    ''' </summary>
    Private AvailableBooks As Collection
    ''' <summary>
    ''' Full paths of libraries written or renamed during this session, keyed by the same path so
    ''' each appears once; created in Load.
    ''' </summary>
    Private ChangedLibraries As Collection
    ''' <summary>
    ''' ShowingAvailable decides whether the available pane is expanded, and the two Show flags
    ''' decide which folder sections it lists; all three are loaded from and saved to the window
    ''' config.
    ''' </summary>
    Private ShowingAvailable As Boolean = False
    Private ShowAvailableSysBooks As Boolean = True
    Private ShowAvailableUserBooks As Boolean = False
    ''' <summary>
    ''' Folders currently browsed in the side pane; each Previous collection works as a stack whose
    ''' last item is the folder its "back to" entry returns to.
    ''' </summary>
    Private CurrentSysBooksFolder As String = ""
    Private CurrentUserBooksFolder As String = ""
    Private PreviousSysBooksFolders As New Collection
    Private PreviousUserBooksFolders As New Collection
    ''' <summary>
    ''' Detail texts built by VerifyBookOrder and shown when the matching warning is double-clicked;
    ''' each keeps its last value until that warning is raised again.
    ''' </summary>
    Private IncompleteMessage As String = ""
    Private WorldBookMessage As String = ""
    Private TabooMessage As String = ""
    Private RequiresMessage As String = ""
    Private LoadAfterMessage As String = ""


    ''' <summary>
    ''' Holds a bare file name; full paths are always formed as CurrentLibraryFolder &amp;
    ''' CurrentLibrary, with no separator added between them.
    ''' </summary>
    Public Property CurrentLibrary() As String = ""
    Public Property CurrentLibraryFolder() As String = ""
    ''' <summary>
    ''' Stays True unless OK is clicked or a library is double-clicked in dialog mode, so callers
    ''' can treat any other way of closing as a cancel.
    ''' </summary>
    Public Property Canceled() As Boolean = True
    Public Property AsDialog() As Boolean = False
    ''' <summary>
    ''' Both properties read the collection created in Load, so they are only meaningful after the
    ''' form has loaded.
    ''' </summary>
    Public ReadOnly Property LibrariesChanged() As Collection
        Get
            Return ChangedLibraries
        End Get
    End Property
    Public ReadOnly Property NumberOfLibrariesChanged() As Integer
        Get
            Return ChangedLibraries.Count
        End Get
    End Property

    ''' <summary>
    ''' Only flags acceptance; this handler itself does not close the form.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        Canceled = False 'wants to continue verifying

    End Sub
    Private Sub frmManageLibrary_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        'set up screen
        If frmMain.DisplayConfig.InTabletMode Then
            ' In tablet mode the window takes the main window's bounds and the saved
            ' library-manager bounds are ignored.
            WindowState = FormWindowState.Normal
            Location = frmMain.Location
            Size = frmMain.Size
        Else
            ' Saved bounds are applied only when both width and height are positive, so an unset
            ' config with zero size keeps the designer bounds.
            If frmMain.WindowsConfig.LibraryManagerSize.Width > 0 Then
                If frmMain.WindowsConfig.LibraryManagerSize.Height > 0 Then
                    Location = frmMain.WindowsConfig.LibraryManagerLocation
                    Size = frmMain.WindowsConfig.LibraryManagerSize
                End If
            End If
            WindowState = frmMain.WindowsConfig.LibraryManagerState
        End If

        ' Created before anything can call CurrentLibraryChanged.
        ChangedLibraries = New Collection

        ' The saved view values are plain integers; SetLibraryView and its siblings map them onto
        ' the View enumeration.
        SetLibraryView(frmMain.WindowsConfig.LibraryManagerLibraryView)
        SetBooksView(frmMain.WindowsConfig.LibraryManagerBooksView)
        SetAvailableView(frmMain.WindowsConfig.LibraryManagerAvailableView)

        ' Folders must be set before BuildLibraryList and AdjustAvailableState run, because both
        ' read them to list libraries and books.
        CurrentLibraryFolder = EngineConfig.UserLibraryBin
        CurrentSysBooksFolder = EngineConfig.SystemBookBin
        CurrentUserBooksFolder = EngineConfig.UserBookBin

        ' A stored distance of zero or less means none was saved, and the designer distance is
        ' kept.
        If frmMain.WindowsConfig.LibraryManagerSplitLibraryDistance > 0 Then
            splitLibrary.SplitterDistance = frmMain.WindowsConfig.LibraryManagerSplitLibraryDistance
        End If

        If frmMain.WindowsConfig.LibraryManagerSplitBooksDistance > 0 Then
            splitBooks.SplitterDistance = frmMain.WindowsConfig.LibraryManagerSplitBooksDistance
        End If
        ShowingAvailable = frmMain.WindowsConfig.LibraryManagerShowingAvailable
        ShowAvailableSysBooks = frmMain.WindowsConfig.LibraryManagerShowAvailableSysBooks
        ShowAvailableUserBooks = frmMain.WindowsConfig.LibraryManagerShowAvailableUserBooks

        ' Lists libraries, writing the default one if none exist, then shows or hides the
        ' available pane and builds its list only when it is shown.
        BuildLibraryList()

        AdjustAvailableState()
    End Sub

    Private Sub frmManageLibrary_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        'store the window settings
        frmMain.WindowsConfig.LibraryManagerLibraryView = lvLibraries.View
        frmMain.WindowsConfig.LibraryManagerBooksView = lvBooks.View
        frmMain.WindowsConfig.LibraryManagerAvailableView = lvAvailable.View
        frmMain.WindowsConfig.LibraryManagerSplitBooksDistance = splitBooks.SplitterDistance
        frmMain.WindowsConfig.LibraryManagerSplitLibraryDistance = splitLibrary.SplitterDistance
        frmMain.WindowsConfig.LibraryManagerShowingAvailable = ShowingAvailable
        frmMain.WindowsConfig.LibraryManagerShowAvailableSysBooks = ShowAvailableSysBooks
        frmMain.WindowsConfig.LibraryManagerShowAvailableUserBooks = ShowAvailableUserBooks

        If frmMain.DisplayConfig.InTabletMode Then
            'Do nothing
        Else
            ' Bounds are saved only in the Normal state, so a maximized or minimized window does
            ' not overwrite the restore bounds; tablet mode saves no geometry because Load
            ' replaces it with the main window's.
            frmMain.WindowsConfig.LibraryManagerState = WindowState

            If WindowState = FormWindowState.Normal Then
                frmMain.WindowsConfig.LibraryManagerLocation = Location
                frmMain.WindowsConfig.LibraryManagerSize = Size
            End If
        End If
    End Sub
    ''' <summary>
    ''' Each of the fifteen menu handlers passes a View to one of three setters: items 1 to 5 for
    ''' libraries, 6 to 10 for books, 11 to 15 for available books.
    ''' </summary>
    Private Sub ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem1.Click
        SetLibraryView(View.LargeIcon)
    End Sub

    Private Sub ToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem2.Click
        SetLibraryView(View.SmallIcon)
    End Sub

    Private Sub ToolStripMenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem3.Click
        SetLibraryView(View.List)
    End Sub

    Private Sub ToolStripMenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem4.Click
        SetLibraryView(View.Details)
    End Sub
    Private Sub ToolStripMenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem5.Click
        SetLibraryView(View.Tile)
    End Sub
    Private Sub ToolStripMenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem6.Click
        SetBooksView(View.LargeIcon)
    End Sub

    Private Sub ToolStripMenuItem7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem7.Click
        SetBooksView(View.SmallIcon)
    End Sub

    Private Sub ToolStripMenuItem8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem8.Click
        SetBooksView(View.List)
    End Sub

    Private Sub ToolStripMenuItem9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem9.Click
        SetBooksView(View.Details)
    End Sub
    Private Sub ToolStripMenuItem10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem10.Click
        SetBooksView(View.Tile)
    End Sub
    Private Sub ToolStripMenuItem11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem11.Click
        SetAvailableView(View.LargeIcon)
    End Sub

    Private Sub ToolStripMenuItem12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem12.Click
        SetAvailableView(View.SmallIcon)
    End Sub

    Private Sub ToolStripMenuItem13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem13.Click
        SetAvailableView(View.List)
    End Sub

    Private Sub ToolStripMenuItem14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem14.Click
        SetAvailableView(View.Details)
    End Sub
    Private Sub ToolStripMenuItem15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem15.Click
        SetAvailableView(View.Tile)
    End Sub

    ''' <summary>
    ''' Toolstrip fonts follow the form font in three steps: below 9 gives 9, exactly 10 gives 11,
    ''' and anything else gives 13, so a form font of 9 or 12 both give 13. All three toolstrips
    ''' take the library toolstrip's font family.
    ''' </summary>
    Private Sub frmManageLibrary_FontChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.FontChanged
        If Me.Font.Size < 9 Then
            toolstripLibraries.Font = New Font(toolstripLibraries.Font.FontFamily, 9)
            toolstripBooks.Font = New Font(toolstripLibraries.Font.FontFamily, 9)
            toolstripAvailable.Font = New Font(toolstripLibraries.Font.FontFamily, 9)
        ElseIf Me.Font.Size = 10 Then
            toolstripLibraries.Font = New Font(toolstripLibraries.Font.FontFamily, 11)
            toolstripBooks.Font = New Font(toolstripLibraries.Font.FontFamily, 11)
            toolstripAvailable.Font = New Font(toolstripLibraries.Font.FontFamily, 11)
        Else
            toolstripLibraries.Font = New Font(toolstripLibraries.Font.FontFamily, 13)
            toolstripBooks.Font = New Font(toolstripLibraries.Font.FontFamily, 13)
            toolstripAvailable.Font = New Font(toolstripLibraries.Font.FontFamily, 13)
        End If
    End Sub

    ''' <summary>
    ''' ShowingAvailable becomes the opposite of the button's checked state as read here;
    ''' AdjustAvailableState then sets Checked from ShowingAvailable, so the two end up agreeing.
    ''' </summary>
    Private Sub toolbuttonModify_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolbuttonModify.Click
        If toolbuttonModify.Checked Then
            ShowingAvailable = False
        Else
            ShowingAvailable = True
        End If
        AdjustAvailableState()
    End Sub

    ''' <summary>
    ''' Toggles the filter and rebuilds the list, which also resets the button's checked state from
    ''' the flag.
    ''' </summary>
    Private Sub toolbuttonUserBooks_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolbuttonUserBooks.Click
        If ShowAvailableUserBooks Then
            ShowAvailableUserBooks = False
        Else
            ShowAvailableUserBooks = True
        End If
        BuildAvailableBooksList()
    End Sub

    Private Sub toolbuttonSysBooks_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolbuttonSysBooks.Click
        If ShowAvailableSysBooks Then
            ShowAvailableSysBooks = False
        Else
            ShowAvailableSysBooks = True
        End If
        BuildAvailableBooksList()
    End Sub

    Private Sub toolbuttonDuplicate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolbuttonDuplicate.Click
        DuplicateLibrary()
    End Sub

    Private Sub toolbuttonChangeUserFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolbuttonChangeUserFolder.Click
        ChangeUserBooksFolder()
    End Sub

    ''' <summary>
    ''' Only in dialog mode does a double-click accept the library; CurrentLibrary already holds the
    ''' clicked name from the selection event.
    ''' </summary>
    Private Sub lvLibraries_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvLibraries.DoubleClick
        If AsDialog Then
            Canceled = False
            Close()
        End If

    End Sub

    ''' <summary>
    ''' Deselection clears CurrentLibrary, which hides the book-editing buttons through
    ''' VerifyButtons; the books pane is rebuilt on both selection and deselection.
    ''' </summary>
    Private Sub lvLibraries_ItemSelectionChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs) Handles lvLibraries.ItemSelectionChanged
        If e.IsSelected Then
            CurrentLibrary = e.Item.Text
        Else
            CurrentLibrary = ""
        End If
        BuildLibraryBooks(CurrentLibrary)
    End Sub

    ''' <summary>
    ''' Copies the ListView's selection onto each tagged record so the records, not the view, carry
    ''' the selection; then updates button states and the info panel.
    ''' </summary>
    Private Sub lvAvailable_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvAvailable.SelectedIndexChanged
        Dim ListItem As Object
        Dim CurrentBook As BookInfo

        'ensure all items are marked as deselected
        For Each ListItem In lvAvailable.Items
            CurrentBook = ListItem.Tag
            CurrentBook.IsSelected = False

            'and mark selected items as such
            If ListItem.Selected Then
                CurrentBook.IsSelected = True
            End If
        Next

        'adjust button enabled/disabled state
        VerifyButtons()

        ShowBooksInfo(lvAvailable.SelectedItems)
    End Sub

    ''' <summary>
    ''' As for available books; here IsSelected matters further, because the shift routines and
    ''' RefreshCurrentLibrary read it to keep moved books selected after a redraw.
    ''' </summary>
    Private Sub lvBooks_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvBooks.SelectedIndexChanged
        Dim ListItem As Object
        Dim CurrentBook As BookInfo

        'ensure all items are marked as deselected
        For Each ListItem In lvBooks.Items
            CurrentBook = ListItem.Tag
            CurrentBook.IsSelected = False

            'and mark selected items as such
            If ListItem.Selected Then
                CurrentBook.IsSelected = True
            End If
        Next

        'adjust button enabled/disabled state
        VerifyButtons()

        ShowBooksInfo(lvBooks.SelectedItems)
    End Sub

    Private Sub toolbuttonAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolbuttonAdd.Click
        AddBooksToLibrary()
    End Sub

    Private Sub toolbuttonRemoveBooks_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolbuttonRemoveBooks.Click
        RemoveBooksFromLibrary()
    End Sub

    Private Sub toolbuttonUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolbuttonUp.Click
        ShiftBooksUp()
    End Sub

    Private Sub toolbuttonDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolbuttonDown.Click
        ShiftBooksDown()
    End Sub

    Private Sub toolbuttonRemoveLibrary_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolbuttonRemoveLibrary.Click
        RemoveLibrary()
    End Sub

    ''' <summary>
    ''' Messages containing "NOT changed." restore the libraries list colour and are cleared; any
    ''' other restores the books list colour and, by its prefix, shows one of the detail texts. The
    ''' prefixes match the "Taboo:", "Requires:", "LoadAfter:", "WorldBook:" and "Incomplete:" texts
    ''' added in VerifyBookOrder, so both must change together; "Missing:" entries match none and
    ''' show nothing.
    ''' </summary>
    Private Sub Errors_ErrorDoubleClicked(ByVal ErrorMessage As usrErrorLister.CErrorMessage, ByVal sender As Object, ByVal e As System.EventArgs) Handles Errors.ErrorDoubleClicked

        If ErrorMessage.Message.Contains("NOT changed.") Then
            lvLibraries.BackColor = SystemColors.Window
            Errors.ClearError(ErrorMessage.Message)
        Else
            lvBooks.BackColor = SystemColors.Window
            If ErrorMessage.Message.ToLower.StartsWith("taboo:") Then
                MsgBox(TabooMessage)
            ElseIf ErrorMessage.Message.ToLower.StartsWith("requires:") Then
                MsgBox(RequiresMessage)
            ElseIf ErrorMessage.Message.ToLower.StartsWith("loadafter:") Then
                MsgBox(LoadAfterMessage)
            ElseIf ErrorMessage.Message.ToLower.StartsWith("worldbook:") Then
                MsgBox(WorldBookMessage)
            ElseIf ErrorMessage.Message.ToLower.StartsWith("incomplete:") Then
                MsgBox(IncompleteMessage)
            End If
        End If
    End Sub

    Private Sub toolbitNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolbitNew.Click
        CreateNewLibrary()
    End Sub

    Private Sub toolbuttonRenameLibrary_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolbuttonRenameLibrary.Click
        RenameLibrary()
    End Sub

    ''' <summary>
    ''' Double-click enters a folder, steps back, or adds books, depending on what is selected.
    ''' </summary>
    Private Sub lvAvailable_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvAvailable.DoubleClick
        AddAvailableBooksOrChangeFolder()
    End Sub

    ''' <summary>
    ''' Both the keypad plus and the main-keyboard plus add the selected books; Handled stops
    ''' further processing of the key.
    ''' </summary>
    Private Sub lvAvailable_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvAvailable.KeyUp
        If e.KeyCode = Keys.Add Then
            e.Handled = True
            AddBooksToLibrary()
        ElseIf e.KeyCode = Keys.Oemplus Then
            e.Handled = True
            AddBooksToLibrary()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the libraries pane from the *.gds files in CurrentLibraryFolder, keyed by file name
    ''' to drop duplicates, reselects CurrentLibrary, and refreshes the books pane and buttons. When
    ''' the folder holds no library, it first writes the default library with one book, so the pane
    ''' is empty only if that write fails.
    ''' </summary>
    Private Sub BuildLibraryList()
        Dim LibraryFiles As String = ""
        Dim TempName As String = ""
        Dim CleanName As String = ""
        Dim SysLibraries As String = CurrentLibraryFolder
        Dim tmpLV As ListViewItem
        Dim AllLibraries As New Collection
        Dim Writer As FileWriter
        Dim DefaultBook As String

        'look for user-defined libraries
        For Each LibraryFiles In FolderFilesListing(SysLibraries, "*.gds")
            TempName = LibraryFiles
            CleanName = My.Computer.FileSystem.GetName(TempName)
            If Not AllLibraries.Contains(CleanName) Then
                AllLibraries.Add(CleanName, CleanName)
            End If
        Next

        'if there are no libraries, at least create the default
        If AllLibraries.Count = 0 Then
            ' The default content is a files(...) tag with one quoted book name and no folder
            ' part, which BuildLibraryBooks treats as a system book.
            DefaultBook = """GURPS Basic Set 4th Ed.--Characters.gdf"""
            Try
                Writer = New FileWriter
                Writer.FileOpen(EngineConfig.DefaultLibrary, FileWriter.WriteMode.STARTFROMBEGINNING)
                Writer.Write("files(" & DefaultBook & ")")
                Writer.FileClose()

                ' Added only after the write succeeds, and only by name, matching the names taken
                ' from the folder listing.
                AllLibraries.Add(My.Computer.FileSystem.GetName(EngineConfig.DefaultLibrary))
            Catch ex As Exception
                MsgBox("frmManageLibrary: " & Err.Number & ": " & ex.Message & vbNewLine & "Stack Trace: " & vbNewLine & ex.StackTrace)
                Notify("frmManageLibrary: " & Err.Number & ": " & ex.Message & vbNewLine & "Stack Trace: " & vbNewLine & ex.StackTrace, Priority.HIGH)
            End Try
        End If

        ' Compared case-insensitively so the default library gets its own image index.
        Dim DefaultLibrary As String = My.Computer.FileSystem.GetName(EngineConfig.DefaultLibrary)

        'now add them to the library list alphabetically
        lvLibraries.Clear()
        lvLibraries.BeginUpdate()
        For Each LibraryFiles In AllLibraries
            If LibraryFiles.ToLower = DefaultLibrary.ToLower Then
                tmpLV = lvLibraries.Items.Add(LibraryFiles, 2)
            Else
                tmpLV = lvLibraries.Items.Add(LibraryFiles, 1)
            End If

            ' Reselection is by exact, case-sensitive name, so CurrentLibrary must hold the name
            ' as it is stored on disk, as create, rename and duplicate set it.
            If LibraryFiles = CurrentLibrary Then
                tmpLV.Selected = True
            End If
        Next
        lvLibraries.EndUpdate()
        ' Rebuilds the books pane for CurrentLibrary whether or not a row was selected above.
        BuildLibraryBooks(CurrentLibrary)
        VerifyButtons()
        ' Focus moves to the library list only when a library is current.
        If CurrentLibrary <> "" Then
            lvLibraries.Focus()
        End If


    End Sub

    ''' <summary>
    ''' Rebuilds the available pane: for each enabled source, system first and then user, it adds a
    ''' "back to" entry when that source's folder stack is not empty, then the subfolders, then the
    ''' *.gdf files with their header flags read. Every entry is keyed by its full path.
    ''' </summary>
    Private Sub BuildAvailableBooksList()
        Dim ListingFolder As String = ""
        Dim ListingFiles As String = ""
        Dim TempName As String = ""
        Dim CleanName As String = ""
        Dim CurrentBook As BookInfo
        Dim tmpLV As ListViewItem
        Dim CurrentBooksPath As String = ""
        Dim PathArray() As String

        ' The wait cursor covers the folder listings and every header read, and is reset once the
        ' list is filled.
        Me.Cursor = Cursors.WaitCursor


        'load books info
        If ShowAvailableUserBooks Then
            ' Button check states are synced from the flags here, so the toggle handlers only need
            ' to flip the flags.
            toolbuttonUserBooks.Checked = True
        Else
            toolbuttonUserBooks.Checked = False
        End If
        If ShowAvailableSysBooks Then
            toolbuttonSysBooks.Checked = True
        Else
            toolbuttonSysBooks.Checked = False
        End If

        AvailableBooks = New Collection

        'look for system books
        If ShowAvailableSysBooks Then
            ListingFolder = CurrentSysBooksFolder

            'try to add a link back to previous folder, if any
            If PreviousSysBooksFolders.Count > 0 Then
                ' Collection indexes are 1-based, so Item(Count) is the top of the stack, the
                ' folder this link returns to.
                CurrentBooksPath = PreviousSysBooksFolders.Item(PreviousSysBooksFolders.Count)

                TempName = ""
                CleanName = ""
                ReturnFileNameAndPath(CurrentBooksPath, TempName, CleanName)
                ' The display name is the last path segment: "C:\Data\Books\" loses its trailing
                ' backslash, forward slashes become backslashes, and the split yields "Books",
                ' giving "back to 'Books'".
                TempName = CurrentBooksPath
                If TempName.EndsWith("\") Then
                    TempName = RemoveFromEnd(TempName, "\", True)
                End If
                PathArray = Split(Replace(TempName, "/", "\"), "\")
                TempName = PathArray.Last
                CurrentBook = New BookInfo
                CurrentBook.Name = "back to '" & TempName & "'"
                CurrentBook.IsSystemFile = True
                CurrentBook.IsFolder = True
                CurrentBook.IsReturnFolder = True
                CurrentBook.NameFullPath = CurrentBooksPath
                CurrentBook.NameShortPath = ReturnFileNameWithShorterPath(DFTypes.ANY, CurrentBooksPath)
                AvailableBooks.Add(CurrentBook, CurrentBook.NameFullPath)
            End If

            'look in system folder first
            For Each ListingFiles In FolderSubFoldersListing(ListingFolder)
                TempName = ""
                CleanName = ""
                ' As this form uses ReturnFileNameAndPath, its second output is the bare name
                ' shown in the list and its third is the folder part.
                ReturnFileNameAndPath(ListingFiles, TempName, CleanName)
                CurrentBook = New BookInfo
                CurrentBook.Name = TempName
                CurrentBook.IsSystemFile = True
                CurrentBook.IsFolder = True
                CurrentBook.NameFullPath = ListingFiles
                CurrentBook.NameShortPath = ReturnFileNameWithShorterPath(DFTypes.ANY, ListingFiles)
                AvailableBooks.Add(CurrentBook, CurrentBook.NameFullPath)
            Next

            'then look for actual files
            For Each ListingFiles In FolderFilesListing(ListingFolder, "*.gdf")
                TempName = ""
                CleanName = ""
                ReturnFileNameAndPath(ListingFiles, TempName, CleanName)
                CurrentBook = New BookInfo
                CurrentBook.Name = TempName
                CurrentBook.IsSystemFile = True
                CurrentBook.NameFullPath = ListingFiles
                CurrentBook.NameShortPath = ReturnFileNameWithShorterPath(DFTypes.ANY, ListingFiles)
                ' Reads the header now so the info panel has the description and so
                ' AddBooksToLibrary can copy the flags along with the record.
                GetBookFlags(CurrentBook)
                AvailableBooks.Add(CurrentBook, CurrentBook.NameFullPath)
            Next
        End If

        'look for user folders
        If ShowAvailableUserBooks Then
            ' The user section mirrors the system one with IsSystemFile False, which makes
            ' navigation push and pop the user stack instead of the system one.
            ListingFolder = CurrentUserBooksFolder

            'try to add a link back to previous folder, if any
            If PreviousUserBooksFolders.Count > 0 Then
                CurrentBooksPath = PreviousUserBooksFolders.Item(PreviousUserBooksFolders.Count)

                TempName = ""
                CleanName = ""
                ReturnFileNameAndPath(CurrentBooksPath, TempName, CleanName)
                TempName = CurrentBooksPath
                If TempName.EndsWith("\") Then
                    TempName = RemoveFromEnd(TempName, "\", True)
                End If
                PathArray = Split(Replace(TempName, "/", "\"), "\")
                TempName = PathArray.Last
                CurrentBook = New BookInfo
                CurrentBook.Name = "back to '" & TempName & "'"
                CurrentBook.IsSystemFile = False
                CurrentBook.IsFolder = True
                CurrentBook.IsReturnFolder = True
                CurrentBook.NameFullPath = CurrentBooksPath
                CurrentBook.NameShortPath = ReturnFileNameWithShorterPath(DFTypes.ANY, CurrentBooksPath)
                AvailableBooks.Add(CurrentBook, CurrentBook.NameFullPath)
            End If

            'get the folders in the user books folder
            For Each ListingFiles In FolderSubFoldersListing(ListingFolder)
                TempName = ""
                CleanName = ""
                ReturnFileNameAndPath(ListingFiles, TempName, CleanName)
                CurrentBook = New BookInfo
                CurrentBook.Name = TempName
                CurrentBook.IsSystemFile = False
                CurrentBook.IsFolder = True
                CurrentBook.NameFullPath = ListingFiles
                CurrentBook.NameShortPath = ReturnFileNameWithShorterPath(DFTypes.ANY, ListingFiles)
                AvailableBooks.Add(CurrentBook, CurrentBook.NameFullPath)
            Next

            'then look for actual files
            For Each ListingFiles In FolderFilesListing(ListingFolder, "*.gdf")
                TempName = ""
                CleanName = ""
                ReturnFileNameAndPath(ListingFiles, TempName, CleanName)
                CurrentBook = New BookInfo
                CurrentBook.Name = TempName
                CurrentBook.IsSystemFile = False
                CurrentBook.NameFullPath = ListingFiles
                CurrentBook.NameShortPath = ReturnFileNameWithShorterPath(DFTypes.ANY, ListingFiles)
                GetBookFlags(CurrentBook)
                AvailableBooks.Add(CurrentBook, CurrentBook.NameFullPath)
            Next

        End If


        'fill screen
        lvAvailable.Items.Clear()
        ' The list is refilled from AvailableBooks in insertion order; each item's Tag is its
        ' BookInfo, which the selection, key and double-click handlers read.
        lvAvailable.BeginUpdate()
        For Each CurrentBook In AvailableBooks
            ' Each combination of source (system or user) and kind (file, folder or back link)
            ' gets its own image index.
            If CurrentBook.IsSystemFile Then
                If CurrentBook.IsFolder Then
                    If CurrentBook.IsReturnFolder Then
                        tmpLV = lvAvailable.Items.Add(CurrentBook.Name, 4)
                    Else
                        tmpLV = lvAvailable.Items.Add(CurrentBook.Name, 2)
                    End If
                Else
                    tmpLV = lvAvailable.Items.Add(CurrentBook.Name, 0)
                End If
            Else
                If CurrentBook.IsFolder Then
                    If CurrentBook.IsReturnFolder Then
                        tmpLV = lvAvailable.Items.Add(CurrentBook.Name, 5)
                    Else
                        tmpLV = lvAvailable.Items.Add(CurrentBook.Name, 3)
                    End If
                Else
                    tmpLV = lvAvailable.Items.Add(CurrentBook.Name, 1)
                End If
            End If

            tmpLV.Tag = CurrentBook
        Next
        lvAvailable.EndUpdate()

        Me.Cursor = Cursors.Default
        VerifyButtons()
    End Sub
    ''' <summary>
    ''' Loads the named library's entries into a fresh CurrentBooks collection and redraws. Each
    ''' entry is resolved in the user book folder first and the system folder second, matching load
    ''' order where a user file overrides a system file of the same name; if neither exists, the
    ''' book is kept but marked missing. Entries whose resolved path repeats are dropped with a
    ''' notice.
    ''' </summary>
    Private Sub BuildLibraryBooks(ByVal ItemSelected As String)
        Dim LibraryFiles As Collection
        Dim CurrentLibraryPath As String = CurrentLibraryFolder
        Dim TempFilePath As String = ""
        Dim SysCheck As String = ""
        Dim CurrentBook As BookInfo
        Dim filePath As String

        LibraryFiles = ReturnLibraryFiles(CurrentLibraryPath & ItemSelected)
        CurrentBooks = New Collection

        For Each Filename In LibraryFiles
            SysCheck = ""
            TempFilePath = ""
            ' Name becomes the entry's file name; SysCheck receives the folder part of the stored
            ' entry.
            ReturnFileNameAndPath(Filename, TempFilePath, SysCheck)
            CurrentBook = New BookInfo
            CurrentBook.Name = TempFilePath
            CurrentBook.IsMissing = False
            CurrentBook.IsSystemFile = False

            ' An entry with no folder part, or one under %sys%, counts as a system book, e.g. a
            ' bare "Book.gdf" or "%sys%\Book.gdf".
            If SysCheck.Trim = "" OrElse SysCheck.Contains("%sys%") Then
                CurrentBook.IsSystemFile = True
            Else
                CurrentBook.IsSystemFile = False
            End If

            filePath = ReturnFileNameWithFullyQualifiedPath(DFTypes.ANY, UserOrSysTypes.USER, Filename)
            If FileExists(filePath) Then
                'if file exists in user path it will overwrite a system file with the same name because it occurs second in the library load routine
                CurrentBook.NameFullPath = filePath
                CurrentBook.NameShortPath = ReturnFileNameWithShorterPath(DFTypes.ANY, filePath)
            Else
                filePath = ReturnFileNameWithFullyQualifiedPath(DFTypes.ANY, UserOrSysTypes.SYS, Filename)
                CurrentBook.NameFullPath = filePath
                CurrentBook.NameShortPath = ReturnFileNameWithShorterPath(DFTypes.ANY, filePath)
                If Not FileExists(filePath) Then
                    CurrentBook.IsMissing = True
                    Notify("File NOT found: " & filePath, Priority.HIGH)
                End If
            End If
            ' The key is the resolved full path; a repeated entry is only left out of the list
            ' here and disappears from disk on the next WriteLibraryFile.
            If CurrentBooks.Contains(CurrentBook.NameFullPath) Then
                Notify("The library '" & CurrentLibrary & "' contains multiple copies of the book '" & CurrentBook.Name & "', which is not allowed. Additional copies aren't listed, and will be removed from the library when saved.", Priority.MEDIUM)
            Else
                ' Header flags are read only for books that are kept; for a missing file
                ' GetBookFlags just marks it missing.
                GetBookFlags(CurrentBook)
                CurrentBooks.Add(CurrentBook, CurrentBook.NameFullPath)
            End If
        Next Filename
        RefreshCurrentLibrary()
    End Sub

    ''' <summary>
    ''' Redraws the books pane from CurrentBooks, reselecting records whose IsSelected is set and
    ''' scrolling the last of them into view, then reruns the order checks and button states. Each
    ''' add, remove, move and rebuild ends here, so the warnings track the current order.
    ''' </summary>
    Private Sub RefreshCurrentLibrary()
        ' A fresh item with no Tag stands for "nothing selected"; the Tag test below relies on
        ' this.
        Dim SelectedlvBook As New ListViewItem
        lvBooks.Clear()
        lvBooks.BeginUpdate()

        Dim BooklvBook As BookInfo
        Dim tmpLV As ListViewItem
        For Each BooklvBook In CurrentBooks
            ' The image index encodes two things: system or user book, and missing or present.
            If BooklvBook.IsSystemFile Then
                If BooklvBook.IsMissing Then
                    tmpLV = lvBooks.Items.Add(BooklvBook.Name, 0)
                Else
                    tmpLV = lvBooks.Items.Add(BooklvBook.Name, 1)
                End If
            Else
                If BooklvBook.IsMissing Then
                    tmpLV = lvBooks.Items.Add(BooklvBook.Name, 2)
                Else
                    tmpLV = lvBooks.Items.Add(BooklvBook.Name, 3)
                End If
            End If
            tmpLV.Tag = BooklvBook

            If BooklvBook.IsSelected Then
                tmpLV.Selected = True
                SelectedlvBook = tmpLV
            End If
        Next BooklvBook

        If SelectedlvBook.Tag Is Nothing Then
        Else
            SelectedlvBook.EnsureVisible()
        End If

        lvBooks.EndUpdate()
        lvBooks.Focus()
        VerifyBookOrder()
        VerifyButtons()
    End Sub

    ''' <summary>
    ''' Reads a library file and returns its book entries in file order with quotes removed. Lines
    ''' are split into tags by ReturnTagItems, only tags named "files" in any case are used, and
    ''' each value is split on commas; these helper arrays are read from index 1. Several files tags
    ''' add up in order, so files("a.gdf", "b.gdf") yields a.gdf then b.gdf.
    ''' </summary>
    Private Function ReturnLibraryFiles(ByVal LibraryWithPath As String) As Collection
        Dim LibraryFiles As New Collection
        Dim LibraryRead As New FileReader
        Dim MyCurrentLine As String
        Dim HoldingArray() As String
        Dim TagNames() As String
        Dim TagValues() As String
        Dim i As Integer
        Dim j As Integer
        Dim localTagsUpper As String
        Try
            ' An open failure is shown to the user and logged with high priority.
            LibraryRead.FileOpen(LibraryWithPath, 0, True)
        Catch ex As Exception
            MsgBox("GCALibrary.ReturnLibraryFiles: " & Err.Number & ": " & ex.Message & vbNewLine & "Stack Trace: " & vbNewLine & ex.StackTrace)
            Notify("GCALibrary.ReturnLibraryFiles: " & Err.Number & ": " & ex.Message & vbNewLine & "Stack Trace: " & vbNewLine & ex.StackTrace, Priority.HIGH)
        End Try

        ReDim HoldingArray(0)
        While Not LibraryRead.FileEOF
            MyCurrentLine = LibraryRead.FileNextLine()
            ReDim TagNames(0)
            ReDim TagValues(0)
            ReturnTagItems(MyCurrentLine, TagNames, TagValues)
            For i = 1 To UBound(TagNames)
                localTagsUpper = LCase(TagNames(i))
                Select Case localTagsUpper
                    Case "files"
                        ReDim HoldingArray(0)
                        HoldingArray = ParseArray(TagValues(i), ",")
                        For j = 1 To UBound(HoldingArray)
                            RemoveQuotes(HoldingArray(j))
                            LibraryFiles.Add(HoldingArray(j))
                        Next j
                End Select
            Next
        End While
        LibraryRead.FileClose()

        Return LibraryFiles
    End Function

    ''' <summary>
    ''' Adds each selected non-folder entry as a copy keyed by full path; entries already in the
    ''' library are reported and skipped, and folders are ignored. The library is then marked
    ''' changed, rewritten and redrawn even if nothing was added.
    ''' </summary>
    Private Sub AddBooksToLibrary()
        Dim ListItem As ListViewItem
        Dim CurrentBook As BookInfo
        Dim NewBook As BookInfo

        For Each ListItem In lvAvailable.SelectedItems
            CurrentBook = ListItem.Tag
            If CurrentBook.IsFolder Then
                'do nothing
            ElseIf CurrentBooks.Contains(CurrentBook.NameFullPath) Then
                Notify("Library already contains the book: " & CurrentBook.Name, Priority.HIGH)
            Else
                ' A copy, so selection and later edits in the books pane do not touch the
                ' available-pane record.
                NewBook = New BookInfo
                CurrentBook.CopyTo(NewBook)
                CurrentBooks.Add(NewBook, NewBook.NameFullPath)
            End If
        Next

        CurrentLibraryChanged()
        WriteLibraryFile()
        RefreshCurrentLibrary()
    End Sub

    ''' <summary>
    ''' Removes the selected books by their full-path key, reporting any record not found; the rest
    ''' keep their order, and the file is rewritten.
    ''' </summary>
    Private Sub RemoveBooksFromLibrary()
        Dim ListItem As ListViewItem
        Dim CurrentBook As BookInfo

        For Each ListItem In lvBooks.SelectedItems
            CurrentBook = ListItem.Tag
            If CurrentBooks.Contains(CurrentBook.NameFullPath) Then
                CurrentBooks.Remove(CurrentBook.NameFullPath)
            Else
                Notify("Unable to remove book: " & CurrentBook.Name, Priority.HIGH)
            End If
        Next

        CurrentLibraryChanged()
        WriteLibraryFile()
        RefreshCurrentLibrary()
    End Sub

    ''' <summary>
    ''' Rewrites the current library as a single files(...) line listing books in CurrentBooks
    ''' order, e.g. files("a.gdf", "b.gdf"). Each book's short path is saved, except that a book
    ''' whose folder part is %sys%\ is saved by bare name, the form BuildLibraryBooks reads back as
    ''' a system book.
    ''' </summary>
    Private Sub WriteLibraryFile()
        Dim CurrentBook As BookInfo
        Dim listString As String = ""
        Dim TempPath As String = ""
        Dim TempName As String = ""
        Dim RefinedBookList As String = ""

        For Each CurrentBook In CurrentBooks

            ReturnFileNameAndPath(CurrentBook.NameShortPath, TempPath, TempName)
            CurrentBook.NameSavableShortPath = CurrentBook.NameShortPath
            ' The test is case-insensitive, and only a folder part of exactly "%sys%\" switches to
            ' the bare name.
            If LCase(TempName) = "%sys%\" Then CurrentBook.NameSavableShortPath = TempPath

            ' Entries with an empty Name are left out of the file.
            If CurrentBook.Name <> "" Then
                If RefinedBookList = "" Then
                    RefinedBookList &= """" & CurrentBook.NameSavableShortPath & """"
                Else
                    RefinedBookList &= ", """ & CurrentBook.NameSavableShortPath & """"
                End If
            End If
        Next CurrentBook

        Dim Writer As New FileWriter
        ' The target is CurrentLibraryFolder & CurrentLibrary, so CurrentLibrary must be set
        ' first; DuplicateLibrary sets it to the new name before calling in order to write a copy.
        Writer.FileOpen(CurrentLibraryFolder & CurrentLibrary, FileWriter.WriteMode.STARTFROMBEGINNING)
        Writer.Write("files(" & RefinedBookList & ")")
        Writer.FileClose()

    End Sub

    ''' <summary>
    ''' With no current library, library actions are disabled and the book-editing buttons hidden;
    ''' otherwise all are shown. Add needs a selection in the available list, while remove, up and
    ''' down need one in the books list.
    ''' </summary>
    Private Sub VerifyButtons()
        If CurrentLibrary = "" Then
            toolbuttonRemoveLibrary.Enabled = False
            toolbuttonDuplicate.Enabled = False
            toolbuttonModify.Enabled = False
            toolbuttonAdd.Visible = False
            toolbuttonRemoveBooks.Visible = False
            toolbuttonUp.Visible = False
            toolbuttonDown.Visible = False
            toolbuttonBooksSep1.Visible = False
            toolbuttonBooksSep2.Visible = False
            ' The available panel is disabled only while it is visible; with a current library it
            ' is enabled in either state.
            If Not splitBooks.Panel2Collapsed Then
                splitBooks.Panel2.Enabled = False
            End If
        Else
            toolbuttonRemoveLibrary.Enabled = True
            toolbuttonDuplicate.Enabled = True
            toolbuttonModify.Enabled = True
            toolbuttonAdd.Visible = True
            toolbuttonRemoveBooks.Visible = True
            toolbuttonUp.Visible = True
            toolbuttonDown.Visible = True
            toolbuttonBooksSep1.Visible = True
            toolbuttonBooksSep2.Visible = True
            splitBooks.Panel2.Enabled = True
        End If

        If lvAvailable.SelectedItems.Count = 0 Then
            toolbuttonAdd.Enabled = False
        Else
            toolbuttonAdd.Enabled = True
        End If
        If lvBooks.SelectedItems.Count = 0 Then
            toolbuttonRemoveBooks.Enabled = False
            toolbuttonUp.Enabled = False
            toolbuttonDown.Enabled = False
        Else
            toolbuttonRemoveBooks.Enabled = True
            toolbuttonUp.Enabled = True
            toolbuttonDown.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Moves each selected book up one place by swapping record contents, scanning from the top. A
    ''' selected book never moves past the first place or past another selected book, so a selected
    ''' block moves together and a block touching the top stays put. For A, B*, C*: B swaps with A,
    ''' then C meets A at place 2 and swaps too, giving B, C, A.
    ''' </summary>
    Private Sub ShiftBooksUp()
        Dim CurIndex As Integer
        Dim PreIndex As Integer

        Dim ListItem As ListViewItem
        Dim CurBook As BookInfo
        Dim PreBook As BookInfo

        ' Marks the records of the selected items; records of unselected items keep the IsSelected
        ' value the selection handler last set.
        For Each ListItem In lvBooks.SelectedItems
            CurBook = ListItem.Tag
            CurBook.IsSelected = False
            If ListItem.Selected Then
                CurBook.IsSelected = True
            End If
        Next

        ' The temporary collection holds the same objects as CurrentBooks, without keys, so they
        ' can be addressed by position.
        Dim tmpCurrentBooks As New Collection
        For Each CurBook In CurrentBooks
            tmpCurrentBooks.Add(CurBook)
        Next

        For CurIndex = 1 To tmpCurrentBooks.Count
            PreBook = New BookInfo
            CurBook = New BookInfo
            ' CurBook and PreBook are snapshots; the swap writes each into the other's object, so
            ' IsSelected travels with the moved data.
            tmpCurrentBooks.Item(CurIndex).CopyTo(CurBook)
            If CurBook.IsSelected Then
                If CurIndex = 1 Then
                    'don't move it up
                Else
                    PreIndex = CurIndex - 1
                    tmpCurrentBooks.Item(PreIndex).CopyTo(PreBook)
                    If PreBook.IsSelected Then
                        'the preceding element is also selected; doesn't make sense to move both items up (yadda yadda, not transitive)
                    Else
                        'move the current element up to the previous' place
                        CurBook.CopyTo(CType(tmpCurrentBooks.Item(PreIndex), BookInfo))
                        PreBook.CopyTo(CType(tmpCurrentBooks.Item(CurIndex), BookInfo))
                    End If
                End If
            End If
        Next

        'clear original list
        CurrentBooks = New Collection
        ' Keys must be rebuilt because swapping contents changed which full path each object
        ' holds; re-adding in position order also fixes the new load order.
        For Each CurBook In tmpCurrentBooks
            CurrentBooks.Add(CurBook, CurBook.NameFullPath)
        Next

        ' Saved and redrawn, where the moved books are reselected through their IsSelected flags.
        CurrentLibraryChanged()
        WriteLibraryFile()
        RefreshCurrentLibrary()
    End Sub

    ''' <summary>
    ''' Mirror of ShiftBooksUp, scanning from the bottom so a selected block moves down together and
    ''' one touching the end stays. For A*, B*, C: B swaps with C first, then A meets C at place 2
    ''' and swaps, giving C, A, B.
    ''' </summary>
    Private Sub ShiftBooksDown()
        Dim CurIndex As Integer
        Dim PostIndex As Integer

        Dim ListItem As ListViewItem
        Dim CurBook As BookInfo
        Dim PostBook As BookInfo

        For Each ListItem In lvBooks.SelectedItems
            CurBook = ListItem.Tag
            CurBook.IsSelected = False
            If ListItem.Selected Then
                CurBook.IsSelected = True
            End If
        Next

        Dim tmpCurrentBooks As New Collection
        For Each CurBook In CurrentBooks
            tmpCurrentBooks.Add(CurBook)
        Next

        For CurIndex = tmpCurrentBooks.Count To 1 Step -1
            PostBook = New BookInfo
            CurBook = New BookInfo
            tmpCurrentBooks.Item(CurIndex).CopyTo(CurBook)
            If CurBook.IsSelected Then
                If CurIndex = tmpCurrentBooks.Count Then
                    'don't move it down
                Else
                    PostIndex = CurIndex + 1
                    tmpCurrentBooks.Item(PostIndex).CopyTo(PostBook)
                    If PostBook.IsSelected Then
                        'the following element is also selected; doesn't make sense to move both items down (yadda yadda, not transitive)
                    Else
                        'move the current element down to the following' place
                        CurBook.CopyTo(CType(tmpCurrentBooks.Item(PostIndex), BookInfo))
                        PostBook.CopyTo(CType(tmpCurrentBooks.Item(CurIndex), BookInfo))
                    End If
                End If
            End If
        Next

        'clear original list
        CurrentBooks = New Collection
        For Each CurBook In tmpCurrentBooks
            CurrentBooks.Add(CurBook, CurBook.NameFullPath)
        Next

        CurrentLibraryChanged()
        WriteLibraryFile()
        RefreshCurrentLibrary()
    End Sub
    ''' <summary>
    ''' Picks the first free name "New Library N.gds" counting from 1 (if 1 and 2 exist, 3 is used),
    ''' writes it with the default single-book content, makes it current, rebuilds the list, and
    ''' offers a rename when the new library ended up selected. Creation alone is not added to
    ''' ChangedLibraries; a completed rename is.
    ''' </summary>
    Private Sub CreateNewLibrary()
        Dim DefaultBook As String

        Dim NewName As Integer = 1
        Dim NewLibrary As String = "New Library " & NewName & ".gds"
        While FileExists(CurrentLibraryFolder & NewLibrary)
            NewName += 1
            NewLibrary = "New Library " & NewName & ".gds"
        End While
        ' Set before the list is rebuilt so the new row gets selected.
        CurrentLibrary = NewLibrary
        DefaultBook = """GURPS Basic Set 4th Ed.--Characters.gdf"""
        Try
            Dim Writer As New FileWriter
            Writer.FileOpen(CurrentLibraryFolder & CurrentLibrary, FileWriter.WriteMode.STARTFROMBEGINNING)
            Writer.Write("files(" & DefaultBook & ")")
            Writer.FileClose()
        Catch ex As Exception
            MsgBox("frmManageLibrary: " & Err.Number & ": " & ex.Message & vbNewLine & "Stack Trace: " & vbNewLine & ex.StackTrace)
            Notify("frmManageLibrary: " & Err.Number & ": " & ex.Message & vbNewLine & "Stack Trace: " & vbNewLine & ex.StackTrace, Priority.HIGH)
        End Try

        BuildLibraryList()
        If lvLibraries.SelectedItems.Count > 0 Then
            RenameLibrary()
        End If
    End Sub
    ''' <summary>
    ''' Asks for confirmation, then deletes the library and any .fst, .fstcrc and .fstndx files
    ''' sharing its full name. CurrentLibrary is cleared and the list rebuilt whatever the answer;
    ''' if the last library was deleted, BuildLibraryList writes the default one again.
    ''' </summary>
    Private Sub RemoveLibrary()
        Dim DeleteLibCurrent As MsgBoxResult
        Dim CheckCurrentFile As String = CurrentLibraryFolder & CurrentLibrary
        Dim Msg As String
        Dim Style As MsgBoxStyle
        If FileExists(CheckCurrentFile) Then
            Msg = "Are you sure you want to remove the library '" & CurrentLibrary & "'?"
            Style = MsgBoxStyle.YesNo Or MsgBoxStyle.Critical Or MsgBoxStyle.Question
            DeleteLibCurrent = MsgBox(Msg, Style, "Delete Library")
            If DeleteLibCurrent = MsgBoxResult.Yes Then
                My.Computer.FileSystem.DeleteFile(CheckCurrentFile)
                ' Companion files append their suffix to the full library name, e.g.
                ' "Mine.gds.fst".
                If FileExists(CheckCurrentFile & ".fst") Then
                    My.Computer.FileSystem.DeleteFile(CheckCurrentFile & ".fst")
                End If
                If FileExists(CheckCurrentFile & ".fstcrc") Then
                    My.Computer.FileSystem.DeleteFile(CheckCurrentFile & ".fstcrc")
                End If
                If FileExists(CheckCurrentFile & ".fstndx") Then
                    My.Computer.FileSystem.DeleteFile(CheckCurrentFile & ".fstndx")
                End If
            End If
        End If

        CurrentLibrary = ""
        BuildLibraryList()
    End Sub

    ''' <summary>
    ''' The integer is assigned to View directly and matched against the numeric values of the View
    ''' enumeration: LargeIcon 0, Details 1, SmallIcon 2, List 3, Tile 4. The drop-down button then
    ''' copies the image and text of the matching menu item so it shows the active view.
    ''' </summary>
    Private Sub SetLibraryView(ByVal newView As Integer)
        lvLibraries.View = newView
        Select Case newView
            Case 0
                ToolStripDropDownButton1.Image = ToolStripMenuItem1.Image
                ToolStripDropDownButton1.Text = ToolStripMenuItem1.Text
            Case 2
                ToolStripDropDownButton1.Image = ToolStripMenuItem2.Image
                ToolStripDropDownButton1.Text = ToolStripMenuItem2.Text
            Case 3
                ToolStripDropDownButton1.Image = ToolStripMenuItem3.Image
                ToolStripDropDownButton1.Text = ToolStripMenuItem3.Text
            Case 1
                ToolStripDropDownButton1.Image = ToolStripMenuItem4.Image
                ToolStripDropDownButton1.Text = ToolStripMenuItem4.Text
            Case 4
                ToolStripDropDownButton1.Image = ToolStripMenuItem5.Image
                ToolStripDropDownButton1.Text = ToolStripMenuItem5.Text
        End Select
    End Sub

    ''' <summary>
    ''' Same mapping as SetLibraryView, applied to the books list and its drop-down.
    ''' </summary>
    Private Sub SetBooksView(ByVal newView As Integer)
        lvBooks.View = newView
        Select Case newView
            Case 0
                ToolStripDropDownButton2.Image = ToolStripMenuItem6.Image
                ToolStripDropDownButton2.Text = ToolStripMenuItem6.Text
            Case 2
                ToolStripDropDownButton2.Image = ToolStripMenuItem7.Image
                ToolStripDropDownButton2.Text = ToolStripMenuItem7.Text
            Case 3
                ToolStripDropDownButton2.Image = ToolStripMenuItem8.Image
                ToolStripDropDownButton2.Text = ToolStripMenuItem8.Text
            Case 1
                ToolStripDropDownButton2.Image = ToolStripMenuItem9.Image
                ToolStripDropDownButton2.Text = ToolStripMenuItem9.Text
            Case 4
                ToolStripDropDownButton2.Image = ToolStripMenuItem10.Image
                ToolStripDropDownButton2.Text = ToolStripMenuItem10.Text
        End Select
    End Sub

    ''' <summary>
    ''' Same mapping as SetLibraryView, applied to the available list and its drop-down.
    ''' </summary>
    Private Sub SetAvailableView(ByVal newView As Integer)
        lvAvailable.View = newView
        Select Case newView
            Case 0
                ToolStripDropDownButton3.Image = ToolStripMenuItem11.Image
                ToolStripDropDownButton3.Text = ToolStripMenuItem11.Text
            Case 2
                ToolStripDropDownButton3.Image = ToolStripMenuItem12.Image
                ToolStripDropDownButton3.Text = ToolStripMenuItem12.Text
            Case 3
                ToolStripDropDownButton3.Image = ToolStripMenuItem13.Image
                ToolStripDropDownButton3.Text = ToolStripMenuItem13.Text
            Case 1
                ToolStripDropDownButton3.Image = ToolStripMenuItem14.Image
                ToolStripDropDownButton3.Text = ToolStripMenuItem14.Text
            Case 4
                ToolStripDropDownButton3.Image = ToolStripMenuItem15.Image
                ToolStripDropDownButton3.Text = ToolStripMenuItem15.Text
        End Select
    End Sub


    ''' <summary>
    ''' With several items selected, everything goes to AddBooksToLibrary, which skips folders. With
    ''' one item: a back link pops the matching stack into the current folder, a folder pushes the
    ''' current folder and enters it, and a book is added. For example, entering "Books\Extra" from
    ''' "Books" pushes "Books"; its back link then restores "Books" and empties the stack.
    ''' </summary>
    Private Sub AddAvailableBooksOrChangeFolder()
        Dim ListItem As ListViewItem
        Dim CurrentBook As BookInfo

        If lvAvailable.SelectedItems.Count > 1 Then
            AddBooksToLibrary()
        Else
            For Each ListItem In lvAvailable.SelectedItems
                CurrentBook = ListItem.Tag
                If CurrentBook.IsFolder Then
                    If CurrentBook.IsReturnFolder Then
                        If CurrentBook.IsSystemFile Then
                            ' Pop: read the top (last) item, then remove it by its 1-based index.
                            CurrentSysBooksFolder = PreviousSysBooksFolders.Item(PreviousSysBooksFolders.Count)
                            PreviousSysBooksFolders.Remove(PreviousSysBooksFolders.Count)
                        Else
                            CurrentUserBooksFolder = PreviousUserBooksFolders.Item(PreviousUserBooksFolders.Count)
                            PreviousUserBooksFolders.Remove(PreviousUserBooksFolders.Count)
                        End If
                    Else
                        If CurrentBook.IsSystemFile Then
                            PreviousSysBooksFolders.Add(CurrentSysBooksFolder)
                            CurrentSysBooksFolder = CurrentBook.NameFullPath
                        Else
                            PreviousUserBooksFolders.Add(CurrentUserBooksFolder)
                            CurrentUserBooksFolder = CurrentBook.NameFullPath
                        End If
                    End If
                    BuildAvailableBooksList()
                Else
                    AddBooksToLibrary()
                End If

            Next
        End If
    End Sub

    ''' <summary>
    ''' Reads a book's header, every line before the first one starting with "[", and fills
    ''' Description, Program, WorldBook, Taboo, Requires, LoadAfter and IsIncomplete; a file that
    ''' does not exist is only marked missing. Keys match case-insensitively, and values are the
    ''' trimmed text after the first "=".
    ''' </summary>
    Private Sub GetBookFlags(ByVal curbook As BookInfo)

        Dim currentbookheader As String = ""
        Dim nextline As String = ""
        Dim pos As Integer
        Dim f As FileReader

        ' lineEnds records why the current logical line continues: a trailing underscore or a
        ' trailing comma.
        Const lineContinues As Integer = 1
        Const commaContinues As Integer = 2
        Const lineEndsOK As Integer = 0

        Dim lineEnds As Integer = lineEndsOK
        f = New FileReader()
        If FileExists(curbook.NameFullPath) Then
            f.FileOpen(curbook.NameFullPath, 0, True)
' Blank lines jump back here to read the next one; the Do Until test still ends the scan at end of
' file.
TestLineAgain:
            Do Until f.FileEOF()

                'Read the next line
                currentbookheader = f.FileNextLine()
                currentbookheader = RemoveNonSpaceWhites(currentbookheader) ' replace tabs and carriage returns with spaces
                currentbookheader = currentbookheader.Trim
                ' A line starting with "*" is a comment and becomes blank.
                If currentbookheader.StartsWith("*") Then currentbookheader = ""
                'Exit the string at the comment point (//)
                pos = InStr(currentbookheader, "//")
                ' "//" at the start blanks the line, and " //" after text cuts it there; "//"
                ' without a space before it is kept, so "a//b" survives while "Taboo=x // note"
                ' becomes "Taboo=x " and its value is trimmed later.
                If pos > 0 Then
                    If pos = 1 Then
                        currentbookheader = ""
                    ElseIf pos > 1 Then
                        If Mid$(currentbookheader, pos - 1, 1) = " " Then currentbookheader = Strings.Left(currentbookheader, pos - 1)
                    End If
                End If
                lineEnds = lineEndsOK

                ' A trailing "_" is removed and the next line appended directly, while a trailing
                ' "," gets a space first; "Taboo=a.gdf," followed by "b.gdf" becomes "Taboo=a.gdf,
                ' b.gdf".
                If currentbookheader.EndsWith("_") Then
                    currentbookheader = RemoveFromEnd(currentbookheader, "_", True)
                    lineEnds = lineContinues
                End If

                'Add a space after a line ending with a comma
                If currentbookheader.EndsWith(",") Then
                    currentbookheader &= " "
                    lineEnds = commaContinues
                End If


                ' Keeps joining while the joined text still ends in "_" or ","; continuation lines
                ' are not checked for "*" or "//" comments.
                While lineEnds > lineEndsOK

                    'Read the next line
                    nextline = f.FileNextLine()
                    nextline = RemoveNonSpaceWhites(nextline) ' replace tabs and carriage returns with spaces
                    nextline = nextline.Trim

                    'Concatenate it to the current line
                    currentbookheader &= nextline
                    lineEnds = lineEndsOK
                    If currentbookheader.EndsWith("_") Then
                        currentbookheader = RemoveFromEnd(currentbookheader, "_", True)
                        lineEnds = lineContinues
                    End If


                    'Add a space after a line ending with a comma
                    If currentbookheader.EndsWith(",") Then
                        currentbookheader &= " "
                        lineEnds = commaContinues
                    End If

                End While

                If currentbookheader = "" Then
                    GoTo TestLineAgain
                End If

                'Exit the loop if end of header information
                If currentbookheader.StartsWith("[") Then
                    ' The first section marker ends the header; nothing after it is read.
                    Exit Do
                End If


                If currentbookheader.ToLower.StartsWith("encoding=") Then
                End If

                If currentbookheader.ToLower.StartsWith("version=") Then
                End If
                ' A value of "no" in any case counts as absent and leaves the property empty, e.g.
                ' "Description=No".
                If currentbookheader.ToLower.StartsWith("description=") Then
                    pos = InStr(currentbookheader, "=")
                    If pos > 0 Then
                        If Mid$(currentbookheader.ToLower, pos + 1) = "no" Then
                        Else
                            curbook.Description = Mid$(currentbookheader, pos + 1).Trim
                        End If
                    End If
                End If

                If currentbookheader.ToLower.StartsWith("program=") Then
                    pos = InStr(currentbookheader, "=")
                    If pos > 0 Then
                        If Mid$(currentbookheader.ToLower, pos + 1) = "no" Then
                        Else
                            curbook.Program = Mid$(currentbookheader, pos + 1).Trim
                        End If
                    End If
                End If

                ' Only a value of exactly "yes" in any case right after "=" sets the flag;
                ' "incomplete= yes" with a space does not.
                If currentbookheader.ToLower.StartsWith("incomplete=") Then
                    pos = InStr(currentbookheader, "=")
                    If pos > 0 Then
                        If Mid$(currentbookheader.ToLower, pos + 1) = "yes" Then
                            curbook.IsIncomplete = True
                        End If
                    End If
                End If

                If currentbookheader.ToLower.StartsWith("worldbook=") Then
                    pos = InStr(currentbookheader, "=")
                    If pos > 0 Then
                        If Mid$(currentbookheader.ToLower, pos + 1) = "no" Then
                        Else
                            curbook.WorldBook = Mid$(currentbookheader, pos + 1).Trim
                        End If
                    End If
                End If

                ' Taboo, Requires and LoadAfter keep their raw comma lists, quotes and braces
                ' included, for VerifyBookOrder to split and clean; a later line with the same key
                ' replaces an earlier value.
                If currentbookheader.ToLower.StartsWith("taboo=") Then
                    pos = InStr(currentbookheader, "=")
                    If pos > 0 Then
                        curbook.Taboo = Mid$(currentbookheader, pos + 1).Trim
                    End If
                End If

                If currentbookheader.ToLower.StartsWith("requires=") Then
                    pos = InStr(currentbookheader, "=")
                    If pos > 0 Then
                        curbook.Requires = Mid$(currentbookheader, pos + 1).Trim
                    End If
                End If

                If currentbookheader.ToLower.StartsWith("loadafter=") Then
                    pos = InStr(currentbookheader, "=")
                    If pos > 0 Then
                        curbook.LoadAfter = Mid$(currentbookheader, pos + 1).Trim
                    End If
                End If
            Loop
            f.FileClose()
        Else
            curbook.IsMissing = True
        End If
    End Sub

    ''' <summary>
    ''' Checks the current load order and posts one summary warning per problem type, each with a
    ''' detail text for double-click, plus one entry per missing book. A first pass over
    ''' CurrentBooks fills per-book arrays by 1-based position, a second pass resolves "all"
    ''' load-after requests, and the report passes turn the arrays into text.
    ''' </summary>
    Private Sub VerifyBookOrder()
        ' The warnings list is cleared first, so libraries of zero or one book show no warnings
        ' left over from the previous book set.
        Errors.Clear()
        If CurrentBooks.Count <= 1 Then Exit Sub 'nothing to check

        Dim FlagChecks As Integer = 0
        Dim index2 As Integer
        Dim index3 As Integer
        Dim tmpBook As BookInfo
        Dim compBook As BookInfo
        Dim TabooCount As Integer = 0
        Dim RequiresCount As Integer = 0
        Dim LoadAfterCount As Integer = 0
        Dim WorldBookCount As Integer = 0
        Dim IncompleteCount As Integer = 0
        Dim JustFound As Boolean

        'For verifying incompatible sources:
        Dim Incomplete(CurrentBooks.Count) As Integer
        ' Arrays are sized Count + 1 so they can be indexed by the books' 1-based positions.
        ' Incomplete and FoundAfter hold -1 for flagged books; the string arrays collect
        ' vbCr-separated names.
        Dim TabooFiles(CurrentBooks.Count) As String
        Dim Checks() As String
        Dim i As Integer
        Dim j As Integer
        Dim Requires(CurrentBooks.Count) As String
        Dim LoadAfter(CurrentBooks.Count) As String
        Dim FoundAfter(CurrentBooks.Count) As Integer
        Dim ShowAfter(CurrentBooks.Count) As String
        Dim worldbook(CurrentBooks.Count) As String

        'move tests here: three seperate sets: 1) Taboo 2) Requires 3) Loadafter

        'First look for items that are Taboo to other items.
        '1. Taboo flags
        '2. requires
        '3. loadbefore

        '1st pass: load taboo, loadafter, requires and worldbook information into arrays, and note which trait names were found in this set, plus incomplete traits
        For i = 1 To CurrentBooks.Count
            compBook = CType(CurrentBooks.Item(i), BookInfo)
            ' FlagChecks counts missing books only to decide whether to report them below.
            If compBook.IsMissing Then FlagChecks += 1
            If compBook.IsIncomplete Then
                Incomplete(i) = -1
                IncompleteCount += 1
            End If
            ' The first world book sets the count to 1, and each later one adds 1 if any earlier
            ' world book names a different setting; "x", "x", "y" gives 2, and only a count above
            ' 1 is reported.
            If compBook.WorldBook <> "" Then
                worldbook(i) = compBook.WorldBook
                If WorldBookCount = 0 Then
                    WorldBookCount += 1
                Else
                    For j = i To 1 Step -1
                        If worldbook(j) <> "" Then
                            If worldbook(j) <> worldbook(i) Then
                                WorldBookCount += 1
                                Exit For
                            End If
                        End If
                    Next
                End If
            End If
            ' Each Taboo name matching, case-insensitively, any book in the library, itself
            ' included, is recorded against this book; a taboo name not in the library has no
            ' effect.
            If compBook.Taboo <> "" Then
                ReDim Checks(0)
                Checks = ParseArray(compBook.Taboo, ",", ParserMatch.CommaOutsideQuotes)
                For index2 = 1 To UBound(Checks)
                    RemoveQuotes(Checks(index2))
                    RemoveBraces(Checks(index2))
                    For index3 = 1 To CurrentBooks.Count
                        If Checks(index2).ToLower = CType(CurrentBooks.Item(index3), BookInfo).Name.ToLower Then
                            TabooFiles(i) &= Checks(index2) & vbCr
                            TabooCount += 1
                        End If
                    Next
                Next
            End If
            ' A required name must appear at or before this book's place; if it is absent or
            ' later, it is recorded. For example, C at place 2 requiring A, with A at place 3,
            ' gets a warning.
            If compBook.Requires <> "" Then
                ReDim Checks(0)
                Checks = ParseArray(compBook.Requires, ",", ParserMatch.CommaOutsideQuotes)
                For index2 = 1 To UBound(Checks)
                    RemoveQuotes(Checks(index2))
                    RemoveBraces(Checks(index2))
                    JustFound = False
                    For index3 = 1 To i
                        If Checks(index2).ToLower = CType(CurrentBooks.Item(index3), BookInfo).Name.ToLower Then
                            JustFound = True
                            Exit For
                        End If
                    Next
                    If Not JustFound Then
                        RequiresCount += 1
                        Requires(i) &= Checks(index2) & vbCr
                    End If
                Next
            End If
            ' A load-after name found at or after this book's place is recorded, since that book
            ' should be loaded earlier; the special name "all" also marks the book for the second
            ' pass.
            If compBook.LoadAfter <> "" Then
                ReDim Checks(0)
                Checks = ParseArray(compBook.LoadAfter, ",", ParserMatch.CommaOutsideQuotes)
                For index2 = 1 To UBound(Checks)
                    RemoveQuotes(Checks(index2))
                    RemoveBraces(Checks(index2))

                    If Checks(index2).ToLower = "all" Then
                        FoundAfter(i) = -1
                    End If

                    JustFound = False
                    For index3 = i To CurrentBooks.Count
                        If Checks(index2).ToLower = CType(CurrentBooks.Item(index3), BookInfo).Name.ToLower Then
                            JustFound = True
                            Exit For
                        End If
                    Next
                    If JustFound Then
                        LoadAfterCount += 1
                        LoadAfter(i) &= Checks(index2) & vbCr
                    End If
                Next
            End If

            'make sure that a file is not in the load order after the 'all' files: get the index of the first 'all' file, then look for example books after that index
        Next i

        ' A book asking to load after "all" is reported when any later book did not make the same
        ' request; X(all), Y, Z warns for X, while Y, Z, X(all) does not.
        For i = 1 To CurrentBooks.Count
            If FoundAfter(i) = -1 Then
                'look at all books after this one
                For index2 = i To CurrentBooks.Count
                    If FoundAfter(index2) = 0 Then
                        ShowAfter(i) = CType(CurrentBooks.Item(i), BookInfo).Name
                        LoadAfterCount += 1
                        Exit For
                    End If
                Next index2
            End If
        Next i

        'report items that were not found and missing
        If FlagChecks <> 0 Then
            ' Each missing book gets its own "Missing:" entry, unlike the single summary warnings
            ' below.
            For i = 1 To CurrentBooks.Count
                tmpBook = CType(CurrentBooks.Item(i), BookInfo)
                If tmpBook.IsMissing Then
                    Errors.AddError("Missing: " & tmpBook.Name & " is missing.", lvBooks)
                End If
            Next
        End If

        'report Taboo items in the Current Book
        If TabooCount <> 0 Then
            ' The detail text pairs each book with each taboo partner, e.g. "A <-> B"; a mutually
            ' taboo pair appears twice, once from each side.
            TabooMessage = ""
            TabooMessage &= "TABOO" & vbNewLine & "------------------------------" & vbNewLine
            TabooMessage &= "Some of the files you are loading are marked as Taboo to some of the other files you are loading. This means that they have been found incompatible with each other. These files are:" & vbNewLine & vbNewLine
            For index2 = 1 To CurrentBooks.Count
                If TabooFiles(index2) <> "" Then
                    ReDim Checks(0)
                    ' The vbCr-joined names are split back into entries, and blank parts are
                    ' skipped.
                    Checks = ParseArray(TabooFiles(index2), vbCr, ParserMatch.CommaOutsideQuotes)
                    For index3 = 1 To UBound(Checks)
                        If Trim(Checks(index3)) <> "" Then
                            TabooMessage &= CType(CurrentBooks.Item(index2), BookInfo).Name & " <-> " & Checks(index3) & vbNewLine
                        End If
                    Next
                End If
            Next index2
            Errors.AddError("Taboo: Some of the files you are loading are marked as Taboo to some of the other files you are loading. Double-click here for more information.", lvBooks)
        End If

        'report Requires items in the current book
        If RequiresCount <> 0 Then
            ' Lists one "book -> requires -> name" line for each unmet requirement.
            RequiresMessage = ""
            RequiresMessage &= "REQUIRES" & vbNewLine & "------------------------------" & vbNewLine
            RequiresMessage &= "Some of the files you are loading require other files to be loaded BEFORE them in the load order. These files are:" & vbNewLine & vbNewLine
            For index2 = 1 To CurrentBooks.Count
                If Requires(index2) <> "" Then
                    ReDim Checks(0)
                    Checks = ParseArray(Requires(index2), vbCr, ParserMatch.CommaOutsideQuotes)
                    For index3 = 1 To UBound(Checks)
                        If Checks(index3).ToLower <> "" Then
                            RequiresMessage &= CType(CurrentBooks.Item(index2), BookInfo).Name & " -> requires -> " & Checks(index3) & vbNewLine
                        End If
                    Next
                End If
            Next index2
            Errors.AddError("Requires: Some of the files you are loading require other files to be loaded BEFORE them in the load order. Double-click here for more information.", lvBooks)
        End If

        'report LoadAfter items in the current book
        If LoadAfterCount <> 0 Then
            ' Lists both named load-after problems and books that asked to follow all others but
            ' have regular books after them.
            LoadAfterMessage = ""
            LoadAfterMessage &= "LOADAFTER" & vbNewLine & "------------------------------" & vbNewLine
            LoadAfterMessage &= "Some of the files you are loading request that they be loaded AFTER some other files in the load order. These files are:" & vbNewLine & vbNewLine
            For index2 = 1 To CurrentBooks.Count
                If LoadAfter(index2) <> "" Then
                    ReDim Checks(0)
                    Checks = ParseArray(LoadAfter(index2), vbCr, ParserMatch.CommaOutsideQuotes)
                    For index3 = 1 To UBound(Checks)
                        If Trim(Checks(index3)) <> "" Then
                            LoadAfterMessage &= CType(CurrentBooks.Item(index2), BookInfo).Name & " -> after -> " & Checks(index3) & vbNewLine
                        End If
                    Next
                End If

                If ShowAfter(index2) <> "" Then
                    LoadAfterMessage &= CType(CurrentBooks.Item(index2), BookInfo).Name & " -> after -> ALL regular data files" & vbNewLine
                End If
            Next index2
            Errors.AddError("LoadAfter: Some of the files you are loading request that they be loaded AFTER some other files in the load order. Double-click here for more information.", lvBooks)
        End If

        ' Reported only when more than one distinct setting was counted; every world book is
        ' listed with its setting.
        If WorldBookCount > 1 Then
            WorldBookMessage = ""
            WorldBookMessage &= "WORLD BOOKS" & vbNewLine & "------------------------------" & vbNewLine
            WorldBookMessage &= "The following files are marked as World Books. In a World Book, some traits may be different from and/or incompatiable with the versions of those traits found in the Basic Set or other source books, and loading files from multiple world book settings together can result in unexpected behavoir of some traits. You should remove from your data set files that do not share the same setting tag." & vbNewLine & vbNewLine
            For index3 = 1 To CurrentBooks.Count
                If worldbook(index3) <> "" Then
                    WorldBookMessage &= CType(CurrentBooks.Item(index3), BookInfo).Name & " [Setting: " & worldbook(index3) & "]" & vbNewLine
                End If
            Next index3
            Errors.AddError("WorldBook: Some of the files you are loading are marked as World Books for different settings, and are likely incompatible as a result. Double-click here for more information.", lvBooks)
        End If

        ' Incomplete books are reported only alongside a taboo, requires or world-book problem; on
        ' their own they raise no warning and the detail text stays empty.
        If IncompleteCount <> 0 Then
            IncompleteMessage = ""
            If TabooCount = 0 And RequiresCount = 0 And WorldBookCount <= 1 Then
            Else
                IncompleteMessage &= "INCOMPLETE" & vbNewLine & "------------------------------" & vbNewLine
                IncompleteMessage &= "The following files are marked as Incomplete. An 'Incomplete' file does not contain all the data from the related source material, and you may find the trait you are looking for is missing or incomplete." & vbNewLine & vbNewLine
                For index3 = 1 To CurrentBooks.Count
                    If Incomplete(index3) <> 0 Then
                        IncompleteMessage &= CType(CurrentBooks.Item(index3), BookInfo).Name & vbNewLine
                    End If
                Next index3
                Errors.AddError("Incomplete: Some of the files you are loading are marked as Incomplete. This is informational, rather than a real error. Double-click here for more information.", lvBooks)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds an RTF document for the info panel with one block per selected book: name, full path,
    ''' short path and description, ending with a separator line. Font sizes are \fs values, in
    ''' half-points, scaled from ViewInfoDefaultFontSize and truncated by Int; a default of 10 would
    ''' give 11, 13 and 11.
    ''' </summary>
    Public Sub ShowBooksInfo(ByVal TheBooks As System.Windows.Forms.ListView.SelectedListViewItemCollection)
        Dim ListItem As ListViewItem
        Dim CurrentBook As BookInfo
        Dim finfo As New System.Text.StringBuilder(256)
        Dim LongLine As String = ""

        finfo.Append(ViewInfoRTFHeader)

        For Each ListItem In TheBooks
            CurrentBook = ListItem.Tag
            finfo.Append("\par\fs" & Int(ViewInfoDefaultFontSize() * 1.1) & " ")
            finfo.Append("{\b\f1\fs" & Int(ViewInfoDefaultFontSize() * 1.3) & "\cf2 " & CurrentBook.Name & "}")
            finfo.Append("\par ")
            finfo.Append("{\f1\fs" & Int(ViewInfoDefaultFontSize() * 1.15) & " " & "Book" & "}")

            LongLine = CurrentBook.NameFullPath
            ' Backslashes are doubled because RTF reads a single backslash as the start of a
            ' control word.
            ReplaceAll(LongLine, "\", "\\")
            finfo.Append("\par ")
            finfo.Append("\par ")
            finfo.Append("{\f1\b " & "Full Path: " & "}" & LongLine)

            LongLine = CurrentBook.NameShortPath
            ReplaceAll(LongLine, "\", "\\")
            finfo.Append("\par ")
            finfo.Append("{\f1\b " & "Short Path: " & "}" & LongLine)

            finfo.Append("\par ")
            finfo.Append("\par ")
            finfo.Append("{\f1\b " & "Description: " & "}" & CurrentBook.Description)

            finfo.Append("\par ")
            ' A run of underlined spaces draws the separator between books.
            finfo.Append("{\ul                                                             }")
            finfo.Append("\par ")
        Next

        finfo.Append("}")
        frmMain.PrintRTFToInfoPanel(finfo.ToString)
    End Sub

    ''' <summary>
    ''' Prompts until the name is valid and unused, or stops when the prompt returns empty, as it
    ''' does on Cancel; ".gds" is added when missing. A name that FilterIllegalCharacters would
    ''' change is refused. The file is then renamed in place, ChangeLibraryName on frmMain.Sys
    ''' receives the old and new full paths, and the new path is recorded as changed.
    ''' </summary>
    Private Sub RenameLibrary()
        Dim NewLibName As String = ""
        Dim GoodLibName As Boolean
        Dim CleanString As String = ""

        'Replace any offending characters with '_' and return as a Clean String
        GoodLibName = False
        While Not GoodLibName
            NewLibName = InputBox("Please enter the new name for the library:", "Rename Library")
            If NewLibName = "" Then Exit Sub
            If Not NewLibName.ToLower.EndsWith(".gds") Then NewLibName &= ".gds"

            CleanString = NewLibName
            FilterIllegalCharacters(CleanString)
            If NewLibName <> CleanString Then
                MsgBox("'" & NewLibName & "' is not a valid library name. Please avoid these characters: *?/\:|<>';"". The Library name was NOT changed.")
                GoodLibName = False
            ElseIf FileExists(CurrentLibraryFolder & NewLibName) Then
                MsgBox("'" & NewLibName & "' is already in use. Please use a different name.")
            Else
                GoodLibName = True
            End If
        End While

        ' RenameFile takes only the new name, so the file stays in CurrentLibraryFolder.
        My.Computer.FileSystem.RenameFile(CurrentLibraryFolder & CurrentLibrary, NewLibName)
        frmMain.Sys.ChangeLibraryName(CurrentLibraryFolder & CurrentLibrary, CurrentLibraryFolder & NewLibName)

        CurrentLibrary = NewLibName
        CurrentLibraryChanged()

        BuildLibraryList()
    End Sub

    ''' <summary>
    ''' Records the current library's full path once, keyed by itself; callers set CurrentLibrary
    ''' first, so a rename or duplicate records the new path.
    ''' </summary>
    Private Sub CurrentLibraryChanged()
        If Not ChangedLibraries.Contains(CurrentLibraryFolder & CurrentLibrary) Then
            ChangedLibraries.Add(CurrentLibraryFolder & CurrentLibrary, CurrentLibraryFolder & CurrentLibrary)
        End If
    End Sub

    ''' <summary>
    ''' The button state and the panel's collapsed state follow ShowingAvailable; the list is built
    ''' only when shown, so a hidden pane keeps whatever was last built until it is reopened.
    ''' </summary>
    Private Sub AdjustAvailableState()
        If ShowingAvailable Then
            toolbuttonModify.Checked = True
            splitBooks.Panel2Collapsed = False
        Else
            toolbuttonModify.Checked = False
            splitBooks.Panel2Collapsed = True
        End If

        If ShowingAvailable Then
            BuildAvailableBooksList()
        End If
    End Sub

    ''' <summary>
    ''' Saves the in-memory book list under the first free numbered variant of the current name and
    ''' selects it. With the name split into "Mine" and ".gds", it tries "Mine1.gds", then
    ''' "Mine2.gds", and so on. Because CurrentBooks is what gets written, books dropped as
    ''' duplicates on load are absent from the copy.
    ''' </summary>
    Private Sub DuplicateLibrary()
        Dim LibName As String = ""
        Dim libExt As String = ""
        Dim NewName As Integer = 1
        Dim NewLibrary As String

        SepFileNameAndExtension(CurrentLibrary, LibName, libExt)
        Do
            NewLibrary = LibName & NewName.ToString & libExt
            If Not FileExists(CurrentLibraryFolder & NewLibrary) Then Exit Do
            NewName += 1
        Loop

        ' Switching CurrentLibrary before WriteLibraryFile is what makes the write create the copy
        ' rather than overwrite the original.
        CurrentLibrary = NewLibrary
        WriteLibraryFile()
        CurrentLibraryChanged()

        BuildLibraryList()
        lvLibraries.Focus()
    End Sub

    ''' <summary>
    ''' Lets the user pick a new base folder for user books, adding a trailing backslash to the
    ''' choice. The old folder is pushed so the pane offers a link back to it; cancelling changes
    ''' nothing.
    ''' </summary>
    Private Sub ChangeUserBooksFolder()

        Dim brwsr As New System.Windows.Forms.FolderBrowserDialog

        brwsr.SelectedPath = CurrentUserBooksFolder
        brwsr.RootFolder = Environment.SpecialFolder.Desktop
        brwsr.Description = "Select the new base folder for your books:"
        Dim sPath As String

        If brwsr.ShowDialog(frmMain) = Windows.Forms.DialogResult.OK Then
            ' Resets this form's own DialogResult to None, the value that does not close a modal
            ' form.
            DialogResult = Windows.Forms.DialogResult.None
            sPath = brwsr.SelectedPath
            If Not sPath.EndsWith("\") Then sPath &= "\"
        Else
            DialogResult = Windows.Forms.DialogResult.None
            sPath = ""
        End If

        brwsr.Dispose()
        If sPath = "" Then
            Exit Sub
        End If

        PreviousUserBooksFolders.Add(CurrentUserBooksFolder)
        CurrentUserBooksFolder = sPath
        BuildAvailableBooksList()
    End Sub
End Class
