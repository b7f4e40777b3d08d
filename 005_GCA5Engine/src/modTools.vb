''' <summary>
''' Shared text and utility helpers for the engine. They split delimited lists into 1-based arrays
''' and find matching closers or search text while skipping quoted runs and nested braces, brackets
''' and parens. Others strip or add fences, keep comma lists free of duplicates, comb-sort arrays,
''' list files and folders, format numbers, and convert fonts and collections to and from strings.
''' Most list helpers go through ParseArray, so its rule of leaving slot 0 empty and filling 1 to N
''' shapes every loop that runs from 1 to UBound. The MatchUp-aware fence tests build on the three
''' scanners FindClosingContainer, FindClosingParen and InStrWithContainers. Apart from the vbQuote
''' constant the module holds no state, so its calls can be made in any order.
''' </summary>
Public Module modTools
    ''' <summary>
    ''' A single double-quote character, written as a doubled quote inside the literal.
    ''' </summary>
    Public Const vbQuote As String = """"

    'Parsing functions
    Public Function ParseArray(ByVal Source As String, Optional ByVal Sep As String = ",", Optional ByVal MatchUp As ParserMatch = ParserMatch.None) As String()
        ' Splits Source on Sep, with MatchUp telling the Parser which groupings to keep whole.
        ' Fields come back trimmed in slots 1 to NumFields, and slot 0 stays Nothing, which is why
        ' callers loop from 1 to UBound. If the Parser returns the fields "a" and " b", Work
        ' becomes {Nothing, "a", "b"}.
        Dim FP As New Parser
        Dim X, Num As Integer
        Dim Work(0) As String

        FP.ParseWithMatching(Source, Sep, MatchUp)
        Num = FP.NumFields
        ' ReDim without Preserve allocates Num+1 fresh slots. When Num is 0 the result has a
        ' single slot, UBound is 0, and callers' 1-to-UBound loops run no times.
        ReDim Work(Num)

        For X = 1 To Num
            Work(X) = Trim(FP.Field(X))
        Next
        Return Work
    End Function

    ''' <summary>
    ''' Gives the same 1-based, trimmed array as ParseArray but drives the Parser's Long members,
    ''' and here the separator and MatchUp must be passed.
    ''' </summary>
    Public Function ParseArrayLong(ByVal Source As String, ByVal Sep As String, ByVal MatchUp As ParserMatch) As String()
        Dim FP As New Parser
        Dim X, Num As Integer
        Dim Work(0) As String

        FP.LongParseWithMatching(Source, Sep, MatchUp)
        Num = FP.LongNumFields
        ReDim Work(Num)

        For X = 1 To Num
            Work(X) = Trim(FP.LongField(X))
        Next
        Return Work
    End Function

#Region "Character containerage functions"
    ''' <summary>
    ''' Returns the position of the closer that balances the opener at position 1, for braces,
    ''' brackets or parens. The scan starts at 2 so the opener itself is not counted. Quoted runs
    ''' and other containers flagged in MatchUp are skipped, and 0 means no closer was found.
    ''' Example: ContainerMatch("{a{b}c}", Braces, Braces) counts the inner pair to depth 1 and back
    ''' to 0, then returns 7 for the final brace.
    ''' </summary>
    Public Function ContainerMatch(ByVal work As String, ByVal Container As MatchContainers, ByVal MatchUp As MatchContainers) As Integer
        Return FindClosingContainer(work, Container, MatchUp, 2)
    End Function

    ''' <summary>
    ''' Plain depth count with no skipping of quotes or other containers. It starts at depth 1 for
    ''' the opener assumed at position 1 and returns the first position where depth falls to 0, so
    ''' "(a(b))" gives 6. An unlisted Container returns 0 at once.
    ''' </summary>
    Public Function ContainerMatch(ByVal work As String, ByVal Container As MatchContainers) As Integer
        Dim closer, opener As String
        Dim depth, Pos As Integer

        Select Case Container
            Case MatchContainers.Braces
                opener = "{"
                closer = "}"
            Case MatchContainers.Brackets
                opener = "["
                closer = "]"
            Case MatchContainers.Parens
                opener = "("
                closer = ")"
            Case MatchContainers.Quotes
                opener = """"
                closer = """"
            Case Else
                Return 0
        End Select
        depth = 1
        For Pos = 2 To Len(work)
            ' The closer is tested before the opener, which is what lets Quotes work: opener and
            ' closer are the same character, so the first quote after position 1 drops depth to 0
            ' and is returned.
            If Mid(work, Pos, 1) = closer Then
                depth = depth - 1
            ElseIf Mid(work, Pos, 1) = opener Then
                depth = depth + 1
            End If
            If depth = 0 Then Return Pos
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Paren-only form of the plain ContainerMatch. It assumes "(" at position 1 and counts from
    ''' position 2, so "(x)(y)" returns 3 and unbalanced text returns 0.
    ''' </summary>
    Public Function PMatch(ByVal work As String) As Integer
        Dim PDepth, X As Integer

        PDepth = 1
        For X = 2 To Len(work)
            If Mid(work, X, 1) = "(" Then
                PDepth = PDepth + 1
            ElseIf Mid(work, X, 1) = ")" Then
                PDepth = PDepth - 1
            End If
            If PDepth = 0 Then Return X
        Next
        Return 0
    End Function
    ''' <summary>
    ''' Container-aware paren match starting at position 2, so position 1 must hold the opening
    ''' paren. MatchUp must include Parens, or InParen never moves and the result is 0.
    ''' </summary>
    Public Function PMatch(ByVal work As String, ByVal MatchUp As MatchContainers) As Integer
        Return FindClosingParen(work, MatchUp, 2)
    End Function
    ''' <summary>
    ''' Starts the container-aware scan at position 1, for strings whose opening paren is not part
    ''' of the text. In "a(b)c)d" the inner pair nets to zero, and the ")" at 6 is the first to take
    ''' the depth below zero.
    ''' </summary>
    Public Function PMatch2(ByVal work As String, ByVal MatchUp As MatchContainers) As Integer
        Return FindClosingParen(work, MatchUp, 1)
    End Function

    ''' <summary>
    ''' Like the plain PMatch, but it begins at position 1 with depth already 1, so the string holds
    ''' what follows an opening paren. "ab)c" returns 3, and a leading "(" counts as one more level
    ''' of nesting.
    ''' </summary>
    Public Function PMatch2(ByVal work As String) As Integer
        Dim PDepth, X As Integer

        PDepth = 1
        For X = 1 To Len(work)
            If Mid(work, X, 1) = "(" Then
                PDepth = PDepth + 1
            ElseIf Mid(work, X, 1) = ")" Then
                PDepth = PDepth - 1
            End If
            If PDepth = 0 Then Return X
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Walks from Start and keeps a signed depth counter for each container kind, each moved only
    ''' when its flag is set in Matchup. A closer met at depth zero drives its counter to -1. That
    ''' position is returned if no quote or other container is open at that point. For a Container
    ''' value other than Braces, Brackets or Parens the scan runs to the end and returns 0.
    ''' </summary>
    Public Function FindClosingContainer(ByVal LookIn As String, ByVal Container As MatchContainers, ByVal Matchup As MatchContainers, Optional ByVal Start As Integer = 1) As Integer
        Dim CPos As Integer
        Dim InParen As Integer = 0
        Dim InBrace As Integer = 0
        Dim InBracket As Integer = 0
        Dim InComment As Boolean = False
        Dim WithinBraces As Boolean = False
        Dim WithinBrackets As Boolean = False
        Dim WithinParens As Boolean = False
        Dim TReady As Boolean

        ' CPos starts one before Start because the loop increments it before reading a character.
        CPos = Start - 1
        Do
            TReady = True
            CPos = CPos + 1

            ' Can ignore anything inside quotes
            If InComment Then
                ' Inside a quoted run every character is ignored except a quote, which ends the
                ' run. This toggle does not check Matchup, but a run can only begin when Quotes is
                ' set.
                If Mid(LookIn, CPos, 1) = """" Then InComment = Not InComment
            ElseIf WithinBraces Then
                ' This character is in a nest found within braces 
                ' Only need to find its depth
                Select Case Mid(LookIn, CPos, 1)
                    ' While a brace is open, parens and brackets are not counted, so "{(}" closes
                    ' without leaving InParen at 1. Only quotes and braces change state inside
                    ' braces.
                    Case """"
                        If Matchup And MatchContainers.Quotes Then InComment = Not InComment
                    Case "{"
                        If Matchup And MatchContainers.Braces Then InBrace = InBrace + 1
                    Case "}"
                        If Matchup And MatchContainers.Braces Then InBrace = InBrace - 1
                End Select
            Else
                ' Outside braces each opener raises its own counter and each closer lowers it. The
                ' counters are independent, so an order such as "([)]" is tracked only per kind.
                Select Case Mid(LookIn, CPos, 1)
                    Case """"
                        If Matchup And MatchContainers.Quotes Then InComment = Not InComment
                    Case "("
                        If Matchup And MatchContainers.Parens Then InParen = InParen + 1
                    Case ")"
                        If Matchup And MatchContainers.Parens Then InParen = InParen - 1
                    Case "["
                        If Matchup And MatchContainers.Brackets Then InBracket = InBracket + 1
                    Case "]"
                        If Matchup And MatchContainers.Brackets Then InBracket = InBracket - 1
                    Case "{"
                        If Matchup And MatchContainers.Braces Then InBrace = InBrace + 1
                    Case "}"
                        If Matchup And MatchContainers.Braces Then InBrace = InBrace - 1
                End Select
            End If

            ' Use depth to see where we are
            If InBrace > 0 Then
                WithinBraces = True
            Else
                WithinBraces = False
            End If
            If InBracket > 0 Then
                WithinBrackets = True
            Else
                WithinBrackets = False
            End If
            If InParen > 0 Then
                WithinParens = True
            Else
                WithinParens = False
            End If

            ' Do not try to match anything within quotes, 
            ' nor anything enclosed within containers
            If InComment Then TReady = False
            ' A negative counter does not count as within. This is why the closer that took its
            ' counter to -1 still leaves TReady True and can be returned below.
            If WithinBraces Then TReady = False
            If WithinBrackets Then TReady = False
            If WithinParens Then TReady = False

            ' Look for the matching closer
            If TReady Then
                ' Returns at the first position where the requested counter is negative while
                ' every other counter is at or below zero. FindClosingContainer("(a)b)", Parens,
                ' Parens, 1) takes InParen to 1, then 0, then -1, and returns 5.
                Select Case Container
                    Case MatchContainers.Braces
                        If InBrace < 0 Then Return CPos
                    Case MatchContainers.Brackets
                        If InBracket < 0 Then Return CPos
                    Case MatchContainers.Parens
                        If InParen < 0 Then Return CPos
                End Select
            End If
        Loop Until CPos > Len(LookIn)
        ' Reached only after the scan has gone one step past the last character, where Mid yields
        ' an empty string that matches no case.
        Return 0
    End Function

    ''' <summary>
    ''' Same scan as FindClosingContainer, fixed to look for a closing paren. It is private and
    ''' reached only through the MatchUp overloads of PMatch and PMatch2.
    ''' </summary>
    Private Function FindClosingParen(ByVal LookIn As String, ByVal Matchup As MatchContainers, Optional ByVal Start As Integer = 1) As Integer
        Dim CPos As Integer
        Dim InParen As Integer = 0
        Dim InBrace As Integer = 0
        Dim InBracket As Integer = 0
        Dim InComment As Boolean = False
        Dim WithinBraces As Boolean = False
        Dim WithinBrackets As Boolean = False
        Dim WithinParens As Boolean = False
        Dim TReady As Boolean

        CPos = Start - 1
        Do
            TReady = True
            CPos = CPos + 1

            ' Can ignore anything inside quotes
            If InComment Then
                If Mid(LookIn, CPos, 1) = """" Then InComment = Not InComment
            ElseIf WithinBraces Then
                ' This character is in a nest found within braces 
                ' Only need to find its depth
                Select Case Mid(LookIn, CPos, 1)
                    Case """"
                        If Matchup And MatchContainers.Quotes Then InComment = Not InComment
                    Case "{"
                        If Matchup And MatchContainers.Braces Then InBrace = InBrace + 1
                    Case "}"
                        If Matchup And MatchContainers.Braces Then InBrace = InBrace - 1
                End Select
            Else
                Select Case Mid(LookIn, CPos, 1)
                    Case """"
                        If Matchup And MatchContainers.Quotes Then InComment = Not InComment
                    Case "("
                        If Matchup And MatchContainers.Parens Then InParen = InParen + 1
                    Case ")"
                        If Matchup And MatchContainers.Parens Then InParen = InParen - 1
                    Case "["
                        If Matchup And MatchContainers.Brackets Then InBracket = InBracket + 1
                    Case "]"
                        If Matchup And MatchContainers.Brackets Then InBracket = InBracket - 1
                    Case "{"
                        If Matchup And MatchContainers.Braces Then InBrace = InBrace + 1
                    Case "}"
                        If Matchup And MatchContainers.Braces Then InBrace = InBrace - 1
                End Select
            End If

            ' Use depth to see where we are
            If InBrace > 0 Then
                WithinBraces = True
            Else
                WithinBraces = False
            End If
            If InBracket > 0 Then
                WithinBrackets = True
            Else
                WithinBrackets = False
            End If
            If InParen > 0 Then
                WithinParens = True
            Else
                WithinParens = False
            End If

            ' Do not try to match anything within quotes, 
            ' nor anything enclosed within containers
            If InComment Then TReady = False
            If WithinBraces Then TReady = False
            If WithinBrackets Then TReady = False
            If WithinParens Then TReady = False

            ' Look for the matching close paren
            If TReady Then
                ' As in FindClosingContainer, a ")" that takes InParen below zero, with no quote,
                ' brace or bracket open, is the answer.
                If InParen < 0 Then Return CPos
            End If
        Loop Until CPos > Len(LookIn)
        Return 0
    End Function

    ''' <summary>
    ''' Case-insensitive search that accepts a hit only at top level: positions inside a quoted run
    ''' or inside any open container flagged in MatchUp are skipped. Looking for "b" in "(b)b" with
    ''' Parens returns 4, because the first b sits at paren depth 1. When LookFor is a quote, the
    ''' opening quote starts a run and is skipped, so the hit is the quote that closes it.
    ''' </summary>
    Public Function InStrWithContainers(ByVal LookIn As String, ByVal LookFor As String, ByVal MatchUp As MatchContainers, Optional ByVal Start As Integer = 1) As Integer
        Dim CPos As Integer
        Dim InParen As Integer = 0
        Dim InBrace As Integer = 0
        Dim InBracket As Integer = 0
        Dim InComment As Boolean = False
        Dim WithinBraces As Boolean = False
        Dim WithinBrackets As Boolean = False
        Dim WithinParens As Boolean = False
        Dim TReady As Boolean
        Dim Reply As Integer
        Dim SearchFor As String
        Dim CurrentChar As String
        Dim SearchIn As String = LookIn.ToLower

        SearchFor = LookFor.ToLower
        Reply = 0
        CPos = Start - 1
        Do
            TReady = True
            CPos = CPos + 1
            ' Characters come from the lowercased copy, so returned positions index into SearchIn.
            ' Quotes and container characters are not altered by lowercasing.
            CurrentChar = Mid(SearchIn, CPos, 1)

            ' Can ignore anything inside quotes
            If InComment Then
                If CurrentChar = """" Then InComment = Not InComment
            ElseIf WithinBraces Then
                ' This character is in a nest found within braces 
                ' Only need to find its depth
                Select Case CurrentChar
                    Case """"
                        If MatchUp And MatchContainers.Quotes Then InComment = Not InComment
                    Case "{"
                        If MatchUp And MatchContainers.Braces Then InBrace = InBrace + 1
                    Case "}"
                        If MatchUp And MatchContainers.Braces Then InBrace = InBrace - 1
                End Select
            Else
                Select Case CurrentChar
                    Case """"
                        If MatchUp And MatchContainers.Quotes Then InComment = Not InComment
                    Case "("
                        If MatchUp And MatchContainers.Parens Then InParen = InParen + 1
                    Case ")"
                        If MatchUp And MatchContainers.Parens Then InParen = InParen - 1
                    Case "["
                        If MatchUp And MatchContainers.Brackets Then InBracket = InBracket + 1
                    Case "]"
                        If MatchUp And MatchContainers.Brackets Then InBracket = InBracket - 1
                    Case "{"
                        If MatchUp And MatchContainers.Braces Then InBrace = InBrace + 1
                    Case "}"
                        If MatchUp And MatchContainers.Braces Then InBrace = InBrace - 1
                End Select
            End If

            ' Use depth to see where we are
            If InBrace > 0 Then
                WithinBraces = True
            Else
                WithinBraces = False
            End If
            If InBracket > 0 Then
                WithinBrackets = True
            Else
                WithinBrackets = False
            End If
            If InParen > 0 Then
                WithinParens = True
            Else
                WithinParens = False
            End If

            ' Do not try to match anything within quotes, 
            ' nor anything enclosed within containers
            If InComment Then TReady = False
            If WithinBraces Then TReady = False
            If WithinBrackets Then TReady = False
            If WithinParens Then TReady = False

            ' Look for the search text
            If TReady AndAlso Mid(SearchIn, CPos, Len(SearchFor)) = SearchFor Then Return CPos
        Loop Until CPos > Len(SearchIn)
        ' Reply keeps its initial 0, so a scan that runs off the end reports no match.
        Return Reply
    End Function


#End Region

#Region "Array and List handling"
    ''' <summary>
    ''' Splits ValueList at top-level commas, keeping braced, parenthesised or quoted items whole.
    ''' Each item goes through InsertItemIntoList, so blank items and case-insensitive duplicates
    ''' are dropped.
    ''' </summary>
    Public Sub InsertListIntoList(ByVal ValueList As String, ByRef ListOfItems As String)
        Dim X As Integer
        Dim ak() As String = ModTools.ParseArray(ValueList, ",", ParserMatch.BracesParensQuotes)
        For X = 1 To UBound(ak)
            InsertItemIntoList(ak(X), ListOfItems)
        Next
    End Sub
    ''' <summary>
    ''' Appends the trimmed item after ", ". An empty item is ignored, and an empty list simply
    ''' becomes the item. Duplicates are checked by InCat in lowercase, so adding "Fire" to "fire,
    ''' ice" leaves the list unchanged.
    ''' </summary>
    Public Sub InsertItemIntoList(ByVal Value As String, ByRef ListOfItems As String)
        Dim WorkValue As String = Trim(Value)
        If WorkValue = "" Then Exit Sub
        If ListOfItems = "" Then
            ListOfItems = WorkValue
        Else
            If ModTools.InCat(WorkValue, ListOfItems) Then Exit Sub
            ListOfItems = ListOfItems & ", " & WorkValue
        End If
    End Sub
    ''' <summary>
    ''' Same as InsertItemIntoList but with a caller-chosen separator. InList uses it to split for
    ''' the duplicate check, and it is also used to join, exactly as given and with no space added.
    ''' </summary>
    Public Sub InsertItemIntoListAlt(ByVal Value As String, ByRef ListOfItems As String, ByVal ListItemSeperator As String)
        Dim WorkValue As String = Trim(Value)
        If WorkValue = "" Then Exit Sub
        If ListOfItems = "" Then
            ListOfItems = WorkValue
        Else
            If ModTools.InList(WorkValue, ListOfItems, ListItemSeperator) Then Exit Sub
            ListOfItems = ListOfItems & ListItemSeperator & WorkValue
        End If
    End Sub

    ''' <summary>
    ''' Case-insensitive membership test against a comma list. The list is lowercased and split at
    ''' top level, and each trimmed field is compared whole with the item, so "ice" does not match
    ''' "icebox, fire". The item itself is lowercased but not trimmed, so a leading space stops a
    ''' match.
    ''' </summary>
    Public Function InCat(ByVal CheckItem As String, ByVal CategoryList As String) As Boolean
        Dim ar() As String
        Dim I As Integer
        Dim MyCheckItem, MyCategoryList As String
        Dim Reply As Boolean

        MyCheckItem = LCase(CheckItem)
        MyCategoryList = LCase(CategoryList)

        Reply = False
        ReDim ar(0)
        ar = ParseArray(MyCategoryList, ",", ParserMatch.BracesParensQuotes)

        For I = 1 To UBound(ar)
            If MyCheckItem = ar(I) Then
                Reply = True
                Exit For
            End If
        Next I
        InCat = Reply
    End Function

    ''' <summary>
    ''' Like InCat, but each field loses one outer layer of quotes and then of braces before the
    ''' comparison. So "fire" matches the entries {fire} and "fire". Because quotes come off first,
    ''' a quoted {x} unwraps fully, while quotes inside braces remain.
    ''' </summary>
    Public Function InCatStripContainers(ByVal CheckItem As String, ByVal CategoryList As String) As Boolean
        Dim ar() As String
        Dim I As Integer
        Dim MyCheckItem As String
        Dim MyCategoryList As String
        Dim WRK As String
        MyCheckItem = LCase(CheckItem)
        MyCategoryList = LCase(CategoryList)

        ReDim ar(0)
        ar = ParseArray(MyCategoryList, ",", ParserMatch.BracesParensQuotes)

        For I = 1 To UBound(ar)
            WRK = ar(I)
            ModTools.RemoveQuotes(WRK)
            ModTools.RemoveBraces(WRK)
            WRK = WRK.Trim
            If MyCheckItem = WRK Then Return True
        Next I
        Return False
    End Function

    ''' <summary>
    ''' InCat with a caller-chosen separator: the same lowercased, whole-field comparison applies.
    ''' </summary>
    Public Function InList(ByVal CheckItem As String, ByVal CategoryList As String, ByVal ListItemSeperator As String) As Boolean
        Dim ar() As String
        Dim I As Integer
        Dim MyCheckItem, MyCategoryList As String
        Dim Reply As Boolean

        MyCheckItem = LCase(CheckItem)
        MyCategoryList = LCase(CategoryList)

        Reply = False
        ReDim ar(0)
        ar = ParseArray(MyCategoryList, ListItemSeperator, ParserMatch.BracesParensQuotes)

        For I = 1 To UBound(ar)
            If MyCheckItem = ar(I) Then
                Reply = True
                Exit For
            End If
        Next I
        InList = Reply
    End Function

    ''' <summary>
    ''' Finds the last occurrence of search that lies fully within the first Start characters of
    ''' Source, by repeating InStr forward from just past each hit. Start = -1 means the whole
    ''' string. InstrBack(-1, "a,b,c", ",") gives 4, InstrBack(3, "a,b,c", ",") gives 2, and no hit
    ''' gives 0.
    ''' </summary>
    Public Function InstrBack(ByVal Start As Integer, ByVal Source As String, ByVal search As String) As Integer
        Dim Kount As Integer
        Dim PartString As String
        Dim CurrentStart As Integer

        InstrBack = 0
        If Start = -1 Then Start = Len(Source)
        PartString = Left(Source, Start)
        CurrentStart = InStr(PartString, search)
        While CurrentStart > 0
            Kount = CurrentStart
            CurrentStart = InStr(Kount + 1, PartString, search)
        End While
        InstrBack = Kount
    End Function
#End Region

#Region "String Handling"
    ''' <summary>
    ''' Trims and then strips one pair of outer quotes, checking only the first and last characters.
    ''' So "a" "b" becomes a" "b, unlike the MatchUp overload, which checks the balance. Text
    ''' shorter than two characters comes back untouched and untrimmed.
    ''' </summary>
    Public Sub RemoveQuotes(ByRef Text As String)
        If Len(Text) < 2 Then Return
        Text = Trim(Text)
        If InQuotes(Text) Then
            Text = Mid(Text, 2)
            Text = Left(Text, Len(Text) - 1)
        End If
    End Sub

    ''' <summary>
    ''' Turns each doubled quote back into a single one. ReplaceAll resumes right after each
    ''' inserted quote, so four quotes in a row become two.
    ''' </summary>
    Public Sub RemoveDoubledQuotes(ByRef Text As String)
        ReplaceAll(Text, """""", """")
    End Sub
    ''' <summary>
    ''' Trims, then strips one outer brace pair whenever the text starts with "{" and ends with "}",
    ''' without checking that they pair up.
    ''' </summary>
    Public Sub RemoveBraces(ByRef Text As String)
        Text = Trim(Text)
        If InBraces(Text) Then
            Text = Mid(Text, 2)
            Text = Left(Text, Len(Text) - 1)
        End If
    End Sub

    ''' <summary>
    ''' Paren version of RemoveBraces: it trims, then strips one outer pair judged only by the first
    ''' and last characters.
    ''' </summary>
    Public Sub RemoveParens(ByRef Text As String)
        Text = Trim(Text)
        If InParens(Text) Then
            Text = Mid(Text, 2)
            Text = Left(Text, Len(Text) - 1)
        End If
    End Sub
    ''' <summary>
    ''' Bracket version of RemoveBraces, with the same first-and-last-character test.
    ''' </summary>
    Public Sub RemoveBrackets(ByRef Text As String)
        Text = Trim(Text)
        If InBrackets(Text) Then
            Text = Mid(Text, 2)
            Text = Left(Text, Len(Text) - 1)
        End If
    End Sub

    ''' <summary>
    ''' Case-insensitive replace, done in place. Matches are found in lowercased copies, but the
    ''' splice cuts the original text, so the characters outside each match keep their case. The
    ''' next search starts just past the inserted text, so a replacement that contains LookFor is
    ''' not matched again. ReplaceAll("Aa-aA", "a", "b") gives "bb-bb".
    ''' </summary>
    Public Sub ReplaceAll(ByRef SearchText As String, ByVal LookFor As String, ByVal ReplaceWith As String)
        Dim NowAt As Integer

        NowAt = InStr(1, LCase(SearchText), LCase(LookFor))
        Do While NowAt > 0
            SearchText = Left(SearchText, NowAt - 1) + ReplaceWith + Mid(SearchText, NowAt + Len(LookFor))
            NowAt = InStr(NowAt + Len(ReplaceWith), LCase(SearchText), LCase(LookFor))
        Loop
    End Sub
    ''' <summary>
    ''' Removes at most one layer each of quotes, braces and parens, in that order and each only if
    ''' flagged in MatchUp. It uses the balance-checking overloads, so "(a)(b)" is left alone, while
    ''' a quoted {x} loses its quotes and then its braces. Text is ByVal, so the caller's string is
    ''' not changed.
    ''' </summary>
    Public Function UnFence(ByVal Text As String, Optional ByVal MatchUp As MatchContainers = MatchContainers.QuotesBraces) As String
        If MatchUp And MatchContainers.Quotes Then RemoveQuotes(Text, MatchContainers.BracesParensQuotes)
        If MatchUp And MatchContainers.Braces Then RemoveBraces(Text, MatchContainers.BracesParensQuotes)
        If MatchUp And MatchContainers.Parens Then RemoveParens(Text, MatchContainers.BracesParensQuotes)
        Return Text
    End Function

    ''' <summary>
    ''' Strips outer quotes only when InQuotes with MatchUp finds that the opening quote's partner
    ''' is the last character.
    ''' </summary>
    Public Sub RemoveQuotes(ByRef Text As String, ByVal MatchUp As MatchContainers)
        Text = Trim(Text)
        If InQuotes(Text, MatchUp) Then
            Text = Mid(Text, 2)
            Text = Left(Text, Len(Text) - 1)
        End If
    End Sub
    ''' <summary>
    ''' Strips one brace pair only when the leading brace balances at the final character under
    ''' MatchUp.
    ''' </summary>
    Public Sub RemoveBraces(ByRef Text As String, ByVal MatchUp As MatchContainers)
        Text = Trim(Text)
        If InBraces(Text, MatchUp) Then
            Text = Mid(Text, 2)
            Text = Left(Text, Len(Text) - 1)
        End If
    End Sub
    ''' <summary>
    ''' Paren counterpart of the balanced RemoveBraces.
    ''' </summary>
    Public Sub RemoveParens(ByRef Text As String, ByVal MatchUp As MatchContainers)
        Text = Trim(Text)
        If InParens(Text, MatchUp) Then
            Text = Mid(Text, 2)
            Text = Left(Text, Len(Text) - 1)
        End If
    End Sub
    ''' <summary>
    ''' Bracket counterpart of the balanced RemoveBraces.
    ''' </summary>
    Public Sub RemoveBrackets(ByRef Text As String, ByVal MatchUp As MatchContainers)
        Text = Trim(Text)
        If InBrackets(Text, MatchUp) Then
            Text = Mid(Text, 2)
            Text = Left(Text, Len(Text) - 1)
        End If
    End Sub

    ''' <summary>
    ''' True only when the leading brace is balanced by the very last character. ContainerMatch
    ''' returns the first top-level closer, so "{a}{b}" gives 3 and fails, while "{a{b}}" gives 6
    ''' and passes. MatchUp must include Braces, or the count never moves and the test fails.
    ''' </summary>
    Public Function InBraces(ByVal Text As String, ByVal MatchUp As MatchContainers) As Boolean
        Text = Trim(Text)
        If Not Text.StartsWith("{") Then Return False
        If Not Text.EndsWith("}") Then Return False
        If ContainerMatch(Text, MatchContainers.Braces, MatchUp) = Len(Text) Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Bracket version of the balanced InBraces. MatchUp must include Brackets.
    ''' </summary>
    Public Function InBrackets(ByVal Text As String, ByVal MatchUp As MatchContainers) As Boolean
        Text = Trim(Text)
        If Not Text.StartsWith("[") Then Return False
        If Not Text.EndsWith("]") Then Return False
        If ContainerMatch(Text, MatchContainers.Brackets, MatchUp) = Len(Text) Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Paren version of the balanced InBraces. MatchUp must include Parens.
    ''' </summary>
    Public Function InParens(ByVal Text As String, ByVal MatchUp As MatchContainers) As Boolean
        Text = Trim(Text)
        If Not Text.StartsWith("(") Then Return False
        If Not Text.EndsWith(")") Then Return False
        If ContainerMatch(Text, MatchContainers.Parens, MatchUp) = Len(Text) Then Return True
        Return False
    End Function

    ''' <summary>
    ''' InStrWithContainers skips the opening quote as the start of a run and returns the quote that
    ''' ends it, which must be the last character. "\"ab\"" passes with 4, and "\"a\" \"b\"" fails
    ''' with 3. Without Quotes in MatchUp, the opening quote is itself the first hit, so text longer
    ''' than one character fails.
    ''' </summary>
    Public Function InQuotes(ByVal Text As String, ByVal MatchUp As MatchContainers) As Boolean
        Text = Trim(Text)
        If Not Text.StartsWith("""") Then Return False
        If Not Text.EndsWith("""") Then Return False
        If InStrWithContainers(Text, """", MatchUp) = Len(Text) Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Only the first and last characters are checked after trimming, with no balance test, so
    ''' "{a}{b}" passes here.
    ''' </summary>
    Public Function InBraces(ByVal Text As String) As Boolean
        Text = Trim(Text)
        If Not Text.StartsWith("{") Then Return False
        If Not Text.EndsWith("}") Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Unbalanced test like the plain InBraces: only the outer characters of the trimmed text are
    ''' checked.
    ''' </summary>
    Public Function InParens(ByVal Text As String) As Boolean
        Text = Trim(Text)
        If Not Text.StartsWith("(") Then Return False
        If Not Text.EndsWith(")") Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Unbalanced bracket test: it checks only the first and last characters of the trimmed text.
    ''' </summary>
    Public Function InBrackets(ByVal Text As String) As Boolean
        Text = Trim(Text)
        If Not Text.StartsWith("[") Then Return False
        If Not Text.EndsWith("]") Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Checks only that the trimmed text starts with "&lt;" and ends with "&gt;".
    ''' </summary>
    Public Function InAngleBrackets(ByVal Text As String) As Boolean
        Text = Trim(Text)
        If Not Text.StartsWith("<") Then Return False
        If Not Text.EndsWith(">") Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Unbalanced quote test, so "\"a\" \"b\"" counts as quoted here.
    ''' </summary>
    Public Function InQuotes(ByVal Text As String) As Boolean
        Text = Trim(Text)
        If Not Text.StartsWith("""") Then Return False
        If Not Text.EndsWith("""") Then Return False
        Return True
    End Function
    ''' <summary>
    ''' Counts overlapping occurrences, since each search resumes one character after the previous
    ''' hit: InCount("aaa", "aa") is 2.
    ''' </summary>
    Public Function InCount(ByVal Source As String, ByVal Search As String) As Integer
        Dim Instances As Integer
        Dim StartAt As Integer
        StartAt = InStr(Source, Search)
        Instances = 0
        While StartAt > 0
            Instances = Instances + 1
            StartAt = InStr(StartAt + 1, Source, Search)
        End While
        Return Instances
    End Function
    Public Function EncloseInBraces(ByVal Source As String) As String
        Return "{" + Source + "}"
    End Function
    Public Function EncloseInParens(ByVal Source As String) As String
        Return "(" + Source + ")"
    End Function
    ''' <summary>
    ''' Wraps the text in quotes without doubling any quotes already inside Source.
    ''' </summary>
    Public Function EncloseInQuotes(ByVal Source As String) As String
        Return """" + Source + """"
    End Function
#End Region

#Region "Sorts"
    ''' <summary>
    ''' Comb sort, in place, over the array's own bounds, so slot 0 is sorted too. The gap starts at
    ''' the element count and shrinks by a factor of 1.3 each pass. For 10 elements the gaps run 7,
    ''' 5, 3, 2, 1, then stay at 1. Strings are compared with VB's &gt; operator, so the order
    ''' follows the project's Option Compare setting.
    ''' </summary>
    Public Sub SortTextArray(ByRef TheArray() As String)
        Dim I, j As Integer
        Dim Tsort As String
        Dim arrayMin As Integer = LBound(TheArray)
        Dim arrayMax As Integer = UBound(TheArray)
        Dim FirstItem As Integer
        Dim LastItem As Integer
        Dim Incr As Integer

        '   incr must be greater than one
        '   and smaller than the size of the array
        Dim DoItAgain As Boolean

        FirstItem = arrayMin
        LastItem = arrayMax
        Incr = LastItem - FirstItem + 1
        ' The loop ends only when the gap has reached 1 and a full pass makes no swap. While the
        ' gap is larger, a pass with no swaps still goes on so the gap keeps shrinking.
        Do

            ' reduce the increment
            Incr = CInt(Int(Incr / 1.3))
            ' Int floors before CInt, so the gap never rounds up. A gap of 0, from 1/1.3, is held
            ' at 1.
            If Incr < 1 Then Incr = 1

            ' sort the items for this increment
            DoItAgain = False
            ' An empty or one-element array gives an upper bound below FirstItem, so the pass does
            ' nothing and the loop ends at gap 1.
            For I = FirstItem To LastItem - Incr
                j = I + Incr
                If TheArray(I) > TheArray(j) Then
                    Tsort = TheArray(I)  'This is the line altered to sort strings
                    TheArray(I) = TheArray(j)
                    TheArray(j) = Tsort
                    DoItAgain = True
                End If
            Next I
        Loop While DoItAgain Or Incr > 1
    End Sub

    ''' <summary>
    ''' Same comb sort as SortTextArray, applied to Integer values.
    ''' </summary>
    Public Sub SortIntArray(ByRef TheArray() As Integer)
        Dim I, j As Integer
        Dim Tsort As Integer
        Dim arrayMin As Integer = LBound(TheArray)
        Dim arrayMax As Integer = UBound(TheArray)
        Dim FirstItem As Integer
        Dim LastItem As Integer
        Dim Incr As Integer

        '   incr must be greater than one
        '   and smaller than the size of the array
        Dim DoItAgain As Boolean

        FirstItem = arrayMin
        LastItem = arrayMax
        Incr = LastItem - FirstItem + 1
        Do

            ' reduce the increment
            Incr = CInt(Int(Incr / 1.3))
            If Incr < 1 Then Incr = 1

            ' sort the items for this increment
            DoItAgain = False
            For I = FirstItem To LastItem - Incr
                j = I + Incr
                If TheArray(I) > TheArray(j) Then
                    Tsort = TheArray(I)
                    TheArray(I) = TheArray(j)
                    TheArray(j) = Tsort
                    DoItAgain = True
                End If
            Next I
        Loop While DoItAgain Or Incr > 1
    End Sub
    ''' <summary>
    ''' Same comb sort as SortTextArray, applied to Double values.
    ''' </summary>
    Public Sub SortDoubleArray(ByRef TheArray() As Double)
        Dim I, j As Integer
        Dim Tsort As Double
        Dim arrayMin As Integer = LBound(TheArray)
        Dim arrayMax As Integer = UBound(TheArray)
        Dim FirstItem As Integer
        Dim LastItem As Integer
        Dim Incr As Integer

        '   incr must be greater than one
        '   and smaller than the size of the array
        Dim DoItAgain As Boolean

        FirstItem = arrayMin
        LastItem = arrayMax
        Incr = LastItem - FirstItem + 1
        Do

            ' reduce the increment
            Incr = CInt(Int(Incr / 1.3))
            If Incr < 1 Then Incr = 1

            ' sort the items for this increment
            DoItAgain = False
            For I = FirstItem To LastItem - Incr
                j = I + Incr
                If TheArray(I) > TheArray(j) Then
                    Tsort = TheArray(I)
                    TheArray(I) = TheArray(j)
                    TheArray(j) = Tsort
                    DoItAgain = True
                End If
            Next I
        Loop While DoItAgain Or Incr > 1
    End Sub

    ''' <summary>
    ''' Same comb sort as SortTextArray, applied to Decimal values.
    ''' </summary>
    Public Sub SortDecimalArray(ByRef TheArray() As Decimal)
        Dim I, j As Integer
        Dim Tsort As Decimal
        Dim arrayMin As Integer = LBound(TheArray)
        Dim arrayMax As Integer = UBound(TheArray)
        Dim FirstItem As Integer
        Dim LastItem As Integer
        Dim Incr As Integer

        '   incr must be greater than one
        '   and smaller than the size of the array
        Dim DoItAgain As Boolean

        FirstItem = arrayMin
        LastItem = arrayMax
        Incr = LastItem - FirstItem + 1
        Do

            ' reduce the increment
            Incr = CInt(Int(Incr / 1.3))
            If Incr < 1 Then Incr = 1

            ' sort the items for this increment
            DoItAgain = False
            For I = FirstItem To LastItem - Incr
                j = I + Incr
                If TheArray(I) > TheArray(j) Then
                    Tsort = TheArray(I)
                    TheArray(I) = TheArray(j)
                    TheArray(j) = Tsort
                    DoItAgain = True
                End If
            Next I
        Loop While DoItAgain Or Incr > 1
    End Sub
#End Region

#Region "File handling"
    ''' <summary>
    ''' Lists files in Folder that match Pattern, top level only; a blank or missing folder yields
    ''' an empty Collection.
    ''' </summary>
    Public Function GetAllTempFiles(ByVal Folder As String, Optional ByVal Pattern As String = "*.gca5") As Collection
        Return FolderFilesListing(Folder, Pattern)
    End Function
    ''' <summary>
    ''' Builds names of the form ~number plus Extension inside PathToFile. The number is the seconds
    ''' since midnight plus a random offset below 10000, and names are redrawn until FileExists
    ''' reports no such file.
    ''' </summary>
    Public Function UniqueFilename(ByVal PathToFile As String, Optional ByVal Extension As String = ".tmp") As String
        Dim PossibleName As String
        Randomize(DateAndTime.Timer)
        ' A trailing backslash makes the name land inside the folder rather than being glued onto
        ' its last path segment.
        If Right(PathToFile, 1) <> "\" Then PathToFile = PathToFile & "\"
        Do '   find an unused filename
            PossibleName = PathToFile & "~" & CStr(DateAndTime.Timer + 10000 * Rnd()) & Extension
        Loop Until Not FileExists(PossibleName)
        Return PossibleName
    End Function

    ''' <summary>
    ''' Full paths of the immediate subfolders. A blank or nonexistent folder returns an empty
    ''' Collection instead of reaching GetDirectories.
    ''' </summary>
    Public Function FolderSubFoldersListing(ByVal Folder As String) As Collection
        Dim Reply As New Collection
        Dim fL As String

        If Folder.Trim = "" Then Return Reply
        If FolderExists(Folder) Then
            For Each fL In My.Computer.FileSystem.GetDirectories(Folder, FileIO.SearchOption.SearchTopLevelOnly)
                Reply.Add(fL)
            Next
        End If
        Return Reply
    End Function

    ''' <summary>
    ''' Full paths of the files directly in Folder that match Pattern, with the same blank and
    ''' missing-folder handling as FolderSubFoldersListing.
    ''' </summary>
    Public Function FolderFilesListing(ByVal Folder As String, ByVal Pattern As String) As Collection
        Dim Reply As New Collection
        Dim fL As String

        If Folder.Trim = "" Then Return Reply
        If FolderExists(Folder) Then
            For Each fL In My.Computer.FileSystem.GetFiles(Folder, FileIO.SearchOption.SearchTopLevelOnly, Pattern)
                Reply.Add(fL)
            Next
        End If
        Return Reply
    End Function

    Public Function FolderExists(ByVal PathName As String) As Boolean
        Return My.Computer.FileSystem.DirectoryExists(PathName)
    End Function
    Public Function FileExists(ByVal fName As String) As Boolean
        Return My.Computer.FileSystem.FileExists(fName)
    End Function

    ''' <summary>
    ''' Looks WantedFile up in the Data section of gcaaliaslist.ini in EngineConfig.SystemBookBin,
    ''' with "" as the result when no alias exists. A bare name with no entry is retried with the
    ''' %sys%\ prefix, so a key stored as %sys%\x is still found from x.
    ''' </summary>
    Public Function GetAliasFilename(ByVal WantedFile As String) As String
        Dim FileSetting As String
        Dim AliasSettings As SettingsManager
        Dim Reply As String

        FileSetting = EngineConfig.SystemBookBin & "gcaaliaslist.ini"
        AliasSettings = New SettingsManager(FileSetting)
        Reply = AliasSettings.StringValue("Data", WantedFile, "")

        If Reply = "" Then
            If Not WantedFile.StartsWith("%sys%\") Then WantedFile = "%sys%\" & WantedFile
            Reply = AliasSettings.StringValue("Data", WantedFile, "")
        End If
        Return Reply
    End Function
#End Region

#Region "Number handling"
    ''' <summary>
    ''' Formats with one to four decimals, then turns any comma into a period so cultures with a
    ''' decimal comma give the same text. 2 gives "2.0" and 1.23456 gives "1.2346". The format has
    ''' no grouping, so the only comma is the decimal one.
    ''' </summary>
    Public Function OutNumber(ByVal InNumber As Object) As String
        Dim IN1 As Double
        IN1 = CDbl(InNumber)
        Dim OutDec As String = Format(IN1, "####0.0###")
        ReplaceAll(OutDec, ",", ".")
        Return OutDec
    End Function
    ''' <summary>
    ''' Like OutNumber but without a forced decimal. If a whole number comes back with a trailing
    ''' point, the point is removed, so 2 gives "2" and 2.5 gives "2.5".
    ''' </summary>
    Public Function OutNumberShorter(ByVal InNumber As Object) As String
        Dim IN1 As Double
        Dim OutDec As String
        IN1 = CDbl(InNumber)
        OutDec = Format(IN1, "####0.####")
        ReplaceAll(OutDec, ",", ".")
        If Right(OutDec, 1) = "." Then OutDec = Left(OutDec, Len(OutDec) - 1)
        Return OutDec
    End Function
#End Region

#Region "RemoveFromEnd & Related"
    ''' <summary>
    ''' Removes the suffix once, if present, comparing lowercased copies by default. The cut uses
    ''' the original text's length, so the result keeps its case: RemoveFromEnd("File.GCA5",
    ''' ".gca5") gives "File".
    ''' </summary>
    Public Function RemoveFromEnd(ByVal FromThisString As String, ByVal RemoveThisFromTheEnd As String, Optional ByVal IgnoreCase As Boolean = True) As String
        Dim CompFor As String
        Dim CompString As String
        If IgnoreCase Then
            CompFor = LCase(RemoveThisFromTheEnd)
            CompString = LCase(FromThisString)
        Else
            CompFor = RemoveThisFromTheEnd
            CompString = FromThisString
        End If

        If CompString.EndsWith(CompFor) Then
            Return Left(FromThisString, Len(FromThisString) - Len(RemoveThisFromTheEnd))
        End If

        Return FromThisString
    End Function
#End Region

#Region "Miscellaneous"
    '#######################################################################################
    Public Function FirstNonNumeric(ByVal SearchString As String, Optional ByVal StartPos As Integer = 1) As Integer
        ' Returns the position of the first character from StartPos onward that IsNumeric rejects,
        ' or 0 when none is. StartPos is clamped into 1 to Len. FirstNonNumeric("12ab") is 3, and
        ' "123" or "" gives 0.
        Dim X, y As Integer
        Dim Work As Integer
        Dim WChar As String

        Work = Len(SearchString)
        If Work = 0 Then Return 0
        If StartPos < 1 Then StartPos = 1
        If StartPos > Work Then StartPos = Work
        y = 0
        For X = StartPos To Work
            WChar = Mid(SearchString, X, 1)
            If Not IsNumeric(WChar) Then
                y = X
                Exit For
            End If
        Next
        Return y
    End Function

    ''' <summary>
    ''' Position of the first character that cannot belong to a signed integer, or 0 when the whole
    ''' string qualifies. A + or - is allowed only at position 1. "-12x" gives 4, "1-2" gives 2 and
    ''' "" gives 0.
    ''' </summary>
    Public Function FirstNonIntegerChar(ByVal StringToTest As String) As Integer
        Dim X As Integer
        Dim WC As String
        FirstNonIntegerChar = 0
        For X = 1 To Len(StringToTest)
            WC = Mid(StringToTest, X, 1)
            If InStr(1, "1234567890", WC) = 0 Then
                If X = 1 Then
                    ' The empty Then branch accepts a leading sign and moves to the next
                    ' character.
                    If InStr(1, "+-", WC) Then
                    Else
                        FirstNonIntegerChar = X
                        Exit For
                    End If
                Else
                    FirstNonIntegerChar = X
                    Exit For
                End If
            End If
        Next X
    End Function
    ''' <summary>
    ''' Maps the major and minor numbers from Environment.OSVersion to a display name. Major 6 with
    ''' minor 0, or any minor not listed, is named Vista. Any other major number returns both raw
    ''' version strings instead.
    ''' </summary>
    Public Function WindowsVersion() As String
        Dim OS As System.OperatingSystem = Environment.OSVersion
        Dim Win As Version = OS.Version
        Dim WinHandle As String = ""
        '  * WinNT       = 3.51
        '  * Win95       = 4.0
        '  * Win98/WinME = 4.10
        '  * Win2kXP     = 5.0
        Select Case Win.Major
            Case 3 ' Actually 3.51
                WinHandle = "Windows NT 3.51"
            Case 4
                WinHandle = "Windows NT 4.0"
            Case 5
                If Win.Minor = 0 Then
                    WinHandle = "Windows 2000"
                Else
                    WinHandle = "Windows XP"
                End If
            Case 6
                Select Case Win.Minor
                    Case 1
                        WinHandle = "Windows 7"
                    Case 2
                        WinHandle = "Windows 8"
                    Case 3
                        WinHandle = "Windows 8.1"
                    Case Else
                        WinHandle = "Windows Vista"
                End Select
            Case 10
                WinHandle = "Windows 10"
            Case Else
                WinHandle = "Unknown Windows Version (" & OS.VersionString & " " & Win.ToString & ")"
        End Select
        Return WinHandle
    End Function
    ''' <summary>
    ''' Rewrites FileName in place. Each field from the Parser is copied, then followed by the
    ''' substitute for its separator: "_" for most of the listed characters, "[" for "&lt;" and "]"
    ''' for "&gt;".
    ''' </summary>
    Public Sub FilterIllegalCharacters(ByRef FileName As String)
        Dim X As Integer
        Dim WorkParse As Parser = New Parser
        Dim Seps As String
        Dim FN As String
        Seps = "*?/\:|<>';""" ' split for conversion
        WorkParse.ParseWithMatching(FileName, Seps, ParserMatch.None)
        ' One field means none of the listed characters occurred, so FileName is left exactly as
        ' it was.
        If WorkParse.NumFields > 1 Then
            Dim ar() As String
            ReDim ar(0)
            ar = ParseArray(FileName, Seps, ParserMatch.None)
            FN = ""
            For X = 1 To WorkParse.NumFields
                FN = FN & WorkParse.Field(X)
                Select Case WorkParse.Sep(X)
                    Case "*"
                        FN = FN & "_"
                    Case "?"
                        FN = FN & "_"
                    Case "|"
                        FN = FN & "_"
                    Case "\" : FN = FN & "_"
                    Case "/" : FN = FN & "_"
                    Case "<" : FN = FN & "["
                    Case ">" : FN = FN & "]"
                    Case ":" : FN = FN & "_"
                    Case ";" : FN = FN & "_"
                    Case """" : FN = FN & "_"
                    Case "'" : FN = FN & "_"
                End Select
            Next
            FileName = FN
        End If
    End Sub
    ''' <summary>
    ''' Splits SourceText with ParseArray on the listed characters and joins the trimmed pieces with
    ''' "_", so whitespace next to a separator is lost.
    ''' </summary>
    Public Function ReturnTagSafeString(ByVal SourceText As String) As String
        Dim X As Integer
        Dim TagStrings() As String
        Dim Seps As String
        Seps = "()<>{},""" ' split for conversion
        ReDim TagStrings(0)

        TagStrings = ParseArray(SourceText, Seps, ParserMatch.None)
        ' A UBound above 1 means the split gave at least two fields. Otherwise the original text
        ' is returned untrimmed.
        If UBound(TagStrings) > 1 Then
            Dim R As String = TagStrings(1)
            For X = 2 To UBound(TagStrings)
                R = R & "_" & TagStrings(X)
            Next
            Return R
        Else
            Return SourceText
        End If
    End Function
    ''' <summary>
    ''' Adds SepChars after every item, the last one included, and an empty collection gives "".
    ''' Each item is converted to String by the loop variable.
    ''' </summary>
    Public Function CollectionToString(ByVal C As Collection, Optional SepChars As String = vbCrLf) As String
        Dim R As String = ""
        Dim I As String

        For Each I In C
            R = R & I & SepChars
        Next
        Return R
    End Function
    ''' <summary>
    ''' Reads the name|size|bold|italic|strikeout|underline string written by ReturnFontInfoString.
    ''' Missing trailing fields fall back to Arial, 12 and plain style. If the styled font cannot be
    ''' built it retries without style, and if that also fails it reports both errors through Notify
    ''' and returns 12pt Arial.
    ''' </summary>
    Public Function ReturnFontFromInfoString(ByVal FontInfoString As String) As Font
        Dim WRK() As String = Split(FontInfoString, "|")
        Dim FName As String = "Arial"
        Dim FSize As Single = 12
        ' Nothing for an enum is 0, which is FontStyle.Regular, so the flags below are ORed onto
        ' plain style.
        Dim FStyle As FontStyle = Nothing

        If UBound(WRK) >= 0 Then FName = WRK(0)
        If UBound(WRK) >= 1 Then FSize = CSng(WRK(1))
        If UBound(WRK) >= 2 AndAlso CBool(WRK(2)) Then FStyle = FStyle Or FontStyle.Bold
        If UBound(WRK) >= 3 AndAlso CBool(WRK(3)) Then FStyle = FStyle Or FontStyle.Italic
        If UBound(WRK) >= 4 AndAlso CBool(WRK(4)) Then FStyle = FStyle Or FontStyle.Strikeout
        If UBound(WRK) >= 5 AndAlso CBool(WRK(5)) Then FStyle = FStyle Or FontStyle.Underline
        Try
            Return New Font(FName, FSize, FStyle)
        Catch ex As Exception
            Try
                Notify("ReturnFontFromInfoString: " & CStr(Err.Number) & ": " & ex.Message, Priority.Red)
                Notify("ReturnFontFromInfoString: Stack Trace: " & vbCrLf & ex.StackTrace, Priority.None)
                Return New Font(FName, FSize)
            Catch exx As Exception
                Notify("ReturnFontFromInfoString: " & CStr(Err.Number) & ": " & exx.Message, Priority.Red)
                Notify("ReturnFontFromInfoString: Stack Trace: " & vbCrLf & exx.StackTrace, Priority.None)
                Dim tFont As New Font("Arial", 12)
                Notify("ReturnFontFromInfoString: Font set to 12pt Arial", Priority.Red)
                Return tFont
            End Try
        End Try
    End Function
    ''' <summary>
    ''' Writes the family name, then the size in points rounded half away from zero to a whole
    ''' number, then True or False for bold, italic, strikeout and underline. A 10.5pt font is
    ''' stored as 11, so a round trip through ReturnFontFromInfoString can change the size.
    ''' </summary>
    Public Function ReturnFontInfoString(ByVal SourceFont As Font) As String
        Dim Reply As String = ""
        Reply = SourceFont.FontFamily.Name
        Reply = Reply & "|" & CStr(Math.Round(CDbl(SourceFont.SizeInPoints), 0, MidpointRounding.AwayFromZero))
        If SourceFont.Bold Then
            Reply = Reply & "|True"
        Else
            Reply = Reply & "|False"
        End If
        If SourceFont.Italic Then
            Reply = Reply & "|True"
        Else
            Reply = Reply & "|False"
        End If
        If SourceFont.Strikeout Then
            Reply = Reply & "|True"
        Else
            Reply = Reply & "|False"
        End If
        If SourceFont.Underline Then
            Reply = Reply & "|True"
        Else
            Reply = Reply & "|False"
        End If
        Return Reply
    End Function
#End Region

#Region "CSV Functions"

    ''' <summary>
    ''' Wraps every item in quotes, joins them with commas and drops the final comma. Quotes inside
    ''' an item are not doubled. Nothing or an empty collection gives "".
    ''' </summary>
    Public Function StringCollectionToCSV(ByVal CollectionOfStrings As Collection) As String
        Dim Reply As String
        Dim TItem As String
        If CollectionOfStrings Is Nothing Then Return ""
        Reply = ""
        For Each TItem In CollectionOfStrings
            Reply = Reply & EncloseInQuotes(TItem) & ","
        Next
        If Reply.EndsWith(",") Then Reply = RemoveFromEnd(Reply, ",")
        Return Reply
    End Function
    ''' <summary>
    ''' Splits at commas with ParserMatch.Quotes, strips one outer pair of quotes, trims each field
    ''' and skips empty ones. "\"a, b\",,c" gives the two items "a, b" and "c", and blank input
    ''' returns an empty Collection before any parsing.
    ''' </summary>
    Public Function CSVToCollection(ByVal CSVString As String) As Collection
        Dim Reply As New Collection
        If CSVString.Trim = "" Then Return Reply
        Dim Items() As String
        Dim I As Integer
        Dim item As String
        Items = ParseArray(CSVString, ",", ParserMatch.Quotes)
        For I = 1 To UBound(Items)
            item = Items(I)
            RemoveQuotes(item)
            item = item.Trim
            If item = "" Then Continue For
            Reply.Add(item)
        Next
        Return Reply
    End Function
#End Region

End Module
