' Carries out the book-file commands that change modifier tag lists, write log messages, switch
' engine warning and verbosity flags, and save key/value strings, and it looks up items by name.
' Each command handler splits CommandText while ignoring delimiters inside braces, parentheses and
' quotes. When EngineConfig.CurrentlyVerbose is set, a handler reports problems through Notify
' with the load line and reading line number, and it returns False only when the command is
' malformed. The lookup functions binary-search either Items or one ItemsByType list, so those
' lists must be ordered by lowercase name, then extension and type. A result of 0 means nothing
' was found. AddItem and RemoveItem keep Items and the matching per-type list in step.
Option Explicit On

Partial Public Class GCALibrary
#Region "Class Constants"
#End Region
#Region "Class Variables"
#End Region
#Region "Class Subroutines"
#Region "Modifier Commands"
    ''' <summary>
    ''' Adds tags to one or more modifier groups. Each "in Name:Group with Tags" clause finds a
    ''' modifier by its name and group, then inserts the tags into its tag list and records the
    ''' change in that modifier's touch list.
    ''' </summary>
    Public Function DoCommandMergeModTags(ByVal CommandText As String, _
                                          ByVal LoadLine As String, _
                                 Optional ByVal CurrentFileBeingProcessed As String = "") As Boolean
        '======================================================================
        'Error Display Complete, but must check others as enabled toggle adds.
        '----------------------------------------------------------------------
        Dim i As Integer, MySplit() As String
        Dim Success As Boolean
        Dim ModNameAndGroup As String = vbNullString
        Dim iTemp, TempPos As Integer
        Dim MessageStr As String = vbNullString, IDName As String = vbNullString
        Dim NameCollection As String = vbNullString
        Dim Tags As String = vbNullString
        Dim ModId As Int32 = 0, ModName As String = vbNullString, ModGroup As String = vbNullString
        Dim ModElement As String = vbNullString

        MySplit = New String() {vbNullString} : ModNameAndGroup = vbNullString
        ' The split ignores "in " when it sits inside braces, parentheses or quotes, so quoted
        ' names and tags that contain that word stay whole.
        MySplit = ParseArrayLong(CommandText, "in ", ParserMatch.BracesParensQuotes)
        ' Fewer than two elements means there is no target clause at all, so the command is
        ' rejected before any modifier is touched.
        If UBound(MySplit) < 2 Then
            If EngineConfig.CurrentlyVerbose Then
                MessageStr = My.Resources.library_Command_BadStructure_In
                MessageStr = "#MergeModTags: " & FormatString(MessageStr, LoadLine)
                Notify(MessageStr, Priority.Red)
                Notify(Indent(1) & "Line # " & EngineConfig.ReadingLineNumber, Priority.Blue)
            End If
            Return False
        End If

        ' Removes a trailing comma from each clause and trims it, so "in A:B with x, in C:D with
        ' y" gives clean clauses that end in "x" and "y".
        For i = 1 To UBound(MySplit)
            If Right(MySplit(i), 1) = "," Then MySplit(i) = Trim(Left(MySplit(i), Len(MySplit(i)) - 1))
        Next
        For i = 1 To UBound(MySplit)
            Success = False
            ' Empty elements are skipped, such as the text before the first "in ".
            If MySplit(i) = vbNullString Then Continue For
            Dim Parts(0) As String
            ' Each clause must split into exactly two parts, the name:group target and the tags.
            Parts = ParseArrayLong(MySplit(i), " with ", ParserMatch.BracesParensQuotes)
            If UBound(Parts) <> 2 Then
                If EngineConfig.CurrentlyVerbose Then
                    MessageStr = My.Resources.library_Command_BadStructure_WithIn
                    MessageStr = "#MergeModTags: " & FormatString(MessageStr, LoadLine)
                    Notify(MessageStr, Priority.Red)
                    Notify(Indent(1) & "Line # " & EngineConfig.ReadingLineNumber, Priority.Blue)
                End If
                ' A malformed clause stops the whole command and returns False, but any clauses
                ' handled before it keep their changes.
                Return False
            End If
            ModNameAndGroup = Parts(1)
            Tags = Parts(2)
            RemoveQuotes(ModNameAndGroup)
            RemoveBraces(ModNameAndGroup)
            RemoveQuotes(Tags)
            RemoveBraces(Tags)
            ' Only the first colon outside containers separates the name from the group, so a
            ' colon inside quotes or braces stays part of the text.
            TempPos = InStrWithContainers(ModNameAndGroup, ":", MatchContainers.BracesParensQuotes, 1)
            If TempPos = 0 Then
                If EngineConfig.CurrentlyVerbose Then
                    MessageStr = My.Resources.library_Command_NoTargetModGroup
                    MessageStr = "#MergeModTags: " & FormatString(MessageStr, LoadLine)
                    Notify(MessageStr, Priority.Red)
                    Notify(Indent(1) & "Line # " & EngineConfig.ReadingLineNumber, Priority.Blue)
                End If
                ' A clause with no colon is reported and skipped, and the remaining clauses still
                ' run.
                Continue For
            End If
            ' ignore case for matching Mod Name
            ModName = Left(ModNameAndGroup, TempPos - 1)
            ModGroup = Mid(ModNameAndGroup, TempPos + 1)
            RemoveQuotes(ModName)
            RemoveBraces(ModName)
            ModName = ModName.Trim()
            RemoveQuotes(ModGroup)
            RemoveBraces(ModGroup)
            ModGroup = ModGroup.Trim()
            ' next line is where ignoring case actually works
            'Do not mess with the upper and lower case of tags.
            ' The game tags are case sensative.
            ' The game tags can have spaces in them and the mod
            ' tags are now forced to start with a space, so tags are not trimmed.
            ModId = Mods.IndexOf(LCase(ModName) & LCase(ModGroup))
            ' Only a positive index counts as a match; anything else is just reported when
            ' verbose, and the command still succeeds.
            If ModId > 0 Then
                ' Success reflects only what TagListSegmentInsert returns; a failure is still
                ' logged to the touch list, with a note, rather than undone.
                Success = Mods.Item(ModId).TagListSegmentInsert(Tags)
                If Not Success Then
                    If EngineConfig.CurrentlyVerbose Then
                        Notify("#MergeModTags: " & _
                                "Possible bad source data: " & LoadLine, Priority.Orange)
                    End If
                    ' The touch-list text uses RTF control words: \b makes the label bold and \cf2
                    ' selects colour-table entry 2.
                    Mods.Item(ModId).AddTouchListEntry( _
                            CurrentFileBeingProcessed, "{\b\cf2 MergeTags:} '" & CommandText & "' (problems encountered).")
                Else
                    Mods.Item(ModId).AddTouchListEntry( _
                            CurrentFileBeingProcessed, "{\b\cf2 MergeTags:} '" & CommandText & "'.")
                End If
            Else
                If EngineConfig.CurrentlyVerbose Then
                    MessageStr = My.Resources.library_Command_TargetNotFound
                    MessageStr = "#MergeModTags: " & FormatString(MessageStr, LoadLine)
                    Notify(MessageStr, Priority.Red)
                    Notify(Indent(1) & "Line # " & EngineConfig.ReadingLineNumber, Priority.Blue)
                End If
            End If
        Next i
        ' True is returned even when targets were not found or clauses lacked a colon; only
        ' structural errors in the split produce False.
        Return True
    End Function
    ''' <summary>
    ''' Follows the same clause parsing and lookup as DoCommandMergeModTags, but it replaces the
    ''' matching tag segment through TagListSegmentReplace instead of inserting it. Messages and
    ''' touch-list entries carry the ReplaceModTags label.
    ''' </summary>
    Public Function DoCommandReplaceModTags(ByVal CommandText As String, _
                                            ByVal LoadLine As String, _
                                   Optional ByVal CurrentFileBeingProcessed As String = "") As Boolean
        '======================================================================
        'Error Display Complete, but must check others as enabled toggle adds.
        '----------------------------------------------------------------------
        Dim i As Integer, MySplit() As String
        Dim Success As Boolean
        Dim ModNameAndGroup As String = vbNullString
        Dim iTemp, TempPos As Integer
        Dim MessageStr As String = vbNullString, IDName As String = vbNullString
        Dim NameCollection As String = vbNullString
        Dim Tags As String = vbNullString
        Dim ModId As Int32 = 0, ModName As String = vbNullString, ModGroup As String = vbNullString
        Dim ModElement As String = vbNullString

        MySplit = New String() {vbNullString} : ModNameAndGroup = vbNullString
        MySplit = ParseArrayLong(CommandText, "in ", ParserMatch.BracesParensQuotes)
        ' With no complete "in" clause the command fails before any modifier is changed.
        If UBound(MySplit) < 2 Then
            If EngineConfig.CurrentlyVerbose Then
                MessageStr = My.Resources.library_Command_BadStructure_In
                MessageStr = "#ReplaceModTags: " & FormatString(MessageStr, LoadLine)
                Notify(MessageStr, Priority.Red)
                Notify(Indent(1) & "Line # " & EngineConfig.ReadingLineNumber, Priority.Blue)
            End If
            Return False
        End If

        For i = 1 To UBound(MySplit)
            If Right(MySplit(i), 1) = "," Then MySplit(i) = Trim(Left(MySplit(i), Len(MySplit(i)) - 1))
        Next
        For i = 1 To UBound(MySplit)
            Success = False
            If MySplit(i) = vbNullString Then Continue For
            Dim Parts(0) As String
            Parts = ParseArrayLong(MySplit(i), " with ", ParserMatch.BracesParensQuotes)
            ' An element without exactly one " with " split aborts the rest of the command;
            ' replacements already made stay in place.
            If UBound(Parts) <> 2 Then
                If EngineConfig.CurrentlyVerbose Then
                    MessageStr = My.Resources.library_Command_BadStructure_WithIn
                    MessageStr = "#ReplaceModTags: " & FormatString(MessageStr, LoadLine)
                    Notify(MessageStr, Priority.Red)
                    Notify(Indent(1) & "Line # " & EngineConfig.ReadingLineNumber, Priority.Blue)
                End If
                Return False
            End If
            ModNameAndGroup = Parts(1)
            Tags = Parts(2)
            RemoveQuotes(ModNameAndGroup)
            RemoveBraces(ModNameAndGroup)
            RemoveQuotes(Tags)
            RemoveBraces(Tags)
            TempPos = InStrWithContainers(ModNameAndGroup, ":", MatchContainers.BracesParensQuotes, 1)
            If TempPos = 0 Then
                If EngineConfig.CurrentlyVerbose Then
                    MessageStr = My.Resources.library_Command_NoTargetModGroup
                    MessageStr = "#ReplaceModTags: " & FormatString(MessageStr, LoadLine)
                    Notify(MessageStr, Priority.Red)
                    Notify(Indent(1) & "Line # " & EngineConfig.ReadingLineNumber, Priority.Blue)
                End If
                Continue For
            End If
            ' ignore case for matching Mod Name
            ModName = Left(ModNameAndGroup, TempPos - 1)
            ModGroup = Mid(ModNameAndGroup, TempPos + 1)
            RemoveQuotes(ModName)
            RemoveBraces(ModName)
            ModName = ModName.Trim()
            RemoveQuotes(ModGroup)
            RemoveBraces(ModGroup)
            ModGroup = ModGroup.Trim()
            ' next line is where ignoring case actually works
            'Do not mess with the upper and lower case of tags.
            ' The game tags are case sensative.
            ' The game tags can have spaces in them and the mod
            ' tags are now forced to start with a space, so tags are not trimmed.
            ModId = Mods.IndexOf(LCase(ModName) & LCase(ModGroup))
            If ModId > 0 Then
                ' Whether the replacement succeeded decides only the touch-list note and the
                ' warning; the loop goes on either way.
                Success = Mods.Item(ModId).TagListSegmentReplace(Tags)
                If Not Success Then
                    If EngineConfig.CurrentlyVerbose Then
                        Notify("#ReplaceModTags: " & _
                                "Possible bad source data: " & LoadLine, Priority.Orange)
                    End If
                    Mods.Item(ModId).AddTouchListEntry( _
                            CurrentFileBeingProcessed, "{\b\cf2 ReplaceTags:} '" & CommandText & "' (problems encountered).")
                Else
                    Mods.Item(ModId).AddTouchListEntry( _
                            CurrentFileBeingProcessed, "{\b\cf2 ReplaceTags:} '" & CommandText & "'.")
                End If
            Else
                If EngineConfig.CurrentlyVerbose Then
                    MessageStr = My.Resources.library_Command_TargetNotFound
                    MessageStr = "#ReplaceModTags: " & FormatString(MessageStr, LoadLine)
                    Notify(MessageStr, Priority.Red)
                    Notify(Indent(1) & "Line # " & EngineConfig.ReadingLineNumber, Priority.Blue)
                End If
            End If
        Next i
        ' As with merging, a missing target or colon does not turn the result into False.
        Return True
    End Function
