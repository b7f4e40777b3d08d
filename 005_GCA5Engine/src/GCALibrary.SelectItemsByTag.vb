' Selects traits from the library's Items by comparing one of their tags against a value, and
' feeds such selections into grouped lists. SelectItemsByTag parses a three-argument command into
' a trait type, a text-or-number mode and a comparison, with an optional "unless" clause. It then
' checks each trait twice through SelectItemsByTag_ValueChecking: once for the main test and, if
' that passes, once for the unless test. SelectItemsByTag_DoSpecialCaseFlags has to run on each
' comparison before any trait is checked, because it strips keyword flags out of the tag name and
' sets the value those flags compare against. DoCommandAddToListByTag uses the selection to add
' one entry per trait to a named list, optionally building each entry from a template.
Option Strict Off
Option Explicit On

Partial Public Class GCALibrary

    ''' <summary>
    ''' Returns a Collection of the matching traits, keyed by their CollectionKey, or Nothing when
    ''' the command is malformed. The command needs exactly three arguments: a trait type or "all",
    ''' a mode (num/text, optionally with IgnoreEmpty), and a comparison that may end in an "unless"
    ''' clause. A trait is kept when the main comparison passes and the unless comparison, if
    ''' present, does not.
    ''' </summary>
    Public Function SelectItemsByTag(ByVal CommandText As String, LoadLine As String) As Microsoft.VisualBasic.Collection
        Dim TagName As String
        Dim TagNameForList As String = ""
        Dim tagValue As String
        Dim PrepTagVal As String = ""
        Dim CompType As Integer
        Dim IgnoreEmpty As Boolean
        ''Matching based on number
        Dim ByNumber As Boolean
        Dim TagValueNum As Double
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

        Dim UnlessNumComparison As Boolean
        Dim UnlessByNumber As Boolean
        Dim UnlessTagValue As String = ""
        Dim UnlessTagValueNum As Double
        Dim UnlessCompType As Integer
        Dim UnlessTagNameForList As String = ""
        Dim UnlessText As String = ""

        Dim CommaSep() As String

        Dim ListItems As Microsoft.VisualBasic.Collection
        Dim curTrait As SystemTrait
        Dim DoSelect As Boolean
        Dim DoNotSelect As Boolean
        ' Bit flags for tracing. Bit 1 gates the per-item "Selecting" message and bit 2 gates the
        ' detailed trace. An echologshort flag in the command gives 1, and echolog gives 3, which
        ' turns on both.
        Dim EchoLog As Integer

        Dim TraitType As String
        Dim TraitTypeList As Integer

        Dim curParser As Parser

        Dim IsEmpty As Boolean
        Dim IsNotEmpty As Boolean
        Dim HasInList As Boolean
        Dim Contains As Boolean
        Dim IsNum As Boolean
        Dim IsNotNum As Boolean

        Dim UnlessIsEmpty As Boolean
        Dim UnlessIsNotEmpty As Boolean
        Dim UnlessHasInList As Boolean
        Dim UnlessContains As Boolean
        Dim UnlessIsNum As Boolean
        Dim UnlessIsNotNum As Boolean

        Dim unlessIdx As Integer


        curParser = New Parser()
        ListItems = New Microsoft.VisualBasic.Collection

        EchoLog = 0
        ' "echologshort" is tested before "echolog" because its text also contains "echolog".
        If InStr(1, LCase(CommandText), "echologshort") Then
            If EngineConfig.CurrentlyVerbose Then
                Notify("SelectItemsByTag: " & LoadLine, Priority.Blue)
            End If
            EchoLog = 1
            ReplaceAll(CommandText, "echologshort", "")
        End If
        If InStr(1, LCase(CommandText), "echolog") Then
            If EngineConfig.CurrentlyVerbose Then
                Notify("SelectItemsByTag: " & LoadLine, Priority.Blue)
            End If
            EchoLog = 3
            ReplaceAll(CommandText, "echolog", "")
        End If

        '  Get the command's comma-separated arguments (there should be three)
        ReDim CommaSep(0)
        ' ParseArray splits on commas that sit outside quotes and braces, so a comparison value
        ' may itself contain commas. The three arguments are read from indices 1 to 3, which is
        ' why an upper bound other than 3 rejects the command.
        CommaSep = ParseArray(CommandText, ",", ParserMatch.QuotesBraces)
        If UBound(CommaSep) <> 3 Then
            If EngineConfig.CurrentlyVerbose Then
                Notify("SelectItemsByTag: " & FormatString(My.Resources.library_Command_BadCommand, LoadLine), Priority.Red)
                Notify(Indent(1) & "Line # " & EngineConfig.ReadingLineNumber, Priority.Blue)
            End If
            Return Nothing
        End If

        ''The first item we will want to retrieve is the Trait 
        ''  whose attributes we'll be evaluating.  Depending on the
        ''  value of this first item, we'll set TraitType equal either to
        ''  a predominant trait type: "Ability", "Advantage", "Disadvantage",
        ''  etc.; or to a very specific trait: "Social Stigma", "Training", etc.
        TraitType = CommaSep(1)

        ''The second argument says whether to compare by number or by text,
        ''  and may also ask to ignore empty tags
        TagName = CommaSep(2)

        '''''''''''''''''''''''''''''''''''''''''''''''
        '' The third argument pertains to comparison, and it's always there
        TagValue = CommaSep(3)

        If EngineConfig.CurrentlyVerbose Then
            If EchoLog And 2 Then
                Notify("TraitType = " & TraitType, Priority.Blue)
            End If
            If EchoLog And 2 Then
                Notify("ComparisonText = " & TagValue, Priority.Blue)
            End If
        End If

        '  Set the trait type (used with multiple-trait commands)
        TraitTypeList = GetListToUseFromName(LCase(TraitType))
        ' A result of 0 means the name is not a known list. That is accepted only for "all", and
        ' in the selection loop TraitTypeList = 0 then lets every item through.
        If TraitTypeList = 0 Then
            If LCase(TraitType) <> "all" Then
                If EngineConfig.CurrentlyVerbose Then
                    Notify("SelectItemsByTag: " & FormatString(My.Resources.library_Command_BadCommand, LoadLine), Priority.Red)
                    Notify(Indent(1) & "Line # " & EngineConfig.ReadingLineNumber, Priority.Blue)
                End If
                Return Nothing
            End If
        End If
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''
        '' Figure out what type of comparison to do

        IgnoreEmpty = False
        ' Both the joined and the spaced spelling of the ignore-empty flag are removed, so that
        ' only the mode word is left for the Select Case below. For example, "num IgnoreEmpty"
        ' becomes "num".
        If InStr(1, LCase(TagName), "ignoreempty") Then
            IgnoreEmpty = True
            ReplaceAll(TagName, "IgnoreEmpty", " ")
            TagName = Trim(TagName)
        End If
        If InStr(1, LCase(TagName), "ignore empty") Then
            IgnoreEmpty = True
            ReplaceAll(TagName, "Ignore Empty", " ")
            TagName = Trim(TagName)
        End If
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''
        If EchoLog And 2 Then
            If EngineConfig.CurrentlyVerbose Then
                Notify("ByNum = " & TagName, Priority.Blue)
            End If
        End If
        ' Whatever remains after the flag is removed must be a recognised mode word. An empty
        ' remainder counts as text mode, and any other word rejects the whole command.
        Select Case LCase(TagName)
            Case "num", "number", "numeric", "#"
                ByNumber = True

            Case "text", "string", ""
                ByNumber = False

            Case Else
                If EngineConfig.CurrentlyVerbose Then
                    Notify("SelectItemsByTag: " & FormatString(My.Resources.library_Command_BadCommand, LoadLine), Priority.Red)
                    Notify(Indent(1) & "Line # " & EngineConfig.ReadingLineNumber, Priority.Blue)
                End If
                Return Nothing
        End Select

        UnlessNumComparison = False
        ' The split point is found only outside braces, parens and quotes, so " unless " inside a
        ' quoted value is not treated as a clause. The 8 skips the eight characters of " unless ".
        ' For example, "x > 5 unless y = 2" has its match at 6, giving UnlessText "y = 2" and
        ' TagValue "x > 5".
        unlessIdx = curParser.InStrWithMatching(LCase(TagValue), " unless ", ParserMatch.BracesParensQuotes, 1)
        If unlessIdx > 0 Then
            UnlessNumComparison = True
            UnlessText = Trim(Mid(TagValue, unlessIdx + 8))
            TagValue = Trim(Left(TagValue, unlessIdx - 1))

            If EchoLog And 2 Then
                If EngineConfig.CurrentlyVerbose Then
                    Notify("UnlessText = '" & UnlessText & "'", Priority.Blue)
                End If
            End If
            ' The longer words "number" and "numeric" are tested before "num". Because "num" is a
            ' prefix of both, testing it first would leave "ber" or "eric" at the front of the
            ' unless text.
            If Left(LCase(UnlessText), 6) = "number" Then
                UnlessText = Trim(Mid(UnlessText, 7))
                UnlessByNumber = True
            ElseIf Left(LCase(UnlessText), 7) = "numeric" Then
                UnlessText = Trim(Mid(UnlessText, 8))
                UnlessByNumber = True
            ElseIf Left(LCase(UnlessText), 3) = "num" Then
                UnlessText = Trim(Mid(UnlessText, 4))
                UnlessByNumber = True
            ElseIf Left(LCase(UnlessText), 1) = "#" Then
                UnlessText = Trim(Mid(UnlessText, 2))
                UnlessByNumber = True

            ElseIf Left(LCase(UnlessText), 4) = "text" Then
                UnlessText = Trim(Mid(UnlessText, 5))
                UnlessByNumber = False
            ElseIf Left(LCase(UnlessText), 6) = "string" Then
                UnlessText = Trim(Mid(UnlessText, 7))
                UnlessByNumber = False
            ElseIf Left(LCase(UnlessText), 1) = "" Then
                UnlessText = Trim(Mid(UnlessText, 2))
                UnlessByNumber = False
            Else
                ' An unless clause with no mode word uses the same text-or-number mode as the main
                ' comparison.
                UnlessByNumber = ByNumber
            End If

            RemoveQuotes(UnlessText)
            RemoveBraces(UnlessText)
            UnlessText = Trim(UnlessText)

            If EchoLog And 2 Then
                If EngineConfig.CurrentlyVerbose Then
                    Notify("UnlessByNumber = " & UnlessByNumber, Priority.Blue)
                End If
                If EngineConfig.CurrentlyVerbose Then
                    Notify("UnlessText = '" & UnlessText & "'", Priority.Blue)
                End If
            End If
        End If

        RemoveQuotes(TagValue)
        RemoveBraces(TagValue)
        If EchoLog And 2 Then
            If EngineConfig.CurrentlyVerbose Then
                Notify("ComparisonText = '" & TagValue & "'", Priority.Blue)
            End If
        End If
        ' GetAbsoluteComparisonValues splits the comparison into a tag name, a value and a numeric
        ' compare type. The compare type is read by SelectItemsByTag_ValueChecking as 1 >=, 2 <=,
        ' 3 <>, 4 =, 5 >, 6 < and 7 keyword-flag test.
        GetAbsoluteComparisonValues(TagValue, TagNameForList, PrepTagVal, CompType)

        TagNameForList = Trim(TagNameForList)
        If UnlessNumComparison Then
            GetAbsoluteComparisonValues(UnlessText, UnlessTagNameForList, UnlessTagValue, UnlessCompType)
            UnlessTagNameForList = Trim(UnlessTagNameForList)
        End If
        ' This runs for the unless part even when there is no unless clause. In that case the
        ' unless tag name is empty, so every Unless* flag is reset to False.
        SelectItemsByTag_DoSpecialCaseFlags(TagNameForList, PrepTagVal, EchoLog <> 0, IsEmpty, IsNotEmpty, HasInList, Contains, IsNum, IsNotNum)
        ' Flags must be set after GetAbsoluteComparisonValues, because hasinlist and contains
        ' replace the comparison value with text taken from the tag name.
        SelectItemsByTag_DoSpecialCaseFlags(UnlessTagNameForList, UnlessTagValue, EchoLog <> 0, UnlessIsEmpty, UnlessIsNotEmpty, UnlessHasInList, UnlessContains, UnlessIsNum, UnlessIsNotNum)

        ''Remove the quotes from tagValue if necessary
        RemoveQuotes(PrepTagVal)
        RemoveBraces(PrepTagVal)
        PrepTagVal = Trim(PrepTagVal)

        If ByNumber Then
            ' Val converts only the leading numeric part of the text and yields 0 when there is
            ' none. A non-numeric value in number mode therefore compares against 0.
            TagValueNum = Val(PrepTagVal)
        End If

        If EchoLog And 2 Then
            If EngineConfig.CurrentlyVerbose Then
                Notify("TagName = '" & TagNameForList & "'", Priority.Blue)
            End If
            If EngineConfig.CurrentlyVerbose Then
                Notify("TagValue = '" & PrepTagVal & "'", Priority.Blue)
            End If
        End If

        If UnlessNumComparison Then

            ''Remove the quotes from tagValue if necessary
            RemoveQuotes(UnlessTagValue)
            RemoveBraces(UnlessTagValue)
            UnlessTagValue = Trim(UnlessTagValue)

            If UnlessByNumber Then
                UnlessTagValueNum = Val(UnlessTagValue)
            End If

            If EchoLog And 2 Then
                If EngineConfig.CurrentlyVerbose Then
                    Notify("UnlessTagName = '" & UnlessTagNameForList & "'", Priority.Blue)
                End If
                If EngineConfig.CurrentlyVerbose Then
                    Notify("UnlessTagValue = '" & UnlessTagValue & "'", Priority.Blue)
                End If
            End If

        End If

        ' Each item is checked on its own, and the order of the result follows the order of Items.
        For Each curTrait In Items
            If curTrait.ItemType = TraitTypeList Or TraitTypeList = 0 Then
                If EchoLog And 2 Then
                    If IsEmpty Then
                        If EngineConfig.CurrentlyVerbose Then
                            Notify(curTrait.FullName & "::" & TagNameForList & "(" & curTrait.TagItem(TagNameForList) & ") <--> IsEmpty", Priority.Blue)
                        End If
                    ElseIf IsNotEmpty Then
                        If EngineConfig.CurrentlyVerbose Then
                            Notify(curTrait.FullName & "::" & TagNameForList & "(" & curTrait.TagItem(TagNameForList) & ") <--> IsNotEmpty", Priority.Blue)
                        End If
                    ElseIf HasInList Then
                        If EngineConfig.CurrentlyVerbose Then
                            Notify(curTrait.FullName & "::" & TagNameForList & "(" & curTrait.TagItem(TagNameForList) & ") <--> HasInList '" & PrepTagVal & "'", Priority.Blue)
                        End If
                    ElseIf Contains Then
                        If EngineConfig.CurrentlyVerbose Then
                            Notify(curTrait.FullName & "::" & TagNameForList & "(" & curTrait.TagItem(TagNameForList) & ") <--> Contains '" & PrepTagVal & "'", Priority.Blue)
                        End If
                    ElseIf IsNum Then
                        If EngineConfig.CurrentlyVerbose Then
                            Notify(curTrait.FullName & "::" & TagNameForList & "(" & curTrait.TagItem(TagNameForList) & ") <--> IsNumeric", Priority.Blue)
                        End If
                    ElseIf IsNotNum Then
                        If EngineConfig.CurrentlyVerbose Then
                            Notify(curTrait.FullName & "::" & TagNameForList & "(" & curTrait.TagItem(TagNameForList) & ") <--> IsNotNumeric", Priority.Blue)
                        End If
                    Else
                        If EngineConfig.CurrentlyVerbose Then
                            Notify(curTrait.FullName & "::" & TagNameForList & "(" & curTrait.TagItem(TagNameForList) & ") <--> " & CompareTypeString(CompType) & PrepTagVal, Priority.Blue)
                        End If
                    End If
                End If

                ' The main comparison decides first. The unless comparison is evaluated only for
                ' items that already pass, so it can remove items but never add them.
                DoSelect = SelectItemsByTag_ValueChecking(curTrait, TagNameForList, PrepTagVal, TagValueNum, CompType, ByNumber,
                            IgnoreEmpty, EchoLog, IsEmpty, IsNotEmpty, HasInList, Contains, IsNum, IsNotNum)
                If DoSelect Then
                    '' start of unless test
                    If UnlessNumComparison Then
                        If EchoLog And 2 Then
                            If EngineConfig.CurrentlyVerbose Then
                                Notify(Indent() & "Will be Selected Unless " & UnlessText, Priority.Blue)
                            End If
                        End If
                        ' The unless check uses the main IgnoreEmpty setting. If the unless tag is
                        ' empty and IgnoreEmpty is set, the check returns False, so the item is
                        ' not barred.
                        DoNotSelect = SelectItemsByTag_ValueChecking(curTrait, UnlessTagNameForList, UnlessTagValue, UnlessTagValueNum, UnlessCompType, UnlessByNumber,
                                    IgnoreEmpty, EchoLog, UnlessIsEmpty, UnlessIsNotEmpty, UnlessHasInList, UnlessContains, UnlessIsNum, UnlessIsNotNum)

                        If DoNotSelect Then
                            If EchoLog And 2 Then
                                If EngineConfig.CurrentlyVerbose Then
                                    Notify(Indent() & "Barred From Selection", Priority.Blue)
                                End If
                            End If
                            DoSelect = False
                        End If
                    End If
                    '' end of unless test
                End If

                ' Collection.Add raises an error on a duplicate key, so the CollectionKey of each
                ' selected trait must differ from every other.
                If DoSelect Then
                    If EchoLog And 1 Then
                        If EngineConfig.CurrentlyVerbose Then
                            Notify(Indent() & "Selecting " & curTrait.FullName, Priority.Blue)
                        End If
                    End If
                    ''' update the collection
                    ListItems.Add(curTrait, curTrait.CollectionKey)
                End If
            End If
        Next

        ' An empty Collection here means the command was valid but nothing matched. Nothing is
        ' returned only for a malformed command.
        Return ListItems
    End Function

    ''' <summary>
    ''' Strips the keywords isempty, isnotempty, isnumeric and isnotnumeric from the tag name and
    ''' reports each as a ByRef flag. For " hasinlist" and " contains", the text after the keyword
    ''' becomes the comparison value and the text before it stays as the tag name. These flags only
    ''' take effect in text mode with compare type 7.
    ''' </summary>
    Public Sub SelectItemsByTag_DoSpecialCaseFlags(ByRef TagName As String, ByRef tagValue As String, ByVal EchoLog As Boolean, ByRef IsEmpty As Boolean, ByRef IsNotEmpty As Boolean,
                                                   ByRef HasInList As Boolean, ByRef Contains As Boolean, ByRef IsNum As Boolean, ByRef IsNotNum As Boolean)
        Dim idx As Integer

        ' Every flag is reset first, so values left from an earlier call through the same ByRef
        ' variables cannot leak into this one.
        IsEmpty = False
        If InStr(1, LCase(TagName), "isempty") Then
            IsEmpty = True
            ReplaceAll(TagName, "isempty", "")
            TagName = Trim(TagName)
        End If
        IsNotEmpty = False
        If InStr(1, LCase(TagName), "isnotempty") Then
            IsNotEmpty = True
            ReplaceAll(TagName, "isnotempty", "")
            TagName = Trim(TagName)
        End If
        IsNum = False
        If InStr(1, LCase(TagName), "isnumeric") Then
            IsNum = True
            ReplaceAll(TagName, "isnumeric", "")
            TagName = Trim(TagName)
        End If
        IsNotNum = False
        If InStr(1, LCase(TagName), "isnotnumeric") Then
            IsNotNum = True
            ReplaceAll(TagName, "isnotnumeric", "")
            TagName = Trim(TagName)
        End If
        HasInList = False
        ' Only text before " hasinlist" stays as the tag name. The later contains search therefore
        ' looks only in that part, and when both keywords match, the contains value replaces the
        ' hasinlist value.
        idx = InStr(1, LCase(TagName), " hasinlist")
        If idx > 0 Then
            HasInList = True
            tagValue = Trim(Mid(TagName, idx + InMods))
            TagName = Trim(Left(TagName, idx - 1))
        End If
        Contains = False
        ' The 9 skips the nine characters of " contains". For example, "name contains sword" gives
        ' idx = 5, tagValue "sword" and TagName "name".
        idx = InStr(1, LCase(TagName), " contains")
        If idx > 0 Then
            Contains = True
            tagValue = Trim(Mid(TagName, idx + 9))
            TagName = Trim(Left(TagName, idx - 1))
        End If

    End Sub

    ''' <summary>
    ''' Returns True when the trait's value for the tag satisfies the comparison. The compare type
    ''' selects the operator, and ByNumber chooses between numeric comparison through Val and string
    ''' comparison. A compare type outside 1 to 7 never passes.
    ''' </summary>
    Public Function SelectItemsByTag_ValueChecking(ByVal curTrait As SystemTrait, ByVal TagName As String, ByVal tagValue As String, ByVal TagValueNum As Double,
                        ByVal CompareType As Integer, ByVal ByNumber As Boolean, ByVal IgnoreEmpty As Boolean, ByVal EchoLog As Integer,
                        ByVal IsEmpty As Boolean, ByVal IsNotEmpty As Boolean, ByVal HasInList As Boolean, ByVal Contains As Boolean,
                        ByVal IsNum As Boolean, ByVal IsNotNum As Boolean) As Boolean
        Dim pass As Boolean
        Dim NumericTagValue As Double
        Dim curTrait_TagValue As String


        ''If the item's tag value is blank, ignore it if that flag is set
        curTrait_TagValue = curTrait.TagItem(TagName)
        ' Leaving here without assigning a result returns the default False, so the trait is not
        ' selected.
        If curTrait_TagValue = "" AndAlso IgnoreEmpty Then
            If EchoLog And 2 Then
                If EngineConfig.CurrentlyVerbose Then
                    Notify(Indent() & "Ignoring empty tag, will NOT select it.", Priority.Blue)
                End If
            End If
            Exit Function
        End If

        ' In number mode, compare type 7 behaves like 1 (>=), and the keyword flags are ignored.
        ' An empty or non-numeric tag value becomes 0 through Val, so with a numeric value of 3,
        ' ">=" fails and "<" passes.
        If ByNumber Then
            NumericTagValue = Val(curTrait_TagValue)
            pass = False
            Select Case CompareType
                Case 1, 7
                    If NumericTagValue >= TagValueNum Then
                        pass = True
                    End If
                Case 2
                    If NumericTagValue <= TagValueNum Then
                        pass = True
                    End If
                Case 6
                    If NumericTagValue < TagValueNum Then
                        pass = True
                    End If
                Case 5
                    If NumericTagValue > TagValueNum Then
                        pass = True
                    End If
                Case 4
                    If NumericTagValue = TagValueNum Then
                        pass = True
                    End If
                Case 3
                    If NumericTagValue <> TagValueNum Then
                        pass = True
                    End If
            End Select
        Else
            ''Otherwise do by text
            pass = False
            Select Case CompareType
                ' The keyword flags are combined with OR: any single flag that matches sets pass.
                ' If no flag is set, type 7 never passes.
                Case 7
                    If IsEmpty Then
                        If curTrait_TagValue = "" Then pass = True
                    ElseIf IsNotEmpty Then
                        If curTrait_TagValue <> "" Then pass = True
                    End If
                    If IsNum Then
                        If IsNumeric(curTrait_TagValue) Then pass = True
                    ElseIf IsNotNum Then
                        If Not IsNumeric(curTrait_TagValue) Then pass = True
                    End If
                    If HasInList Then
                        If InCat(tagValue, curTrait_TagValue) Then pass = True
                    End If
                    If Contains Then
                        If InStr(1, curTrait_TagValue, tagValue) > 0 Then pass = True
                    End If
                ' Types 1 to 6 in text mode compare strings, not numbers. For example, "10" < "9"
                ' is True because the comparison goes character by character.
                Case 1
                    If curTrait_TagValue >= tagValue Then
                        pass = True
                    End If
                Case 2
                    If curTrait_TagValue <= tagValue Then
                        pass = True
                    End If
                Case 6
                    If curTrait_TagValue < tagValue Then
                        pass = True
                    End If
                Case 5
                    If curTrait_TagValue > tagValue Then
                        pass = True
                    End If
                Case 4
                    If curTrait_TagValue = tagValue Then
                        pass = True
                    End If
                Case 3
                    If curTrait_TagValue <> tagValue Then
                        pass = True
                    End If

            End Select
        End If

        ' The result is False whenever no case above set pass.
        SelectItemsByTag_ValueChecking = pass
        Exit Function
    End Function

    ''' <summary>
    ''' Adds one entry per trait chosen by SelectItemsByTag to the group list named by the first
    ''' word. It returns False when the list name, the list or the selection command is invalid, and
    ''' True otherwise, even if individual adds were refused.
    ''' </summary>
    Public Function DoCommandAddToListByTag(ByVal CommandText As String, LoadLine As String) As Boolean
        Dim GList As GroupedList
        Dim curParser As Parser
        Dim ListItems As Microsoft.VisualBasic.Collection
        Dim curTrait As SystemTrait
        Dim idx As Integer
        Dim Qual As String
        Dim Template As String
        Dim holdString As String = ""
        Dim destinationName As String

        curParser = New Parser()

        DoCommandAddToListByTag = False

        ' The destination name ends at the first space outside braces, parens and quotes. A result
        ' of 1 or less means there is no such space, or the text starts with one, so there is no
        ' name.
        idx = curParser.InStrWithMatching(CommandText, " ", ParserMatch.BracesParensQuotes, 1)
        If idx <= 1 Then
            If EngineConfig.CurrentlyVerbose Then
                Notify("#AddToList: " & FormatString(My.Resources.library_Command_BadCommand, LoadLine), Priority.Red)
                Notify(Indent(1) & "Line # " & EngineConfig.ReadingLineNumber, Priority.Blue)
            End If
            Return False
        End If

        ' Left keeps the separating space and Mid starts at it, so both parts are trimmed.
        destinationName = Trim(Left(CommandText, idx))
        CommandText = Trim(Mid(CommandText, idx))

        RemoveQuotes(destinationName)
        RemoveBraces(destinationName)

        ' this extracts big categories from the name, leaving just the tail name, i.e. the actual name
        SepNameAndPrefix(destinationName, holdString, destinationName)

        ' The name is lower-cased before NewGroup looks it up, so list names are matched without
        ' regard to case.
        destinationName = LCase(destinationName)
        GList = Lists.NewGroup(destinationName)
        If GList Is Nothing Then
            If EngineConfig.CurrentlyVerbose Then
                Notify("#AddToListByTag: " & FormatString(My.Resources.library_Command_BadCommand, LoadLine), Priority.Red)
                Notify("Target List '" & destinationName & "' not found", Priority.Red)
                Notify(Indent(1) & "Line # " & EngineConfig.ReadingLineNumber, Priority.Blue)
            End If
            Return False
        End If

        ''  CommandText at this point is of the form "<Target Selection Tags>"
        Template = ""
        ' An optional template(...) prefix supplies the text of each entry. PMatch2 gives the
        ' position of the closing paren, so the template is the text inside the parens and the
        ' selection command is what follows them.
        If CommandText.ToLower.StartsWith("template(") Then
            CommandText = Mid(CommandText, InMods)
            idx = PMatch2(CommandText)
            If idx > 0 Then
                Template = Left(CommandText, idx - 1)
                CommandText = Mid(CommandText, idx + 1)
            Else
                If EngineConfig.CurrentlyVerbose Then
                    Notify("#AddToListByTag: " & FormatString(My.Resources.library_Command_BadCommand, LoadLine), Priority.Red)
                    Notify("template() doesn't appear to having matching parens", Priority.Red)
                    Notify(Indent(1) & "Line # " & EngineConfig.ReadingLineNumber, Priority.Blue)
                End If
            End If
        End If
        ''get the selection of Traits to be included in this list
        ListItems = SelectItemsByTag(CommandText, LoadLine)
        ' SelectItemsByTag returns Nothing only for a malformed command. In that case the function
        ' leaves with the False assigned earlier and adds nothing to the list.
        If ListItems Is Nothing Then
            Exit Function
        End If

        ''  add all items found to NewGroup
        For Each curTrait In ListItems
            Qual = ""
            ' Without a template, each entry is the trait's full name.
            If Template = "" Then
                Qual = curTrait.FullName
            Else
                Qual = Template
                ' A leading $first is removed, and the rest is solved before the tag variables are
                ' substituted, so the functions see the raw template text.
                If Qual.ToLower.StartsWith("$first") Then
                    ReplaceAll(Qual, "$first", "")
                    Qual = TextFunctionSolver(Qual, curTrait)
                End If
                Qual = ReplaceTemplateTagVariables(curTrait, Qual, True)
                ' This tests the original template, not Qual. A template that began with $first
                ' also contains "$", so it is solved a second time after substitution.
                If InStr(Template, "$") > 0 Then
                    Qual = TextFunctionSolver(Qual, curTrait)
                End If

            End If

            ' Add returning False does not stop the loop. Each remaining trait is still tried.
            If GList.Add(Qual) Then
                If EngineConfig.CurrentlyVerbose Then
                    Notify("Added to list(" & destinationName & "): " & Qual, Priority.Green)
                End If
            Else
                ' ErrorCode 1 is reported as a duplicate item and shown in green rather than red,
                ' since the entry is already in the list.
                If GList.ErrorCode = 1 Then
                    If EngineConfig.CurrentlyVerbose Then
                        Notify("List '" & destinationName & "': attempted to add a duplicate item: '" & Qual & "'", Priority.Green)
                        Notify(Indent(1) & "Line # " & EngineConfig.ReadingLineNumber, Priority.Blue)
                    End If
                Else
                    If EngineConfig.CurrentlyVerbose Then
                        Notify("List '" & destinationName & "': item NOT added: '" & Qual & "'", Priority.Red)
                        Notify(Indent(1) & "Line # " & EngineConfig.ReadingLineNumber, Priority.Blue)
                    End If
                End If
            End If
        Next
        ' True means the list and the selection were valid, whatever number of entries were
        ' actually added.
        DoCommandAddToListByTag = True
    End Function


End Class
