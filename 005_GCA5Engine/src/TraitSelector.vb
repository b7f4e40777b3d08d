Public Class TraitSelector
    ''' <summary>
    ''' Stays Other until SetSelectors finds a WHERE clause; ToString turns it back into a list
    ''' name.
    ''' </summary>
    Dim MyTraitType As TraitTypes = TraitTypes.Other
    ''' <summary>
    ''' Parsed clauses, all of which must pass. SetSelectors clears and refills the list, and
    ''' ItemSatisfiesCriteria reads it.
    ''' </summary>
    Dim MySelectionCriteria As List(Of TraitSelectorCriteria) = New List(Of TraitSelectorCriteria)

    Public ReadOnly Property TraitType As TraitTypes
        Get
            Return MyTraitType
        End Get
    End Property

    ''' <summary>
    ''' 0 means no error has been recorded. SetSelectors sets 1 (no WHERE), 2 (a clause failed to
    ''' parse) or 3 (no clause parsed), and never resets the value, so an old code survives a later
    ''' successful call.
    ''' </summary>
    Public Property ErrorMode As Integer = 0
    Public Property ErrorMessage As String = ""

    ''' <summary>
    ''' Checks the criteria in order and stops at the first one that fails, so the result is True
    ''' only when every criterion passes. With no criteria loaded, the loop never runs and the
    ''' result is False.
    ''' </summary>
    Public Function ItemSatisfiesCriteria(Item As ITaggedObject) As Boolean
        Dim singlematches As Boolean
        ' Despite its name, NoMatch is True when the current criterion passes. It is reset for
        ' each criterion, and a comparison outside the six handled words leaves it False, so the
        ' item fails.
        Dim NoMatch As Boolean = False
        For Each tsc In MySelectionCriteria
            NoMatch = False
            ' The item's tag text is lowercased because SetSelectors lowercases the whole spec, so
            ' criterion values are already lowercase and exact comparisons work regardless of
            ' case.
            Dim tagvalue As String = LCase(Item(tsc.Tag))
            Select Case tsc.Comparison
                Case "is"
                    If tsc.SubCriteria <> "" Then
                        Select Case tsc.SubCriteria
                            ' For allof, the tag must equal every list entry. With list (a, b),
                            ' tag "a" fails on b; only a list whose entries are all the same value
                            ' can pass.
                            Case "allof"
                                singlematches = True
                                For Each sti As String In tsc.SubListValues
                                    If tagvalue <> sti Then
                                        singlematches = False
                                        Exit For
                                    End If
                                Next
                                If singlematches Then NoMatch = True
                            Case "noneof"
                                singlematches = True
                                For Each sti As String In tsc.SubListValues
                                    If tagvalue = sti Then
                                        singlematches = False
                                        Exit For
                                    End If
                                Next
                                If singlematches Then NoMatch = True
                            ' Covers anyof and oneof. SetCriteria strips spaces from "any of" and
                            ' "one of", so those spellings arrive here too.
                            Case Else 'anyof, one of, any of, oneof
                                singlematches = False
                                For Each sti As String In tsc.SubListValues
                                    If tagvalue = sti Then
                                        singlematches = True
                                        Exit For
                                    End If
                                Next
                                If singlematches Then NoMatch = True
                        End Select
                    Else
                        If tagvalue = tsc.TagValue Then NoMatch = True
                    End If
                ' Each isnot branch runs the same loop as the matching is branch and inverts it.
                ' With list (a, b): isnot anyof passes for tag "c", and isnot noneof passes for
                ' tag "a" because "a" appears in the list.
                Case "isnot"
                    If tsc.SubCriteria <> "" Then
                        Select Case tsc.SubCriteria
                            Case "allof"
                                singlematches = True
                                For Each sti As String In tsc.SubListValues
                                    If tagvalue <> sti Then
                                        singlematches = False
                                        Exit For
                                    End If
                                Next
                                If Not singlematches Then NoMatch = True
                            Case "noneof"
                                singlematches = True
                                For Each sti As String In tsc.SubListValues
                                    If tagvalue = sti Then
                                        singlematches = False
                                        Exit For
                                    End If
                                Next
                                If Not singlematches Then NoMatch = True
                            Case Else 'anyof
                                singlematches = False
                                For Each sti As String In tsc.SubListValues
                                    If tagvalue = sti Then
                                        singlematches = True
                                        Exit For
                                    End If
                                Next
                                If Not singlematches Then NoMatch = True
                        End Select
                    Else
                        If tagvalue <> tsc.TagValue Then NoMatch = True
                    End If
                ' The includes and excludes branches test substrings, not equality. InStr returns
                ' 0 when the text is absent and a 1-based position when present. For example, tag
                ' "broadsword" includes "sword".
                Case "includes"
                    If tsc.SubCriteria <> "" Then
                        Select Case tsc.SubCriteria
                            Case "allof"
                                singlematches = True
                                For Each sti As String In tsc.SubListValues
                                    ' A binary compare is case-sensitive, which works here only
                                    ' because both sides are lowercase.
                                    If InStr(1, tagvalue, sti, CompareMethod.Binary) = 0 Then
                                        singlematches = False
                                        Exit For
                                    End If
                                Next
                                If singlematches Then NoMatch = True
                            Case "noneof"
                                singlematches = True
                                For Each sti As String In tsc.SubListValues
                                    If InStr(1, tagvalue, sti, CompareMethod.Binary) > 0 Then
                                        singlematches = False
                                        Exit For
                                    End If
                                Next
                                If singlematches Then NoMatch = True
                            Case Else 'anyof
                                singlematches = False
                                For Each sti As String In tsc.SubListValues
                                    If InStr(1, tagvalue, sti, CompareMethod.Binary) > 0 Then
                                        singlematches = True
                                        Exit For
                                    End If
                                Next
                                If singlematches Then NoMatch = True
                        End Select
                    Else
                        If InStr(1, tagvalue, tsc.TagValue, CompareMethod.Binary) > 0 Then NoMatch = True
                    End If
                ' Passes when the tag text lacks the value. With a sub-list, the includes result
                ' is inverted: excludes anyof (x, y) passes only if neither x nor y occurs in the
                ' tag.
                Case "excludes"
                    If tsc.SubCriteria <> "" Then
                        Select Case tsc.SubCriteria
                            Case "allof"
                                singlematches = True
                                For Each sti As String In tsc.SubListValues
                                    If InStr(1, tagvalue, sti, CompareMethod.Binary) = 0 Then
                                        singlematches = False
                                        Exit For
                                    End If
                                Next
                                If Not singlematches Then NoMatch = True
                            Case "noneof"
                                singlematches = True
                                For Each sti As String In tsc.SubListValues
                                    If InStr(1, tagvalue, sti, CompareMethod.Binary) > 0 Then
                                        singlematches = False
                                        Exit For
                                    End If
                                Next
                                If Not singlematches Then NoMatch = True
                            Case Else 'anyof
                                singlematches = False
                                For Each sti As String In tsc.SubListValues
                                    If InStr(1, tagvalue, sti, CompareMethod.Binary) > 0 Then
                                        singlematches = True
                                        Exit For
                                    End If
                                Next
                                If Not singlematches Then NoMatch = True
                        End Select
                    Else
                        If InStr(1, tagvalue, tsc.TagValue, CompareMethod.Binary) = 0 Then NoMatch = True
                    End If
                ' The listincludes and listexcludes branches test each value against the tag text
                ' with InCat instead of comparing strings directly.
                Case "listincludes"
                    If tsc.SubCriteria <> "" Then
                        Select Case tsc.SubCriteria
                            Case "allof"
                                singlematches = True
                                For Each sti As String In tsc.SubListValues
                                    If Not InCat(sti, tagvalue) Then
                                        singlematches = False
                                        Exit For
                                    End If
                                Next
                                If singlematches Then NoMatch = True
                            Case "noneof"
                                singlematches = True
                                For Each sti As String In tsc.SubListValues
                                    If InCat(sti, tagvalue) Then
                                        singlematches = False
                                        Exit For
                                    End If
                                Next
                                If singlematches Then NoMatch = True
                            Case Else 'anyof
                                singlematches = False
                                For Each sti As String In tsc.SubListValues
                                    If InCat(sti, tagvalue) Then
                                        singlematches = True
                                        Exit For
                                    End If
                                Next
                                If singlematches Then NoMatch = True
                        End Select
                    Else
                        If InCat(tsc.TagValue, tagvalue) Then NoMatch = True
                    End If
                ' Mirrors listincludes with the result inverted. For example, listexcludes noneof
                ' (a) passes when InCat reports a in the tag.
                Case "listexcludes"
                    If tsc.SubCriteria <> "" Then
                        Select Case tsc.SubCriteria
                            Case "allof"
                                singlematches = True
                                For Each sti As String In tsc.SubListValues
                                    If Not InCat(sti, tagvalue) Then
                                        singlematches = False
                                        Exit For
                                    End If
                                Next
                                If Not singlematches Then NoMatch = True
                            Case "noneof"
                                singlematches = True
                                For Each sti As String In tsc.SubListValues
                                    If InCat(sti, tagvalue) Then
                                        singlematches = False
                                        Exit For
                                    End If
                                Next
                                If Not singlematches Then NoMatch = True
                            Case Else 'anyof
                                singlematches = False
                                For Each sti As String In tsc.SubListValues
                                    If InCat(sti, tagvalue) Then
                                        singlematches = True
                                        Exit For
                                    End If
                                Next
                                If Not singlematches Then NoMatch = True
                        End Select
                    Else
                        If Not InCat(tsc.TagValue, tagvalue) Then NoMatch = True
                    End If
            End Select
            ' Short-circuits: once one criterion fails, the remaining criteria are not checked.
            If Not NoMatch Then Exit For
        Next
        Return NoMatch
    End Function

    ''' <summary>
    ''' Parses text shaped like "&lt;type&gt; where &lt;clause&gt; and &lt;clause&gt; ...". The text
    ''' before WHERE picks the trait type, and each clause becomes a TraitSelectorCriteria. Returns
    ''' False on a missing WHERE or when no clause parses. If only some clauses fail, it still
    ''' returns True, with ErrorMode set to 2.
    ''' </summary>
    Public Function SetSelectors(ByVal FullSelectionSpec As String) As Boolean
        Dim work As String = ""
        Dim ClausesCollection As New Collection

        ' Cleared before any check, so a failed call leaves the selector with no criteria rather
        ' than the old ones.
        MySelectionCriteria.Clear()

        Dim pos As Integer
        Dim FullSelectionSpecLC As String
        FullSelectionSpecLC = FullSelectionSpec.ToLower

        'find the initial WHERE to parse
        work = " where "
        ' The spaces around "where" require it to be a separate word. For example, "skills where
        ' cat listincludes combat and name is sword" splits into "skills" and the clause text. A
        ' spec that begins with "where" has no leading space and fails with ErrorMode 1.
        pos = InStr(FullSelectionSpecLC, work)
        Dim sub1 As String
        If pos > 0 Then
            ' Left(s, pos) also takes the space found at pos, and Trim removes it.
            sub1 = Left(FullSelectionSpecLC, pos).Trim
            FullSelectionSpecLC = Mid(FullSelectionSpecLC, pos + Len(work)).Trim
            MyTraitType = GetTraitTypeFromName(sub1)
        Else
            ErrorMode = 1
            ErrorMessage = "No WHERE clause found"
            Return False
        End If

        'search for a set of parameters to parse
        work = " and "
        ' Splits at every " and " in the remaining text, even one inside quotes or braces. The
        ' example above gives the clauses "cat listincludes combat" and "name is sword".
        pos = InStr(FullSelectionSpecLC, work)
        Do While pos > 0
            sub1 = Left(FullSelectionSpecLC, pos).Trim
            ClausesCollection.Add(sub1)
            FullSelectionSpecLC = Mid(FullSelectionSpecLC, pos + Len(work)).Trim
            pos = InStr(FullSelectionSpecLC, work)
        Loop
        ' Keeps the text after the last AND, or the whole text when there is no AND.
        If FullSelectionSpecLC <> "" Then ClausesCollection.Add(FullSelectionSpecLC)

        Dim tsc As TraitSelectorCriteria
        ' Clauses that fail to parse are dropped, and only the last failure's text is kept in
        ' ErrorMessage. The criterion's own ErrorMessage is not copied.
        For Each crit As String In ClausesCollection
            tsc = New TraitSelectorCriteria
            If tsc.SetCriteria(crit) Then
                MySelectionCriteria.Add(tsc)
            Else
                ErrorMode = 2
                ErrorMessage = "A criteria block was not correctly formed: " + crit
            End If
        Next

        ' The whole spec fails only when every clause failed, or when nothing followed WHERE.
        If MySelectionCriteria.Count = 0 Then
            ErrorMode = 3
            ErrorMessage = "Unable to create a property selector set from this criteria: " + FullSelectionSpec
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Rebuilds the spec as "&lt;list name&gt; WHERE c1 AND c2". Values come out lowercase because
    ''' they were parsed from the lowercased text.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim result As String = ReturnListNameNew(MyTraitType)
        result += " WHERE "
        For Each cr In MySelectionCriteria
            result += cr.ToString + " AND "
        Next
        ' Removes the trailing " AND " left by the loop. With no criteria, the result ends in "
        ' WHERE ".
        If result.EndsWith(" AND ") Then result = RemoveFromEnd(result, " AND ", True)
        Return result
    End Function
End Class
''' <summary>
''' One "&lt;tag&gt; &lt;comparison&gt; &lt;value&gt;" clause. The value is either a single string
''' or, after a sub-clause such as anyof, a list stored in MySubList.
''' </summary>
Public Class TraitSelectorCriteria
    ''' <summary>
    ''' Passed to the parser as separator words and then checked in this order. The longer words
    ''' come before the words they contain ("listincludes" before "includes", "isnot" before "is").
    ''' </summary>
    Dim MyClauses() As String = _
                            {"listincludes", _
                             "listexcludes", _
                             "includes", _
                             "excludes", _
                             "isnot", _
                             "is"}
    ''' <summary>
    ''' Matched with StartsWith against the text after the comparison word. Spaced and unspaced
    ''' forms are both accepted, and SetCriteria removes the space.
    ''' </summary>
    Dim MySubClauses() As String = _
                            {"oneof", _
                             "anyof", _
                             "allof", _
                             "noneof", _
                             "one of", _
                             "any of", _
                             "all of", _
                             "none of"}
    Dim MyTag As String = ""
    Dim MyComparison As String = ""
    Dim MyTagValue As String = ""
    Dim MySubCriteria As String = ""
    ''' <summary>
    ''' Holds the parsed list entries and is cleared whenever a new sub-clause list is parsed.
    ''' SubListValues returns this same Collection object.
    ''' </summary>
    Dim MySubList As New Collection
    Public Property ErrorMode As Integer = 0
    Public Property ErrorMessage As String = ""

    Public ReadOnly Property Tag As String
        Get
            Return MyTag
        End Get
    End Property

    Public ReadOnly Property Comparison As String
        Get
            Return MyComparison
        End Get
    End Property

    Public ReadOnly Property TagValue As String
        Get
            Return MyTagValue
        End Get
    End Property

    Public ReadOnly Property SubCriteria As String
        Get
            Return MySubCriteria
        End Get
    End Property

    Public Function SubListValues() As Collection
        Return MySubList
    End Function

    ''' <summary>
    ''' Splits the clause at a comparison word, taking the field before it as the tag and the field
    ''' after it as the value. If the value starts with a sub-clause word, the value becomes a
    ''' comma-separated list. Returns False on a wrong part count or an empty list.
    ''' </summary>
    Public Function SetCriteria(ByVal Criteria As String) As Boolean
        Dim MyParser As New Parser
        MyParser.MultiLongParseWithMatching(Criteria, MyClauses, ParserMatch.BracesParensQuotes)
        Dim mysepsanddata As Dictionary(Of String, Collection) = MyParser.MultiLongSepsAndFollowingFields()

        ' Exactly two parts are expected: the leading field, stored under the key "", and one
        ' comparison. A clause with no comparison word, or with two, fails here.
        If mysepsanddata.Count <> 2 Then
            ErrorMode = 1
            ErrorMessage = "Wrong number of parts for the criteria: <tag> [ is | isnot | includes | excludes | listincludes | listexcludes ] <tagvalue>"
            Return False
        End If

        If mysepsanddata.ContainsKey("") Then
            ' Collection indexes start at 1, so (1) is the first field.
            MyTag = mysepsanddata("")(1).ToString
        End If

        Dim myclause, mysubclause As String
        ' Every listed clause found in the parsed data is processed, so if more than one were
        ' present, the last in MyClauses would win.
        For Each myclause In MyClauses
            If mysepsanddata.ContainsKey(myclause) Then
                MyComparison = myclause
                MyTagValue = mysepsanddata(myclause)(1).ToString.Trim
                MySubCriteria = ""
                For Each mysubclause In MySubClauses
                    ' For example, "anyof (a, b)" matches "anyof", and the rest, " (a, b)", is
                    ' treated as the list text.
                    If MyTagValue.StartsWith(mysubclause) Then
                        MySubCriteria = mysubclause
                        ' Turns "all of" into "allof" so that it matches the sub-criteria names
                        ' tested in ItemSatisfiesCriteria.
                        ReplaceAll(MySubCriteria, " ", "")
                        ' Mid is 1-based, so Len + 1 starts just after the sub-clause word.
                        MyTagValue = Mid(MyTagValue, Len(mysubclause) + 1)
                        RemoveQuotes(MyTagValue, MatchContainers.BracesParensQuotes)
                        RemoveBraces(MyTagValue, MatchContainers.BracesParensQuotes)
                        ' Splits at commas while respecting braces, parentheses and quotes. Blank
                        ' entries are skipped below, and each remaining entry loses its own quotes
                        ' and braces.
                        Dim sl() As String = ParseArray(MyTagValue, ",", ParserMatch.BracesParensQuotes)
                        MySubList.Clear()
                        For Each myl As String In sl
                            If myl <> "" Then
                                RemoveQuotes(myl, MatchContainers.BracesParensQuotes)
                                RemoveBraces(myl, MatchContainers.BracesParensQuotes)
                                MySubList.Add(myl)
                            End If
                        Next
                        ' A sub-clause word followed by nothing usable is an error, so the
                        ' matching code never sees an empty list under a sub-criterion.
                        If MySubList.Count = 0 Then
                            MySubCriteria = ""
                            ErrorMode = 1
                            ErrorMessage = "A list subclause using '" + mysubclause + "' was declared but no list was found."
                            Return False
                        End If
                    End If
                Next mysubclause
                ' Also applies to plain values, so a quoted value such as "sword" compares without
                ' its quotes.
                RemoveQuotes(MyTagValue, MatchContainers.BracesParensQuotes)
                RemoveBraces(MyTagValue, MatchContainers.BracesParensQuotes)
            End If
        Next myclause

        Return True
    End Function

    ''' <summary>
    ''' Rebuilds the clause with the comparison in upper case. For a list, the sub-criterion word is
    ''' followed by the stored list text, not the entries rejoined from MySubList.
    ''' </summary>
    Public Overrides Function ToString() As String
        If MySubCriteria <> "" Then Return MyTag + " " + MyComparison.ToUpper + " " + MySubCriteria + " " + MyTagValue.Trim
        Return MyTag + " " + MyComparison.ToUpper + " " + MyTagValue
    End Function
End Class
