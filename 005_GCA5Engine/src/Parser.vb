' Splits text into fields at separators that lie outside quotes and outside open parentheses,
' brackets or braces, and can search for a substring under the same rule. The ParserMatch flags
' passed in choose which of those four kinds are tracked. There are three parse families, and each
' keeps its results in instance arrays: one splits on a set of single-character separators, one on
' a single multi-character separator, and one on a list of multi-character separators while
' recording which one matched. Each parse first calls its counting function, which scans with the
' same rules, to size the arrays, then fills fields from index 1 upward and leaves index 0
' unfilled. Parse first, then read through the accessors; each parse replaces only its own
' family's arrays.
Imports System.Math

#Region "macro handler"


''' <summary>
''' Serializable, so the most recent results held in the five array fields are carried with the
''' instance; one instance holds at most one result per parse family at a time.
''' </summary>
<Serializable()> _
Public Class Parser
#Region "parser"
    ''' <summary>
    ''' Fields of the last ParseWithMatching call, at indices 1 to N, where N is the separator count
    ''' plus one. It starts as a single unfilled slot, so NumFields is 0 before any parse.
    ''' </summary>
    Dim parserFields() As String = New String(0) {}
    ''' <summary>
    ''' Entry k is the separator character that ended field k, so this array has one slot fewer than
    ''' parserFields; the last field has no separator after it.
    ''' </summary>
    Dim parserSeparators() As String = New String(0) {}
    ''' <summary>
    ''' Fields of the last LongParseWithMatching call, indexed from 1 like parserFields; that parse
    ''' stores no separators.
    ''' </summary>
    Dim longParserFields() As String = New String(0) {}
    'subfield start
    Dim MultiLongParserFields() As String = New String(0) {}
    ''' <summary>
    ''' Parallel to MultiLongParserFields: entry k is the member of the separator list, in the
    ''' caller's casing, that ended field k.
    ''' </summary>
    Dim MultiLongParserSeparators() As String = New String(0) {}
    'subfield end

    Public Function Field(ByVal FieldNum As Integer) As String
        ' An index above the last field yields an empty string. Fields run from 1 to NumFields,
        ' and no parse writes slot 0.
        If FieldNum <= UBound(parserFields) Then
            Field = parserFields(FieldNum)
        Else
            Field = ""
        End If
    End Function

    ''' <summary>
    ''' The upper bound equals the field count because fields start at 1; "a,b" split on "," gives
    ''' 2. An empty source still gives 1, a single empty field.
    ''' </summary>
    Public Function NumFields() As Integer
        NumFields = UBound(parserFields)
    End Function

    ''' <summary>
    ''' Each character of sep is a separator by itself, compared without regard to case. A character
    ''' splits only when, after it has been scanned, no quote is open and no tracked count is above
    ''' zero. Example with sep "," and Parens set: "a,(b,c),d" gives fields "a", "(b,c)" and "d",
    ''' with "," stored at separator indices 1 and 2.
    ''' </summary>
    Public Sub ParseWithMatching(ByVal Source As String, ByVal sep As String, Optional ByVal MatchUp As ParserMatch = ParserMatch.None)
        'Matchup is a flags-style variable dictating what characters should be matched up with what.
        Dim ParenCount As Integer = 0
        Dim BracketCount As Integer = 0
        Dim BracesCount As Integer = 0
        Dim InQuotes As Boolean = False
        Dim InBrackets As Boolean = False
        Dim InParen As Boolean = False
        Dim InBraces As Boolean = False
        Dim CurField As Integer = 0
        Dim LastSepPos As Integer = 0
        ' SepCountWithMatching applies exactly the same rules, so this loop fills at most count
        ' fields plus the final one at count + 1. Changing the scanning in only one of the two
        ' methods would push CurField out of range.
        ReDim parserFields(SepCountWithMatching(Source, sep, MatchUp) + 1)
        ' One separator slot per split, at indices 1 to count.
        ReDim parserSeparators(UBound(parserFields) - 1)
        For i As Integer = 1 To Len(Source)
            ' OK starts true for every character and is cleared by any open quote or any count
            ' above zero.
            Dim OK As Boolean = True
            Dim curChar As String = Mid(Source, i, 1)
            ' Inside quotes only a closing quote matters, and separators and nesting characters
            ' are ignored until it arrives. Quotes can only have been opened while the Quotes flag
            ' is set.
            If InQuotes Then
                If curChar = ControlChars.Quote Then
                    InQuotes = Not InQuotes
                End If
            ElseIf InBraces Then
                ' Inside braces only quotes and nested braces change state, so parentheses and
                ' brackets within braces never touch their counts; "{(}" leaves ParenCount at 0.
                Select Case curChar
                    Case ControlChars.Quote
                        ' The And of the flags is tested as a Boolean, so tracking is on whenever
                        ' MatchUp shares the Quotes bit.
                        If (MatchUp And ParserMatch.Quotes) Then
                            InQuotes = Not InQuotes
                        End If
                        'these we can get away with checking (if you don't care about finding braces, brackets, and parens
                        ' themselves inside of each other):
                    Case "{"
                        If (MatchUp And ParserMatch.Braces) Then
                            BracesCount = BracesCount + 1
                        End If
                    Case "}"
                        If (MatchUp And ParserMatch.Braces) Then
                            BracesCount = BracesCount - 1
                        End If
                    Case Else
                End Select
            Else
                'this is the 'normal' case
                Select Case curChar
                    Case ControlChars.Quote
                        If (MatchUp And ParserMatch.Quotes) Then
                            InQuotes = Not InQuotes
                        End If
                    Case "("
                        If (MatchUp And ParserMatch.Parens) Then
                            ParenCount = ParenCount + 1
                        End If
                    ' Counts are not clamped. A closer with no opener drives a count below zero,
                    ' and because the checks below test only for above zero, a later opener brings
                    ' it back to zero instead of shielding what follows.
                    Case ")"
                        If (MatchUp And ParserMatch.Parens) Then
                            ParenCount = ParenCount - 1
                        End If
                    Case "["
                        If (MatchUp And ParserMatch.Brackets) Then
                            BracketCount = BracketCount + 1
                        End If
                    Case "]"
                        If (MatchUp And ParserMatch.Brackets) Then
                            BracketCount = BracketCount - 1
                        End If
                    Case "{"
                        If (MatchUp And ParserMatch.Braces) Then
                            BracesCount = BracesCount + 1
                        End If
                    Case "}"
                        If (MatchUp And ParserMatch.Braces) Then
                            BracesCount = BracesCount - 1
                        End If
                End Select
            End If
            ' The In flags are rebuilt from the counts after each character. That means the
            ' opening character itself already counts as inside and the closing one as outside, so
            ' a closing ")" can still be a separator.
            If BracesCount > 0 Then
                InBraces = True
            Else
                InBraces = False
            End If
            If BracketCount > 0 Then
                InBrackets = True
            Else
                InBrackets = False
            End If
            If ParenCount > 0 Then
                InParen = True
            Else
                InParen = False
            End If
            ' Any one open context is enough to block a split at this character.
            If InQuotes Then
                OK = False
            End If
            If InBraces Then
                OK = False
            End If
            If InBrackets Then
                OK = False
            End If
            If InParen Then
                OK = False
            End If
            If OK Then
                ' Searching for the lowered character inside the lowered sep makes sep a set of
                ' characters: ",;" splits at either one, and a letter separator matches both
                ' cases.
                If InStr(LCase(sep), LCase(curChar)) > 0 Then
                    CurField = CurField + 1
                    ' Both branches take the text between the previous separator (or the start of
                    ' the string) and this one; LastSepPos is 0 only before the first split.
                    If LastSepPos = 0 Then
                        parserFields(CurField) = Left(Source, (i - 1))
                        parserSeparators(CurField) = curChar
                        LastSepPos = i
                    Else
                        parserFields(CurField) = Mid(Source, LastSepPos + 1, i - LastSepPos - 1)
                        parserSeparators(CurField) = curChar
                        LastSepPos = i
                    End If
                End If
            End If
        Next
        ' The text after the last separator, or the whole source when nothing split, always
        ' becomes the final field at count + 1, even when empty, so "a," gives "a" and an empty
        ' field.
        CurField = CurField + 1
        parserFields(CurField) = Mid(Source, LastSepPos + 1) 'start at the beginning of this char to get everything after the sep
    End Sub

    Public Function Sep(ByVal SepNum As Integer) As String
        ' Returns the separator that ended field SepNum. Sep(NumFields) is empty, because the
        ' array stops one short of the field count.
        If SepNum <= UBound(parserSeparators) Then
            Sep = parserSeparators(SepNum)
        Else
            Sep = ""
        End If
    End Function

    ''' <summary>
    ''' Counts separators exactly where ParseWithMatching would split, using the same character-set
    ''' test and nesting rules, and stores nothing. Example: "f(a,b),c" with sep "," and Parens
    ''' gives 1.
    ''' </summary>
    Public Function SepCountWithMatching(ByVal Source As String, ByVal Sep As String, ByVal MatchUp As ParserMatch) As Integer
        Dim ParenCount As Integer = 0
        Dim BracketCount As Integer = 0
        Dim BracesCount As Integer = 0
        Dim InQuotes As Boolean = False
        Dim InBrackets As Boolean = False
        Dim InParen As Boolean = False
        Dim InBraces As Boolean = False
        Dim CurField As Integer = 0
        For i As Integer = 1 To Len(Source)
            Dim OK As Boolean = True
            Dim curChar As String = Mid(Source, i, 1)
            If InQuotes Then
                If curChar = ControlChars.Quote Then
                    InQuotes = Not InQuotes
                End If
            ElseIf InBraces Then
                Select Case curChar
                    Case ControlChars.Quote
                        If (MatchUp And ParserMatch.Quotes) Then
                            InQuotes = Not InQuotes
                        End If
                    Case "{"
                        If (MatchUp And ParserMatch.Braces) Then
                            BracesCount = BracesCount + 1
                        End If
                    Case "}"
                        If (MatchUp And ParserMatch.Braces) Then
                            BracesCount = BracesCount - 1
                        End If
                    Case Else
                End Select
            Else
                Select Case curChar
                    Case ControlChars.Quote
                        If (MatchUp And ParserMatch.Quotes) Then
                            InQuotes = Not InQuotes
                        End If
                    Case "("
                        If (MatchUp And ParserMatch.Parens) Then
                            ParenCount = ParenCount + 1
                        End If
                    Case ")"
                        If (MatchUp And ParserMatch.Parens) Then
                            ParenCount = ParenCount - 1
                        End If
                    Case "["
                        If (MatchUp And ParserMatch.Brackets) Then
                            BracketCount = BracketCount + 1
                        End If
                    Case "]"
                        If (MatchUp And ParserMatch.Brackets) Then
                            BracketCount = BracketCount - 1
                        End If
                    Case "{"
                        If (MatchUp And ParserMatch.Braces) Then
                            BracesCount = BracesCount + 1
                        End If
                    Case "}"
                        If (MatchUp And ParserMatch.Braces) Then
                            BracesCount = BracesCount - 1
                        End If
                End Select
            End If
            If BracesCount > 0 Then
                InBraces = True
            Else
                InBraces = False
            End If
            If BracketCount > 0 Then
                InBrackets = True
            Else
                InBrackets = False
            End If
            If ParenCount > 0 Then
                InParen = True
            Else
                InParen = False
            End If
            If InQuotes Then
                OK = False
            End If
            If InBraces Then
                OK = False
            End If
            If InBrackets Then
                OK = False
            End If
            If InParen Then
                OK = False
            End If
            If OK Then
                If InStr(LCase(Sep), LCase(curChar)) > 0 Then
                    CurField = CurField + 1
                End If
            End If
        Next
        Return CurField
    End Function

    ''' <summary>
    ''' Returns the 1-based position in LookIn of the first match at or after Start that lies
    ''' outside tracked nesting, or 0 when there is none. Nesting is tracked only from Start onward,
    ''' so an opener before Start does not hide later text.
    ''' </summary>
    Public Function InStrWithMatching(ByVal LookIn As String, ByVal LookFor As String, ByVal MatchUp As ParserMatch, Optional ByVal Start As Integer = 1) As Integer
        'Searches LookIn (a string) for LookFor. LookFor only counts if parens, brackets, braces, and quotes all match up (unbalanced
        'parens, brackets, quotes, and braces don't count.
        Dim ParenCount As Integer = 0
        Dim BracketCount As Integer = 0
        Dim BracesCount As Integer = 0
        Dim InQuotes As Boolean = False
        Dim InBrackets As Boolean = False
        Dim InParen As Boolean = False
        Dim InBraces As Boolean = False
        Dim SearchInMe As String
        Dim Target As String
        Dim i As Integer
        Dim OK As Boolean
        Dim CurChar As String
        ' Lowering both strings makes the search ignore case; the quote and nesting characters are
        ' unchanged by it.
        SearchInMe = LookIn.ToLower
        Target = LookFor.ToLower
        InStrWithMatching = 0
        ' One before Start, because the loop increments before reading the character.
        i = Start - 1
        ' The final pass runs with i one past the end, where Mid returns an empty string, before
        ' the Until test ends the loop and the default 0 is returned.
        Do
            OK = True
            i = i + 1
            CurChar = Mid(SearchInMe, i, 1)
            If InQuotes Then
                If CurChar = ControlChars.Quote Then
                    InQuotes = Not InQuotes
                End If
            ElseIf InBraces Then
                Select Case CurChar
                    Case ControlChars.Quote
                        If (MatchUp And ParserMatch.Quotes) Then
                            InQuotes = Not InQuotes
                        End If
                        'these we can get away with checking (if you don't care about finding braces, brackets, and parens
                        ' themselves inside of each other):
                    Case "{"
                        If (MatchUp And ParserMatch.Braces) Then
                            BracesCount = BracesCount + 1
                        End If
                    Case "}"
                        If (MatchUp And ParserMatch.Braces) Then
                            BracesCount = BracesCount - 1
                        End If
                    Case Else
                End Select
            Else
                Select Case CurChar
                    Case ControlChars.Quote
                        If (MatchUp And ParserMatch.Quotes) Then
                            InQuotes = Not InQuotes
                        End If
                    Case "("
                        If (MatchUp And ParserMatch.Parens) Then
                            ParenCount = ParenCount + 1
                        End If
                    Case ")"
                        If (MatchUp And ParserMatch.Parens) Then
                            ParenCount = ParenCount - 1
                        End If
                    Case "["
                        If (MatchUp And ParserMatch.Brackets) Then
                            BracketCount = BracketCount + 1
                        End If
                    Case "]"
                        If (MatchUp And ParserMatch.Brackets) Then
                            BracketCount = BracketCount - 1
                        End If
                    Case "{"
                        If (MatchUp And ParserMatch.Braces) Then
                            BracesCount = BracesCount + 1
                        End If
                    Case "}"
                        If (MatchUp And ParserMatch.Braces) Then
                            BracesCount = BracesCount - 1
                        End If
                End Select
            End If
            If BracesCount > 0 Then
                InBraces = True
            Else
                InBraces = False
            End If
            If BracketCount > 0 Then
                InBrackets = True
            Else
                InBrackets = False
            End If
            If ParenCount > 0 Then
                InParen = True
            Else
                InParen = False
            End If
            If InQuotes Then
                OK = False
            End If
            If InBraces Then
                OK = False
            End If
            If InBrackets Then
                OK = False
            End If
            If InParen Then
                OK = False
            End If
            If OK Then
                ' A match is tested only after the character at i has been scanned. A LookFor that
                ' begins with a tracked opener such as "(" is therefore tested while already
                ' inside, whereas one beginning with a closer can match. Near the end Mid returns
                ' fewer characters than Target, so nothing partial matches.
                If Mid(SearchInMe, i, Len(Target)) = Target Then
                    'found it
                    Return (i)
                End If
            End If
        Loop Until i > Len(SearchInMe)
    End Function


    'the difference between long fields and short fields is that long fields can look for multi-character separators
    '(i.e. double semicolons).
    Public Sub LongParseWithMatching(ByVal Source As String, ByVal Sep As String, ByVal MatchUp As ParserMatch)
        ' Splits on one whole separator string, compared without case, under the same nesting
        ' rules. After each split the remaining text becomes Source and i resets to 0, so
        ' positions always refer to the shortened string. Example: "a;;b;;c" on ";;" gives
        ' LongField 1 to 3 as "a", "b", "c".
        Dim ParenCount As Integer = 0
        Dim BracketCount As Integer = 0
        Dim BracesCount As Integer = 0
        Dim InQuotes As Boolean = False
        Dim InBrackets As Boolean = False
        Dim InParen As Boolean = False
        Dim InBraces As Boolean = False
        Dim CurField As Integer = 0
        ' LongSepCountWithMatching passes over each matched separator just as this loop cuts it
        ' off, so the fields fit in slots 1 to count + 1.
        ReDim longParserFields(LongSepCountWithMatching(Source, Sep, MatchUp) + 1)

        Dim i As Integer
        i = 0
        Dim curField2 As String
        Dim OK As Boolean
        Do
            OK = True
            i = i + 1
            Dim CurChar As String
            CurChar = Mid(Source, i, 1)
            If InQuotes Then
                If CurChar = ControlChars.Quote Then
                    InQuotes = Not InQuotes
                End If
            ElseIf InBraces Then
                Select Case CurChar
                    Case ControlChars.Quote
                        If (MatchUp And ParserMatch.Quotes) Then
                            InQuotes = Not InQuotes
                        End If
                        'these we can get away with checking (if you don't care about finding braces, brackets, and parens
                        ' themselves inside of each other):
                    Case "{"
                        If (MatchUp And ParserMatch.Braces) Then
                            BracesCount = BracesCount + 1
                        End If
                    Case "}"
                        If (MatchUp And ParserMatch.Braces) Then
                            BracesCount = BracesCount - 1
                        End If
                    Case Else
                End Select
            Else
                Select Case CurChar
                    Case ControlChars.Quote
                        If (MatchUp And ParserMatch.Quotes) Then
                            InQuotes = Not InQuotes
                        End If
                    Case "("
                        If (MatchUp And ParserMatch.Parens) Then
                            ParenCount = ParenCount + 1
                        End If
                    Case ")"
                        If (MatchUp And ParserMatch.Parens) Then
                            ParenCount = ParenCount - 1
                        End If
                    Case "["
                        If (MatchUp And ParserMatch.Brackets) Then
                            BracketCount = BracketCount + 1
                        End If
                    Case "]"
                        If (MatchUp And ParserMatch.Brackets) Then
                            BracketCount = BracketCount - 1
                        End If
                    Case "{"
                        If (MatchUp And ParserMatch.Braces) Then
                            BracesCount = BracesCount + 1
                        End If
                    Case "}"
                        If (MatchUp And ParserMatch.Braces) Then
                            BracesCount = BracesCount - 1
                        End If
                End Select
            End If
            If BracesCount > 0 Then
                InBraces = True
            Else
                InBraces = False
            End If
            If BracketCount > 0 Then
                InBrackets = True
            Else
                InBrackets = False
            End If
            If ParenCount > 0 Then
                InParen = True
            Else
                InParen = False
            End If
            If InQuotes Then
                OK = False
            End If
            If InBraces Then
                OK = False
            End If
            If InBrackets Then
                OK = False
            End If
            If InParen Then
                OK = False
            End If
            If OK Then
                ' Near the end Mid returns fewer than Len(Sep) characters, so a separator cut
                ' short by the end of the string never matches.
                If LCase(Mid(Source, i, Len(Sep))) = LCase(Sep) Then
                    CurField = CurField + 1
                    Dim curField1 As String
                    curField1 = Left(Source, i - 1)
                    curField2 = Mid(Source, i + Len(Sep))
                    longParserFields(CurField) = curField1
                    ' The counts carry over to the remainder. OK was true here, so no quote is
                    ' open and no count is above zero, and the remainder is scanned from the top
                    ' level.
                    Source = curField2
                    i = 0
                End If
            End If
        Loop Until i > Len(Source)
        ' Whatever remains after the last cut, possibly empty, is the final field.
        CurField = CurField + 1
        longParserFields(CurField) = Source
    End Sub

    ''' <summary>
    ''' Counts whole-separator matches without regard to case under the same nesting rules, as
    ''' sizing for LongParseWithMatching.
    ''' </summary>
    Public Function LongSepCountWithMatching(ByVal Source As String, ByVal Sep As String, ByVal MatchUp As ParserMatch) As Integer
        Dim ParenCount As Integer = 0
        Dim BracketCount As Integer = 0
        Dim BracesCount As Integer = 0
        Dim InQuotes As Boolean = False
        Dim InBrackets As Boolean = False
        Dim InParen As Boolean = False
        Dim InBraces As Boolean = False
        Dim CurField As Integer = 0
        ' A separator cannot start later than this bound; for a 7-character source and a
        ' 2-character separator the loop ends at position 6.
        For i As Integer = 1 To Len(Source) - Len(Sep) + 1
            Dim OK As Boolean = True
            Dim CurChar As String = Mid(Source, i, 1)
            If InQuotes Then
                If CurChar = ControlChars.Quote Then
                    InQuotes = Not InQuotes
                End If
            ElseIf InBraces Then
                Select Case CurChar
                    Case ControlChars.Quote
                        If (MatchUp And ParserMatch.Quotes) Then
                            InQuotes = Not InQuotes
                        End If
                    Case "{"
                        If (MatchUp And ParserMatch.Braces) Then
                            BracesCount = BracesCount + 1
                        End If
                    Case "}"
                        If (MatchUp And ParserMatch.Braces) Then
                            BracesCount = BracesCount - 1
                        End If
                    Case Else
                End Select
            Else
                Select Case CurChar
                    Case ControlChars.Quote
                        If (MatchUp And ParserMatch.Quotes) Then
                            InQuotes = Not InQuotes
                        End If
                    Case "("
                        If (MatchUp And ParserMatch.Parens) Then
                            ParenCount = ParenCount + 1
                        End If
                    Case ")"
                        If (MatchUp And ParserMatch.Parens) Then
                            ParenCount = ParenCount - 1
                        End If
                    Case "["
                        If (MatchUp And ParserMatch.Brackets) Then
                            BracketCount = BracketCount + 1
                        End If
                    Case "]"
                        If (MatchUp And ParserMatch.Brackets) Then
                            BracketCount = BracketCount - 1
                        End If
                    Case "{"
                        If (MatchUp And ParserMatch.Braces) Then
                            BracesCount = BracesCount + 1
                        End If
                    Case "}"
                        If (MatchUp And ParserMatch.Braces) Then
                            BracesCount = BracesCount - 1
                        End If
                End Select
            End If
            If BracesCount > 0 Then
                InBraces = True
            Else
                InBraces = False
            End If
            If BracketCount > 0 Then
                InBrackets = True
            Else
                InBrackets = False
            End If
            If ParenCount > 0 Then
                InParen = True
            Else
                InParen = False
            End If
            If InQuotes Then
                OK = False
            End If
            If InBraces Then
                OK = False
            End If
            If InBrackets Then
                OK = False
            End If
            If InParen Then
                OK = False
            End If
            If OK Then
                If LCase(Mid(Source, i, Len(Sep))) = LCase(Sep) Then
                    ' After a match the For counter is moved past the rest of the separator, so
                    ' those characters are neither scanned for nesting nor tested as a new start.
                    ' Max keeps that jump from being negative. "a;;;b" on ";;" counts 1, which
                    ' agrees with the parse.
                    CurField = CurField + 1
                    ' Continue after the whole separator, as LongParseWithMatching does.
                    i = i + Max(Len(Sep) - 1, 0)
                End If
            End If
        Next
        Return CurField
    End Function

    ''' <summary>
    ''' Negative indices and indices past the last field return an empty string. Index 0 passes this
    ''' test and returns the slot that no parse fills, unlike MultiLongField.
    ''' </summary>
    Public Function LongField(ByVal FieldNum As Integer) As String
        If (FieldNum > UBound(longParserFields)) OrElse FieldNum < 0 Then
            Return ""
        Else
            Return longParserFields(FieldNum)
        End If
    End Function

    ''' <summary>
    ''' Equals the field count, since fields start at index 1; "a;;b" on ";;" gives 2.
    ''' </summary>
    Public Function LongNumFields() As Integer
        Return (UBound(longParserFields))
    End Function
#End Region
    'subfield start
    Public Function MultiLongSepsAndFollowingFields() As Dictionary(Of String, Collection)
        ' Groups the fields of the last MultiLongParseWithMatching call by the lowercased
        ' separator before each one. Pass i pairs MultiLongSep(i) with field i + 1, so the text
        ' before the first separator is filed under the empty string that MultiLongSep(0) returns.
        ' Fields are trimmed and skipped when empty, and a repeated separator appends to one
        ' Collection in source order. Example with "st:" and "dx:" on "a st:1 dx:2 St:3": "" holds
        ' "a", "st:" holds "1" and "3", and "dx:" holds "2".
        Dim dict As New Dictionary(Of String, Collection)
        Dim currentField As String
        ' The last pass asks for field UBound + 1, which MultiLongField returns as empty, so it
        ' adds nothing.
        For i As Integer = 0 To UBound(MultiLongParserFields)
            Dim LCaseSep As String = MultiLongSep(i).ToLower
            currentField = MultiLongField(i + 1).Trim
            If currentField <> "" Then
                If dict.ContainsKey(LCaseSep) Then
                    Dim SepCol As Collection = dict(LCaseSep)
                    SepCol.Add(currentField)
                Else
                    Dim SepCol As New Collection
                    SepCol.Add(currentField)
                    dict.Add(LCaseSep, SepCol)
                End If
            End If
        Next
        Return dict
    End Function
    Public Function MultiLongField(ByVal FieldNum As Integer) As String
        ' Index 0 and below return an empty string here, so field 1 is the first readable field.
        If (FieldNum > UBound(MultiLongParserFields)) OrElse FieldNum <= 0 Then
            Return ""
        Else
            Return MultiLongParserFields(FieldNum)
        End If
    End Function

    ''' <summary>
    ''' Equals the field count, since fields start at 1.
    ''' </summary>
    Public Function MultiLongNumFields() As Integer
        Return (UBound(MultiLongParserFields))
    End Function

    ''' <summary>
    ''' Separator k is the one that ended field k. Zero, negative indices and indices from
    ''' MultiLongNumFields upward return an empty string.
    ''' </summary>
    Public Function MultiLongSep(ByVal SepNum As Integer) As String
        If (SepNum > UBound(MultiLongParserSeparators)) OrElse SepNum <= 0 Then
            Return ""
        Else
            Return MultiLongParserSeparators(SepNum)
        End If
    End Function

    ''' <summary>
    ''' Splits wherever any of several separator strings appears, compared without case under the
    ''' same nesting rules, and records which one matched. At each position the list is tried in
    ''' order and the first hit wins, so a separator that is a prefix of another must come after it;
    ''' with {"st", "str"}, the text "str" splits on "st".
    ''' </summary>
    Public Sub MultiLongParseWithMatching(ByVal Source As String, ByVal Sep() As String, ByVal MatchUp As ParserMatch)
        Dim ParenCount As Integer
        Dim BracketCount As Integer
        Dim BracesCount As Integer
        Dim InQuotes As Boolean
        Dim InBrackets As Boolean
        Dim InParen As Boolean
        Dim InBraces As Boolean
        Dim CurField As Integer
        Dim i As Integer
        Dim curField1 As String
        Dim curField2 As String
        Dim OK As Boolean
        ' Lengths and lowered forms are computed once, so the per-character test only compares
        ' slices.
        Dim longSeps(Sep.GetUpperBound(0)) As String
        Dim seplengths(Sep.GetUpperBound(0)) As Integer
        For i = 0 To Sep.GetUpperBound(0)
            seplengths(i) = Sep(i).Length
            longSeps(i) = Sep(i).ToLower
        Next
        Dim SourceLCase As String = Source.ToLower
        ParenCount = 0
        BracketCount = 0
        BracesCount = 0
        InQuotes = False
        InBrackets = False
        InParen = False
        InBraces = False
        CurField = 0
        ' MultiLongSepCountWithMatching must try the same list in the same order and pass over
        ' each matched separator, or the fill below could run past this array.
        ReDim MultiLongParserFields(MultiLongSepCountWithMatching(Source, Sep, MatchUp) + 1)
        ' One separator slot per split, at indices 1 to count.
        ReDim MultiLongParserSeparators(UBound(MultiLongParserFields) - 1)
        i = 0
        Dim CurChar As String
        Do
            OK = True
            i = i + 1
            CurChar = Mid(Source, i, 1)
            If InQuotes Then
                If CurChar = ControlChars.Quote Then
                    InQuotes = Not InQuotes
                End If
            ElseIf InBraces Then
                Select Case CurChar
                    Case ControlChars.Quote
                        If (MatchUp And ParserMatch.Quotes) Then
                            InQuotes = Not InQuotes
                        End If
                        'these we can get away with checking (if you don't care about finding braces, brackets, and parens
                        ' themselves inside of each other):
                    Case "{"
                        If (MatchUp And ParserMatch.Braces) Then
                            BracesCount = BracesCount + 1
                        End If
                    Case "}"
                        If (MatchUp And ParserMatch.Braces) Then
                            BracesCount = BracesCount - 1
                        End If
                    Case Else
                End Select
            Else
                Select Case CurChar
                    Case ControlChars.Quote
                        If (MatchUp And ParserMatch.Quotes) Then
                            InQuotes = Not InQuotes
                        End If
                    Case "("
                        If (MatchUp And ParserMatch.Parens) Then
                            ParenCount = ParenCount + 1
                        End If
                    Case ")"
                        If (MatchUp And ParserMatch.Parens) Then
                            ParenCount = ParenCount - 1
                        End If
                    Case "["
                        If (MatchUp And ParserMatch.Brackets) Then
                            BracketCount = BracketCount + 1
                        End If
                    Case "]"
                        If (MatchUp And ParserMatch.Brackets) Then
                            BracketCount = BracketCount - 1
                        End If
                    Case "{"
                        If (MatchUp And ParserMatch.Braces) Then
                            BracesCount = BracesCount + 1
                        End If
                    Case "}"
                        If (MatchUp And ParserMatch.Braces) Then
                            BracesCount = BracesCount - 1
                        End If
                End Select
            End If
            If BracesCount > 0 Then
                InBraces = True
            Else
                InBraces = False
            End If
            If BracketCount > 0 Then
                InBrackets = True
            Else
                InBrackets = False
            End If
            If ParenCount > 0 Then
                InParen = True
            Else
                InParen = False
            End If
            If InQuotes Then
                OK = False
            End If
            If InBraces Then
                OK = False
            End If
            If InBrackets Then
                OK = False
            End If
            If InParen Then
                OK = False
            End If
            If OK Then
                ' Only tried where nothing is open, so the separators can be searched for only at
                ' the top level.
                For j As Integer = 0 To Sep.GetUpperBound(0)
                    ' The length check keeps a separator from matching in the last few characters,
                    ' where fewer than its length remain.
                    If (i + seplengths(j) - 1 <= Source.Length) AndAlso Mid(SourceLCase, i, seplengths(j)) = longSeps(j) Then
                        CurField = CurField + 1
                        curField1 = Left(Source, i - 1)
                        curField2 = Mid(Source, i + Sep(j).Length)
                        MultiLongParserFields(CurField) = curField1
                        ' The list entry is stored as the caller passed it, not as the source
                        ' spelled it, so MultiLongSep reports "st:" even when the text read "ST:".
                        MultiLongParserSeparators(CurField) = Sep(j)
                        Source = curField2
                        ' The lowered copy has to be rebuilt after each cut, because the next
                        ' comparisons use positions in the shortened Source.
                        SourceLCase = Source.ToLower
                        ' Restarts at the first character of the remainder, and Exit For keeps any
                        ' later list entry from matching at the old position.
                        i = 0
                        Exit For
                    End If
                Next
            End If
        Loop Until i > Len(Source)
        ' The text after the last cut, possibly empty, is the final field.
        CurField = CurField + 1
        MultiLongParserFields(CurField) = Source
    End Sub
    ''' <summary>
    ''' Counts the splits MultiLongParseWithMatching will make, trying the separator list in the
    ''' same order under the same nesting rules. On a hit i jumps by the separator's full length,
    ''' matching the parse, which cuts the separator off, so its characters are never scanned for
    ''' nesting; otherwise i moves on by one.
    ''' </summary>
    Public Function MultiLongSepCountWithMatching(ByVal Source As String, ByVal Sep() As String, ByVal MatchUp As ParserMatch) As Integer
        Dim OK As Boolean
        Dim j As Integer
        Dim found As Boolean
        Dim longSeps(Sep.GetUpperBound(0)) As String
        Dim seplengths(Sep.GetUpperBound(0)) As Integer
        For j = 0 To Sep.GetUpperBound(0)
            seplengths(j) = Sep(j).Length
            longSeps(j) = Sep(j).ToLower
        Next

        Dim SourceLCase As String = Source.ToLower
        Dim ParenCount As Integer = 0
        Dim BracketCount As Integer = 0
        Dim BracesCount As Integer = 0
        Dim InQuotes As Boolean = False
        Dim InBrackets As Boolean = False
        Dim InParen As Boolean = False
        Dim InBraces As Boolean = False
        Dim CurField As Integer = 0
        ' The loop manages i directly instead of using For, because a hit advances it by a
        ' variable length.
        Dim i As Integer = 1
        Dim curChar As String
        While i <= Source.Length
            OK = True
            curChar = Mid(Source, i, 1)
            If InQuotes Then
                If curChar = ControlChars.Quote Then
                    InQuotes = Not InQuotes
                End If
            ElseIf InBraces Then
                Select Case curChar
                    Case ControlChars.Quote
                        If (MatchUp And ParserMatch.Quotes) Then
                            InQuotes = Not InQuotes
                        End If
                    Case "{"
                        If (MatchUp And ParserMatch.Braces) Then
                            BracesCount = BracesCount + 1
                        End If
                    Case "}"
                        If (MatchUp And ParserMatch.Braces) Then
                            BracesCount = BracesCount - 1
                        End If
                    Case Else
                End Select
            Else
                Select Case curChar
                    Case ControlChars.Quote
                        If (MatchUp And ParserMatch.Quotes) Then
                            InQuotes = Not InQuotes
                        End If
                    Case "("
                        If (MatchUp And ParserMatch.Parens) Then
                            ParenCount = ParenCount + 1
                        End If
                    Case ")"
                        If (MatchUp And ParserMatch.Parens) Then
                            ParenCount = ParenCount - 1
                        End If
                    Case "["
                        If (MatchUp And ParserMatch.Brackets) Then
                            BracketCount = BracketCount + 1
                        End If
                    Case "]"
                        If (MatchUp And ParserMatch.Brackets) Then
                            BracketCount = BracketCount - 1
                        End If
                    Case "{"
                        If (MatchUp And ParserMatch.Braces) Then
                            BracesCount = BracesCount + 1
                        End If
                    Case "}"
                        If (MatchUp And ParserMatch.Braces) Then
                            BracesCount = BracesCount - 1
                        End If
                End Select
            End If
            If BracesCount > 0 Then
                InBraces = True
            Else
                InBraces = False
            End If
            If BracketCount > 0 Then
                InBrackets = True
            Else
                InBrackets = False
            End If
            If ParenCount > 0 Then
                InParen = True
            Else
                InParen = False
            End If
            If InQuotes Then
                OK = False
            End If
            If InBraces Then
                OK = False
            End If
            If InBrackets Then
                OK = False
            End If
            If InParen Then
                OK = False
            End If
            ' Reset on every pass, so a position with no hit advances by exactly one character.
            found = False
            If OK Then
                For j = 0 To Sep.GetUpperBound(0)
                    If (i + seplengths(j) - 1 <= Source.Length) AndAlso Mid(SourceLCase, i, seplengths(j)) = longSeps(j) Then
                        found = True
                        CurField = CurField + 1
                        ' With "a;;b" and the list {";;"}, the hit at 2 moves i to 4, where the
                        ' next pass reads "b".
                        i = i + seplengths(j)
                        Exit For
                    End If
                Next
            End If
            If Not found Then
                i = i + 1
            End If
        End While
        ' This count sizes the parse arrays, so it must match the number of cuts the parse makes.
        Return CurField
    End Function
    'subfield end

End Class

#End Region
