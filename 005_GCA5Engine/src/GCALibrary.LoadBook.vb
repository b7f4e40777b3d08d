' Reads one data file line by line into the library's collections. LoadBook finds the file, joins
' continued lines and strips comments. It picks up the version, program and reference-library
' header lines, then switches sections on [HEADER] lines. It keeps a stack of
' #IF/#ELSEIF/#ELSE/#END blocks, hands other # directives to DoCommand, and sends data lines to
' the per-section Add* routines. A <...> line sets the current category name that the item lines
' after it are filed under: ReturnCatName reads the name, while AddCategoryFromDataFile and
' ReturnCatNameAndCode also register a Category with its code. BodyTypes lists the bodies loaded
' so far.
#Region " Imports "
Imports System
#End Region

Partial Public Class GCALibrary

#Region " Constants "
    ''' <summary>
    ''' Section codes held in InNow while reading. 0 means no known section is active, and it is the
    ''' only state in which the program=, incomplete and referencelib= lines are honoured. Several
    ''' sections are set and matched by literal number instead of by a name here: advantages 1,
    ''' disadvantages 2, quirks 3, perks 4, skills 5, spells 6, groups 7, bonus 8, author 9 and
    ''' templates 18.
    ''' </summary>
    Private Const Unknown As Integer = 0
    Private Const InMods As Integer = 10
    Private Const InPackages As Integer = 11
    Private Const InStats As Integer = 12
    Private Const InEquip As Integer = 13
    Private Const InSkillTypes As Integer = 14
    Private Const InSettings As Integer = 15
    Private Const InBasicDamage As Integer = 16
    Private Const InConvertDice As Integer = 17
    Private Const InLists As Integer = 19
    Private Const InBody As Integer = 20
    Private Const InCultures As Integer = 21
    Private Const InLanguages As Integer = 22
    Private Const InBodyImages As Integer = 23
    Private Const InIcons As Integer = 24
    Private Const InBonusClasses As Integer = 25
    Private Const InFeatures As Integer = 26
    Private Const InWizards As Integer = 27
    Private Const InHitTables As Integer = 28
#End Region

    ''' <summary>
    ''' Looks for FileToLoadName in the system data folder, then in the user folder, and streams it
    ''' through the section state machine. TargetedProgramVersion is cleared first and is then set
    ''' only if a program= line appears. If neither folder has the file, the user is told in three
    ''' ways and the method returns.
    ''' </summary>
    Private Sub LoadBook(ByVal FileToLoadName As String, ByRef TargetedProgramVersion As String)

        ' InNow is the current section code and BytesRead counts item lines in the current
        ' section, reset at each header. StackIndex is scratch space for the size of the #IF
        ' stack.
        Dim BytesRead, DataFileVersion, InNow, Temp, StackIndex As Integer
        Dim FilenameForPrint As String = ""
        Dim ItemLineInFile As String
        Dim CurrentCatName As String = ""
        Dim ourFile As FileReader
        ' LibIfBlocks is the stack of open #IF blocks, 1-based as a VB Collection. CurrentBlock is
        ' always its last entry, or Nothing when the stack is empty.
        Dim LibIfBlocks As Collection
        Dim CurrentBlock As IfBlockTracker

        LibIfBlocks = New Collection
        CurrentBlock = Nothing
        StackIndex = 0

        ourFile = New FileReader

        Dim stopWatch As New Stopwatch()
        stopWatch.Start()

        Dim FullyQualifiedFileToLoadName As String

        ' The system-only location is tried first, so a system copy wins over a user copy with the
        ' same name.
        FullyQualifiedFileToLoadName = ReturnFileNameWithFullyQualifiedPath(DFTypes.fDatafile, UserOrSysTypes.tSysOnly, FileToLoadName)
        If Not FileExists(FullyQualifiedFileToLoadName) Then
            FullyQualifiedFileToLoadName = ReturnFileNameWithFullyQualifiedPath(DFTypes.fDatafile, UserOrSysTypes.tUserOnly, FileToLoadName)
            If Not FileExists(FullyQualifiedFileToLoadName) Then
                Dim MsgToNotify As String
                MsgToNotify = "File '" & FileToLoadName & "' was not found in any of the normal folders. Unable to load it."
                Notify(MsgToNotify, Priority.None)
                WorkPrint(MsgToNotify, Priority.Red)
                MsgBox(MsgToNotify)
                ' Returning here happens before PushIndent, so the log indent stays balanced
                ' without reaching PopIndent at the end.
                Return
            End If
        End If
        ReturnFileNameAndPath(FullyQualifiedFileToLoadName, FilenameForPrint, "")

        Dim MsgLine As String
        MsgLine = Indent() + "Loading " & FilenameForPrint
        Notify(MsgLine, Priority.Green)
        WorkPrint(MsgLine, Priority.Green)
        ' Paired with PopIndent after the file is closed, so section messages print nested under
        ' the Loading line.
        PushIndent()

        DataFileVersion = 0       'default, files w/o this tag are version 0
        TargetedProgramVersion = "" 'default blank

        'open and check the file version
        ourFile.FileOpen(FullyQualifiedFileToLoadName, 0, True)
        ' Reading starts outside any section, with no items counted.
        InNow = 0 : BytesRead = 0
        ' Each pass builds one logical line from one or more physical lines, then strips,
        ' classifies and dispatches it.
        Do Until ourFile.FileEOF()

            ItemLineInFile = ""                    'initialize

            Dim WorkLine As String

            'this section reads text from the file until it has compiled a complete line
            Do
                WorkLine = ourFile.FileNextLine()
                ' ReadingLineNumber is kept current so the warnings below can report a position;
                ' for a joined line it is the last physical line read.
                EngineConfig.ReadingLineNumber = ourFile.CurrentLineIndex()
                WorkLine = Trim(RemoveNonSpaceWhites(WorkLine))
                ItemLineInFile &= WorkLine

                'handle // comment tag on active line (and remove it, if present)
                If InNow <> 9 Then     'we don't strip comments in a description yet, but we probably should...
                    ' A leading * blanks the whole accumulated text. Because the test looks at the
                    ' start of the joined line, it only matters on the first physical line of a
                    ' logical line.
                    If Left(ItemLineInFile, 1) = "*" Then ItemLineInFile = ""
                    If InStr(ItemLineInFile, "//") Then
                        Temp = InStr(ItemLineInFile, "//")
                        If Temp = 1 Then
                            ItemLineInFile = ""              'first thing on line is a // comment
                        ElseIf Temp > 1 Then
                            ' A // counts as a comment only at the start or after a space, so text
                            ' such as "x//y" is kept. For example, "Speed, // old" becomes
                            ' "Speed," after the trim below.
                            If Mid(ItemLineInFile, Temp - 1, 1) = " " Then
                                ItemLineInFile = Left(ItemLineInFile, Temp - 1) 'don't remove end of words
                            End If
                        End If
                    End If
                End If

                ItemLineInFile = Trim(ItemLineInFile)
                ' [AUTHOR] text (section 9) takes each physical line by itself, with no
                ' continuation joining.
                If InNow = 9 Then Exit Do
                ' A trailing _ is dropped and the next line is glued on directly. A trailing comma
                ' gets a space, so "Name," followed by "cost(5)" reads "Name, cost(5)". A trailing
                ' | continues unchanged. Anything else ends the logical line, and since the text
                ' is re-trimmed each pass, a blank line after a comma just continues on.
                If ItemLineInFile.EndsWith("_") Then
                    ItemLineInFile = Left(ItemLineInFile, Len(ItemLineInFile) - 1)
                ElseIf ItemLineInFile.EndsWith(",") Then 'add space at end for commas
                    ItemLineInFile &= " "
                ElseIf ItemLineInFile.EndsWith("|") Then
                    'Do nothing.
                Else
                    Exit Do
                End If
            Loop

            'looks for a VERSION designator before anything else
            If DataFileVersion = 0 Then
                ' Only the first nonzero version= line counts, because this test is skipped once
                ' DataFileVersion is set. Val reads the leading number, so "version=3" gives 3,
                ' while "version=0" leaves the search open.
                If LCase(Left(ItemLineInFile, 8)) = "version=" Then
                    DataFileVersion = CInt(Val(Mid(ItemLineInFile, 9)))
                    ItemLineInFile = ""
                End If
            End If

            'looks for a PROGRAM designator before we start reading
            If InNow = 0 Then
                ' program=, incomplete and referencelib= are recognised only while InNow is 0,
                ' that is, before the first known header or after an unknown one. In any other
                ' section they pass on as ordinary data lines.
                If LCase(Left(ItemLineInFile, 8)) = "program=" Then
                    TargetedProgramVersion = Mid(ItemLineInFile, 9)
                    ItemLineInFile = ""
                End If
            End If

            'Are we marked as incomplete in [SETTINGS]?
            If InNow = 0 Then
                ' Any line starting with incomplete is consumed, but only a value of exactly yes
                ' after the = (in any case) produces the notice.
                If LCase(Left(ItemLineInFile, 10)) = "incomplete" Then
                    Temp = InStr(ItemLineInFile, "=")
                    If Temp > 0 Then
                        If LCase(Mid(ItemLineInFile, Temp + 1)) = "yes" Then
                            Notify(Indent() + "File is marked as Incomplete.", Priority.Blue)
                            WorkPrint(Indent() + "File is marked as Incomplete.", Priority.Blue)
                        End If
                    End If
                    ItemLineInFile = ""
                End If
            End If

            'Do we have a Reference Library?
            If InNow = 0 Then
                If LCase(Left(ItemLineInFile, 13)) = "referencelib=" Then
                    ' ReferenceLibrary takes the text after referencelib= as written, and a later
                    ' such line overwrites it.
                    ReferenceLibrary = Mid(ItemLineInFile, 14)
                    ItemLineInFile = ""
                End If
            End If

            ' Headers are acted on before the #IF handling below, so a header inside a false #IF
            ' block still switches sections. Each known header clears the line and resets
            ' CurrentCatName, so items are not filed under the previous section's category.
            If ItemLineInFile.StartsWith("[") Then     'test for header indicator
                Dim ReadingString As String = ""

                ' The first and last characters are stripped, so "[Skills]" compares as "SKILLS".
                ' A header missing its closing bracket loses its last letter and falls to Case
                ' Else.
                Select Case UCase(Mid(ItemLineInFile, 2, Len(ItemLineInFile) - 2))
                    Case "LANGUAGES", "LANGUAGE", "LANG"
                        InNow = InLanguages
                        ItemLineInFile = ""
                        CurrentCatName = ""
                        ReadingString = Indent() + "Reading Languages"
                    Case "CULTURES", "CULTURE", "CULTURAL FAMILIARITIES"
                        InNow = InCultures
                        ItemLineInFile = ""
                        CurrentCatName = ""
                        ReadingString = Indent() + "Reading Cultural Familiarities"
                    Case "FEATURES", "FEATURE"
                        InNow = InFeatures
                        ItemLineInFile = ""
                        CurrentCatName = ""
                        ReadingString = Indent() + "Reading Features"
                    Case "STATS", "ATTRIBUTES", "ATTR"
                        InNow = InStats
                        ItemLineInFile = ""
                        CurrentCatName = ""
                        ReadingString = Indent() + "Reading Attributes"
                    Case "ADS", "ADVANTAGES"
                        InNow = 1
                        ItemLineInFile = ""
                        CurrentCatName = ""
                        ReadingString = Indent() + "Reading Advantages"
                    Case "PERKS", "POWERS"
                        InNow = 4
                        ItemLineInFile = ""
                        CurrentCatName = ""
                        ReadingString = Indent() + "Reading Perks"
                    Case "DISADS", "DISADVANTAGES"
                        InNow = 2
                        ItemLineInFile = ""
                        CurrentCatName = ""
                        ReadingString = Indent() + "Reading Disadvantages"
                    Case "QUIRKS"
                        InNow = 3
                        ItemLineInFile = ""
                        CurrentCatName = ""
                        ReadingString = Indent() + "Reading Quirks"
                    Case "SKILLS"
                        InNow = 5
                        ItemLineInFile = ""
                        CurrentCatName = ""
                        ReadingString = Indent() + "Reading Skills"
                    Case "SPELLS"
                        InNow = 6
                        ItemLineInFile = ""
                        CurrentCatName = ""
                        ReadingString = Indent() + "Reading Spells"
                    Case "NEWPACKAGES", "TEMPLATES", "META-TRAITS"
                        InNow = 18
                        ItemLineInFile = ""
                        CurrentCatName = ""
                        ReadingString = Indent() + "Reading Templates"
                    Case "PACKAGES"
                        InNow = InPackages
                        ItemLineInFile = ""
                        CurrentCatName = ""
                        ReadingString = Indent() + "Reading Packages"
                    Case "EQUIPMENT", "EQUIP", "POSSESSIONS"
                        InNow = 13
                        ItemLineInFile = ""
                        CurrentCatName = ""
                        ReadingString = Indent() + "Reading Equipment"
                    Case "BODY", "BODIES", "BODYS"
                        InNow = 20
                        ItemLineInFile = ""
                        ReadingString = Indent() + "Reading Bodies"
                        CurrentCatName = ""
                    Case "GROUPS"
                        InNow = 7
                        ItemLineInFile = ""
                        CurrentCatName = ""
                        ReadingString = Indent() + "Reading Groups"
                    Case "LISTS"
                        InNow = 19
                        ItemLineInFile = ""
                        CurrentCatName = ""
                        ReadingString = Indent() + "Reading Lists"
                    Case "BONUS"
                        InNow = 8
                        ItemLineInFile = ""
                        CurrentCatName = ""
                        ReadingString = Indent() + "Reading Bonus"
                    Case "AUTHOR"
                        InNow = 9
                        ItemLineInFile = ""
                        CurrentCatName = ""
                        ReadingString = Indent() + "Reading Author"
                    Case "MODS", "MODIFIERS"
                        InNow = 10
                        ItemLineInFile = ""
                        CurrentCatName = ""
                        ReadingString = Indent() + "Reading Modifiers"
                    Case "SKILLCOSTS", "SKILLTYPES"
                        InNow = 14
                        ItemLineInFile = ""
                        CurrentCatName = ""
                        ReadingString = Indent() + "Reading Skill Types"
                    Case "SETTINGS"
                        InNow = 15
                        ItemLineInFile = ""
                        CurrentCatName = ""
                        ReadingString = Indent() + "Reading Settings"
                    Case "BASICDAMAGE"
                        InNow = 16
                        ItemLineInFile = ""
                        CurrentCatName = ""
                        ReadingString = Indent() + "Reading Basic Damage"
                        ' BASICDAMAGE and CONVERTDICE start from empty tables, so each such
                        ' section replaces what an earlier file defined instead of adding to it.
                        BasicDamageList.Clear()
                    Case "CONVERTDICE"
                        InNow = 17
                        ItemLineInFile = ""
                        CurrentCatName = ""
                        ReadingString = Indent() + "Reading Dice Conversions"
                        DamageBreaks.Clear()
                    Case "BODYIMAGES"
                        InNow = InBodyImages
                        ItemLineInFile = ""
                        CurrentCatName = ""
                        ReadingString = Indent() + "Reading Body Images"
                    Case "ICONS", "SYMBOLS", "SYMBOL", "ICON"
                        InNow = 24
                        ItemLineInFile = ""
                        CurrentCatName = ""
                        ReadingString = Indent() + "Reading Symbols/Flags"
                    Case "BONUSCLASSES"
                        InNow = InBonusClasses
                        ItemLineInFile = ""
                        CurrentCatName = ""
                        ReadingString = Indent() + "Reading Bonus Classes"
                    Case "WIZARDS"
                        InNow = InWizards
                        ItemLineInFile = ""
                        CurrentCatName = ""
                        ReadingString = Indent() + "Reading Wizards"
                    Case "HITTABLES"
                        InNow = 28
                        ItemLineInFile = ""
                        CurrentCatName = ""
                        ReadingString = Indent() + "Reading Hit Tables"
                    Case Else
                        ' An unknown header keeps its text in ItemLineInFile. It is not a
                        ' directive and has no unbalanced parentheses, so it reaches the dispatch
                        ' below, where section 0 ignores it.
                        InNow = 0
                        ReadingString = Indent() + "Reading Unknown section"
                        CurrentCatName = ""
                        If EngineConfig.CurrentlyVerbose = True Then
                            Notify("Unknown File Section Encountered: " & ItemLineInFile, Priority.Red)
                            Notify(Indent(1) & "Line # " & CStr(EngineConfig.ReadingLineNumber), Priority.Blue)
                        End If
                End Select

                WorkPrint(ReadingString, Priority.Green)

                ' The item counter restarts for the new section.
                BytesRead = 0
            End If

            If (ItemLineInFile <> "") AndAlso (InNow = 9) Then      'this is needed because we don't build with comma-handling for this section yet...
                'do nothing
            End If

            ' Each #IF pushes a tracker onto LibIfBlocks. While the top tracker is false, every
            ' other line is blanked here, so nothing below sees it.
            If ItemLineInFile <> "" Then        'this handles ifdef/endif/elseif/else quickly

                If ItemLineInFile.ToUpper.StartsWith("#IF") Then
                    ' A block nested inside a false block can never become true. It is forced
                    ' false and marked as already having had its true branch, so no #ELSE or
                    ' #ELSEIF inside it can switch it on. It is still pushed so that its #END pops
                    ' the right entry.
                    Dim OuterIsTrue As Boolean = (CurrentBlock Is Nothing) OrElse CurrentBlock.BlockIsTrue
                    CurrentBlock = New IfBlockTracker
                    LibIfBlocks.Add(CurrentBlock)
                    CurrentBlock.BlockText = ItemLineInFile
                    CurrentBlock.BlockIsTrue = EvaluateIFLine(ItemLineInFile)
                    If Not OuterIsTrue Then
                        CurrentBlock.BlockIsTrue = False
                        CurrentBlock.AlreadyHadTrueBlock = True
                    End If
                    If CurrentBlock.BlockIsTrue = True Then
                        'do nothing
                    Else
                        CurrentBlock.SkippingTo = SkippingToWhat.NextElse
                    End If
                    ItemLineInFile = ""
                End If

                ' #ELSE, #END and line blanking apply only while a block is open. With none open,
                ' those lines go on to the directive handling below.
                If Not CurrentBlock Is Nothing Then
                    ' This test also matches #ELSEIF. Once any branch of the block has been true,
                    ' every later #ELSE or #ELSEIF leaves it false. Otherwise #ELSEIF is evaluated
                    ' and a plain #ELSE turns the block on. Example: #IF false, #ELSEIF true,
                    ' #ELSE gives false, then true, then false.
                    If ItemLineInFile.ToUpper.StartsWith("#ELSE") Then
                        If CurrentBlock.BlockIsTrue Then
                            CurrentBlock.BlockIsTrue = False
                            CurrentBlock.AlreadyHadTrueBlock = True
                            CurrentBlock.SkippingTo = SkippingToWhat.NextEndIf
                        Else
                            If CurrentBlock.AlreadyHadTrueBlock = True Then
                                'do nothing
                            Else
                                If ItemLineInFile.ToUpper.StartsWith("#ELSEIF") Then
                                    CurrentBlock.BlockIsTrue = EvaluateIFLine(ItemLineInFile)
                                Else
                                    CurrentBlock.BlockIsTrue = True
                                End If
                                If CurrentBlock.BlockIsTrue = True Then
                                    'do nothing
                                Else
                                    CurrentBlock.SkippingTo = SkippingToWhat.NextEndIf
                                End If
                            End If
                        End If
                        ItemLineInFile = ""
                    ElseIf ItemLineInFile.ToUpper.StartsWith("#END") Then
                        ' #END removes the top tracker and makes the one beneath it current, or
                        ' Nothing once the stack is empty.
                        StackIndex = LibIfBlocks.Count
                        If StackIndex = 0 Then
                            If EngineConfig.CurrentlyVerbose = True Then
                                Notify("Command: " & ItemLineInFile, Priority.Red)
                                Notify(Indent(1) & String.Format("Warning: #END without corresponding #IF!"), Priority.Red)
                                Notify(Indent(1) & "Line # " & CStr(EngineConfig.ReadingLineNumber), Priority.Blue)
                            End If
                        Else
                            LibIfBlocks.Remove(StackIndex)
                            StackIndex = LibIfBlocks.Count
                            If StackIndex > 0 Then
                                CurrentBlock = CType(LibIfBlocks(LibIfBlocks.Count), IfBlockTracker)
                            Else
                                CurrentBlock = Nothing
                            End If
                        End If

                        ItemLineInFile = ""
                    Else
                        If CurrentBlock.BlockIsTrue = True Then
                            'do nothing
                        Else
                            ' Lines inside a false branch are discarded here, whatever section is
                            ' active.
                            ItemLineInFile = ""
                        End If
                    End If
                End If

            End If

            'process line if we did not already try to
            'Note we already removed "*" comment lines above.
            If ItemLineInFile.StartsWith("#") Then        'it's a directive
                ' A remaining line starting with # is a directive. DoCommand runs it, with the
                ' file name, unless DirectivePrecheck returns True, in which case the line is left
                ' in place for the checks below.
                If DirectivePrecheck(ItemLineInFile) Then      'I'm inside an #IF/#END that's doesn't evaluate to TRUE.. skip this line
                Else
                    DoCommand(ItemLineInFile, FileToLoadName)
                    ItemLineInFile = ""
                End If
            End If

            ' Lines whose ( and ) counts differ are dropped instead of being passed to the item
            ' parsers, except in [AUTHOR]. For example, "Sword(2" has one ( and no ) and is
            ' discarded, with a warning when verbose.
            If (ItemLineInFile <> "") AndAlso (InNow <> 9) AndAlso (InCount(ItemLineInFile, ")") <> InCount(ItemLineInFile, "(")) Then
                If EngineConfig.CurrentlyVerbose = True Then
                    Dim TempStr As String
                    TempStr = My.Resources.library_loadBook_MismatchedParens
                    TempStr = "Line: {0}\n\indentWarning: Mismatched parens:\n\indentThere are {1} '(' and {2} ')'."
                    ' The placeholders are filled in order: {0} the line, {1} the count of (, {2}
                    ' the count of ).
                    TempStr = FormatString(TempStr, ItemLineInFile, InCount(ItemLineInFile, "("), InCount(ItemLineInFile, ")"))
                    WorkPrintAndNotify(TempStr, Priority.Red)
                    Notify(Indent(1) & "Line # " & CStr(EngineConfig.ReadingLineNumber), Priority.Blue)
                End If
                ItemLineInFile = "" 'check what we're doing so we don't bomb the application 
            End If

            If ItemLineInFile <> "" Then
                ' Dispatches the finished line by section. Sections 0, 8 and 9 take no action on
                ' their lines.
                Select Case InNow

                    Case 0 : 'we don't know what we are reading, so we shouldn't do anything here.

                    Case 9 : 'reads the first paragraph after [AUTHOR]

                    Case 8 : 'reads the first paragraph after [BONUS]

                    Case InStats
                        ' A <...> line opens a category. Its name, blank if the header is
                        ' malformed, applies to every following item until the next category or
                        ' section header.
                        If ItemLineInFile.StartsWith("<") Then
                            CurrentCatName = AddCategoryFromDataFile(InNow, ItemLineInFile)
                        Else
                            BytesRead += 1
                            ' Every 50th item in a section adds a progress dot to MsgLine.
                            If BytesRead Mod 50 = 0 Then
                                MsgLine &= "."
                            End If
                            AddItemFromDataFile(InNow, ItemLineInFile, CurrentCatName, DataFileVersion, FileToLoadName)
                        End If

                    ' Handled like stats for advantages, disadvantages, quirks, perks, skills,
                    ' spells, equipment, templates, cultures, languages and features.
                    ' AddCategoryFromDataFile maps each of these section codes to its own category
                    ' type.
                    Case 1, 2, 3, 4, 5, 6, 13, 18, InCultures, InLanguages, InFeatures
                        If ItemLineInFile.StartsWith("<") Then
                            CurrentCatName = AddCategoryFromDataFile(InNow, ItemLineInFile)
                        Else
                            BytesRead += 1
                            If BytesRead Mod 50 = 0 Then
                                MsgLine &= "."
                            End If
                            AddItemFromDataFile(InNow, ItemLineInFile, CurrentCatName, DataFileVersion, FileToLoadName)
                        End If

                    Case InBody
                        'Bug Log #1
                        If ItemLineInFile.StartsWith("<") Then
                            ' A body header names the body that the following lines build. If a
                            ' body with that name already exists (compared in lower case), it is
                            ' removed first, so a later file's definition replaces the old one
                            ' instead of extending it.
                            CurrentCatName = ReturnCatName(ItemLineInFile)
                            If Bodies.Contains(CurrentCatName.ToLower()) Then
                                If EngineConfig.CurrentlyVerbose = True Then
                                    Notify("Body '" & CurrentCatName & "' already exists. It will be replaced.", Priority.Blue)
                                    Notify(Indent(1) & "Line # " & CStr(EngineConfig.ReadingLineNumber), Priority.Blue)
                                End If
                                Bodies.Remove(CurrentCatName.ToLower())
                            End If
                        Else
                            BytesRead += 1
                            If BytesRead Mod 50 = 0 Then
                                MsgLine &= "."
                            End If
                            AddBodyFromDataFile(ItemLineInFile, CurrentCatName, FileToLoadName)
                        End If

                    Case InMods

                        If ItemLineInFile.StartsWith("<") Then
                            ' Modifiers, groups, lists, body images, wizards and hit tables read
                            ' category names with ReturnCatName only, so no Category entry is
                            ' registered for them.
                            CurrentCatName = ReturnCatName(ItemLineInFile)
                        Else
                            BytesRead += 1
                            If BytesRead Mod 50 = 0 Then
                                MsgLine &= "."
                            End If
                            ' DataFileVersion is passed to the modifier and item parsers, along
                            ' with the file name.
                            AddModItemFromDataFile(ItemLineInFile, CurrentCatName, DataFileVersion, FileToLoadName)
                        End If

                    Case 7
                        'skip over first line
                        If ItemLineInFile.StartsWith("<") Then          'has a category
                            CurrentCatName = ReturnCatName(ItemLineInFile)
                        Else
                            AddRefItemFromDataFile(ItemLineInFile, CurrentCatName)
                        End If

                    Case InLists

                        'skip over first line
                        If ItemLineInFile.StartsWith("<") Then          'has a category
                            CurrentCatName = ReturnCatName(ItemLineInFile)
                        Else
                            AddListItemFromDataFile(ItemLineInFile, CurrentCatName)
                        End If

                    Case 11

                    ' Skill types, settings, basic damage, dice conversions, symbols and bonus
                    ' classes take each line whole, with no category headers.
                    Case 14 : AddSkillTypeItemFromDataFile(ItemLineInFile)

                    Case 15 : HandleSettingChange(ItemLineInFile, FileToLoadName)

                    Case 16 : AddBasicDamageFromDataFile(ItemLineInFile)

                    Case 17 : AddDamageBreakFromDataFile(ItemLineInFile)

                    Case InBodyImages
                        If ItemLineInFile.StartsWith("<") Then
                            CurrentCatName = ReturnCatName(ItemLineInFile)
                        Else
                            AddBodyImageReferenceFromDataFile(ItemLineInFile, CurrentCatName)
                        End If

                    Case 24 : AddSymbolFromDataFile(ItemLineInFile)

                    Case InBonusClasses : AddBonusClassFromDataFile(ItemLineInFile)

                    Case InWizards : 'skip over first line
                        If ItemLineInFile.StartsWith("<") Then          'has a category
                            CurrentCatName = ReturnCatName(ItemLineInFile)
                        Else
                            AddWizardFromDataFile(ItemLineInFile, CurrentCatName, FileToLoadName)
                        End If

                    Case InHitTables : 'skip over first line
                        If ItemLineInFile.StartsWith("<") Then          'has a category
                            CurrentCatName = ReturnCatName(ItemLineInFile)
                            ' Same replacement rule as bodies: an existing hit table with this
                            ' lower-cased name is removed before its lines are read again.
                            If HitTables.Contains(CurrentCatName.ToLower()) Then
                                If EngineConfig.CurrentlyVerbose = True Then
                                    Notify("HitTable '" & CurrentCatName & "' already exists. It will be replaced.", Priority.Blue)
                                    Notify(Indent(1) & "Line # " & CStr(EngineConfig.ReadingLineNumber), Priority.Blue)
                                End If
                                HitTables.Remove(CurrentCatName.ToLower())
                            End If
                        Else
                            AddHitTableFromDataFile(ItemLineInFile, CurrentCatName, FileToLoadName)
                        End If

                End Select

            End If

        Loop

        ' Closing the file, clearing the line number and popping the indent undo the setup done
        ' before the read loop.
        ourFile.FileClose()
        EngineConfig.ReadingLineNumber = 0
        PopIndent()
    End Sub

    ''' <summary>
    ''' Pulls the name out of a &lt;...&gt; category header. The name is the second of three fields
    ''' after splitting on &lt; and &gt;, trimmed. If the split does not give exactly three fields,
    ''' the method warns when verbose and returns the whole input line unchanged.
    ''' </summary>
    Public Function ReturnCatName(ByVal LineToAdd As String) As String

        Dim p As New Parser
        Dim CatName As String = LineToAdd

        'Get rid of the initial < and ending >
        p.ParseWithMatching(CatName, "<>", ParserMatch.QuotesParens)
        If p.NumFields() <> 3 Then
            If EngineConfig.CurrentlyVerbose = True Then
                Dim gt As String = My.Resources.library_loadBook_BadHeader
                gt = FormatString(gt, LineToAdd)
                Notify(gt, Priority.Red)
                Notify(Indent(1) & "Line # " & CStr(EngineConfig.ReadingLineNumber), Priority.Blue)
            End If
            Return CatName
        Else
            CatName = Trim(p.Field(2)) 'later we may not want to change cases
        End If

        Return CatName

    End Function

    ''' <summary>
    ''' Splits a category header into a name and an optional code. CatName is cleared first, so
    ''' every failure returns it blank, which is how AddCategoryFromDataFile detects a bad header.
    ''' CatCode is written only when a code is present; otherwise it keeps the caller's value.
    ''' </summary>
    Public Sub ReturnCatNameAndCode(ByVal LineToAdd As String, ByRef CatName As String, ByRef CatCode As String)

        Dim p As New Parser

        CatName = ""
        Dim TempCatName As String = LineToAdd
        p.ParseWithMatching(TempCatName, "<>", ParserMatch.QuotesParens)
        If p.NumFields() <> 3 Then
            If EngineConfig.CurrentlyVerbose = True Then
                Dim gt As String = My.Resources.library_loadBook_BadHeader
                gt = FormatString(gt, LineToAdd)
                Notify(gt, Priority.Red)
                Notify(Indent(1) & "Line # " & CStr(EngineConfig.ReadingLineNumber), Priority.Blue)
            End If
            Exit Sub
        Else
            TempCatName = Trim(p.Field(2)) 'later we may not want to change cases
        End If

        ' Exactly two fields on : separate the name from the code. For example, <"Melee": ML>
        ' gives the name "Melee" and the code ML. Any other field count leaves the text whole as
        ' the name.
        p.ParseWithMatching(TempCatName, ":", ParserMatch.QuotesParens)
        If p.NumFields() = 2 Then
            CatCode = Trim(p.Field(2))
            TempCatName = Trim(p.Field(1))
        End If

        ' Surrounding quotes are removed when the name splits into three parts on a quote
        ' character. An unquoted name (one field) is kept as it is. Any other count, such as a
        ' single stray quote, is reported and leaves CatName blank.
        p.ParseWithMatching(TempCatName, Chr(34), ParserMatch.None)
        If p.NumFields() <> 3 Then
            If p.NumFields() <> 1 Then
                If EngineConfig.CurrentlyVerbose = True Then
                    Dim gt As String = My.Resources.library_loadBook_BadHeader
                    gt = FormatString(gt, LineToAdd)
                    Notify(gt, Priority.Red)
                    Notify(Indent(1) & "Line # " & CStr(EngineConfig.ReadingLineNumber), Priority.Blue)
                End If
                Exit Sub
            End If
        Else
            TempCatName = Trim(p.Field(2))
        End If

        CatName = Trim(TempCatName)
    End Sub

    ''' <summary>
    ''' Registers a category from a &lt;...&gt; header under the item type of the current section.
    ''' It returns the category's name for use as CurrentCatName, or an empty string when the header
    ''' can't be parsed. A section code not listed here leaves the type at 0.
    ''' </summary>
    Public Function AddCategoryFromDataFile(ByVal inNow As Integer, ByVal LineToAdd As String) As String

        Dim CatName As String = ""
        Dim CatCode As String = ""
        Dim TempIType As Integer
        Dim CatTypeString As String
        Dim TargetCat As Category

        Select Case inNow
            Case InStats
                TempIType = 1
                CatTypeString = "Stats"
            Case InCultures
                TempIType = 3
                CatTypeString = "Cultural Familiarities"
            Case InLanguages
                TempIType = 2
                CatTypeString = "Languages"
            Case InFeatures
                TempIType = 8
                CatTypeString = "Features"
            Case 1   'Advantages
                TempIType = 4
                CatTypeString = "Ads"
            Case 4   'Perks
                TempIType = 5
                CatTypeString = "Perks"
            Case 2   'Disadvantages
                TempIType = 6
                CatTypeString = "Disads"
            Case 3   'Quirks
                TempIType = 7
                CatTypeString = "Quirks"
            Case 5   'Skills
                TempIType = 9
                CatTypeString = "Skills"
            Case 6   'Spells
                TempIType = 10
                CatTypeString = "Spells"
            Case 13   'Equipment
                TempIType = 11
                CatTypeString = "Equipment"
            Case 18   'Templates
                TempIType = 12
                CatTypeString = "Templates"
        End Select

        TargetCat = New Category
        ReturnCatNameAndCode(LineToAdd, CatName, CatCode)
        ' Returning before Cats.Add means a malformed header registers nothing, and the items that
        ' follow get a blank category.
        If CatName = "" Then Return ""
        TargetCat.ItemType = TempIType
        TargetCat.Name = CatName
        TargetCat.Code = CatCode

        Cats.Add(TargetCat)
        ' If Cats.ErrorCode is 1 after the add and this header carries a nonblank code that
        ' differs from the code of the category held under TargetCat.CollectionKey, that category
        ' takes the new code. Otherwise the held entry is left as it is.
        If (Cats.ErrorCode = 1) AndAlso (CatCode <> "") AndAlso (Cats(TargetCat.CollectionKey).Code <> CatCode) Then
            Cats(TargetCat.CollectionKey).Code = CatCode
        End If

        Return TargetCat.Name

    End Function

    ''' <summary>
    ''' On each call, builds a new sorted list of every loaded body's name, keyed by the body's
    ''' CollectionKey. Bodies itself is not changed.
    ''' </summary>
    Public Function BodyTypes() As SortedStringCollection

        Dim BodyTypeList As New SortedStringCollection
        Dim TempBody As Body

        For Each TempBody In Bodies
            BodyTypeList.Add(TempBody.Name, TempBody.CollectionKey)
        Next

        Return BodyTypeList

    End Function

End Class
