' Writes the library's entire in-memory collection out as a GDF data file, and supplies the
' routines that load bonus classes, symbols, body image references and list items one line at a
' time while a data file is read, plus removal of items and modifiers. WriteGDFFile builds a
' header, then writes each block in a fixed frame: bracketed block name, start marker, one line
' per entry, a blank line and the stop marker. Modifiers go through ReturnGDFModTagString and
' traits and wizards through the helper module. The data-file loaders report problems only when
' the engine is verbose, and they replace an existing entry that has the same key, so the last
' definition read wins.
#Region "Imports statements"

Imports System.IO
Imports System.Text
Imports System.Xml.Serialization
Imports System.Drawing
Imports Microsoft.VisualBasic.FileIO

#End Region

Partial Public Class GCALibrary

#Region "Contained instances"

#End Region

#Region "Public properties"

#End Region

#Region "General information"

#End Region

#Region "Write methods"

    ''' <summary>
    ''' The writer is opened in Overwrite mode, so any existing file at OutputFile is replaced. The
    ''' two Boolean flags only gate two groups of lines inside [Settings]; every other block is
    ''' always written, even when its collection is empty, in which case it holds just the blank
    ''' line between its markers.
    ''' </summary>
    Public Sub WriteGDFFile(ByVal OutputFile As String, ByVal IncludeCampaignSettings As Boolean, ByVal IncludeRulesSettings As Boolean)

        ' Purpose: called when the user wants to completely output the collection to a file, rather than append changes to the original file

        ' Note: this routine does not output the [GURPS]/[END] tags, so it can be built using multiple data files.

        ' Declare procedure level variables
        Dim Seg100 As String = ""

        ' Markers
        Dim BlockStartMarker As String = "********************************************************************************\[START]"
        ' The start and stop markers share the same run of asterisks and differ only in their
        ' suffix; SegMarker is the bare run that closes the comment box in the [AUTHOR] block.
        Dim BlockEndMarker As String = "********************************************************************************\[STOP]"
        Dim SegMarker As String = "********************************************************************************"

        ' Initialize variables
        Dim myWriter As New FileWriter

        ' Open and initialize the output file
        myWriter.FileOpen(OutputFile, FileWriter.WriteMode.Overwrite)

        ' Write out the header
        Seg100 = "Encoding=UTF-8" & vbNewLine
        ' The whole header, including the [AUTHOR] box, is accumulated in Seg100 and written by
        ' the single WriteLine at the end of the box; Seg100 is reused afterwards as the per-line
        ' buffer for the skill, damage and dice blocks.
        Seg100 &= "Version=3" & vbNewLine  ' required as first value in the file.
        Seg100 &= "* The version information above MUST be the first line of the data file, " & vbNewLine
        Seg100 &= "* or the first line AFTER the 'Encoding=UTF-8' line, when that is included." & vbNewLine
        Seg100 &= vbNewLine
        Seg100 &= "Description=Data file created by Build Campaign Book in GCA5." & vbNewLine
        Seg100 &= "Program=" & modConstants.VersionLong & vbNewLine

        ' The referencelib and referencebooks lines appear only when a reference library is set.
        ' MyDataFiles is read from index 1, so element 0 is never written. Each name passes
        ' through EncloseInQuotes and is followed by a comma, and RemoveFromEnd then drops the
        ' final comma; with files A and B the line becomes the two quoted names joined by a single
        ' comma.
        If Me.ReferenceLibrary <> "" Then
            Seg100 &= "referencelib=" & Me.ReferenceLibrary & vbNewLine
            Seg100 &= "referencebooks="
            For I = 1 To UBound(MyDataFiles)
                Seg100 &= modTools.EncloseInQuotes(MyDataFiles(I)) & ","
            Next I
            Seg100 = modTools.RemoveFromEnd(Seg100, ",", True)
            Seg100 &= vbNewLine
        End If

        ' A blank line separates the header values from the [AUTHOR] block.
        Seg100 &= vbNewLine

        ' Every line in the box starts with an asterisk. The creation date comes from Today's long
        ' date format, so its wording follows the current culture.
        Seg100 &= "[AUTHOR]" & vbNewLine
        Seg100 &= BlockStartMarker & vbNewLine
        Seg100 &= "*" & vbNewLine
        Seg100 &= "* GURPS® Character Assistant Data File" & vbNewLine
        Seg100 &= "* Created: " & Today.ToLongDateString & vbNewLine
        Seg100 &= "* Requires GCA v5 or later!" & vbNewLine
        Seg100 &= "*" & vbNewLine
        Seg100 &= "* Built from:" & vbNewLine
        For I = 1 To UBound(MyDataFiles)
            Seg100 &= "*     " & MyDataFiles(I) & vbNewLine
        Next I
        Seg100 &= "*" & vbNewLine
        Seg100 &= SegMarker & vbNewLine

        myWriter.WriteLine(Seg100)

        myWriter.WriteLine(BlockEndMarker)

        ' Write the settings out
        If Me.Settings IsNot Nothing Then

            myWriter.WriteLine("[Settings]")
            myWriter.WriteLine(BlockStartMarker)

            ' Campaign values are written only when the caller asks for them.
            If IncludeCampaignSettings Then

                myWriter.WriteLine("CampaignName=" & Me.Settings.CampaignName)
                myWriter.WriteLine("DefaultTL=" & Me.Settings.DefaultTL)
                myWriter.WriteLine("BasePoints=" & Me.Settings.BasePoints.ToString)
                myWriter.WriteLine("DisadLimit=" & Me.Settings.DisadLimit.ToString)
                myWriter.WriteLine("QuirkLimit=" & Me.Settings.QuirkLimit.ToString)
                myWriter.WriteLine("HasDisadLimit=" & Me.Settings.HasDisadLimit.ToString)
                myWriter.WriteLine("HasQuirkLimit=" & Me.Settings.HasQuirkLimit.ToString)

            End If

            ' Rule switches are written only when the caller asks for them; numeric and Boolean
            ' values go out through ToString.
            If IncludeRulesSettings Then

                myWriter.WriteLine("RuleOf=" & Me.Settings.RuleOf.ToString)
                myWriter.WriteLine("GlobalRuleOf=" & Me.Settings.GlobalRuleOf.ToString)
                myWriter.WriteLine("UseDiceAddsConversion=" & Me.Settings.UseDiceAddsConversion.ToString)
                myWriter.WriteLine("ModMultPercents=" & Me.Settings.ModMultPercents.ToString)
                myWriter.WriteLine("AllowNonIQOptSpecs=" & Me.Settings.AllowNonIQOptSpecs.ToString)
                myWriter.WriteLine("NoDefaultLevelDiscount=" & Me.Settings.NoDefaultLevelDiscount.ToString)
                myWriter.WriteLine("AllowStackingFortify=" & Me.Settings.AllowStackingFortify.ToString)
                myWriter.WriteLine("AllowStackingDeflect=" & Me.Settings.AllowStackingDeflect.ToString)
                myWriter.WriteLine("ModMaxNegPercentLimit=" & Me.Settings.ModMaxNegPercentLimit.ToString)
                myWriter.WriteLine("AllowHalfPointSpells=" & Me.Settings.AllowHalfPointSpells.ToString)

            End If

            ' The NeedsDefaultLevel and NeedsDefaultValue lines are written whenever Settings
            ' exists, whatever the two flags say.
            myWriter.WriteLine("NeedsDefaultLevelStats=" & Me.Settings.NeedsDefaultLevelStats.ToString)
            myWriter.WriteLine("NeedsDefaultLevelAds=" & Me.Settings.NeedsDefaultLevelAds.ToString)
            myWriter.WriteLine("NeedsDefaultLevelSkills=" & Me.Settings.NeedsDefaultLevelSkills.ToString)
            myWriter.WriteLine("NeedsDefaultLevelSpells=" & Me.Settings.NeedsDefaultLevelSpells.ToString)
            myWriter.WriteLine("NeedsDefaultLevelEquipment=" & Me.Settings.NeedsDefaultLevelEquipment.ToString)
            myWriter.WriteLine("NeedsDefaultLevelManeuvers=" & Me.Settings.NeedsDefaultLevelManeuvers.ToString)
            myWriter.WriteLine("NeedsDefaultValueStats=" & Me.Settings.NeedsDefaultValueStats.ToString)
            myWriter.WriteLine("NeedsDefaultValueAds=" & Me.Settings.NeedsDefaultValueAds.ToString)
            myWriter.WriteLine("NeedsDefaultValueSkills=" & Me.Settings.NeedsDefaultValueSkills.ToString)
            myWriter.WriteLine("NeedsDefaultValueSpells=" & Me.Settings.NeedsDefaultValueSpells.ToString)
            myWriter.WriteLine("NeedsDefaultValueEquipment=" & Me.Settings.NeedsDefaultValueEquipment.ToString)
            myWriter.WriteLine("NeedsDefaultValueManeuvers=" & Me.Settings.NeedsDefaultValueManeuvers.ToString)
            myWriter.WriteLine("")

            myWriter.WriteLine(BlockEndMarker)

        End If

        '[SkillTypes]
        myWriter.WriteLine("[SkillTypes]")
        myWriter.WriteLine(BlockStartMarker)

        Dim sourceSkillCosts As SkillCosts
        ' Each skill type becomes one comma-separated line. adds() is omitted when Adds equals
        ' "1", and zeropointsokay() and subzero() appear only when True, carrying the text True.
        ' Example: name E, costs 1/2/4, base -1, adds 1, defaultstat X, relname Y with both flags
        ' off gives E,cost(1/2/4),base(-1),defaultstat(X),relname(Y) once the trailing comma is
        ' removed.
        For Each sourceSkillCosts In Me.SkillTypes
            Seg100 = sourceSkillCosts.Name & ","
            Seg100 &= "cost(" & sourceSkillCosts.Costs & "),"
            Seg100 &= "base(" & sourceSkillCosts.BaseAdj & "),"
            If Not (sourceSkillCosts.Adds = "1") Then
                Seg100 &= "adds(" & sourceSkillCosts.Adds & "),"
            End If
            Seg100 &= "defaultstat(" & sourceSkillCosts.DefaultStat & "),"
            Seg100 &= "relname(" & sourceSkillCosts.RelName & "),"
            If sourceSkillCosts.ZeroPointsOkay Then Seg100 &= "zeropointsokay(" & sourceSkillCosts.ZeroPointsOkay & "),"
            If sourceSkillCosts.SubZero Then Seg100 &= "subzero(" & sourceSkillCosts.SubZero & "),"
            Seg100 = modTools.RemoveFromEnd(Seg100, ",", True)
            myWriter.WriteLine(Seg100)
        Next

        myWriter.WriteLine("")
        myWriter.WriteLine(BlockEndMarker)

        ' [BasicDamage]
        myWriter.WriteLine("[BasicDamage]")
        myWriter.WriteLine(BlockStartMarker)

        Dim sourceBD As BasicDamage
        ' Each BasicDamage row joins the base and add with a d and no sign added, so ST 10 with
        ' thrust 1 and -2 and swing 1 and 0 gives st(10),thr(1d-2),sw(1d0).
        For Each sourceBD In Me.BasicDamageList
            Seg100 = "st(" & sourceBD.ST & "),"
            Seg100 = Seg100 & "thr(" & sourceBD.THBase & "d" & sourceBD.THAdd & "),"
            Seg100 = Seg100 & "sw(" & sourceBD.SWBase & "d" & sourceBD.SWAdd & "),"
            Seg100 = modTools.RemoveFromEnd(Seg100, ",", True)
            myWriter.WriteLine(Seg100)
        Next

        myWriter.WriteLine("")
        myWriter.WriteLine(BlockEndMarker)


        '[ConvertDice]
        myWriter.WriteLine("[ConvertDice]")
        myWriter.WriteLine(BlockStartMarker)

        Dim sourceDB As DamageBreak
        ' Each DamageBreak becomes break(), adddice() and subtract() on one line, with the
        ' trailing comma trimmed the same way as in the blocks above.
        For Each sourceDB In Me.DamageBreaks
            Seg100 = "break(" & sourceDB.Break & "),"
            Seg100 = Seg100 & "adddice(" & sourceDB.AddDice & "),"
            Seg100 = Seg100 & "subtract(" & sourceDB.Subtract & "),"
            Seg100 = modTools.RemoveFromEnd(Seg100, ",", True)
            myWriter.WriteLine(Seg100)
        Next

        myWriter.WriteLine("")
        myWriter.WriteLine(BlockEndMarker)

        ' traits by type blocks [Advantages], [Skills], etc.
        For I As Integer = 1 To InStats
            myWriter.WriteLine(String.Format("[{0}]", modHelperFunctions.ReturnListNameNew(I)))
            myWriter.WriteLine(BlockStartMarker)
            For Each tMyTrait As SystemTrait In Me.ItemsByType(I)
                myWriter.WriteLine(modHelperFunctions.ReturnGDFTraitTagString(tMyTrait))
            Next
            myWriter.WriteLine("")
            myWriter.WriteLine(BlockEndMarker)
        Next

        ' Wizards
        myWriter.WriteLine("[Wizards]")
        myWriter.WriteLine(BlockStartMarker)

        ' Wizards are held as SystemTrait objects, so they go through the same trait serializer as
        ' the typed blocks.
        For Each tMyTrait As SystemTrait In Me.Wizards
            myWriter.WriteLine(modHelperFunctions.ReturnGDFTraitTagString(tMyTrait))
        Next

        myWriter.WriteLine("")
        myWriter.WriteLine(BlockEndMarker)

        ' Groups
        myWriter.WriteLine("[Groups]")
        myWriter.WriteLine(BlockStartMarker)

        Dim tGroup As Group
        Dim tMyGroupNames As Collection
        Dim tRefItem As RefItem
        Dim tOutLine As String
        Dim tPrefix As String
        Dim tMyGroupName As String

        ' Each group is written as a <name> header followed by its members, read by 1-based
        ' position. A member line is the name, with " (NameExt)" added when NameExt is not empty,
        ' and the type prefix plus a colon in front when ReturnListPrefix gives one; Axe with
        ' extension Great and prefix EQ becomes EQ:Axe (Great).
        tMyGroupNames = Me.Groups.AllGroupNames
        For Each tMyGroupName In tMyGroupNames
            myWriter.WriteLine(String.Format("<{0}>", tMyGroupName))
            tGroup = Me.Groups.Item(tMyGroupName)
            For J As Integer = 1 To tGroup.Count
                tRefItem = tGroup.Item(J)
                tOutLine = tRefItem.Name
                If Not tRefItem.NameExt = "" Then
                    tOutLine &= " (" & tRefItem.NameExt & ")"
                End If
                tPrefix = modHelperFunctions.ReturnListPrefix(tRefItem.ItemType)
                If Not tPrefix = "" Then
                    tOutLine = tPrefix & ":" & tOutLine
                End If
                myWriter.WriteLine(tOutLine)
            Next J
            myWriter.WriteLine("")
        Next

        myWriter.WriteLine("")
        myWriter.WriteLine(BlockEndMarker)

        ' Lists
        myWriter.WriteLine("[Lists]")
        myWriter.WriteLine(BlockStartMarker)

        Dim tGroupedList As GroupedList
        Dim tMyStringGroupNames As Collection
        Dim tContents As String
        Dim tMyStringName As String

        ' Each named list is written as a <name> header followed by its entries exactly as stored,
        ' so lines added through AddListItemFromDataFile come back out unchanged.
        tMyStringGroupNames = Me.Lists.AllGroupNames
        For Each tMyStringName In tMyStringGroupNames
            myWriter.WriteLine(String.Format("<{0}>", tMyStringName))
            tGroupedList = Me.Lists.Item(tMyStringName)
            For I = 1 To tGroupedList.Count
                tContents = tGroupedList(I)
                myWriter.WriteLine(tContents)
            Next I
            myWriter.WriteLine("")
        Next

        myWriter.WriteLine("")
        myWriter.WriteLine(BlockEndMarker)

        'Modifiers
        myWriter.WriteLine("[Modifiers]")
        myWriter.WriteLine(BlockStartMarker)

        ' Modifiers are serialized by ReturnGDFModTagString below, one per line.
        For Each tMod As GCAModifier In Me.Mods
            myWriter.WriteLine(ReturnGDFModTagString(tMod))
        Next

        myWriter.WriteLine("")
        myWriter.WriteLine(BlockEndMarker)

        ' Bodies
        myWriter.WriteLine("[Bodies]")
        myWriter.WriteLine(BlockStartMarker)

        Dim tBody As Body
        Dim tItem As BodyItem
        Dim tString As String
        ' Each body gets a <name> header, a description() line with the description placed inside
        ' the parentheses as it stands, and then one line per BodyItem from its ToString.
        For Each tBody In Me.Bodies
            myWriter.WriteLine(String.Format("<{0}>", tBody.Name))
            myWriter.WriteLine(String.Format("description({0})", tBody.Description))
            For Each tItem In tBody
                tString = tItem.ToString
                myWriter.WriteLine(tString)
            Next tItem
            myWriter.WriteLine("")
        Next tBody

        myWriter.WriteLine("")
        myWriter.WriteLine(BlockEndMarker)

        ' Body Image references
        myWriter.WriteLine("[BodyImages]")
        myWriter.WriteLine(BlockStartMarker)

        Dim tImage As BodyImage
        ' The references are read by 1-based position and cast to BodyImage. The written value is
        ' ShortFilename, whereas AddBodyImageReferenceFromDataFile fills FileName.
        For I = 1 To Me.BodyImageReferences.Count
            tImage = CType(Me.BodyImageReferences.Item(I), BodyImage)
            myWriter.WriteLine(String.Format("<{0}>", tImage.BodyType))
            myWriter.WriteLine(tImage.ShortFilename)
            myWriter.WriteLine("")
        Next

        myWriter.WriteLine("")
        myWriter.WriteLine(BlockEndMarker)

        ' Hit Tables
        myWriter.WriteLine("[HitTables]")
        myWriter.WriteLine(BlockStartMarker)

        Dim tTable As HitLocationTable
        Dim tLine As HitLocationLine
        Dim tNote As HitLocationNote
        ' Each hit table gets a <name> header and a description() line, then all of its lines and
        ' after them all of its notes, each from ToString.
        For Each tTable In Me.HitTables
            myWriter.WriteLine(String.Format("<{0}>", tTable.Name))
            myWriter.WriteLine(String.Format("description({0})", tTable.Description))
            For Each tLine In tTable.Lines
                tString = tLine.ToString
                myWriter.WriteLine(tString)
            Next tLine
            For Each tNote In tTable.Notes
                tString = tNote.ToString
                myWriter.WriteLine(tString)
            Next tNote
            myWriter.WriteLine("")
        Next tTable

        myWriter.WriteLine("")
        myWriter.WriteLine(BlockEndMarker)

        ' The file is closed only here, after the last block.
        myWriter.FileClose()

    End Sub

