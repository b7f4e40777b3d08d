' Part of GCALibrary that writes and reads cache files for loaded data and answers #IF/#ELSEIF
' tests about what is loaded. WriteFastFile writes each item's tag list to FastFile and stores
' each item's line position on the item. WriteFastFileIndex then writes everything else, including
' those positions, to FastFileIndex, so it must run after WriteFastFile. WriteFastFileCRC hashes
' the data files and both fast files into FastFileCRC, and ReadFastFileCRCs loads those values
' back into the My*CRC and My*Size fields. SaveDataSet and WriteDataSetFile record the included
' books, taken from the 1-based MyDataPaths and MyDataFiles arrays, as a data set file.
Partial Public Class GCALibrary

    ''' <summary>
    ''' Returns True only for a recognised "command = value" test that holds; malformed lines and
    ''' unsupported commands give False. For example, #IF bookloaded = "X.gdf" THEN is stripped to
    ''' bookloaded = "X.gdf" and split on the one "=" that is outside braces, parens and quotes.
    ''' </summary>
    Private Function EvaluateIFLine(ByVal OriginalLine As String) As Boolean
        Dim WorkingLine As String = ""
        Dim parts() As String
        Dim newcommand As String = ""
        Dim newvalue As String = ""
        Dim leadingcommand As String = ""
        WorkingLine = OriginalLine
        If WorkingLine.ToUpper.StartsWith("#IF") Then
            leadingcommand = "#IF"
            ' Mid is 1-based, so starting at 4 drops the three characters of "#IF"; the #ELSEIF
            ' branch starts at 8 for its seven.
            WorkingLine = Mid(WorkingLine, 4).Trim
        ElseIf WorkingLine.ToUpper.StartsWith("#ELSEIF") Then
            leadingcommand = "#ELSEIF"
            WorkingLine = Mid(WorkingLine, 8).Trim
        End If
        If WorkingLine.ToUpper.EndsWith("THEN") Then
            WorkingLine = RemoveFromEnd(WorkingLine, "THEN", True).Trim
        End If
        parts = ParseArray(WorkingLine, "=", ParserMatch.BracesParensQuotes)
        ' The checks here use parts(1) and parts(2), so a valid line has an upper bound of exactly
        ' 2, meaning one top-level "=". A line with no "=" or with two of them is rejected.
        If UBound(parts) <> 2 Then
            If EngineConfig.CurrentlyVerbose Then
                Notify("Command: " & OriginalLine, Priority.Red)
                Notify(Indent(1) & String.Format("Warning: Wrong number of {0} parts!", leadingcommand), Priority.Red)
                Notify(Indent(1) & "Line # " & EngineConfig.ReadingLineNumber, Priority.Blue)
            End If
            Return False
        End If
        ' Both sides are lowercased, so the command aliases and the book-name comparison are
        ' case-insensitive.
        newcommand = parts(1).ToLower
        newvalue = parts(2).ToLower
        RemoveQuotes(newvalue)
        RemoveBraces(newvalue)
        Select Case newcommand
            Case "fileloaded", "loadedfile", "fileisloaded", "loaded", "bookloaded", "bookisloaded"
                Return BookIsLoaded(newvalue)
            Case "traitloaded", "traitexists", "traitpresent", "loadedtrait"
                ' A positive position from ItemPosition counts as the trait being present.
                Return (ItemPosition(newvalue, 0) > 0)
            Case Else
                If EngineConfig.CurrentlyVerbose Then
                    Notify("Command: " & OriginalLine, Priority.Red)
                    Notify(Indent(1) & String.Format("Warning: #IF doesn't support evaluation, only specific comparisons!"), Priority.Red)
                    Notify(Indent(1) & "Line # " & EngineConfig.ReadingLineNumber, Priority.Blue)
                End If
        End Select

        ' Unknown commands fall through to here, so they read as False rather than raising an
        ' error.
        Return False
    End Function

    ''' <summary>
    ''' Writes the index as a flat sequence of lines: a version line, then for each section a count
    ''' followed by a fixed number of lines per entry. Anything reading it back must consume the
    ''' fields in exactly this order, because no field is labelled.
    ''' </summary>
    Private Sub WriteFastFileIndex()
        Dim myFile As FileWriter
        Dim value As BodyImage
        Dim i, ii As Integer
        Dim myFlagSymbol As FlagSymbol
        Dim myGroup As Group
        Dim myGroups As Collection
        Dim myGroupName, myTagList As String
        Dim mySymbolName As String
        Dim myGList As GroupedList
        Dim myLists As Collection
        Dim myListName As String
        Dim myBody As Body
        Dim LocTable As HitLocationTable
        Dim LocLine As HitLocationLine
        Dim LocNote As HitLocationNote
        ' The file is deleted before being opened for overwrite, so no content from an earlier
        ' write can remain.
        If FileExists(FastFileIndex) Then My.Computer.FileSystem.DeleteFile(FastFileIndex)

        myFile = New FileWriter

        myFile.FileOpen(FastFileIndex, FileWriter.WriteMode.Overwrite)

        myFile.WriteLine(FastFileVersion)
        myFile.WriteLine(Items.Count)
        For i = 1 To Items.Count
            myFile.WriteLine(Items(i).Name)
            myFile.WriteLine(Items(i).NameExt)
            myFile.WriteLine(Items(i).ItemType)
            myFile.WriteLine(Items(i).IDKey)
            myFile.WriteLine(Items(i).BuildIcon)
            ' Symbol names are joined with commas and the trailing comma is removed, so ["a","b"]
            ' becomes "a,b". An item with no symbols still gets an empty line, keeping every item
            ' at nine lines.
            myTagList = ""
            If Items(i).SymbolNames.Count > 0 Then
                For Each mySymbolName In Items(i).SymbolNames
                    myTagList &= mySymbolName & ","
                Next
                myTagList = RemoveFromEnd(myTagList, ",", True)
            End If
            myFile.WriteLine(myTagList)
            myFile.WriteLine(Items(i).Category)
            ' FilePos and TagListLength were set by WriteFastFile. They are only meaningful if
            ' that method ran first in the same build.
            myFile.WriteLine(Items(i).FilePos)
            myFile.WriteLine(Items(i).TagListLength)
        Next

        myFile.WriteLine(Mods.Count)
        For i = 1 To Mods.Count
            myFile.WriteLine(Mods(i).IDKey)
            myFile.WriteLine(Mods(i).Name)
            myFile.WriteLine(Mods(i).NameExt)
            myFile.WriteLine(Mods(i).Group)
            myTagList = Mods(i).TagList
            ' CRLF is replaced before the lone CR and LF. Done the other way round, a CRLF pair
            ' would become "<CR><LF>" instead of "<CRLF>". Either way the tag list stays on one
            ' line.
            ReplaceAll(myTagList, vbCrLf, "<CRLF>")
            ReplaceAll(myTagList, vbCr, "<CR>")
            ReplaceAll(myTagList, vbLf, "<LF>")
            myFile.WriteLine(myTagList)
        Next

        myFile.WriteLine(Wizards.Count)
        For i = 1 To Wizards.Count
            myFile.WriteLine(Wizards(i).IDKey)
            myFile.WriteLine(Wizards(i).ItemType)
            myFile.WriteLine(Wizards(i).TagList)
        Next

        'Cats
        myFile.WriteLine(Cats.Count)
        For i = 1 To Cats.Count
            myFile.WriteLine(Cats(i).Name)
            myFile.WriteLine(Cats(i).Code)
            myFile.WriteLine(Cats(i).ItemType)
        Next

        'Groups
        myFile.WriteLine(Groups.Count)
        'NameText
        myGroups = Groups.AllGroupNames
        ' All group names are written first, then each group's members in the same name order.
        ' Each member takes three lines: name, extension and type.
        For i = 1 To myGroups.Count
            myFile.WriteLine(myGroups(i))
        Next
        'GroupText
        For Each myGroupName In myGroups
            myGroup = Groups(myGroupName)
            myFile.WriteLine(myGroup.Count)
            For ii = 1 To myGroup.Count
                myFile.WriteLine(myGroup.Item(ii).Name)
                myFile.WriteLine(myGroup.Item(ii).NameExt)
                myFile.WriteLine(myGroup.Item(ii).ItemType)
            Next
        Next

        'Lists
        myFile.WriteLine(Lists.Count)
        'NameText
        myLists = Lists.AllGroupNames
        ' Lists follow the same names-then-contents layout as groups, but each list entry is a
        ' single line.
        For i = 1 To myLists.Count
            myFile.WriteLine(myLists(i))
        Next
        'List Itemtext
        For Each myListName In myLists
            myGList = Lists(myListName)
            myFile.WriteLine(myGList.Count)
            For ii = 1 To myGList.Count
                myFile.WriteLine(myGList.Item(ii))
            Next
        Next

        myFile.WriteLine(SkillTypes.Count)
        ' SkillTypes is walked from 0 while the Collection-based sections above start at 1. Each
        ' skill type writes eight lines.
        For i = 0 To SkillTypes.Count - 1
            myFile.WriteLine(SkillTypes(i).Name)
            myFile.WriteLine(SkillTypes(i).Costs)
            myFile.WriteLine(SkillTypes(i).BaseAdj)
            myFile.WriteLine(SkillTypes(i).Adds)
            myFile.WriteLine(SkillTypes(i).DefaultStat)
            myFile.WriteLine(SkillTypes(i).RelName)
            ' The two flags are written as the literal text "True" or "False".
            If SkillTypes(i).ZeroPointsOkay = True Then
                myFile.WriteLine("True")
            Else
                myFile.WriteLine("False")
            End If
            If SkillTypes(i).SubZero = True Then
                myFile.WriteLine("True")
            Else
                myFile.WriteLine("False")
            End If
        Next

        myFile.WriteLine(BasicDamageList.Count)
        For i = 0 To BasicDamageList.Count - 1
            myFile.WriteLine(BasicDamageList(i).ST)
            myFile.WriteLine(BasicDamageList(i).THBase)
            myFile.WriteLine(BasicDamageList(i).THAdd)
            myFile.WriteLine(BasicDamageList(i).SWBase)
            myFile.WriteLine(BasicDamageList(i).SWAdd)
        Next


        myFile.WriteLine(DamageBreaks.Count)
        For i = 0 To DamageBreaks.Count - 1
            myFile.WriteLine(DamageBreaks(i).Break)
            myFile.WriteLine(DamageBreaks(i).AddDice)
            myFile.WriteLine(DamageBreaks(i).Subtract)
        Next

        myFile.WriteLine(Bodies.Count)
        ' Each body writes its name, its description, its part count and then one line per part.
        For Each myBody In Bodies
            myFile.WriteLine(myBody.Name)
            myFile.WriteLine(myBody.Description)
            myFile.WriteLine(myBody.Count)
            For i = 1 To myBody.Count
                myFile.WriteLine(myBody.Item(i).ToString)
            Next
        Next

        myFile.WriteLine(BodyImageReferences.Count)
        For i = 1 To BodyImageReferences.Count
            value = DirectCast(BodyImageReferences(i), BodyImage)
            myFile.WriteLine(value.BodyType)
            myFile.WriteLine(value.FileName)
        Next

        myFile.WriteLine(HitTables.Count)
        For Each LocTable In HitTables
            myFile.WriteLine(LocTable.Name)
            myFile.WriteLine(LocTable.Description)
            myFile.WriteLine(LocTable.Lines.Count)
            ' Each hit table writes its lines and then its notes, and each block is preceded by
            ' its own count.
            For Each LocLine In LocTable.Lines
                myFile.WriteLine(LocLine.ToString)
            Next
            myFile.WriteLine(LocTable.Notes.Count)
            For Each LocNote In LocTable.Notes
                myFile.WriteLine(LocNote.ToString)
            Next
        Next

        myFile.WriteLine(Symbols.Count)
        For i = 1 To Symbols.Count
            ' Each entry is cast to FlagSymbol, so the Symbols collection is expected to hold only
            ' that type.
            myFlagSymbol = DirectCast(Symbols(i), FlagSymbol)
            myFile.WriteLine(myFlagSymbol.Name)
            myFile.WriteLine(myFlagSymbol.FileName)
            myFile.WriteLine(myFlagSymbol.Criteria)
        Next

        myFile.WriteLine(StoredStrings.Count)
        For Each pair As KeyValuePair(Of String, String) In StoredStrings
            myFile.WriteLine(pair.Key)
            myFile.WriteLine(pair.Value)
        Next

        myFile.WriteLine(BonusClasses.Count)
        For i = 1 To BonusClasses.Count
            myFile.WriteLine(BonusClasses(i).ToString)
        Next

        ' Settings writes its own section last, through the same open writer.
        Settings.WriteToFastFile(myFile)

        myFile.FileClose()
    End Sub

    ''' <summary>
    ''' Writes one line per item containing its tag list, with line breaks escaped as in the index.
    ''' </summary>
    Private Sub WriteFastFile()

        Dim myFile As FileWriter
        Dim i As Integer
        Dim myTagList As String

        If FileExists(FastFile) Then My.Computer.FileSystem.DeleteFile(FastFile)

        myFile = New FileWriter

        myFile.FileOpen(FastFile, FileWriter.WriteMode.Overwrite)

        With myFile
            For i = 1 To Items.Count
                myTagList = Items(i).TagList
                ReplaceAll(myTagList, vbCrLf, "<CRLF>")
                ReplaceAll(myTagList, vbCr, "<CR>")
                ReplaceAll(myTagList, vbLf, "<LF>")
                ' The writer's current line number is taken before the write, so FilePos points at
                ' the line holding this item's tag list. TagListLength is always 1 because
                ' escaping keeps each list on one line.
                Items(i).FilePos = .CurrentLineNumber
                Items(i).TagListLength = 1
                .WriteLine(myTagList)
            Next
        End With

        myFile.FileClose()
    End Sub

    ''' <summary>
    ''' Writes six lines, such as hashes(h1, h2) and sizes(100, 200), plus the hash and size of each
    ''' fast file.
    ''' </summary>
    Private Sub WriteFastFileCRC()
        Dim myHashList As String = ""
        Dim mySizeList As String = ""
        Dim i As Integer
        Dim myHashSize As clsHashAndSize
        For i = 1 To UBound(MyDataFiles)
            ' Slots with no file name, and files that do not exist, are skipped, so the lists only
            ' cover books found on disk.
            If MyDataFiles(i) = "" Then Continue For
            Dim currIncludedBook As String
            currIncludedBook = MyDataPaths(i) & MyDataFiles(i)
            If currIncludedBook = "" Then Continue For
            If FileExists(currIncludedBook) Then
                myHashSize = GenerateFileHash(currIncludedBook)
                If myHashList = "" Then
                    myHashList &= myHashSize.Hash
                Else
                    myHashList &= ", " & myHashSize.Hash
                End If
                If mySizeList = "" Then
                    mySizeList &= myHashSize.Size.ToString
                Else
                    mySizeList &= ", " & myHashSize.Size.ToString
                End If
            End If
        Next
        Dim myIndexHash As String = ""
        Dim myIndexSize As String = ""
        ' If either fast file path is empty or its file is missing, the value stays empty and the
        ' line is written as indexhash() or fasthash().
        If FastFileIndex <> "" Then
            If FileExists(FastFileIndex) Then
                myHashSize = GenerateFileHash(FastFileIndex)
                myIndexHash = myHashSize.Hash
                myIndexSize = myHashSize.Size.ToString
            End If
        End If

        Dim myFastHash As String = ""
        Dim myFastSize As String = ""
        If FastFile <> "" Then
            If FileExists(FastFile) Then
                myHashSize = GenerateFileHash(FastFile)
                myFastHash = myHashSize.Hash
                myFastSize = myHashSize.Size.ToString
            End If
        End If

        Dim myFile As New FileWriter
        myFile.FileOpen(FastFileCRC, FileWriter.WriteMode.Overwrite)

        With myFile
            .WriteLine("hashes(" & myHashList & ")")
            .WriteLine("sizes(" & mySizeList & ")")
            .WriteLine("indexhash(" & myIndexHash & ")")
            .WriteLine("indexsize(" & myIndexSize & ")")
            .WriteLine("fasthash(" & myFastHash & ")")
            .WriteLine("fastsize(" & myFastSize & ")")
        End With

        myFile.FileClose()
    End Sub

    ''' <summary>
    ''' Fills the CRC and size fields from FastFileCRC. MyDataFileCRC and MyDataFileSize must
    ''' already be sized to the number of data files, because their upper bounds are what the stored
    ''' lists are checked against.
    ''' </summary>
    Private Sub ReadFastFileCRCs()
        Dim myFile As FileReader
        Dim i, ii As Integer
        Dim ArgType() As String = {""}
        Dim ArgText() As String = {""}
        Dim aLine As String
        Dim newArray() As String
        Dim newArray2() As String

        myFile = New FileReader
        myFile.FileOpen(FastFileCRC, 0, False)

        With myFile
            While Not .FileEOF
                aLine = .FileNextLine
                ReturnTagItems(aLine, ArgType, ArgText)

                For i = 1 To UBound(ArgType)
                    Select Case LCase(ArgType(i))
                        Case "hashes"
                            newArray = ParseArray(ArgText(i), ",", ParserMatch.QuotesParens)
                            ' If the count does not match, both arrays are cut to element 0 and
                            ' reading stops. The lines after it are not read, so the index and
                            ' fast values keep whatever they held before.
                            If UBound(newArray) <> UBound(MyDataFileCRC) Then
                                ReDim MyDataFileCRC(0)
                                ReDim MyDataFileSize(0)
                                Exit While
                            End If
                            For ii = 1 To UBound(newArray)
                                MyDataFileCRC(ii) = newArray(ii)
                            Next
                        Case "sizes"
                            newArray2 = ParseArray(ArgText(i), ",", ParserMatch.QuotesParens)
                            If UBound(newArray2) <> UBound(MyDataFileSize) Then
                                ReDim MyDataFileCRC(0)
                                ReDim MyDataFileSize(0)
                                Exit While
                            End If
                            For ii = 1 To UBound(newArray2)
                                ' Val gives 0 for empty or non-numeric text, so a bad size reads
                                ' as 0 instead of throwing.
                                MyDataFileSize(ii) = CInt(Val(newArray2(ii)))
                            Next
                        Case "indexhash"
                            MyIndexCRC = ArgText(i)
                        Case "indexsize"
                            ' As above, Val turns empty or non-numeric text into 0.
                            MyIndexSize = CInt(Val(ArgText(i)))
                        Case "fasthash"
                            MyFastCRC = ArgText(i)
                        Case "fastsize"
                            MyFastSize = CInt(Val(ArgText(i)))
                    End Select
                Next
            End While
        End With

        myFile.FileClose()
    End Sub

    ''' <summary>
    ''' Collects the non-empty data file paths in a shortened form and saves them to the library
    ''' file.
    ''' </summary>
    Private Sub SaveDataSet()
        Dim myFiles As New Collection
        Dim i As Integer
        Dim newArray() As String

        For i = 1 To UBound(MyDataFiles)
            If MyDataFiles(i) = "" Then Continue For
            myFiles.Add(ReturnFileNameWithShorterPath(DFTypes.fDatafile, MyDataPaths(i) & MyDataFiles(i)))
        Next

        ' The array is 1-based to match WriteDataSetFile's loop, so element 0 stays unused.
        ReDim newArray(myFiles.Count)

        For i = 1 To myFiles.Count
            newArray(i) = CStr(myFiles(i))
        Next

        WriteDataSetFile(MyLibraryPath & MyLibraryFile, newArray)
    End Sub

    ''' <summary>
    ''' Writes a single unterminated line of the form files("a.gdf", "b.gdf").
    ''' </summary>
    Private Sub WriteDataSetFile(DataSetWithPath As String, ByVal IncludedFiles() As String)
        Dim FileList As String
        Dim i As Integer
        Dim myFile As FileWriter
        Dim fileName As String = ""
        Dim filePath As String = ""
        FileList = ""
        For i = 1 To UBound(IncludedFiles)
            ReturnFileNameAndPath(IncludedFiles(i), fileName, filePath)
            ' An entry whose path part is %sys%\ (in any case) is reduced to its bare file name.
            ' Arrays passed ByVal still share their elements, so this change is also visible to
            ' the caller's array.
            If LCase(filePath) = "%sys%\" Then IncludedFiles(i) = fileName
            If IncludedFiles(i) = "" Then Continue For
            If FileList = "" Then
                FileList &= """" & IncludedFiles(i) & """"
            Else
                FileList &= ", " & """" & IncludedFiles(i) & """"
            End If
        Next
        myFile = New FileWriter
        myFile.FileOpen(DataSetWithPath, FileWriter.WriteMode.Overwrite)
        With myFile
            .Write("files(" & FileList & ")")
        End With
        myFile.FileClose()
    End Sub

    ''' <summary>
    ''' Compares case-insensitively against the bare file names in MyDataFiles, not against full
    ''' paths.
    ''' </summary>
    Public Function IncludesBook(ByVal NameOfBookFile As String) As Boolean
        Dim i As Integer
        For i = 1 To UBound(MyDataFiles)
            If NameOfBookFile.ToLower = MyDataFiles(i).ToLower Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Answers the bookloaded test in EvaluateIFLine by comparing case-insensitively with the names
    ''' of the files currently loaded.
    ''' </summary>
    Private Function BookIsLoaded(ByVal NameOfBookFile As String) As Boolean
        Dim aFile As BookFile
        For Each aFile In FilesCurrentlyLoaded
            If aFile.FileName.ToLower = NameOfBookFile.ToLower Then Return True
        Next
        Return False
    End Function

End Class
