' Handles the script commands that add entries to or remove entries from named lists, remove
' entries from groups, and merge or replace tags on library items. Each command first splits its
' text with the Parser helpers: a target name followed by comma-separated values, or "in ... with
' ..." segments for the tag commands. Names and values are lowercased, and outer quotes and braces
' are stripped before lookups in Lists, Groups or Items. When verbose mode is on, problems are
' reported through Notify with the current reading line number. A False return means the command
' text could not be parsed. A missing target or a rejected item still returns True.
Imports System.IO.Path
Imports System.Security

Partial Public Class GCALibrary

#Region "Assorted Functions (Part 1)"

    ''' <summary>
    ''' Runs #AddToList. The text is a list name, a space, and then comma-separated items, each of
    ''' which is added to the list. It returns False only when the text cannot be split into a
    ''' non-empty list name and at least one item. A list that is not found, or an item that is
    ''' rejected, is reported only in verbose mode, and the method still returns True.
    ''' </summary>
    Public Function DoCommandAddToList(ByVal CommandText As String, ByVal LoadLine As String) As Boolean
        Dim FirstSpace, I As Integer
        Dim NewList As GroupedList
        Dim TargetString As String
        Dim TargetType As String
        Dim ListItems() As String
        Dim MyParse As New Parser
        Dim AlreadyTagged As Boolean = False
        Dim ListTemp As String = ""

        ' Finds the first space that is not inside braces, parentheses or quotes, searching from
        ' position 1. A result of 0 means there is no space at all. A result of 1 means the text
        ' starts with a space, so there is no list name. Both cases are treated as a bad command.
        FirstSpace = MyParse.InStrWithMatching(CommandText, " ", ParserMatch.BracesParensQuotes, 1)
        If FirstSpace <= 1 Then
            If EngineConfig.CurrentlyVerbose Then
                Dim ErrorString = My.Resources.library_Command_BadCommand
                ErrorString = "#AddToList: " & FormatString(ErrorString, LoadLine)
                Notify(ErrorString, Priority.Red)
                Notify(Indent(1) & "Line # " & EngineConfig.ReadingLineNumber, Priority.Blue)
            End If
            Return False
        End If

        ' Left keeps the text through the space and Mid starts at that space, so both halves need
        ' Trim. For example, `"Foo" a, b` gives `"Foo"` and `a, b`.
        TargetType = Trim(Left(CommandText, FirstSpace))
        TargetString = Trim(Mid(CommandText, FirstSpace))
        RemoveQuotes(TargetType)
        RemoveBraces(TargetType)
        ' Only the name part is written back into TargetType, so any prefix on the list name plays
        ' no part in the lookup below.
        SepNameAndPrefix(TargetType, ListTemp, TargetType)
        ' Both the list name and the items are lowercased, so the list is looked up by its
        ' lowercase name and every stored entry is lowercase.
        TargetType = LCase(TargetType)
        TargetString = LCase(TargetString)

        ReDim ListItems(0)
        ' ParseArray returns an array that is used from index 1, so a UBound of 0 means no items
        ' were parsed. An empty list name is rejected here as well, after quotes, braces and the
        ' prefix have been removed.
        ListItems = ParseArray(TargetString, ",", ParserMatch.BracesParensQuotes)
        If UBound(ListItems) = 0 OrElse TargetType = "" Then
            If EngineConfig.CurrentlyVerbose Then
                Dim ErrorString = My.Resources.library_Command_BadCommand
                ErrorString = "#AddToList: " & FormatString(ErrorString, LoadLine)
                Notify(ErrorString, Priority.Red)
                Notify(Indent(1) & "Line # " & EngineConfig.ReadingLineNumber, Priority.Blue)
            End If
            Return False
        End If

        ' When this lookup returns Nothing, nothing is added. The verbose report names the list as
        ' not found.
        NewList = Lists.NewGroup(TargetType)
        If Not NewList Is Nothing Then
            For I = 1 To UBound(ListItems)
                RemoveQuotes(ListItems(I))
                RemoveBraces(ListItems(I))
                ' An item that becomes empty after its quotes and braces are removed, such as
                ' `""`, is skipped without any message.
                If ListItems(I) <> "" Then
                    If NewList.Add(ListItems(I)) Then
                    ElseIf NewList.ErrorCode = 1 Then
                        If EngineConfig.CurrentlyVerbose Then
                            Notify("List '" & TargetType & "': attempted to add a duplicate item: '" & ListItems(I) & "'", Priority.Green)
                            Notify(Indent(1) & "Line # " & EngineConfig.ReadingLineNumber, Priority.Blue)
                        End If
                    Else
                        If EngineConfig.CurrentlyVerbose Then
                            Notify("List '" & TargetType & "': item NOT added: '" & ListItems(I) & "'", Priority.Red)
                            Notify(Indent(1) & "Line # " & EngineConfig.ReadingLineNumber, Priority.Blue)
                        End If
                    End If
                End If
            Next I
        Else
            If EngineConfig.CurrentlyVerbose Then
                Dim ErrorString = My.Resources.library_Command_BadCommand
                ErrorString = "#AddToList: " & FormatString(ErrorString, LoadLine)
                Notify(ErrorString, Priority.Red)
                Notify("Target List '" & TargetType & "' not found", Priority.Red)
                Notify(Indent(1) & "Line # " & EngineConfig.ReadingLineNumber, Priority.Blue)
            End If
        End If

        ' The method reaches this point whether or not the list existed, so True here only means
        ' the command text parsed.
        Return True
    End Function

    ''' <summary>
    ''' Runs #DeleteFromList, which uses the same parsing as #AddToList but removes each named item
    ''' from an existing list. Unlike #AddToList, it does not check for an empty list name; such a
    ''' name simply fails the lookup. A failed removal is reported in verbose mode, and the method
    ''' returns False only on parse failure.
    ''' </summary>
    Public Function DoCommandDeleteFromList(ByVal CommandText As String, ByVal LoadLine As String) As Boolean
        Dim FirstSpace, I As Integer
        Dim ThisList As GroupedList
        Dim TargetString As String
        Dim TargetType As String
        Dim ListItems() As String
        Dim MyParse As New Parser
        Dim AlreadyTagged As Boolean = False
        Dim ListTemp As String = ""

        FirstSpace = MyParse.InStrWithMatching(CommandText, " ", ParserMatch.BracesParensQuotes, 1)
        If FirstSpace <= 1 Then
            If EngineConfig.CurrentlyVerbose Then
                Dim ErrorString = My.Resources.library_Command_BadCommand
                ErrorString = "#DeleteFromList: " & FormatString(ErrorString, LoadLine)
                Notify(ErrorString, Priority.Red)
                Notify(Indent(1) & "Line # " & EngineConfig.ReadingLineNumber, Priority.Blue)
            End If
            Return False
        End If

        TargetType = Trim(Left(CommandText, FirstSpace))
        TargetString = Trim(Mid(CommandText, FirstSpace))
        RemoveQuotes(TargetType)
        RemoveBraces(TargetType)
        SepNameAndPrefix(TargetType, ListTemp, TargetType)
        TargetType = LCase(TargetType)
        TargetString = LCase(TargetString)

        ReDim ListItems(0)
        ListItems = ParseArray(TargetString, ",", ParserMatch.BracesParensQuotes)
        ' At least one comma-separated item is required. With UBound 0, nothing was found after
        ' the list name.
        If UBound(ListItems) = 0 Then
            If EngineConfig.CurrentlyVerbose Then
                Dim ErrorString = My.Resources.library_Command_BadCommand
                ErrorString = "#DeleteFromList: " & FormatString(ErrorString, LoadLine)
                Notify(ErrorString, Priority.Red)
                Notify(Indent(1) & "Line # " & EngineConfig.ReadingLineNumber, Priority.Blue)
            End If
            Return False
        End If

        ' This is a plain lookup by the lowercased name. When it returns Nothing, the missing list
        ' is reported and the method returns True.
        ThisList = Lists(TargetType)
        If Not ThisList Is Nothing Then
            For I = 1 To UBound(ListItems)
                RemoveQuotes(ListItems(I))
                RemoveBraces(ListItems(I))
                If ListItems(I) <> "" Then
                    ' When Remove returns False, for example because the item is not in the list,
                    ' a red notice is raised in verbose mode. A successful removal produces no
                    ' message.
                    If ThisList.Remove(ListItems(I)) Then
                        If EngineConfig.CurrentlyVerbose Then
                        End If
                    Else
                        If EngineConfig.CurrentlyVerbose Then
                            Notify("List '" & TargetType & "': item NOT deleted: '" & ListItems(I) & "'", Priority.Red)
                            Notify(Indent(1) & "Line # " & EngineConfig.ReadingLineNumber, Priority.Blue)
                        End If
                    End If
                End If
            Next I
        Else
            If EngineConfig.CurrentlyVerbose Then
                Dim ErrorString = My.Resources.library_Command_BadCommand
                ErrorString = "#DeleteFromList: " & FormatString(ErrorString, LoadLine)
                Notify(ErrorString, Priority.Red)
                Notify("Target List '" & TargetType & "' not found", Priority.Red)
                Notify(Indent(1) & "Line # " & EngineConfig.ReadingLineNumber, Priority.Blue)
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Runs #DeleteFromGroup. The text is a group name followed by comma-separated entries, each
    ''' with an optional type prefix and name extension. Every matching entry in the group is
    ''' removed. An entry written as "ALL name" matches on type and name and ignores the extension.
    ''' Without "ALL", the extension must match too. A missing group is skipped silently, and only
    ''' parse failures return False.
    ''' </summary>
    Public Function DoCommandDeleteFromGroup(ByVal CommandText As String, ByVal LoadLine As String) As Boolean
        Dim FirstSpace, I As Integer
        Dim TargetContents As Boolean
        Dim TargetGroup As String = ""
        Dim TargetString As String
        Dim TargetItem As String = ""
        Dim TargetPrefix As String = ""
        Dim TargetExt As String = ""
        Dim ContentsList() As String
        Dim ThisGroup As Group
        Dim MyParse As New Parser
        Dim ListTemp As String = ""
        Dim TargetType As Integer
        Dim AlreadyTagged As Boolean = False

        FirstSpace = MyParse.InStrWithMatching(CommandText, " ", ParserMatch.BracesParensQuotes, 1)
        If FirstSpace <= 1 Then
            If EngineConfig.CurrentlyVerbose Then
                Dim ErrorString = My.Resources.library_Command_BadCommand
                ErrorString = "#DeleteFromGroup: " & FormatString(ErrorString, LoadLine)
                Notify(ErrorString, Priority.Red)
                Notify(Indent(1) & "Line # " & EngineConfig.ReadingLineNumber, Priority.Blue)
            End If
            Return False
        End If

        TargetGroup = Trim(Left(CommandText, FirstSpace))
        TargetString = Trim(Mid(CommandText, FirstSpace))
        RemoveQuotes(TargetGroup)
        RemoveBraces(TargetGroup)
        SepNameAndPrefix(TargetGroup, ListTemp, TargetGroup)
        TargetGroup = LCase(TargetGroup)
        TargetString = LCase(TargetString)

        ReDim ContentsList(0)
        ContentsList = ParseArray(TargetString, ",", ParserMatch.BracesParensQuotes)
        If UBound(ContentsList) = 0 Then
            If EngineConfig.CurrentlyVerbose Then
                Dim ErrorString = My.Resources.library_Command_BadCommand
                ErrorString = "#DeleteFromGroup: " & FormatString(ErrorString, LoadLine)
                Notify(ErrorString, Priority.Red)
                Notify(Indent(1) & "Line # " & EngineConfig.ReadingLineNumber, Priority.Blue)
            End If
            Return False
        End If

        ' Each entry is handled on its own. TargetContents is reset for each one, so "ALL" applies
        ' only to the entry it starts.
        For I = 1 To UBound(ContentsList)
            TargetContents = False
            ' The entries were already lowercased, so UCase is needed for this test. Mid from
            ' position 5 drops the four characters of "ALL ".
            If Left(UCase(ContentsList(I)), 4) = "ALL " Then
                TargetContents = True
                ContentsList(I) = Mid(ContentsList(I), 5)
            End If
            RemoveQuotes(ContentsList(I))
            RemoveBraces(ContentsList(I))
            ' The prefix selects the item type through ReturnListForPrefix, and the rest is split
            ' into a name and an extension. Both parts are lowercase, matching the LCase
            ' comparisons below.
            SepNameAndPrefix(ContentsList(I), TargetPrefix, TargetItem)
            SepNameAndExt(TargetItem, TargetItem, TargetExt)
            TargetType = ReturnListForPrefix(TargetPrefix)
            ' The group is looked up again for every entry. If the group does not exist, each
            ' entry is passed over without any message.
            ThisGroup = Groups(TargetGroup)
            If Not ThisGroup Is Nothing Then
                ' FirstSpace is reused here as a position that counts down from Count to 1.
                ' Removing an entry moves only the entries after it, which have already been
                ' checked. For example, with 3 entries, position 3 is checked, then position 2 is
                ' removed, then position 1 is still at position 1.
                FirstSpace = ThisGroup.Count
                Do While FirstSpace >= 1
                    If ThisGroup(FirstSpace).ItemType = TargetType Then
                        If LCase(ThisGroup(FirstSpace).Name) = TargetItem Then
                            If TargetContents Then
                                ThisGroup.Remove(FirstSpace)
                            ElseIf LCase(ThisGroup(FirstSpace).NameExt) = TargetExt Then
                                ThisGroup.Remove(FirstSpace)
                            End If
                        End If
                    End If
                    FirstSpace = FirstSpace - 1
                Loop
            End If
        Next I

        ' True is returned even when no group or entry matched.
        Return True
    End Function

    ''' <summary>
    ''' Runs #MergeTags. The text is one or more segments of the form `in &lt;item&gt; with
    ''' &lt;tags&gt;`. For each item found, the tags are merged in through TagListSegmentInsert, and
    ''' the command is recorded in that item's touch list together with CurrentFileBeingProcessed.
    ''' The result is True once any non-empty segment has been handled, even if its item was not
    ''' found. A segment without exactly one " with " makes the method return False right away.
    ''' </summary>
    Public Function DoCommandMergeTags(ByVal CommandText As String, ByVal LoadLine As String, Optional ByVal CurrentFileBeingProcessed As String = "") As Boolean
        Dim TargetAll, TargetFound As Boolean
        Dim I As Integer
        Dim TargetTemp() As String
        Dim TargetFieldType As Integer
        Dim TargetItemPrefix As String = ""
        Dim TargetItem As String = ""
        Dim TargetItemName As String = ""
        Dim TargetItemExt As String = ""
        Dim TargetFound2 As Integer
        Dim OneSuccess As Boolean = True
        Dim ReturnedTags As String = ""
        Dim LineSuccess As Boolean = False

        ReDim TargetTemp(0)
        ' The text is split on "in " outside braces, parentheses and quotes. Text before the first
        ' "in ", usually empty, becomes element 1, so fewer than 2 elements means no "in " was
        ' found at all.
        TargetTemp = ParseArrayLong(CommandText, "in ", ParserMatch.BracesParensQuotes)
        If UBound(TargetTemp) < 2 Then
            If EngineConfig.CurrentlyVerbose Then
                Dim ErrorString = My.Resources.library_Command_BadCommand
                ErrorString = "#MergeTags: " & FormatString(ErrorString, LoadLine)
                Notify(ErrorString, Priority.Red)
                Notify(Indent(1) & "Line # " & EngineConfig.ReadingLineNumber, Priority.Blue)
            End If
            Return False
        End If

        ' A segment that ends with a comma has that comma removed. The comma separates it from the
        ' next "in " segment.
        For I = 1 To UBound(TargetTemp)
            If Right(TargetTemp(I), 1) = "," Then
                TargetTemp(I) = Trim(Left(TargetTemp(I), Len(TargetTemp(I)) - 1))
            End If
        Next I
        For I = 1 To UBound(TargetTemp)
            TargetAll = False
            If TargetTemp(I) <> "" Then
                Dim stemp() As String
                Dim ItemsText As String
                Dim Tags As String
                ReDim stemp(0)
                ' Each segment must split into exactly two parts, the item and the tags. Any other
                ' count ends the whole command with False, and changes already made by earlier
                ' segments stay in place.
                stemp = ParseArrayLong(TargetTemp(I), " with ", ParserMatch.BracesParensQuotes)
                If UBound(stemp) <> 2 Then
                    If EngineConfig.CurrentlyVerbose Then
                        Dim ErrorString = My.Resources.library_Command_BadCommand
                        ErrorString = "#MergeTags: " & FormatString(ErrorString, LoadLine)
                        Notify(ErrorString, Priority.Red)
                        Notify(Indent(1) & "Line # " & EngineConfig.ReadingLineNumber, Priority.Blue)
                    End If
                    Return False
                End If
                ItemsText = stemp(1)

                Tags = stemp(2)
                ' Mid from position 4 starts at the space after "all", and Trim removes it. This
                ' gives the same bare item text that the non-"all" form has.
                If LCase(Left(ItemsText, 4)) = "all " Then
                    ItemsText = Trim(Mid(ItemsText, 4))
                    TargetAll = True
                End If
                ' Braces take precedence over quotes. Only quoted text goes through
                ' RemoveDoubledQuotes, so doubled quotes inside braces are kept as they are.
                If InBraces(ItemsText) Then
                    RemoveBraces(ItemsText)
                Else
                    If InQuotes(ItemsText) Then
                        RemoveQuotes(ItemsText)
                        RemoveDoubledQuotes(ItemsText)
                    End If
                End If
                If InBraces(Tags) Then
                    RemoveBraces(Tags)
                Else
                    If InQuotes(Tags) Then
                        RemoveQuotes(Tags)
                        RemoveDoubledQuotes(Tags)
                    End If
                End If

                ' The item text can carry a type prefix and an extension. The prefix chooses the
                ' type through ReturnListForPrefix, and that type narrows the item searches below.
                SepNameAndPrefix(ItemsText, TargetItemPrefix, TargetItem)
                SepNameAndExt(TargetItem, TargetItemName, TargetItemExt)
                TargetFieldType = ReturnListForPrefix(TargetItemPrefix)

                If TargetAll Then
                    TargetFound = False
                    TargetFound2 = 0
                    ' Each search starts just after the previous hit, and 0 ends the loop. For
                    ' example, with matches at 4 and 9, the calls start at 1, 5 and 10 and return
                    ' 4, 9 and 0.
                    Do
                        TargetFound2 = Me.ItemPositionByNameOnly(TargetItem, TargetFieldType, TargetFound2 + 1)
                        If TargetFound2 <> 0 Then
                            TargetFound = True
                            ' Tags is handed to TagListSegmentInsert as one string. A False result
                            ' is reported in verbose mode and marks the touch-list entry with
                            ' "(problems encountered)".
                            OneSuccess = Items(TargetFound2).TagListSegmentInsert(Tags, ReturnedTags)
                            If Not OneSuccess AndAlso EngineConfig.CurrentlyVerbose Then
                                Notify("Possible error with line: " & LoadLine, Priority.Blue)
                            End If
                            If Not OneSuccess Then
                                ' The touch-list text uses RTF markup, with a bold and coloured
                                ' command name, followed by the full command text.
                                Items(TargetFound2).AddTouchListEntry(CurrentFileBeingProcessed, "{\b\cf2 MergeTags:} '" & CommandText & "' (problems encountered).")
                            Else
                                Items(TargetFound2).AddTouchListEntry(CurrentFileBeingProcessed, "{\b\cf2 MergeTags:} '" & CommandText & "'.")
                            End If
                        ElseIf Not TargetFound AndAlso EngineConfig.CurrentlyVerbose Then
                            Dim ErrorString = My.Resources.library_Command_TargetNotFound
                            ErrorString = "#MergeTags: " & FormatString(ErrorString, LoadLine)
                            Notify(ErrorString, Priority.Red)
                            Notify(Indent(1) & "Line # " & EngineConfig.ReadingLineNumber, Priority.Blue)
                        End If
                    Loop While TargetFound2 > 0
                    LineSuccess = True
                Else
                    ' Without "all", only the first item that matches the name, extension and type
                    ' is changed. Passing 0 as the start value lets the search begin from its own
                    ' default position.
                    TargetFound2 = Me.ItemPositionByNameAndExt(TargetItem, TargetFieldType, 0)
                    If TargetFound2 <> 0 Then
                        OneSuccess = Items(TargetFound2).TagListSegmentInsert(Tags, ReturnedTags)
                        If Not OneSuccess AndAlso EngineConfig.CurrentlyVerbose Then
                            Notify("Possible error with line: " & LoadLine, Priority.Blue)
                        End If
                        If Not OneSuccess Then
                            Me.Items(TargetFound2).AddTouchListEntry(CurrentFileBeingProcessed, "{\b\cf2 MergeTags:} '" & CommandText & "' (problems encountered).")
                        Else
                            Me.Items(TargetFound2).AddTouchListEntry(CurrentFileBeingProcessed, "{\b\cf2 MergeTags:} '" & CommandText & "'.")
                        End If
                    ElseIf EngineConfig.CurrentlyVerbose Then
                        Dim ErrorString = My.Resources.library_Command_TargetNotFound
                        ErrorString = "#MergeTags: " & FormatString(ErrorString, LoadLine)
                        Notify(ErrorString, Priority.Red)
                        Notify(Indent(1) & "Line # " & EngineConfig.ReadingLineNumber, Priority.Blue)
                    End If
                    LineSuccess = True
                End If
            End If
        Next I
        ' False is possible here only if every segment after the split was empty.
        Return LineSuccess

    End Function

    ''' <summary>
    ''' Runs #ReplaceTags, which parses and reports exactly like #MergeTags. The difference is that
    ''' each matched item's tags go through TagListSegmentReplace instead of being merged, and the
    ''' touch-list entries are labelled ReplaceTags.
    ''' </summary>
    Public Function DoCommandReplaceTags(ByVal CommandText As String, ByVal LoadLine As String, Optional ByVal CurrentFileBeingProcessed As String = "") As Boolean
        Dim TargetAll, TargetFound As Boolean
        Dim I As Integer
        Dim TargetTemp() As String
        Dim TargetFieldType As Integer
        Dim TargetItemPrefix As String = ""
        Dim TargetItem As String = ""
        Dim TargetItemName As String = ""
        Dim TargetItemExt As String = ""
        Dim TargetFound2 As Integer
        Dim OneSuccess As Boolean = True
        Dim ReturnedTags As String = ""
        Dim LineSuccess As Boolean = False

        ReDim TargetTemp(0)
        TargetTemp = ParseArrayLong(CommandText, "in ", ParserMatch.BracesParensQuotes)
        If UBound(TargetTemp) < 2 Then
            If EngineConfig.CurrentlyVerbose Then
                Dim ErrorString = My.Resources.library_Command_BadCommand
                ErrorString = "#ReplaceTags: " & FormatString(ErrorString, LoadLine)
                Notify(ErrorString, Priority.Red)
                Notify(Indent(1) & "Line # " & EngineConfig.ReadingLineNumber, Priority.Blue)
            End If
            Return False
        End If

        For I = 1 To UBound(TargetTemp)
            If Right(TargetTemp(I), 1) = "," Then
                TargetTemp(I) = Trim(Left(TargetTemp(I), Len(TargetTemp(I)) - 1))
            End If
        Next I
        For I = 1 To UBound(TargetTemp)
            TargetAll = False
            If TargetTemp(I) <> "" Then
                Dim stemp() As String
                Dim ItemsText As String
                Dim Tags As String
                ReDim stemp(0)
                stemp = ParseArrayLong(TargetTemp(I), " with ", ParserMatch.BracesParensQuotes)
                If UBound(stemp) <> 2 Then
                    If EngineConfig.CurrentlyVerbose Then
                        Dim ErrorString = My.Resources.library_Command_BadCommand
                        ErrorString = "#ReplaceTags: " & FormatString(ErrorString, LoadLine)
                        Notify(ErrorString, Priority.Red)
                        Notify(Indent(1) & "Line # " & EngineConfig.ReadingLineNumber, Priority.Blue)
                    End If
                    Return False
                End If
                ItemsText = stemp(1)

                Tags = stemp(2)
                If LCase(Left(ItemsText, 4)) = "all " Then
                    ItemsText = Trim(Mid(ItemsText, 4))
                    TargetAll = True
                End If
                If InBraces(ItemsText) Then
                    RemoveBraces(ItemsText)
                Else
                    If InQuotes(ItemsText) Then
                        RemoveQuotes(ItemsText)
                        RemoveDoubledQuotes(ItemsText)
                    End If
                End If
                If InBraces(Tags) Then
                    RemoveBraces(Tags)
                Else
                    If InQuotes(Tags) Then
                        RemoveQuotes(Tags)
                        RemoveDoubledQuotes(Tags)
                    End If
                End If

                SepNameAndPrefix(ItemsText, TargetItemPrefix, TargetItem)
                SepNameAndExt(TargetItem, TargetItemName, TargetItemExt)
                TargetFieldType = ReturnListForPrefix(TargetItemPrefix)

                If TargetAll Then
                    TargetFound = False
                    TargetFound2 = 0
                    Do
                        TargetFound2 = Me.ItemPositionByNameOnly(TargetItem, TargetFieldType, TargetFound2 + 1)
                        If TargetFound2 <> 0 Then
                            TargetFound = True
                            ' TagListSegmentReplace takes the same tag string and the same
                            ' ReturnedTags argument as the merge call. Its Boolean result drives
                            ' the same verbose notice and the same touch-list marking.
                            OneSuccess = Items(TargetFound2).TagListSegmentReplace(Tags, ReturnedTags)
                            If Not OneSuccess AndAlso EngineConfig.CurrentlyVerbose Then
                                Notify("Possible error with line: " & LoadLine, Priority.Blue)
                            End If
                            If Not OneSuccess Then
                                Items(TargetFound2).AddTouchListEntry(CurrentFileBeingProcessed, "{\b\cf2 ReplaceTags:} '" & CommandText & "' (problems encountered).")
                            Else
                                Items(TargetFound2).AddTouchListEntry(CurrentFileBeingProcessed, "{\b\cf2 ReplaceTags:} '" & CommandText & "'.")
                            End If
                        ElseIf Not TargetFound AndAlso EngineConfig.CurrentlyVerbose Then
                            Dim ErrorString = My.Resources.library_Command_TargetNotFound
                            ErrorString = "#ReplaceTags: " & FormatString(ErrorString, LoadLine)
                            Notify(ErrorString, Priority.Red)
                            Notify(Indent(1) & "Line # " & EngineConfig.ReadingLineNumber, Priority.Blue)
                        End If
                    Loop While TargetFound2 > 0
                    LineSuccess = True
                Else
                    TargetFound2 = Me.ItemPositionByNameAndExt(TargetItem, TargetFieldType, 0)
                    If TargetFound2 <> 0 Then
                        OneSuccess = Items(TargetFound2).TagListSegmentReplace(Tags, ReturnedTags)
                        If Not OneSuccess AndAlso EngineConfig.CurrentlyVerbose Then
                            Notify("Possible error with line: " & LoadLine, Priority.Blue)
                        End If
                        If Not OneSuccess Then
                            Me.Items(TargetFound2).AddTouchListEntry(CurrentFileBeingProcessed, "{\b\cf2 ReplaceTags:} '" & CommandText & "' (problems encountered).")
                        Else
                            Me.Items(TargetFound2).AddTouchListEntry(CurrentFileBeingProcessed, "{\b\cf2 ReplaceTags:} '" & CommandText & "'.")
                        End If
                    ElseIf EngineConfig.CurrentlyVerbose Then
                        Dim ErrorString = My.Resources.library_Command_TargetNotFound
                        ErrorString = "#ReplaceTags: " & FormatString(ErrorString, LoadLine)
                        Notify(ErrorString, Priority.Red)
                        Notify(Indent(1) & "Line # " & EngineConfig.ReadingLineNumber, Priority.Blue)
                    End If
                    LineSuccess = True
                End If
            End If
        Next I
        ' As in #MergeTags, True means at least one segment was processed, not that every target
        ' item was found.
        Return LineSuccess

    End Function

#End Region


End Class