#End Region

#Region "Write helper routines"

    ''' <summary>
    ''' Builds one modifier line: quoted full name, a comma, the cost, then what is left of the tag
    ''' list. The name, nameext, touchlist and cost tags are deleted from a copy of TagList, because
    ''' the name and cost are written explicitly in front. The helper calls' results are not kept,
    ''' so their effect reaches tTagString through the argument. A name with a comma is wrapped in
    ''' double quotes so the comma is not read as a field separator; Armor, Heavy with cost +10%
    ''' starts the line as the quoted name, a comma, then +10%.
    ''' </summary>
    Public Function ReturnGDFModTagString(ByVal curMod As GCAModifier) As String

        ' Purpose: generates a string to be written to disk for a modifier

        ' 0. Create string
        Dim retval As String
        Dim tTagString As String

        ' 1. Pick up the tagstring and clean it
        tTagString = curMod.TagList

        modHelperFunctions.DeleteTagFromTagString(tTagString, "name")
        modHelperFunctions.DeleteTagFromTagString(tTagString, "nameext")
        modHelperFunctions.DeleteTagFromTagString(tTagString, "touchlist")
        modHelperFunctions.DeleteTagFromTagString(tTagString, "cost")

        ' 2. Pick up the name
        retval = curMod.FullName
        If InStr(retval, ",") > 0 Then retval = """" & retval & """"

        ' 3. Pick up cost
        retval = retval & "," & curMod.TagItem("cost")

        ' 4. Pick up the tagstring
        retval = retval & tTagString

        ' 5. Return retval
        Return retval

    End Function

