' Loads a character from a GCA5 XML file into this object and reports whether the load worked.
' FileReadGCA5 clears the character's collections and streams the file through an XmlReader that
' uses the settings from LoadSchemas. It records a schema version from the root element's xmlns
' and hands the character element to XMLRead. After parsing it resolves pending child keys and
' recalculates everything. LoadingSaveData stays True until just before each return, and any
' exception during parsing resets the character and returns False.
Imports System.Xml
Imports System.Xml.Schema

Partial Public Class GCACharacter
    Implements ITaggedObject

#Region "File Management"

#Region "GCA5 Character Files"

#Region "File Reading"
    ''' <summary>
    ''' Returns True only after parsing, child assignment and recalculation all finish. FromBackup
    ''' keeps the path in TempBackupFileName and leaves FileName alone, while AsReadOnly is checked
    ''' only when FromBackup is False.
    ''' </summary>
    Function FileReadGCA5(ByVal FileNameWithPath As String, _
                          Optional ByVal FromBackup As Boolean = False, _
                          Optional ByVal AsReadOnly As Boolean = False) _
                           As Boolean
        Dim mstrFileName As String = ""
        Dim mstrFileRead As String = ""
        Dim mstrName As String = ""
        ' The total timer covers parsing and recalculation, while the file-read timer stops once
        ' children are assigned.
        Dim wleTimerAllTime As New Stopwatch
        wleTimerAllTime.Start()
        Dim wleTimerFileRead As New Stopwatch
        wleTimerFileRead.Start()

        LoadingSaveData = True     'Ignore Dataloading reset calls. 
        If FromBackup = True Then
            TempBackupFileName = FileNameWithPath
        Else
            If AsReadOnly = True Then
                FileName = ""
            Else
                FileName = FileNameWithPath
            End If
        End If

        ' mstrName is used here only in the status and progress messages.
        modHelperFunctions.ReturnFileNameAndPath(FileNameWithPath, mstrName, mstrFileName)

        WorkPrint("", Priority.None)
        WorkPrint("Loading character '" & mstrName & "'...", Priority.Blue)
        Notify("Loading character '" & mstrName & "'...", Priority.Blue)
        ' Shows only the text after the last backslash, so "C:\chars\Bob.gca5" shows "Bob.gca5". A
        ' path with no backslash gives -1 + 1 = 0 and shows the whole string.
        EngineConfig.WorkingStart("Loading", 23, "Loading file: " & FileNameWithPath.Substring(FileNameWithPath.LastIndexOf("\") + 1))
        '-----------
        'Clear the data
        Bonuses = New BonusCollection
        ' Every collection is replaced with a new empty one before reading, so nothing from a
        ' previously loaded character reaches XMLRead.
        Conditionals = New BonusCollection
        Groups = New GroupsManager
        Cats = New SortedCatCollection
        CombinedCats = New SortedCatCollection
        BonusClasses = New Collection
        AltPrintSheetsClear()

        CachedTokens = New TokenCollection

        'Set the root-element check schema.
        Dim mtxtrSettings As XmlReaderSettings = LoadSchemas()
        ' Stays 0 unless the root's xmlns matches gca5charschema2 in any letter case, which sets
        ' it to 1. Any other namespace leaves it at 0.
        FileLoadingVersion = 0
        Try
            'Create the XmlReader object.
            Using mtxtrFileReader As XmlReader = XmlReader.Create(FileNameWithPath, mtxtrSettings)
                'Parse the file and read each node.
                While mtxtrFileReader.Read
                    Select Case mtxtrFileReader.NodeType
                        Case XmlNodeType.Element
                            If mtxtrFileReader.Name = "gca5" Then
                                'read to character root node.
                                mstrFileRead = If(mtxtrFileReader.GetAttribute("xmlns"), "")
                                Select Case mstrFileRead.ToLower
                                    Case "gca5charschema2"
                                        FileLoadingVersion = 1
                                    Case Else
                                        'Do nothing
                                End Select 'auto-magic check for error using schema.
                            End If
                            ' XMLRead receives the reader on the character start tag, and the loop
                            ' carries on from wherever XMLRead leaves the reader.
                            If mtxtrFileReader.Name = "character" Then
                                Call Me.XMLRead(mtxtrFileReader)
                            End If
                        ' Reading stops at the closing gca5 tag, so nodes after the root are never
                        ' read.
                        Case XmlNodeType.EndElement
                            'Exit When the end node is hit. 
                            If mtxtrFileReader.Name = "gca5" Then Exit While
                    End Select
                End While
            End Using

        Catch Ex As Schema.XmlSchemaException
            ' All three handlers make the same cleanup: they stop the timers, pop the indent,
            ' reset the half-loaded character, end the working display, clear both flags and
            ' return False.
            MsgBox("GCACharacter.FileReadGCA5: XMLSchemaException: " & Err.Number & ": " & Ex.Message & ControlChars.CrLf & " Line: " & Ex.LineNumber & ControlChars.CrLf & "Stack Trace: " & ControlChars.CrLf & Ex.StackTrace)
            Notify("GCACharacter.FileReadGCA5: XMLSchemaException: " & Err.Number & ": " & Ex.Message & ControlChars.CrLf & " Line: " & Ex.LineNumber & ControlChars.CrLf & "Stack Trace: " & ControlChars.CrLf & Ex.StackTrace)
            WorkPrint("Character '" & mstrName & "' loading aborted.")
            wleTimerFileRead.Stop()
            wleTimerAllTime.Stop()
            PopIndent()
            ' InitializeData and InitStartupValues discard whatever XMLRead had already filled in
            ' before the failure.
            Me.InitializeData()
            Me.InitStartupValues()
            EngineConfig.WorkingEnd()
            LoadingSaveData = False
            pDirty = False
            Return False

        Catch Ex As System.Xml.XmlException
            MsgBox("GCACharacter.FileReadGCA5: XML.Exception: " & Err.Number & ": " & Ex.Message & ControlChars.CrLf & " Line: " & Ex.LineNumber & ControlChars.CrLf & "Stack Trace: " & ControlChars.CrLf & Ex.StackTrace)
            Notify("GCACharacter.FileReadGCA5: XML.Exception: " & Err.Number & ": " & Ex.Message & ControlChars.CrLf & " Line: " & Ex.LineNumber & ControlChars.CrLf & "Stack Trace: " & ControlChars.CrLf & Ex.StackTrace)
            WorkPrint("Character '" & mstrName & "' loading aborted.")
            wleTimerFileRead.Stop()
            wleTimerAllTime.Stop()
            PopIndent()
            Me.InitializeData()
            Me.InitStartupValues()
            EngineConfig.WorkingEnd()
            LoadingSaveData = False
            pDirty = False
            Return False

        Catch Ex As Exception
            MsgBox("GCACharacter.FileReadGCA5: " & Err.Number & ": " & Ex.Message & ControlChars.CrLf & "Stack Trace: " & ControlChars.CrLf & Ex.StackTrace)
            Notify("GCACharacter.FileReadGCA5: " & Err.Number & ": " & Ex.Message & ControlChars.CrLf & "Stack Trace: " & ControlChars.CrLf & Ex.StackTrace)
            WorkPrint("Character '" & mstrName & "' loading aborted.")
            wleTimerFileRead.Stop()
            wleTimerAllTime.Stop()
            PopIndent()
            Me.InitializeData()
            Me.InitStartupValues()
            EngineConfig.WorkingEnd()
            LoadingSaveData = False
            pDirty = False
            Return False

        End Try

        '******************************************************
        WorkPrint(Indent(1) & "Assigning children...")
        ' This runs only after the whole file is read, so it can draw on every child key that was
        ' queued during XMLRead.
        ProcessPendingChildKeyList()
        '******************************************************
        LoadingSaveData = False
        WorkPrint("... Character '" & mstrName & "' loaded.", Priority.Blue)
        Notify("... Character '" & mstrName & "' loaded.", Priority.Blue)
        '----------------------
        wleTimerFileRead.Stop()
        PopIndent()
        ' Milliseconds are divided by 1000, so 2500 ms is reported as 2.5 seconds.
        Notify("FileRead took " & wleTimerFileRead.ElapsedMilliseconds / 1000 & " seconds.")

        WorkPrint("Calculating character '" & mstrName & "'...")
        ' The campaign is calculated first, then the full character recalculation runs, and
        ' finally dirty marks are scrubbed.
        Me.Campaign.Calculate()
        Me.RecalculateAll(True, True)
        Me.ScrubDirtyItems()
        WorkPrint("... done.")

        EngineConfig.WorkingNextStep()
        EngineConfig.WorkingEnd()
        wleTimerAllTime.Stop()
        Notify("Total loading time was " & wleTimerAllTime.ElapsedMilliseconds / 1000 & " seconds.")
        ' Starts clean, then marks dirty any load from a backup or any load with a blank FileName.
        ' For example, an AsReadOnly load ends with pDirty True.
        pDirty = False
        If FromBackup = True Then pDirty = True
        If Me.FileName = "" Then pDirty = True
        Return True

    End Function
#End Region

#End Region 'end GCA5 character files

#End Region

#Region "Properties"

    'A list of groups that can be used in BonusList entries:

#End Region

End Class 'GCACharacter