#End Region
#Region "Book File Commands"
    ''' <summary>
    ''' Writes the command text to the notification log, coloured when the text starts with a colour
    ''' word.
    ''' </summary>
    Public Function DoCommandLog(ByVal CommandText As String, _
                               ByVal LoadLine As String, _
                      Optional ByVal CurrentFileBeingProcessed As String = "") As Boolean
        Dim TestColor As Priority = Priority.None, ExitStatus As Boolean = False

        ExitStatus = False
        ' The colour word is matched without regard to case, and Mid drops exactly its length. For
        ' example "Blue hello" becomes " hello", keeping the leading space, and that text is then
        ' logged in blue.
        If CommandText.ToLower().StartsWith("red") Then
            TestColor = Priority.Red : CommandText = Mid(CommandText, 4)
        ElseIf CommandText.ToLower().StartsWith("blue") Then
            TestColor = Priority.Blue : CommandText = Mid(CommandText, 5)
        ElseIf CommandText.ToLower().StartsWith("green") Then
            TestColor = Priority.Green : CommandText = Mid(CommandText, 6)
        ElseIf CommandText.ToLower().StartsWith("orange") Then
            TestColor = Priority.Orange : CommandText = Mid(CommandText, 7)
        Else : TestColor = Priority.None
        End If
        ' Quotes and braces are stripped only after the colour word has been removed, so the
        ' colour must come before any quoted text.
        RemoveQuotes(CommandText)
        RemoveBraces(CommandText)
        Notify(CommandText, TestColor)
        ExitStatus = True
        ' The log command cannot fail, so it always reports success.
        Return ExitStatus
    End Function
    ''' <summary>
    ''' Turns the engine's modifier-group replacement warnings on or off from a book-file command.
    ''' </summary>
    Public Function DoCommandModifierGroupWarnings(ByVal CommandText As String, _
                                          ByVal LoadLine As String, _
                                 Optional ByVal CurrentFileBeingProcessed As String = "") As Boolean
        '======================================================================
        'Error Display Complete, engine option and inquiry support provided.
        '----------------------------------------------------------------------
        Dim HoldResult As Boolean = False, MessageStr As String

        ' The argument must equal "on" or "off" after lowercasing, with no trimming, so "ON" is
        ' accepted but " on" falls through to the error branch.
        Select Case CommandText.ToLower()
            Case Is = "on"
                EngineConfig.Verbose_BookFileSetModifierGroupReplacementWarnings = True
                ' The confirmation is shown whether or not verbose output is enabled.
                Notify("ModifierGroupWarnings turned ON", Priority.Orange)
                HoldResult = True
            Case Is = "off"
                EngineConfig.Verbose_BookFileSetModifierGroupReplacementWarnings = False
                Notify("ModifierGroupWarnings turned OFF", Priority.Orange)
                HoldResult = True
            Case Else
                If EngineConfig.CurrentlyVerbose Then
                    MessageStr = My.Resources.library_Command_BadCommand
                    MessageStr = "#ModifierGroupWarnings: " & FormatString(MessageStr, LoadLine)
                    Notify(MessageStr, Priority.Red)
                    Notify(Indent(1) & "Line # " & EngineConfig.ReadingLineNumber, Priority.Blue)
                End If
        End Select
        ' False is returned only for an argument that is not recognised.
        Return HoldResult
    End Function
    ''' <summary>
    ''' Turns the book-file verbose flag on or off; the argument matching works as in
    ''' DoCommandModifierGroupWarnings.
    ''' </summary>
    Public Function DoCommandVerbose(ByVal CommandText As String, _
                                     ByVal LoadLine As String, _
                            Optional ByVal CurrentFileBeingProcessed As String = "") As Boolean
        '======================================================================
        'Error Display Complete, engine option and inquiry support provided.
        '----------------------------------------------------------------------
        Dim HoldResult As Boolean = False, MessageStr As String

        Select Case CommandText.ToLower()
            Case Is = "on"
                ' This sets BookFileSetVerbose, while the error branch below checks
                ' CurrentlyVerbose to decide whether to report.
                EngineConfig.BookFileSetVerbose = True
                Notify("Verbose turned ON", Priority.Orange)
                HoldResult = True
            Case Is = "off"
                EngineConfig.BookFileSetVerbose = False
                Notify("Verbose turned OFF", Priority.Orange)
                HoldResult = True
            Case Else
                If EngineConfig.CurrentlyVerbose Then
                    MessageStr = My.Resources.library_Command_BadCommand
                    MessageStr = "#Verbose: " & FormatString(MessageStr, LoadLine)
                    Notify(MessageStr, Priority.Red)
                    Notify(Indent(1) & "Line # " & EngineConfig.ReadingLineNumber, Priority.Blue)
                End If
        End Select
        Return HoldResult
    End Function
    ''' <summary>
    ''' Saves a key/value pair in StoredStrings. The key is matched without regard to case, and a
    ''' later store under the same key replaces the earlier value.
    ''' </summary>
    Public Function DoCommandStore(ByVal CommandText As String, _
                                   ByVal LoadLine As String, _
                          Optional ByVal CurrentFileBeingProcessed As String = "") As Boolean
        '======================================================================
        'This function saves <keyword>=<value> pairs in static storage (dictionary)
        '----------------------------------------------------------------------
        Dim iTemp As Integer
        Dim KeyName As String = "", KeyValue As String = ""

        ' Only the first "=" outside containers splits the text, so "a={x=y}" stores the value
        ' "{x=y}" under the key "a".
        iTemp = InStrWithContainers(CommandText, "=", MatchContainers.BracesParensQuotes, 1)
        If iTemp > 0 Then
            ' The key is lowercased and trimmed, while the value keeps its case and any quotes or
            ' braces it has.
            KeyName = Left(CommandText, iTemp - 1).Trim.ToLower
            KeyValue = Mid(CommandText, iTemp + 1).Trim
        Else
            If EngineConfig.CurrentlyVerbose Then
                Dim MessageStr As String = My.Resources.library_Command_BadCommand
                MessageStr = "#Store: " & FormatString(MessageStr, LoadLine)
                Notify(MessageStr, Priority.Red)
                Notify(Indent(1) & "Line # " & EngineConfig.ReadingLineNumber, Priority.Blue)
            End If
            ' Without an "=" nothing is stored and the command fails.
            Return False
        End If

        ' Quotes and braces are removed after lowercasing, and the key is trimmed again, so "\"My
        ' Key\" = v" is stored under my key.
        RemoveQuotes(KeyName) : RemoveBraces(KeyName) : KeyName = KeyName.Trim()
        ' A duplicate key overwrites the stored value in place, and the old value appears in the
        ' verbose message.
        If StoredStrings.ContainsKey(KeyName) Then
            If EngineConfig.CurrentlyVerbose Then
                Notify(String.Format("#store: replacing stored item '{0}' value '{1}' with new value '{2}'.",
                                     KeyName, StoredStrings(KeyName), KeyValue), Priority.None)
            End If
            StoredStrings(KeyName) = KeyValue
        Else
            ' remember keys are forced to lower case before insert
            StoredStrings.Add(KeyName, KeyValue)
        End If
        Return True
    End Function
#End Region
    ''' <summary>
    ''' Finds an item from a name that may carry a prefix and an extension. The prefix becomes a
    ''' numeric type through ReturnListForPrefix, and the lookup is passed on to
    ''' ItemPositionByNameAndExt.
    ''' </summary>
    Public Function ItemPosition(ByVal QualifiedItemName As String, _
                                Optional ByVal StartPos As Int32 = 0) As Int32
        '======================================================================
        '       This functions is specialized in that it accepts 
        '       qualified names a string and tries to match one of those items
        '======================================================================
        'This function finds the first position of an item
        'It results in a position of the name value OR the value above it.
        Dim Prefix As String, SimpleName As String, ItemName As String
        Dim ItemExt As String, TypeWanted As Int32

        Prefix = vbNullString : SimpleName = vbNullString
        ItemName = vbNullString : ItemExt = vbNullString : TypeWanted = 0
        SepNameAndPrefix(QualifiedItemName, Prefix, SimpleName) 'default here is delimited by ":"
        SepNameAndExt(SimpleName, ItemName, ItemExt)    'default here is delimited by "."
        TypeWanted = ReturnListForPrefix(Prefix)
        ' SimpleName still holds the extension, because ItemPositionByNameAndExt separates the
        ' name and extension itself.
        Return ItemPositionByNameAndExt(SimpleName, TypeWanted, StartPos)
    End Function
    ''' <summary>
    ''' Binary-searches Items for an entry that matches the name, and also the extension and type
    ''' when TypeWanted is not zero. It then walks back to the earliest equal entry and returns its
    ''' index in Items, or 0 if there is none.
    ''' </summary>
    Public Function ItemPositionByNameAndExt(ByVal ItemNameAndExt As String, _
                                    Optional ByVal TypeWanted As Int32 = 0, _
                                    Optional ByVal StartPos As Int32 = 0) As Int32
        '======================================================================
        'This function finds the first position of an item of type Typewanted
        'It results in a position of the type match OR the value above it.
        '-- Note: At initial load time, the Name/Type/Value list has not yet
        '         been set to ordinal position in number order, but some are
        '         always below other numbers. The list entries are in "building'
        '          order until LoadComplete is attained.
        '======================================================================
        Dim Low As Int32, High As Int32, Mid As Int32, Trial As Int32, iTemp As Int32
        Dim ItemName As String = vbNullString, ItemExt As String = vbNullString
        Dim CompName As String, CompExt As String

        ' Items is read from index 1, so a StartPos of 0 means searching from the start.
        If StartPos = 0 Then StartPos = 1

        Low = StartPos : Mid = 0 : iTemp = 0
        High = Items.Count()
        ' An empty list, or a StartPos beyond the count, returns 0 straight away.
        If (High < Low) Then Return 0
        SepNameAndExt(ItemNameAndExt, ItemName, ItemExt)
        ItemName = LCase(ItemName)
        ItemExt = LCase(ItemExt)

        With Items
            Do 'Until FoundValue
                ' CInt rounds halves to even, so Low 1 and High 4 give Mid 2, while Low 2 and High
                ' 5 give Mid 4; either way Mid stays between Low and High.
                Mid = CInt((Low + High) / 2)    'integer div by 2
                ' The range is tested after Mid is computed, so the loop ends once High drops
                ' below Low, and a Trial of 0 means the entry was not found.
                If High < Low Then      'Div by 2 can equal Low at end 
                    Trial = 0
                    Exit Do
                End If
                CompName = LCase(Items.Item(Mid).Name)
                CompExt = LCase(Items.Item(Mid).NameExt)
                ' Trial holds the type of the middle entry while comparing, and it is later reused
                ' to hold the index of the match.
                Trial = Items.Item(Mid).ItemType
                ' Going right or left on name, then extension, then type only works if Items is
                ' ordered by those same lowercase keys in that order.
                If (ItemName > CompName) Then : Low = Mid + 1
                ElseIf ItemName < CompName Then : High = Mid - 1
                ElseIf TypeWanted Then   'if name is a match, look at type/Ext
                    If ItemExt > CompExt Then : Low = Mid + 1
                    ElseIf ItemExt < CompExt Then : High = Mid - 1
                    ElseIf TypeWanted > Trial Then : Low = Mid + 1
                    ElseIf TypeWanted < Trial Then : High = Mid - 1
                    Else : Trial = Mid : Exit Do
                    End If
                Else : Trial = Mid : Exit Do
                End If
            Loop

            'backup is possible if multiple slash types
            If Trial > 0 Then
                ' The walk-back moves only while name, extension and type (if one is wanted) all
                ' still match, so it ends at the first such entry.
                High = Trial
                ' The walk-back never goes below StartPos, so an earlier match outside the
                ' searched range is not returned.
                For Mid = High To StartPos Step -1
                    CompName = LCase(Items.Item(Mid).Name)
                    CompExt = LCase(Items.Item(Mid).NameExt)
                    iTemp = Items.Item(Mid).ItemType
                    If ItemName <> CompName Then Exit For
                    If ItemExt <> CompExt Then Exit For
                    If TypeWanted <> 0 AndAlso TypeWanted <> iTemp Then Exit For
                    Trial = Mid
                Next Mid
            End If
        End With
        ' The result is an index into Items, not into a per-type list.
        Return Trial
    End Function
    ''' <summary>
    ''' Finds an item by name within the per-type list ItemsByType(TypeWanted), ignoring the
    ''' extension. It returns an index into that per-type list, or 0.
    ''' </summary>
    Public Function ItemPositionByNameAndTypeOnly( _
                                    ByVal ItemNameAndExt As String, _
                                    ByVal TypeWanted As Int32, _
                                    Optional ByVal StartPos As Int32 = 0) As Int32
        '========================================================================
        '       This returns an item based on Name and TypeWanted.
        '-- Note: At initial load time, the Name/Type/Value list has not yet
        '         been set to ordinal position in number order, but some are
        '         always below other numbers. The list entries are in "building'
        '          order until LoadComplete is attained.
        '========================================================================
        Dim Low As Int32, High As Int32, Mid As Int32, Trial As Int32
        Dim ItemName As String = vbNullString, ItemExt As String = vbNullString
        Dim CompName As String, CompType As Int32

        ' Types outside 1 to InStats, including 0, have no per-type list, so they return 0.
        If TypeWanted < 1 OrElse TypeWanted > InStats Then Return 0
        If StartPos = 0 Then StartPos = 1
        Low = StartPos : Trial = 0
        ' The search bounds come from the chosen per-type list, so the returned index refers to
        ' that list and not to Items.
        High = ItemsByType.Item(TypeWanted).Count()
        If (High < Low) Then Return 0

        SepNameAndExt(ItemNameAndExt, ItemName, ItemExt)
        ' Only the name is lowercased and compared here; ItemExt plays no part in this lookup.
        ItemName  = LCase(ItemName)

        With ItemsByType.Item(TypeWanted)
            Do 'Until FoundValue
                Mid = CInt((Low + High) / 2)    'integer div by 2
                If High < Low Then 'Div by 2 could equal Low at end 
                    Trial = 0
                    Exit Do
                End If
                CompName = LCase(ItemsByType(TypeWanted).Item(Mid).Name)
                CompType = ItemsByType(TypeWanted).Item(Mid).ItemType
                ' The binary search relies on each per-type list being ordered by lowercase name.
                If (ItemName > CompName) Then : Low = Mid + 1
                ElseIf ItemName < CompName Then : High = Mid - 1
                Else : Trial = Mid : Exit Do
                End If
            Loop

            If Trial > 0 Then
                High = Trial
                ' Walks back to the first entry with the same name, because the binary search may
                ' land anywhere in a run of equal names.
                For Mid = High To StartPos Step -1
                    CompName = LCase(ItemsByType.Item(TypeWanted).Item(Mid).Name)
                    If ItemName <> CompName Then Exit For
                    Trial = Mid
                Next Mid
            End If

            'backup is possible but mutiple name problem
            If Trial > 0 Then
                ' The forward scan starts at that first same-name entry and keeps the first one
                ' whose ItemType equals TypeWanted.
                Low = Trial : High = Items.Count() : Trial = 0
                For Mid = Low To High
                    CompName = LCase(ItemsByType.Item(TypeWanted).Item(Mid).Name)
                    CompType = ItemsByType.Item(TypeWanted).Item(Mid).ItemType
                    ' TypeWanted cannot be 0 here because of the range check at the top, so the
                    ' "Or TypeWanted = 0" test never decides the outcome.
                    If ItemName = CompName AndAlso (TypeWanted = CompType Or TypeWanted = 0) Then
                        Trial = Mid : Exit For
                    End If
                Next Mid
            End If
        End With
        Return Trial
    End Function
    ''' <summary>
    ''' Binary-searches Items by lowercase name only. It then returns the first entry with that name
    ''' whose type equals TypeWanted, or simply the first entry with that name when TypeWanted is 0.
    ''' </summary>
    Public Function ItemPositionByNameOnly(ByVal ItemNameAndExt As String, _
                                           Optional ByVal TypeWanted As Int32 = 0, _
                                           Optional ByVal StartPos As Int32 = 0) As Int32
        '======================================================================
        'This returns an item based on Name, ignoring case and NameExt.
        '-- Note: At initial load time, the Name/Type/Value list has not yet
        '         been set to ordinal position in number order, but some are
        '         always below other numbers. The list entries are in "building'
        '          order until LoadComplete is attained.
        '======================================================================
        Dim Low As Int32, High As Int32, Mid As Int32, Trial As Int32
        Dim ItemName As String = vbNullString, ItemExt As String = vbNullString
        Dim CompName As String, TypeValue As Int32

        If StartPos = 0 Then StartPos = 1
        Low = StartPos : Trial = 0
        High = Items.Count
        If (High < Low) Then Return 0

        SepNameAndExt(ItemNameAndExt, ItemName, ItemExt)
        ItemName = LCase(ItemName)

        With Items
            Do 'Until FoundValue
                Mid = CInt((Low + High) / 2)    'integer div by 2
                If High < Low Then      'Could be equal at div by 2 end
                    Trial = 0
                    Exit Do
                End If
                CompName = LCase(Items.Item(Mid).Name)
                TypeValue = Items.Item(Mid).ItemType
                ' Only the name steers the search, so Items must be ordered by lowercase name for
                ' this to find a match.
                If (ItemName > CompName) Then : Low = Mid + 1
                ElseIf ItemName < CompName Then : High = Mid - 1
                Else : Trial = Mid : Exit Do
                End If
            Loop

            'backup is possible if mutiple slash types
            If Trial > 0 Then
                High = Trial
                ' Moves down to the first entry in the run of equal names, stopping at StartPos.
                For Mid = High To StartPos Step -1
                    CompName = LCase(Items.Item(Mid).Name)
                    If ItemName <> CompName Then Exit For
                    Trial = Mid
                Next Mid
            End If

            'backup is possible if mutiple slash types
            If Trial > 0 Then
                ' Scanning forward from the first same-name entry gives the first one of the
                ' wanted type. If no entry with that name has the type, the scan runs to the end
                ' of Items and the result is 0.
                Low = Trial : High = Items.Count : Trial = 0
                For Mid = Low To High
                    CompName = LCase(Items.Item(Mid).Name)
                    TypeValue = Items.Item(Mid).ItemType
                    If ItemName = CompName AndAlso (TypeWanted = TypeValue Or TypeWanted = 0) Then
                        Trial = Mid : Exit For
                    End If
                Next Mid
            End If
        End With

        Return Trial
    End Function
    ''' <summary>
    ''' Removes an item from Items and from its per-type list. Index is whatever Items.Item accepts,
    ''' while the per-type list is always updated through the item's CollectionKey.
    ''' </summary>
    Public Sub RemoveItem(ByVal Index As Object)
        ' The item is fetched before removal so that its ItemType and CollectionKey are still
        ' available for the per-type list.
        Dim ExistingItem As SystemTrait = CType(Items.Item(Index), SystemTrait)

        If ExistingItem IsNot Nothing Then
            Items.Remove(Index)
            ItemsByType.Item(ExistingItem.ItemType).Remove(ExistingItem.CollectionKey)
        End If
    End Sub
    ''' <summary>
    ''' Adds an item to Items and to the per-type list chosen by its ItemType. That list must
    ''' already exist, and both lists have to be updated together so the lookups above agree with
    ''' each other.
    ''' </summary>
    Public Sub AddItem(ByVal newItem As SystemTrait)
        Items.Add(newItem)
        ItemsByType.Item(newItem.ItemType).Add(newItem)
    End Sub
#End Region
End Class