#End Region

#Region "Deletions"

    ''' <summary>
    ''' The index is passed through unchanged, so it can be whatever key or position Remove accepts;
    ''' nothing is checked before removal.
    ''' </summary>
    Public Sub DeleteItem(ByVal Index As Object)
        Items.Remove(Index)
    End Sub

    Public Sub DeleteMod(ByVal Index As Object)
        Mods.Remove(Index)
    End Sub

#End Region

#Region "Adds from data file"

    ''' <summary>
    ''' The line is parsed by CreateClassFromString; a line it rejects is dropped and reported only
    ''' in verbose mode. A class whose CollectionKey is already present is removed and re-added, so
    ''' the new definition replaces the old one whether or not verbose mode is on. Removing first
    ''' keeps each key unique before the Add.
    ''' </summary>
    Public Sub AddBonusClassFromDataFile(ByVal LineToAdd As String)
        Dim [myClass] As New BonusClass
        If [myClass].CreateClassFromString(LineToAdd) Then
            If BonusClasses.Contains([myClass].CollectionKey) Then

                ' Overwrite it and complain
                If ModConstants.EngineConfig.CurrentlyVerbose Then
                    Dim ErrorMsg As String = "[BonusClasses] block: Bonus Class '{0}' already defined. Replacing existing definition with new one."
                    ErrorMsg = modHelperFunctions.FormatString(ErrorMsg, [myClass].Name)
                    modUIAssistance.Notify(ErrorMsg, Priority.Red)
                    ' The existing entry is printed before it is removed, so the report shows the
                    ' old and new definitions side by side.
                    modUIAssistance.Notify(modHelperFunctions.Indent(1) & "Existing: " & BonusClasses.Item([myClass].CollectionKey).ToString, Priority.Green)
                    modUIAssistance.Notify(modHelperFunctions.Indent(1) & "     New: " & [myClass].ToString, Priority.Green)
                    modUIAssistance.Notify(modHelperFunctions.Indent(1) & "Line # " & ModConstants.EngineConfig.ReadingLineNumber, Priority.Blue)
                End If

                BonusClasses.Remove([myClass].CollectionKey)
                BonusClasses.Add([myClass], [myClass].CollectionKey)
            Else
                ' Add it
                BonusClasses.Add([myClass], [myClass].CollectionKey)
            End If
        Else
            ' Vocally reject it
            If ModConstants.EngineConfig.CurrentlyVerbose Then
                Dim ErrorMsg As String = My.Resources.library_Command_BadStructure
                ErrorMsg = "[BonusClasses] block: " & modHelperFunctions.FormatString(ErrorMsg, LineToAdd)
                modUIAssistance.Notify(ErrorMsg, Priority.Red)
                modUIAssistance.Notify(modHelperFunctions.Indent(1) & "Line # " & ModConstants.EngineConfig.ReadingLineNumber, Priority.Blue)
            End If
        End If
    End Sub

    Public Sub AddSymbolFromDataFile(ByVal LineToAdd As String)

        'Purpose:: put a flagsymbol into the symbols collection

        ' Is it a # command?
        If LineToAdd.StartsWith("#") Then
            Dim tCommand As String = LineToAdd.Trim.ToLower
            If tCommand = "#clear" Then
                ' #Clear 
                Me.Symbols.Clear()
                If ModConstants.EngineConfig.CurrentlyVerbose Then
                    modUIAssistance.WorkPrintAndNotify(modHelperFunctions.Indent() & "[Symbols] block: #Clear command. All symbols created so far have been deleted.", Priority.Blue)
                End If
            Else
                If tCommand.StartsWith("#delete") Then
                    ' #Delete symbol1[, symbol2]...
                    tCommand = Mid(tCommand, 8)
                    Dim tSymbols(0) As String
                    tSymbols = modTools.ParseArray(tCommand, ",", ParserMatch.BracesParensQuotes)
                    For I As Integer = 1 To UBound(tSymbols)
                        If Me.Symbols.Contains(tSymbols(I)) Then
                            Me.Symbols.Remove(tSymbols(I))
                            If ModConstants.EngineConfig.CurrentlyVerbose Then
                                modUIAssistance.WorkPrintAndNotify(modHelperFunctions.Indent() & "[Symbols] block: #Delete command. Symbol '" & tSymbols(I) & "' deleted.", Priority.Blue)
                            End If
                        End If
                    Next I
                Else
                    If ModConstants.EngineConfig.CurrentlyVerbose Then
                        Dim ErrorMsg As String = My.Resources.library_Command_UnknownCommand
                        ErrorMsg = "[Symbols] block: " & modHelperFunctions.FormatString(ErrorMsg, LineToAdd)
                        modUIAssistance.Notify(ErrorMsg, Priority.Red)
                        modUIAssistance.Notify(modHelperFunctions.Indent(1) & "Line # " & ModConstants.EngineConfig.ReadingLineNumber, Priority.Blue)
                    End If
                End If
            End If
        Else
            ' A definition must split into exactly three fields, read as 1 to 3: name, image file
            ' and criteria. Any other count rejects the line, with a report only in verbose mode.
            Dim TempArray(0) As String
            ' When adding, put the symbol together step by step
            TempArray = modTools.ParseArray(LineToAdd, ",", ParserMatch.BracesParensQuotes)
            If Not (UBound(TempArray) = 3) Then
                If ModConstants.EngineConfig.CurrentlyVerbose Then
                    Dim ErrorMsg As String = My.Resources.library_Command_BadStructure
                    ErrorMsg = "[Symbols] block: " & modHelperFunctions.FormatString(ErrorMsg, LineToAdd)
                    modUIAssistance.Notify(ErrorMsg, Priority.Red)
                    modUIAssistance.Notify(modHelperFunctions.Indent(1) & "Line # " & ModConstants.EngineConfig.ReadingLineNumber, Priority.Blue)
                End If
            Else
                ' 1. Strip quotes and braces
                For I As Integer = 1 To 3
                    ' RemoveQuotes and RemoveBraces return nothing that is kept, so they strip
                    ' each field in place.
                    modTools.RemoveQuotes(TempArray(I))
                    modTools.RemoveBraces(TempArray(I))
                Next I

                Dim tMysymbol As New FlagSymbol

                ' 2. Add the name
                Dim tSymbolName As String = TempArray(1).Trim.ToLower
                tMysymbol.Name = tSymbolName

                ' 3. add the image
                Dim tFileName As String = TempArray(2).Trim
                ' The user image folder is searched before the system folder, so a user file wins
                ' when both exist; only the short file name is stored on the symbol. A missing or
                ' unreadable image ends the routine before anything is added, so an earlier symbol
                ' with the same name stays in place.
                Dim tImageRef As String = modConstants.EngineConfig.UserImageBin & tFileName
                If modTools.FileExists(tImageRef) Then
                    tMysymbol.FileName = tFileName
                    Try
                        tMysymbol.Image = Image.FromFile(tImageRef)
                    Catch ex As Exception
                        If ModConstants.EngineConfig.CurrentlyVerbose Then
                            Dim ErrorMsg As String = My.Resources.Image_NotLoaded
                            ErrorMsg = "[Symbols] block: " & modHelperFunctions.FormatString(ErrorMsg, LineToAdd)
                            modUIAssistance.Notify(ErrorMsg, Priority.Red)
                            modUIAssistance.Notify(modHelperFunctions.Indent(1) & "Line # " & ModConstants.EngineConfig.ReadingLineNumber, Priority.Blue)
                        End If
                        Return
                    End Try
                Else
                    tImageRef = modConstants.EngineConfig.SystemImageBin & tFileName
                    If modTools.FileExists(tImageRef) Then
                        tMysymbol.FileName = tFileName
                        Try
                            tMysymbol.Image = Image.FromFile(tImageRef)
                        Catch ex As Exception
                            If ModConstants.EngineConfig.CurrentlyVerbose Then
                                Dim ErrorMsg As String = My.Resources.Image_NotLoaded
                                ErrorMsg = "[Symbols] block: " & modHelperFunctions.FormatString(ErrorMsg, LineToAdd)
                                modUIAssistance.Notify(ErrorMsg, Priority.Red)
                                modUIAssistance.Notify(modHelperFunctions.Indent(1) & "Line # " & ModConstants.EngineConfig.ReadingLineNumber, Priority.Blue)
                            End If
                            Return
                        End Try
                    Else
                        If ModConstants.EngineConfig.CurrentlyVerbose Then
                            Dim ErrorMsg As String = My.Resources.Image_NotFound
                            ErrorMsg = "[Symbols] block: " & modHelperFunctions.FormatString(ErrorMsg, LineToAdd)
                            modUIAssistance.Notify(ErrorMsg, Priority.Red)
                            modUIAssistance.Notify(modHelperFunctions.Indent(1) & "Line # " & ModConstants.EngineConfig.ReadingLineNumber, Priority.Blue)
                        End If
                        Return
                    End If
                End If

                ' 4. add the criteria
                Dim tSymbolCrit As String = TempArray(3).Trim
                ' Criteria are trimmed but keep their case.
                tMysymbol.Criteria = tSymbolCrit

                ' 5. Check for existence
                If Me.Symbols.Contains(tMysymbol.Name) Then
                    ' Complain
                    If ModConstants.EngineConfig.CurrentlyVerbose Then
                        modUIAssistance.WorkPrintAndNotify(modHelperFunctions.Indent() & "[Symbols] block: Symbol '" & tMysymbol.Name & "' already defined. Replacing existing definition with new definition.", Priority.Blue)
                    End If
                    ' replace the existing
                    Me.Symbols.Remove(tMysymbol.Name)
                End If

                Me.Symbols.Add(tMysymbol, tMysymbol.Name)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Lines starting with # are skipped. Any other line becomes the file name for the current body
    ''' type, untrimmed, and replaces an existing reference with the same CollectionKey.
    ''' </summary>
    Public Sub AddBodyImageReferenceFromDataFile(ByVal LineToAdd As String, ByVal CurrentBodyType As String)

        ' Purpose: Process a line in the Bodies block

        ' Ignore comments
        If LineToAdd.StartsWith("#") Then
            ' do nothing
        Else
            ' Add the file reference
            Dim tImage As New BodyImage()
            ' BodyType is assigned before the Contains check because CollectionKey is read from
            ' the filled-in object.
            tImage.BodyType = CurrentBodyType
            tImage.FileName = LineToAdd
            If Me.BodyImageReferences.Contains(tImage.CollectionKey) Then Me.BodyImageReferences.Remove(tImage.CollectionKey)
            Me.BodyImageReferences.Add(tImage, tImage.CollectionKey)
        End If

    End Sub

    ''' <summary>
    ''' The whole line, untrimmed, is added as one entry to the GroupedList that NewGroup returns
    ''' for the current category. No duplicate check is made here, so a repeated line is stored
    ''' again.
    ''' </summary>
    Public Sub AddListItemFromDataFile(ByVal LineToAdd As String, ByVal CurrentCategory As String)

        ' Purpose: Process a line in a list block

        Dim tItemName As String = ""
        Dim tList As GroupedList

        ' 1. Pick up the item name
        tItemName = LineToAdd

        ' 2. Add the list item
        tList = Me.Lists.NewGroup(CurrentCategory)
        tList.Add(tItemName)

    End Sub

#End Region

End Class
