' Expands text directives for the character and files newly added traits into loadouts. The #list(
' and #message( handlers each cut their directive out of the input into left text, the
' parenthesised body ending where PMatch2 points, and trailing text. They leave the directive in
' place when the body names any protected variable, and they give nested directives to
' HandleDirectives before acting. #list( is replaced by the named library list's items, wrapped
' and joined, while #message( raises the Message event through DoMessageMainPart and is removed.
' HandleLoadout reads an item's loadout tag, deletes it, and adds the item to each named loadout
' with optional armor protection and shield arc, and HandleSelectXDirectives scans for
' #buildselectlist( and hands it to HandleBuildSelectList.
Partial Public Class GCACharacter
    Implements ITaggedObject



#Region "Directive Handling"
    ''' <summary>
    ''' Expands the first #list( in Text in place and returns False after expansion. It returns True
    ''' only when HandleDirectives reports so for the body, and Text is then left unchanged. Text
    ''' must contain #list(, because with a zero position Left gets a length of -1 and raises an
    ''' error.
    ''' </summary>
    Public Function HandleDirectiveList(ByRef Text As String, ByRef NotHandled As String, ByVal ProtectedVars() As String) As Boolean
        Dim tmpList As GroupedList, s, LeftText, tmpTagItem As String, i As Integer
        Dim tmpQuoted, tmpParened, tmpInBraces, tmpInDoubleQuotes As Boolean
        Dim tmpMasterQuotes, tmpMasterBraces, tmpNoPrefix As Boolean
        Dim RightText, Prefix, Suffix, tmp As String, tmpParams() As String


        Dim HighIndex As Integer


        Dim ListRequested, tmpParam As String



        HandleDirectiveList = False
        Suffix = ""
        Prefix = ""
        tmp = Text

        ' The search runs on a lowercased copy, so #LIST( matches too. 6 is the length of #list(,
        ' and the position PMatch2 returns is used as the closing parenthesis, so tmpParam keeps
        ' everything after it.
        i = InStr(1, LCase(tmp), "#list(", CompareMethod.Binary)
        LeftText = Left(tmp, i - 1)
        RightText = Mid(tmp, i + 6)
        i = PMatch2(RightText, MatchContainers.BracesParensQuotes)
        tmpParam = Mid(RightText, i + 1)
        RightText = Left(RightText, i - 1)

        NotHandled = ""

        ' Arrays here are 1-based with slot 0 unused. A body that mentions any protected variable,
        ' matched case-insensitively as a substring, is put back unchanged and also reported in
        ' NotHandled, with a False result.
        For i = 1 To UBound(ProtectedVars)
            If InStr(1, LCase(RightText), LCase(ProtectedVars(i)), CompareMethod.Binary) > 0 Then
                NotHandled = "#list(" & RightText & ")"
                Text = LeftText & NotHandled & tmpParam
                Return HandleDirectiveList
            End If
        Next


        'Do all the replacements to find empty Directives.
        HandleDirectiveList = HandleDirectives(RightText, NotHandled, ProtectedVars)
        If HandleDirectiveList Then Exit Function

        ' The first comma-separated argument, split outside quotes, is the list name. The rest are
        ' rejoined, each with a leading comma, into tmpTagItem for ReturnTagItems, which fills
        ' parallel ID and value arrays.
        tmpParams = New String(0) {}
        tmpParams = ParseArray(RightText, ",", ParserMatch.Quotes)
        For i = 1 To UBound(tmpParams)
            RemoveQuotes(tmpParams(i))
        Next


        tmpTagItem = ""
        If UBound(tmpParams) > 1 Then

            ListRequested = Trim(LCase(tmpParams(1)))

            For i = 2 To UBound(tmpParams)
                tmpTagItem = tmpTagItem & "," & tmpParams(i)
            Next
        Else
            ListRequested = Trim(LCase(tmpParams(1)))
        End If

        tmpQuoted = False
        tmpInDoubleQuotes = False
        tmpMasterQuotes = False
        tmpParened = False
        tmpMasterBraces = False
        tmpInBraces = False
        tmpNoPrefix = False

        If tmpTagItem <> "" Then

            Dim ColumnListID() As String
            Dim ColumnListValue() As String

            ReDim ColumnListID(0)
            ReDim ColumnListValue(0)

            ReturnTagItems(tmpTagItem, ColumnListID, ColumnListValue)

            ' append and prepend set the suffix and prefix, and flags holds comma-separated
            ' wrapping switches. The switches apply in order, so noquotes clears only a quotes or
            ' inquotes that came before it.
            For i = 1 To UBound(ColumnListID)
                Select Case LCase(ColumnListID(i))
                    Case Is = "append"
                        Suffix = ColumnListValue(i)
                    Case Is = "prepend"
                        Prefix = ColumnListValue(i)
                    Case Is = "flags"
                        Dim ColumnFlags() As String
                        ReDim ColumnFlags(0)
                        ColumnFlags = ParseArray(ColumnListValue(i), ",", ParserMatch.None)
                        For HighIndex = 1 To UBound(ColumnFlags)
                            Select Case LCase(ColumnFlags(HighIndex))
                                Case Is = "quotes", "inquotes"
                                    tmpQuoted = True
                                Case Is = "indoublequotes", "indoubledquotes"
                                    tmpInDoubleQuotes = True
                                Case Is = "noquotes"
                                    tmpQuoted = False
                                Case Is = "masterquotes"
                                    tmpMasterQuotes = True
                                Case Is = "parens", "parenit", "inparens"
                                    tmpParened = True
                                Case Is = "inbraces"
                                    tmpInBraces = True
                                Case Is = "masterbraces"
                                    tmpMasterBraces = True
                                Case Is = "noprefix"
                                    tmpNoPrefix = True
                            End Select
                        Next
                End Select
            Next
        End If
        ' Separates any prefix from the list name before the lookup; the prefix lands in tmp,
        ' which the next line overwrites.
        SepNameAndPrefix(ListRequested, tmp, ListRequested)


        tmp = ""
        ' A missing list leaves tmp empty, so the directive is simply removed from Text.
        tmpList = MyLibrary.Lists(ListRequested)
        If Not tmpList Is Nothing Then
            For i = 1 To tmpList.Count
                s = ""

                'Ensure those prefix flags get set.
                s = s & tmpList(i)
                ' Inner wraps go quotes, doubled quotes, parens, then braces, followed by prefix
                ' and suffix, and the master wraps enclose the whole. Example: item Foo with
                ' quotes, parens, prepend p:, append ! and masterbraces becomes {p:("Foo")!}.
                If tmpQuoted Then s = Chr(34) & s & Chr(34)
                If tmpInDoubleQuotes Then s = Chr(34) & Chr(34) & s & Chr(34) & Chr(34)
                If tmpParened Then s = "(" & s & ")"
                If tmpInBraces Then s = "{" & s & "}"
                s = Prefix & s
                s = s & Suffix
                'These codes are handled differently than the other ones because we need to ensure that the flags are on the final completed (plus suffix) statement.
                If tmpMasterQuotes Then s = Chr(34) & s & Chr(34)
                If tmpMasterBraces Then s = "{" & s & "}"
                ' Items are joined with a comma and a space, with no separator before the first.
                If tmp = "" Then
                    tmp = s
                Else
                    tmp = tmp & ", " & s
                End If
            Next


        End If

        Text = LeftText & tmp & tmpParam

    End Function
    ''' <summary>
    ''' Deletes the loadout tag before processing, so the assignment is applied once and a later
    ''' call on the same item finds no tag.
    ''' </summary>
    Sub HandleLoadout(ByVal newItem As GCATrait)
        Dim tmpLoadOut As String
        tmpLoadOut = newItem.TagItem("loadout")
        If tmpLoadOut = "" Then Exit Sub

        newItem.DeleteTag("loadout")
        HandleLoadout(newItem, tmpLoadOut)

    End Sub
    Sub HandleLoadout(ByVal newItem As GCATrait, ByVal TagText As String)
        ' Child items and items carrying a keep tag are refused, and the message appears only when
        ' verbose template processing is on.
        If newItem.ParentKey <> "" OrElse newItem.TagItem("keep") <> "" Then
            If EngineConfig.VerboseTemplateProcessing Then
                Notify("Loadout: Child items and components can't be added to loadouts separately from their parents: " & TagText, Priority.Red)
            End If
            Exit Sub
        End If


        Dim CurrentLoadOut As LoadOut = Nothing
        Dim DoNotProtect As Collection

        ' Fetched up front so that entries naming all unassigned items can add to it; it is saved
        ' back at the end only if such an entry occurred.
        CurrentLoadOut = LoadOuts.UnassignedItemsAsLoadoutWithProtection(Me)


        Dim SaveAllUnassigned As Boolean = False

        Dim ColumnList As New Collection
        DoNotProtect = New Collection


        Dim ColumnArray() As String


        Dim ShieldArcs As New StringCollection
        Dim tmp As Integer, tmpShieldArcs As String = ""

        Dim s As String = ""

        ReDim ColumnArray(0)
        ' Each entry, split at commas outside braces, parentheses and quotes, is stripped of
        ' braces and quotes and names a loadout; an empty name means all unassigned items.
        ' Example: Combat #arc(F), {Travel #noarmor} gives loadout Combat with arc F and loadout
        ' Travel without protection.
        ColumnArray = ParseArray(TagText, ",", ParserMatch.BracesParensQuotes)
        For i As Integer = 1 To UBound(ColumnArray)
            tmpShieldArcs = ""
            s = ColumnArray(i).Trim
            RemoveBraces(s)
            RemoveQuotes(s)
            s = s.Trim
            If s = "" Then s = AllUnassignedItemsText
            Echo("tmpLoad = '" & s & "'", Priority.None)

            ' 5 is the length of #arc(. If PMatch2 gives no positive position, the entry keeps its
            ' #arc( text as part of the loadout name.
            tmp = InStr(1, LCase(s), "#arc(", CompareMethod.Binary)
            If tmp > 0 Then
                Echo("found #arc()", Priority.None)
                Dim LeftInfo, tmpRightInfo As String
                Dim tmpClosingParenthesis As Integer
                LeftInfo = Left(s, tmp - 1)
                tmpRightInfo = Mid(s, tmp + 5)
                tmpClosingParenthesis = PMatch2(tmpRightInfo)
                If tmpClosingParenthesis > 0 Then
                    tmpShieldArcs = Left(tmpRightInfo, tmpClosingParenthesis - 1).Trim
                    tmpRightInfo = Mid(tmpRightInfo, tmpClosingParenthesis + 1)
                    Echo("tmpArc = " & tmpShieldArcs, Priority.None)
                    s = LeftInfo & tmpRightInfo
                    s = s.Trim
                    RemoveBraces(s)
                    RemoveQuotes(s)
                    s = s.Trim
                    If s = "" Then s = AllUnassignedItemsText
                    Echo("tmpLoad = '" & s & "'", Priority.None)
                End If
            End If


            ' The cleaned name is recorded so that this loadout gets the item without armor
            ' protection.
            tmp = InStr(1, LCase(s), "#noarmor", CompareMethod.Binary)
            If tmp > 0 Then
                Echo("found #noarmor", Priority.None)
                ReplaceAll(s, "#noarmor", "")
                s = s.Trim
                RemoveBraces(s)
                RemoveQuotes(s)
                s = s.Trim
                If s = "" Then s = AllUnassignedItemsText
                Echo("tmpLoad = '" & s & "'", Priority.None)
                If Not DoNotProtect.Contains(s) Then DoNotProtect.Add(s, s)
            End If

            ' Only the first arc given for a name is kept, keyed by loadout name. ColumnList also
            ' drops duplicate names, so the item is added once per loadout.
            If tmpShieldArcs <> "" Then
                Echo("adding tmpArc '" & tmpShieldArcs & "' for tmpLoad '" & s & "'", Priority.None)
                If Not ShieldArcs.Contains(s) Then ShieldArcs.Add(tmpShieldArcs, s)
            End If

            If Not ColumnList.Contains(s) Then ColumnList.Add(s, s)

        Next


        Dim tmplistStart As String

        Dim curLoadOut As LoadOut


        Echo("DoNotProtect", Priority.None)
        For Each s In DoNotProtect
            Echo("  '" & s & "'", Priority.None)
        Next

        Echo("ShieldArcs", Priority.None)
        For Each tmplistStart In ShieldArcs
            Echo("  '" & tmplistStart & "'", Priority.None)
        Next

        If newItem.ParentKey = "" AndAlso newItem.TagItem("keep") = "" Then
            ' Only equipment is filed into loadouts; other trait types are ignored here.
            If newItem.ItemType = TraitTypes.Equipment Then


                For Each s In ColumnList

                    If s = AllUnassignedItemsText Then
                        curLoadOut = CurrentLoadOut
                        SaveAllUnassigned = True
                    Else
                        ' Named loadouts come from LoadOuts.CreateLoadout, and a Nothing result
                        ' skips that name.
                        curLoadOut = LoadOuts.CreateLoadout(s)
                    End If

                    If Not curLoadOut Is Nothing Then


                        Echo("s = '" & s & "'", Priority.None)

                        Echo("curLoadOut = '" & curLoadOut.Name & "'", Priority.None)


                        Echo("  AddedTrait '" & newItem.FullName & "' should get added to this loadout.", Priority.None)
                        curLoadOut.AddItem(newItem)

                        ' Protection is added only for items with a chardr or chardb tag, and
                        ' never for names marked with #noarmor.
                        If Not DoNotProtect.Contains(s) Then
                            If newItem.TagItem("chardr") <> "" OrElse newItem.TagItem("chardb") <> "" Then
                                Echo("  AddedTrait '" & newItem.FullName & "' should add protection to this loadout.", Priority.None)
                                curLoadOut.ArmorItemsAdd(newItem)

                            End If
                        End If

                        If ShieldArcs.Contains(s) Then
                            Echo("  AddedTrait '" & newItem.FullName & "' should have shield arc '" & ShieldArcs.Item(s) & "'.", Priority.None)
                            curLoadOut.ChangeShieldArc(newItem, ShieldArcs.Item(s))
                        End If

                    End If

                Next
            End If
        End If


        ' Written back once after all entries, because this loadout was obtained before the loop.
        If SaveAllUnassigned Then
            SaveThisLoadoutAsAllUnassignedItems(CurrentLoadOut)
        End If

    End Sub

    ''' <summary>
    ''' Splits Text at commas outside quotes and unquotes each part. It raises Message with the
    ''' first part as the text and the second part, if present, as the other argument, and ignores
    ''' any further parts. Its result stays False on every path, including empty Text.
    ''' </summary>
    Function DoMessageMainPart(ByVal Text As String) As Boolean
        Dim outparams() As String, i As Integer
        DoMessageMainPart = False
        If Text = "" Then Exit Function
        ReDim outparams(0)
        outparams = ParseArray(Text, ",", ParserMatch.Quotes)
        For i = 1 To UBound(outparams)
            RemoveQuotes(outparams(i))
            RemoveDoubledQuotes(outparams(i))
        Next
        ' Only the first part passes through PMarkToCRLF.
        PMarkToCRLF(outparams(1))
        If UBound(outparams) > 1 Then

            RaiseEvent Message(Me, outparams(1), outparams(2))
        Else
            RaiseEvent Message(Me, outparams(1), "")

        End If
    End Function

    ''' <summary>
    ''' Uses the same cut as HandleDirectiveList, with 9 as the length of #message(, and Text must
    ''' likewise contain the directive.
    ''' </summary>
    Function HandleDirectiveMessage(ByRef Text As String, ByRef NotHandled As String, ByVal ProtectedVars() As String) As Boolean
        Dim i As Integer
        Dim LeftText, RightText, tmpParam As String

        HandleDirectiveMessage = False

        Dim tmpText As String

        tmpText = Text

        i = InStr(1, LCase(tmpText), "#message(", CompareMethod.Binary)
        LeftText = Left(tmpText, i - 1)
        RightText = Mid(tmpText, i + 9)
        i = PMatch2(RightText, MatchContainers.BracesParensQuotes)
        tmpParam = Mid(RightText, i + 1)
        RightText = Left(RightText, i - 1)

        NotHandled = ""

        For i = 1 To UBound(ProtectedVars)
            If InStr(1, LCase(RightText), LCase(ProtectedVars(i)), CompareMethod.Binary) > 0 Then
                NotHandled = "#message(" & RightText & ")"
                Text = LeftText & NotHandled & tmpParam
                Return HandleDirectiveMessage
            End If
        Next
        'Do all the replacements to find empty Directives.
        HandleDirectiveMessage = HandleDirectives(RightText, NotHandled, ProtectedVars)
        If HandleDirectiveMessage Then Exit Function


        ' Raises the Message event for the body.
        HandleDirectiveMessage = DoMessageMainPart(RightText)
        If HandleDirectiveMessage Then
            NotHandled = "#message(" & RightText & ")"
            Text = LeftText & NotHandled & tmpParam
            Exit Function
        End If

        ' The directive is dropped and the text on both sides is joined directly.
        Text = LeftText & tmpParam



    End Function


    ''' <summary>
    ''' Scans tmp from the left for a # followed later by (, and compares the lowercased text
    ''' between them, such as #buildselectlist(, with known directive IDs. Only #buildselectlist(
    ''' keeps the loop going; finding no #, no (, or any other ID ends it. Returns True as soon as
    ''' HandleBuildSelectList does.
    ''' </summary>
    Function HandleSelectXDirectives(ByRef tmp As String, ByRef UnprocessedDirectives As String, ByVal ProtectedVars() As String) As Boolean
        Dim ReDo As Boolean
        Dim DirectiveID, ReturnString As String
        Dim i As Integer, tmpInt As Integer

        HandleSelectXDirectives = False

        ' Empty input returns False without touching UnprocessedDirectives.
        If tmp = "" Then Exit Function


        UnprocessedDirectives = ""


        i = 1
        Do

            ReDo = False

            tmpInt = InStr(i, tmp, "#", CompareMethod.Binary)
            If tmpInt > 0 Then
                i = InStr(tmpInt, tmp, "(", CompareMethod.Binary)
                If i > 0 Then
                    DirectiveID = LCase(Mid(tmp, tmpInt, i - tmpInt + 1))
                    ReturnString = ""
                    Select Case DirectiveID
                        Case "#buildselectlist("
                            ReDo = True
                            HandleSelectXDirectives = HandleBuildSelectList(tmp, ReturnString, ProtectedVars)

                    End Select


                    ' An empty ReturnString clears the collected list and restarts the scan at the
                    ' start of tmp, which HandleBuildSelectList can rewrite because tmp is passed
                    ' by reference. This also clears the list when an unrecognised ID ends the
                    ' loop. Otherwise the returned text is appended with a leading comma, and
                    ' scanning continues from the ( just found.
                    If ReturnString = "" Then
                        i = 1
                        UnprocessedDirectives = ""
                    Else
                        UnprocessedDirectives = UnprocessedDirectives & "," & ReturnString
                    End If

                    If HandleSelectXDirectives Then Exit Do

                End If
            End If
        Loop While ReDo
    End Function

#End Region


End Class
