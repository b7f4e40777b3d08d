Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Linq
Imports System.Math
Imports System.Xml.Serialization
Imports System.Collections.ObjectModel
Imports System.Uri

Partial Public Class GCALibrary

#Region "Publicly Visible Procedures"

    Public Sub LoadLibrary(ByVal LibraryWithPath As String)

        Dim ThisLibraryBookFileX As BookFile
        Dim MissingFiles() As String
        Dim i As Integer
        Dim FastLoadOK As Boolean
        Dim MyStopWatch As Stopwatch
        Dim MyThisBookLastUpdated() As String
        Dim MyMissingFiles As String
        Dim NewFilePath As String
        Dim ProposedNewName As String
        Dim MyNewName As String
        Dim MyNewPath As String
        Dim MyCheckDir As System.IO.DirectoryInfo
        Dim MySubDirs() As System.IO.DirectoryInfo
        Dim FileNeeded As FileNeededOptions
        Dim MySubDir As System.IO.DirectoryInfo
        Dim MyDataPath As String


        ' Both warning switches are turned off for the whole load and are not restored in this
        ' routine.
        EngineConfig.BookFileSetVerbose = False
        EngineConfig.Verbose_BookFileSetModifierGroupReplacementWarnings = False
        LibraryWithPath = ReturnFileNameWithFullyQualifiedPath(DFTypes.fDataSet, UserOrSysTypes.tUserOnly, LibraryWithPath)

        ReturnFileNameAndPath(LibraryWithPath, MyLibraryFile, MyLibraryPath)
        ' This repeats until the library file exists and has a name. The LibraryFileNotFound
        ' handler either supplies another name or cancels. Cancelling leaves MyErrorState at 1 and
        ' loads nothing.
        Do Until (FileExists(LibraryWithPath) AndAlso Not (MyLibraryFile = ""))
            WorkPrintAndNotify("Library doesn't exist: " + MyLibraryFile + " (" + MyLibraryPath + ")", Priority.Red)
            FileNeeded = New FileNeededOptions
            FileNeeded.FileName = LibraryWithPath
            RaiseEvent LibraryFileNotFound(Me, FileNeeded)
            If FileNeeded.Canceled Then
                Notify("Loading library canceled", Priority.Red)
                MyErrorState = 1
                Exit Sub
            Else
                LibraryWithPath = FileNeeded.FileName
                ReturnFileNameAndPath(LibraryWithPath, MyLibraryFile, MyLibraryPath)
            End If
        Loop

        WorkPrintAndNotify("Verifying library: " + MyLibraryFile + " (" + MyLibraryPath + ")", Priority.Green)

        ' The name is set before any book is loaded and set again just before loading starts.
        Me.Name = LibraryWithPath

        ' Returns the library file names to the appropriate variable
        '       also sets the "LoadState" variable for each file in the library
        '       to "NotLoaded" (which defaults to zero, so we don't need to worry about that)
        Dim MyDataFilesThisLib() As String = New String(0) {}
        ' ReturnLibraryFiles gives a 1-based Collection; index 0 of the array stays unused.
        Dim LibraryFiles As Collection = ReturnLibraryFiles(LibraryWithPath)
        ReDim MyDataFilesThisLib(LibraryFiles.Count)
        For i = 1 To LibraryFiles.Count : MyDataFilesThisLib(i) = CStr(LibraryFiles(i)) : Next
        ' These three arrays share one size so that index i names the same book in each.
        ' MissingFiles(i) stays empty unless book i is skipped below.
        ReDim MissingFiles(UBound(MyDataFilesThisLib))
        ReDim MyDataFiles(UBound(MyDataFilesThisLib))
        ReDim MyDataPaths(UBound(MyDataFilesThisLib))

        ' Index 0 of every per-book array is never used; books run from 1 to UBound. An empty
        ' library gives an upper bound of 0, so no loop body runs.
        For i = 1 To UBound(MyDataFilesThisLib)

            '''''
            ''  OK, first let's check to see if the library specifies an 
            ''  absolute pathname for this book. If it does, then we'll check
            ''  that one out first

            ProposedNewName = ReturnFileNameWithFullyQualifiedPath(DFTypes.fDatafile, UserOrSysTypes.tSysOnly, MyDataFilesThisLib(i))
            If Not FileExists(ProposedNewName) Then

                '''''
                ' Uh-oh, not found. Start looking for alternative filenames in case this one has changed.

                ' Let's look for (and use, if found) an aliase from the default book folder first
                NewFilePath = GetAliasFilename(MyDataFilesThisLib(i))
                If NewFilePath = "" Then

                    ' Didn't find it in the default folder; aliases installed in the user subfolder will now supercede those in the default folder
                    ProposedNewName = ReturnFileNameWithFullyQualifiedPath(DFTypes.fDatafile, UserOrSysTypes.tUserOnly, MyDataFilesThisLib(i))
                    NewFilePath = GetAliasFilename(MyDataFilesThisLib(i))
                End If

                If NewFilePath <> "" Then
                    ' The alias value "deleted" (any case) marks a book that was withdrawn. The
                    ' "<deleted>" marker skips the folder searches and is cleared further down.
                    If NewFilePath.ToLower = "deleted" Then
                        Notify("This book is no longer used by GCA, and is no longer available:", Priority.Red)
                        Notify(Indent(1) + MyDataFilesThisLib(i), Priority.Blue)
                        Notify("This usually means that information from this book is now included in another book.", Priority.Red)
                        ProposedNewName = "<deleted>"
                    Else
                        ' Found it! Let's notify the user...
                        Notify("Book has been moved from:", Priority.Red)
                        Notify(Indent(1) + MyDataFilesThisLib(i), Priority.Blue)
                        Notify("And is now found here:", Priority.Red)
                        Notify(Indent(1) + NewFilePath, Priority.Blue)
                        ProposedNewName = ReturnFileNameWithFullyQualifiedPath(DFTypes.fDatafile, UserOrSysTypes.tSysOnly, NewFilePath)
                    End If
                End If
            End If

            MyNewName = ""
            MyNewPath = ""
            ' Only the bare file name is kept here. It is looked up again in the book folders if
            ' the full path is missing.
            ReturnFileNameAndPath(ProposedNewName, MyNewName, MyNewPath)
            If ProposedNewName <> "" AndAlso ProposedNewName <> "<deleted>" Then

                ' Now let's check to see if the book has been MOVED to a different folder but including the old filename

                If Not FileExists(ProposedNewName) Then

                    ' Let's look for it in the default target folder first
                    NewFilePath = EngineConfig.SystemBookBin & MyNewName
                    If FileExists(NewFilePath) Then

                        ' Found it in the main directory! Go ahead and load this one!
                        Notify("Book was not found at:", Priority.Red)
                        Notify(Indent(1) + MyDataFilesThisLib(i), Priority.Blue)
                        Notify("But was found here:", Priority.Red)
                        Notify(Indent(1) + NewFilePath, Priority.Blue)
                        ProposedNewName = NewFilePath
                    Else
                        ' Didn't find it; now let's look in the subdirs

                        '''''
                        '''  Next, we find out what's in the folder (and subfolders) that we just
                        '''  checked for any libraries 

                        MyDataPath = EngineConfig.SystemBookBin
                        MyCheckDir = New DirectoryInfo(MyDataPath)
                        MySubDirs = MyCheckDir.GetDirectories("*", SearchOption.AllDirectories)

                        '''''
                        ''
                        '''  Now we go through them, one-by-one, and for any of them that is an actual data FOLDER
                        ''   (as opposed to a noise folder), we go in and check to find any library files in that folder
                        Try
                            ' The loop does not stop at a match, so the last matching subfolder in
                            ' enumeration order wins.
                            For Each MySubDir In MySubDirs
                                NewFilePath = MySubDir.FullName
                                ' The separator is added before the name is appended, so "Books"
                                ' plus "X.gdf" becomes "Books\X.gdf".
                                If Not NewFilePath.EndsWith("\") Then NewFilePath += "\"
                                NewFilePath += MyNewName
                                If FileExists(NewFilePath) Then
                                    ' Found it IN A SUBDIRECTORY! Go ahead and load this one!
                                    Notify("Book was not found at:", Priority.Red)
                                    Notify(Indent(1) + MyDataFilesThisLib(i), Priority.Blue)
                                    Notify("But was found here:", Priority.Red)
                                    Notify(Indent(1) + NewFilePath, Priority.Blue)
                                    ProposedNewName = NewFilePath
                                End If
                            Next
                        Catch ex As Exception
                            ' If the search fails part way, ProposedNewName keeps any match found
                            ' before the failure.
                            MsgBox("GCALibrary: " + Err.Number.ToString + ": " + ex.Message & vbCrLf & "Stack Trace: " & vbCrLf & ex.StackTrace)
                            Notify("GCALibrary: " + Err.Number.ToString + ": " + ex.Message & vbCrLf & "Stack Trace: " & vbCrLf & ex.StackTrace, Priority.None)
                        End Try
                    End If
                End If

                ' Now let's check if the book has been moved into ANY subfolder of the datafile path
                If Not FileExists(ProposedNewName) Then

                    ' Let's look for it in the default target folder first
                    NewFilePath = EngineConfig.UserBookBin & MyNewName
                    If FileExists(NewFilePath) Then

                        ' Found it in the main directory! Go ahead and load this one!
                        Notify("Book was not found at:", Priority.Red)
                        Notify(Indent(1) + MyDataFilesThisLib(i), Priority.Blue)
                        Notify("But was found here:", Priority.Red)
                        Notify(Indent(1) + NewFilePath, Priority.Blue)
                        ProposedNewName = NewFilePath
                    Else
                        ' Didn't find it; now let's look in the subdirs

                        '''''
                        '''  Next, we find out what's in the folder (and subfolders) that we just
                        '''  checked for any libraries 

                        MyDataPath = EngineConfig.UserBookBin
                        MyCheckDir = New DirectoryInfo(MyDataPath)
                        MySubDirs = MyCheckDir.GetDirectories("*", SearchOption.AllDirectories)

                        '''''
                        ''
                        '''  Now we go through them, one-by-one, and for any of them that is an actual data FOLDER
                        ''   (as opposed to a noise folder), we go in and check to find any library files in that folder
                        Try
                            For Each MySubDir In MySubDirs
                                NewFilePath = MySubDir.FullName
                                If Not NewFilePath.EndsWith("\") Then NewFilePath += "\"
                                NewFilePath += MyNewName
                                If FileExists(NewFilePath) Then
                                    ' Found it IN A SUBDIRECTORY! Go ahead and load this one!
                                    Notify("Book was not found at:", Priority.Red)
                                    Notify(Indent(1) + MyDataFilesThisLib(i), Priority.Blue)
                                    Notify("But was found here:", Priority.Red)
                                    Notify(Indent(1) + NewFilePath, Priority.Blue)
                                    ProposedNewName = NewFilePath
                                End If
                            Next
                        Catch ex As Exception
                            MsgBox("GCALibrary: " + Err.Number.ToString + ": " + ex.Message & vbCrLf & "Stack Trace: " & vbCrLf & ex.StackTrace)
                            Notify("GCALibrary: " + Err.Number.ToString + ": " + ex.Message & vbCrLf & "Stack Trace: " & vbCrLf & ex.StackTrace, Priority.None)
                        End Try
                    End If
                End If
            End If

            '''''
            '' Now we set the filename to the proposed filename (which may or may not be appropriate)

            MyDataFilesThisLib(i) = ProposedNewName
            ' ...and now that MyDataFilesThisLib(i) is properly set, let's populate MyDataPaths(i)
            ReturnFileNameAndPath(MyDataFilesThisLib(i), MyDataFiles(i), MyDataPaths(i))
            ' A name with no folder is taken to be in the system book folder.
            If MyDataPaths(i) = "" Then
                MyDataPaths(i) = EngineConfig.SystemBookBin
                MyDataFilesThisLib(i) = MyDataPaths(i) + MyDataFiles(i)
            End If
            ' This must come after the default-folder step, which would otherwise have turned
            ' "<deleted>" into a path. A deleted book ends up as an empty entry and is never
            ' loaded.
            If MyDataFiles(i) = "<deleted>" Then
                MyDataFiles(i) = ""
                MyDataPaths(i) = ""
                MyDataFilesThisLib(i) = ""
            End If
        Next

        ' ================= FASTLOAD CODE HERE ============================

        WorkPrintAndNotify(Indent() + "Verifying FastLoad status...", Priority.Green)

        'a) Generate all the FastFile related filenames:
        FastFile = LibraryPath & LibraryFile & ".fst"
        FastFileCRC = LibraryPath & LibraryFile & ".fstcrc"
        FastFileIndex = LibraryPath & LibraryFile & ".fstndx"
        ReDim MyDataFileCRC(UBound(MyDataFilesThisLib))
        ReDim MyDataFileSize(UBound(MyDataFilesThisLib))

        'b) Assume success until we find a failure:
        FastLoadOK = True

        'c) Try reading the component CRCs from the FastFileCRC. If that fails, we 
        '   automatically mode to loading the standard way, from the source files.
        If FileExists(FastFileCRC) AndAlso (FastFileCRC <> "") Then
            ReadFastFileCRCs()
            ' The arrays were just sized to the book count. An upper bound of 0 after reading is
            ' taken to mean the CRC file gave no component entries.
            If (UBound(MyDataFileCRC) = 0) OrElse (UBound(MyDataFileSize) = 0) Then
                WorkPrintAndNotify(Indent() + "FastLoad component numbers don't match, can't use existing FastLoad.", Priority.Blue)
                FastLoadOK = False
            End If
        Else
            WorkPrintAndNotify(Indent() + "FastLoad CRC file missing, can't FastLoad.", Priority.Blue)
            FastLoadOK = False
        End If

        'd) Now, let's make sure that the currently existing component files match our cached versions
        Dim TempHashSize As New clsHashAndSize
        If FastLoadOK Then
            For i = 1 To UBound(MyDataFilesThisLib)
                ' The AndAlso sends an emptied entry (a deleted or unresolved book) to the Else
                ' branch. Any such entry therefore turns FastLoad off on every run.
                If FileExists(MyDataFilesThisLib(i)) AndAlso (MyDataFilesThisLib(i) <> "") Then
                    TempHashSize = GenerateFileHash(MyDataFilesThisLib(i))
                    ' Entry i of the cached sizes and CRCs is compared with book i, so the CRC
                    ' file must list the books in the same order as the library.
                    If (MyDataFileSize(i) <> CDbl(TempHashSize.Size.ToString)) OrElse (MyDataFileCRC(i) <> TempHashSize.Hash) Then
                        WorkPrintAndNotify(Indent() + "FastLoad component files validation failed, loading from source files.", Priority.Blue)
                        FastLoadOK = False
                        Exit For
                    End If
                Else
                    WorkPrintAndNotify(Indent() + "FastLoad component file '" + MyDataFilesThisLib(i) + "' missing, can't FastLoad.", Priority.Blue)
                    FastLoadOK = False
                    Exit For
                End If
            Next

            'e) Now, let's make sure that the currently existing FastFileIndex matches our cached versions
            If FileExists(FastFileIndex) Then
                TempHashSize = GenerateFileHash(FastFileIndex)
                If (MyIndexSize <> CDbl(TempHashSize.Size.ToString)) OrElse (MyIndexCRC <> TempHashSize.Hash) Then
                    WorkPrintAndNotify(Indent() + "FastLoad index file validation failed, loading from source files.", Priority.Blue)
                    FastLoadOK = False
                End If
            Else
                WorkPrintAndNotify(Indent() + "FastLoad index file missing.", Priority.Blue)
                FastLoadOK = False
            End If

            'f) Now, let's make sure that the currently existing FastFile matches our cached versions
            If FileExists(FastFile) Then
                TempHashSize = GenerateFileHash(FastFile)
                If (MyFastSize <> CDbl(TempHashSize.Size.ToString)) OrElse (MyFastCRC <> TempHashSize.Hash) Then
                    WorkPrintAndNotify(Indent() + "FastLoad file validation failed, loading from source files.", Priority.Blue)
                    FastLoadOK = False
                End If
            Else
                WorkPrintAndNotify(Indent() + "FastLoad file missing.", Priority.Blue)
                FastLoadOK = False
            End If
        End If

        ' g) We made it to the end! Let's try to read the Fast file!!!!!!
        If FastLoadOK Then
            WorkPrintAndNotify(Indent() + "FastLoad component system checks all succeeded, using FastLoad system.", Priority.Blue)
            MyStopWatch = New Stopwatch
            MyStopWatch.Start()
            'h) Read the index file:
            FastLoadOK = ReadFastFileIndex()
            Echo("ReadFastFileIndex() Succeeded.", Priority.None)
            'h) Read the FastFile:
            If FastLoadOK Then
                ReadFastFile()
                Echo("ReadFastFile() Succeeded.", Priority.None)
                MyStopWatch.Stop()
                ' The "/" operator gives a fractional result, so 1500 ms prints as "1.5" seconds.
                WorkPrintAndNotify("FastLoading Library took " & CStr(MyStopWatch.ElapsedMilliseconds / 1000) & " seconds.", Priority.Green)
                CorrectForSavedDefaultSettings()
                ' This exits early, so the fast path skips the missing-file report, the FastLoad
                ' rebuild and the newer-version warning.
                Exit Sub
            Else
                WorkPrintAndNotify(Indent() + "FastLoad aborted due to versioning issues; loading from source files.", Priority.Blue)
            End If
        End If

        Dim ActualFileName As String = ""
        Dim ActualPath As String = ""
        Dim AltFolder As String = EngineConfig.FolderAltHome & "books\"
        For i = 1 To UBound(MyDataFilesThisLib)
            ReturnFileNameAndPath(MyDataFilesThisLib(i), ActualFileName, ActualPath)
            ' Each book is retried until it is found, skipped, or has no file name. The alternate
            ' folder is tried once per path; after that ActualPath equals AltFolder and the test
            ' fails.
            Do
                If FileExists(ActualPath + ActualFileName) AndAlso (ActualFileName <> "") Then
                    MyDataFilesThisLib(i) = ActualPath + ActualFileName
                    WorkPrint(Indent() + "File will be loaded: " & ActualFileName & " (" & ActualPath & ")", Priority.Green)
                    Exit Do
                Else
                    If ActualFileName = "" Then Exit Do
                    If EngineConfig.CurrentlyVerbose Then
                        Notify(Indent() + "File not found (" & MyDataFilesThisLib(i) & ")", Priority.Blue)
                    End If
                    WorkPrint(Indent() + "File not found: " & ActualFileName & " (" & ActualPath & ")", Priority.Blue)
                    If (ActualPath <> AltFolder) AndAlso (FolderExists(AltFolder)) Then
                        If EngineConfig.CurrentlyVerbose Then
                            Notify(Indent() + "Looking in the ALT folder: " & AltFolder, Priority.Blue)
                        End If
                        WorkPrint(Indent() + "Looking in the ALT folder: " & AltFolder, Priority.Blue)
                        ActualPath = AltFolder
                    Else
                        ' The BookFileNotFound handler may return a new name, which is retried
                        ' from the top. A new path that differs from AltFolder can lead to the
                        ' alternate folder being tried again.
                        FileNeeded = New FileNeededOptions
                        FileNeeded.FileName = MyDataFilesThisLib(i)
                        RaiseEvent BookFileNotFound(Me, FileNeeded)
                        If FileNeeded.Canceled Then
                            Notify(Indent() + "Skipping file (" & MyDataFilesThisLib(i) & ")", Priority.Red)
                            WorkPrint(Indent() + "Skipping file: " & ActualFileName & " (" & ActualPath & ")", Priority.Red)
                            WorkPrint(Indent() + "because it couldn't be found.", Priority.Red)
                            ' A skipped book is recorded for the report below, and its entry is
                            ' emptied so that it is not loaded.
                            MissingFiles(i) = MyDataFilesThisLib(i)
                            MyDataFilesThisLib(i) = ""
                            Exit Do
                        Else
                            ReturnFileNameAndPath(FileNeeded.FileName, ActualFileName, ActualPath)
                        End If
                    End If
                End If
            Loop
        Next
        ' The extra indent level puts each missing-file bullet one step deeper than the
        ' surrounding messages.
        PushIndent()
        MyMissingFiles = ""
        For i = 1 To UBound(MissingFiles)
            If MissingFiles(i) <> "" Then
                If MyMissingFiles <> "" Then
                    MyMissingFiles += (vbLf + Indent() + "• " + MissingFiles(i))
                Else
                    MyMissingFiles = Indent() & "• " & MissingFiles(i)
                End If
            End If
        Next
        PopIndent()
        If MyMissingFiles <> "" Then
            WorkPrintAndNotify(vbLf & "The following files were not found. You should use Manage Your Library to update the included files to reflect what you actually have available, and where it can be found.", Priority.Red)
            WorkPrintAndNotify(MyMissingFiles, Priority.Red)
        End If
        MyStopWatch = New Stopwatch
        MyStopWatch.Start()
        Notify("Loading Library: " & LibraryWithPath, Priority.Green)
        WorkPrint("", Priority.None)
        WorkPrint("Loading Library: " + MyLibraryFile, Priority.Green)
        Name = LibraryWithPath

        FilesCurrentlyLoaded = New Collection
        PushIndent()
        ' Entry i receives the version stamp that LoadBook reports for book i. Entries for books
        ' that were not loaded are left unset.
        ReDim MyThisBookLastUpdated(UBound(MyDataFilesThisLib))

        For i = 1 To UBound(MyDataFilesThisLib)

            If MyDataFilesThisLib(i) <> "" Then
                LoadBook(MyDataFilesThisLib(i), MyThisBookLastUpdated(i))

                ThisLibraryBookFileX = New BookFile
                ThisLibraryBookFileX.FileNameAndFullyQualifiedPath = MyDataFilesThisLib(i)
                ' FilesCurrentlyLoaded lists only the books actually loaded, in library order.
                FilesCurrentlyLoaded.Add(ThisLibraryBookFileX)
            End If
        Next

        PopIndent()
        RebuildItemsByType()
        LoadLibraryCatCleanup()
        LoadLibraryBuildSymbolIcons()
        XMLReadUserViewportDefinitions()

        MyStopWatch.Stop()
        WorkPrintAndNotify("Loading Library took " & CStr(MyStopWatch.ElapsedMilliseconds / 1000) & " seconds.", Priority.Green)

        ' ============= FASTLOAD CODE HERE =============

        ' If we got all the way to the end, it's time to build a FastLoad!

        Dim FailMessage As String
        ' A FastLoad is only built after a full load from source files. A successful fast load has
        ' already left the routine.
        If UseFastFile Then
            WorkPrintAndNotify("Building FastLoad...", Priority.Green)
            MyStopWatch = New Stopwatch
            MyStopWatch.Start()
            ' The checks above compare the fast file and the index file with values taken from the
            ' CRC file. For that reason the CRC file is written after both.
            WriteFastFile()
            WriteFastFileIndex()
            WriteFastFileCRC()
            MyStopWatch.Stop()
            WorkPrintAndNotify("Building FastLoad took " & CStr(MyStopWatch.ElapsedMilliseconds / 1000) & " seconds.", Priority.Green)
            WorkPrintAndNotify("... FastLoad Building Completed.", Priority.Green)
        End If

        ' Now, let's check the library files to see if any of them were created by a more recent version of the app.
        ' We'll warn the user because any data generated by a more recent version of GCA may not be interpreted
        ' correctly by an older version.
        FailMessage = ""
        ' This runs over every entry, including books that were skipped, whose version entry was
        ' never filled.
        For i = 1 To UBound(MyDataFilesThisLib)
            If VersionIsNewerThanMe(MyThisBookLastUpdated(i)) Then
                FailMessage += vbCrLf & MyDataFilesThisLib(i) & " (specifies v." & MyThisBookLastUpdated(i) & ")"
            End If
        Next
        If FailMessage <> "" Then
            MsgBox("The following files all specify a version of GCA that is more recent than your own (which is v." & VersionLong() & "):" & vbCrLf & FailMessage & vbCrLf & vbCrLf & "These files may make use of features or options that are not available in this version of GCA. You should select 'Check for Update!' from the 'Help' menu and download the most recent version of GCA.")
            Notify("The following files all specify a version of GCA that is more recent than your own (which is v." & VersionLong() & "):" & vbCrLf & FailMessage & vbCrLf & vbCrLf & "These files may make use of features or options that are not available in this version of GCA. You should select 'Check for Update!' from the 'Help' menu and download the most recent version of GCA.", Priority.Blue)
        End If

    End Sub

#End Region

End Class
