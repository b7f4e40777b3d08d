Option Explicit On
Imports System.Text.RegularExpressions
Imports System.Math
Imports System.Xml.XPath

Partial Public Module modSolver
#Region "Global Variables"
    ' LastRoll, NamedRollResults and NamedRandomResults are declared in modSolver.vb. Both
    ' dictionaries are keyed by the trimmed, lowercased name; a later call with the same name
    ' replaces the earlier value.
#End Region

#Region "Special Handling For Especially Constructed Solver Replacements"
    ''' <summary>
    ''' Sums NumberRolls dice of NumberSides each. The parameters are evaluated with Solver before
    ''' rolling, so they may be expressions.
    ''' </summary>
    Public Function SolverReturnRoll(ByVal ItemList As String, ByVal CalcItem As Object) As Double
        ' Typical call @roll(xcounter(exp, count))
        '      where count is 1 for missle and 3 for picture
        ' "Roll , number, # sides"

        '@roll(number) or @roll(number, number_of_sides)
        ' returns a number between 1 and number_of_sides inclusive, default sides is six.

        '@namedroll(name,number) or @namedroll(name, number, number_of_sides)
        ' returns a number between 1 and number_of_sides inclusive, default sides is six.
        ' remember by name

        '@lastnamedroll(name) or @LastRoll
        'returns the last result of any of the 4 dice rolling options.

        '@roll is resolved here in the SOLVER so that calling 
        '    @roll in Excel will not result in a new random number.

        Dim Params() As String
        Dim NParams As Integer
        Dim NumberRolls As Integer
        Dim NumberSides As Integer

        Dim NextRoll As Integer
        Dim rnd As Random = SolverRandom

        Dim ListSeparator As String = ","
        Dim iNum As Integer

        SolverReturnRoll = 0
        Params = ParseArray(ItemList, ListSeparator, ParserMatch.BracesParensQuotes)
        ' The first field is read as Params(1), so UBound equals the number of parameters given.
        NParams = UBound(Params)

        ' Only one or two parameters are accepted: the dice count and an optional number of sides.
        If NParams > 2 Then 'incorrectly formed call so post error warnings
            Notify("Wrongly formed @roll() function: " _
                   & ItemList, Priority.Red)
            Notify("Template for rolling Xd6: @roll(<number>)", Priority.None)
            Notify("Template for rolling XdY: " & _
                   "@roll(<number>, <sides>)", Priority.None)
            modSolver.LastRoll = 0
            Return 0   'did not get anything, return 0
        End If

        'get rid of quotes and braces on the params used in the calculations
        RemoveQuotes(Params(1))
        RemoveBraces(Params(1))

        ' CInt rounds to the nearest even integer on a tie, so a count of 2.5 rolls 2 dice and 3.5
        ' rolls 4.
        NumberRolls = CInt(Solver(Params(1), CalcItem))
        'In the following two "If" statements, limit the range
        '  of values to rest within the RPG-sensible bounds:
        ' at least 1 die being rolled and 1000 maximum.
        If NumberRolls < 1 Then
            Notify("Sanity check in @roll() function: " & ItemList, _
                    Priority.Red)
            Notify("Minimum of 1 die required.", Priority.None)
            NumberRolls = 1
        End If
        If NumberRolls > 1000 Then
            Notify("Sanity check in @roll() function: " & ItemList, _
                    Priority.Red)
            Notify("Maximum of 1000 dice allowed.", Priority.None)
            NumberRolls = 1000
        End If

        If NParams = 2 Then 'means we have been passed a parameter
            ' associated with the number of sides on the dice we roll
            RemoveQuotes(Params(2))
            RemoveBraces(Params(2))
            NumberSides = CInt(Solver(Params(2), CalcItem))
        Else 'defaults to 6-sided dice
            NumberSides = 6
        End If

        'bounds check for sides: At least 1 and no more than 10,000
        If NumberSides < 1 Then NumberSides = 1
        If NumberSides > 10000 Then
            Notify("Sanity check in @roll() function: " & ItemList, _
                    Priority.Red)
            Notify("Maximum of 10,000 sides allowed per die.", Priority.None)
            NumberSides = 10000
        End If

        Try
            SolverReturnRoll = 0
            For iNum = 1 To NumberRolls
                ' Random.Next excludes its upper bound, so the +1 makes each die 1 to NumberSides
                ' inclusive. For example, 3 dice of 6 sides total 3 to 18.
                NextRoll = rnd.Next(1, NumberSides + 1)
                SolverReturnRoll += NextRoll
            Next
        Catch ex As Exception
            Notify("@Roll() resulted in an exception: " & ItemList, Priority.Red)
            SolverReturnRoll = 0
        End Try

        ' The largest possible total is 1000 x 10000 = 10,000,000, which fits in an Integer.
        ' LastRoll is also set when an exception forced the total to 0.
        modSolver.LastRoll = CInt(SolverReturnRoll)

        Return SolverReturnRoll
    End Function
    Public Function SolverReturnNamedRandom(ByVal ItemList As String, ByVal CalcItem As Object) As Double
        '@namedrandom(<name>, <max>) or @namedrandom(<name>, <min>, <max>)

        Dim Params() As String
        Dim lb As Integer
        Dim ub As Integer

        Dim NextRandom As Integer
        Dim rnd As Random = SolverRandom

        Dim ListSeparator As String = ","
        Dim sName As String = ""

        SolverReturnNamedRandom = 0
        Params = ParseArray(ItemList, ListSeparator, ParserMatch.BracesParensQuotes)
        Dim NParams As Integer = UBound(Params)

        ' Two or three parameters are required: the name, then either a maximum or a minimum and a
        ' maximum.
        If NParams > 3 OrElse NParams <= 1 Then   'incorrectly formed call so post error warnings
            Notify("Wrongly formed @NamedRandom() function: " & ItemList, Priority.Red)
            Notify("Template for integer 1 to max: @NamedRandom(<name>, <max>)", Priority.None)
            Notify("Template for integer min to max : @NamedRandom(<name>, <min>, <max>)", Priority.None)
            Return 0   'did not get anything, return 0
        End If

        'get rid of quotes and braces on the params used in the calculations
        RemoveQuotes(Params(1))
        RemoveBraces(Params(1))
        sName = Params(1).Trim.ToLower

        RemoveQuotes(Params(2))
        RemoveBraces(Params(2))
        ' lb holds the maximum in the two-parameter form and the minimum in the three-parameter
        ' form.
        lb = CInt(Solver(Params(2), CalcItem))

        If NParams = 3 Then 'means we have a lower bound parameter
            RemoveQuotes(Params(3))
            RemoveBraces(Params(3))
            ub = CInt(Solver(Params(3), CalcItem))

            If ub < 1 Then ub = 1 'This could happen if the lower bound is greater than the upper bound, and is a last resort check.

            ' Random.Next excludes its upper bound, hence the +1 so that max is included. It
            ' throws when the minimum exceeds max + 1. That case is caught here and yields 0.
            Try
                NextRandom = rnd.Next(lb, ub + 1)
            Catch ex As Exception
                NextRandom = 0
            End Try

        Else 'gets a 1 to ub
            Try
                NextRandom = rnd.Next(1, lb + 1)
            Catch ex As Exception
                NextRandom = 0
            End Try

        End If

        'Add roll to dictionary
        If NamedRandomResults.ContainsKey(sName) = True Then
            NamedRandomResults.Remove(sName)
        End If

        NamedRandomResults.Add(sName, NextRandom)

        SolverReturnNamedRandom = NextRandom
    End Function
    Public Function SolverReturnNamedRoll(ByVal ItemList As String, ByVal CalcItem As Object) As Double
        ' Typical call @namedroll(xcounter(exp, count); <number of dice to roll>
        '      where count is 1 for missle and 3 for picture
        ' This also returns the roll, just like @roll. The difference is that
        ' this stores the result in a dictionary for later recall.

        Dim Params() As String
        Dim NParams As Integer
        Dim NumberRolls As Integer
        Dim NumberSides As Integer

        Dim NextRoll As Integer
        Dim rnd As Random = SolverRandom

        Dim ListSeparator As String = ","
        Dim iNum As Integer
        Dim sName As String = ""

        SolverReturnNamedRoll = 0
        Params = ParseArray(ItemList, ListSeparator, ParserMatch.BracesParensQuotes)
        NParams = UBound(Params)

        ' Two or three parameters are required: the name, the dice count, and optionally the
        ' number of sides.
        If NParams > 3 OrElse NParams <= 1 Then   'incorrectly formed call so post error warnings
            Notify("Wrongly formed @namedroll() function: " & ItemList, Priority.Red)
            Notify("Template for rolling Xd6: @namedroll(<name>, <number>)", Priority.None)
            Notify("Template for rolling XdY: @namedroll(<name>, <number>, <sides>)", Priority.None)
            Return 0
        End If

        'get rid of quotes and braces on the params used in the calculations
        RemoveQuotes(Params(1))
        RemoveBraces(Params(1))
        sName = Params(1).Trim.ToLower

        RemoveQuotes(Params(2))
        RemoveBraces(Params(2))
        NumberRolls = CInt(Solver(Params(2), CalcItem))
        'In the following two "If" statements, limit the range
        '  of values to rest within the RPG-sensible bounds:
        ' at least 1 die being rolled and 1000 maximum.
        If NumberRolls < 1 Then
            Notify("Sanity check in @NamedRoll() function: " & ItemList, _
                    Priority.Red)
            Notify("Minimum of 1 die required.", Priority.None)
            NumberRolls = 1
        End If
        If NumberRolls > 1000 Then
            Notify("Sanity check in @NamedRoll() function: " & ItemList, _
                    Priority.Red)
            Notify("Maximum of 1000 dice allowed.", Priority.None)
            NumberRolls = 1000
        End If

        If NParams = 3 Then 'means we have been passed a parameter
            ' associated with the number of sides on the dice we roll
            RemoveQuotes(Params(3))
            RemoveBraces(Params(3))
            NumberSides = CInt(Solver(Params(3), CalcItem))
        Else    'defaults to six sides per die
            NumberSides = 6
        End If

        'bounds check for sides: At least 1 and no more than 10,000
        If NumberSides < 1 Then NumberSides = 1
        If NumberSides > 10000 Then
            Notify("Sanity check in @NamedRoll() function: " & ItemList, _
                    Priority.Red)
            Notify("Maximum of 10,000 sides allowed per die.", Priority.None)
            NumberSides = 10000
        End If

        Try
            SolverReturnNamedRoll = 0
            For iNum = 1 To NumberRolls
                ' The upper bound is exclusive, so the +1 gives each die 1 to NumberSides
                ' inclusive.
                NextRoll = rnd.Next(1, NumberSides + 1)
                SolverReturnNamedRoll += NextRoll
            Next
        Catch ex As Exception
            Notify("@NamedRoll() resulted in an exception: " & ItemList, Priority.Red)
            SolverReturnNamedRoll = 0
        End Try


        'Add roll to dictionary
        If NamedRollResults.ContainsKey(sName) = True Then
            NamedRollResults.Remove(sName)
        End If
        ' Any earlier total under this name is removed above, so a repeated name overwrites it
        ' rather than throwing.
        NamedRollResults.Add(sName, CInt(SolverReturnNamedRoll))

        Return SolverReturnNamedRoll
    End Function
    Public Function SolverReturnLastRoll(ByVal ItemList As String, ByVal CalcItem As Object) As Double
        Return modSolver.LastRoll
    End Function
    Public Function SolverReturnLastRandom(ByVal ItemList As String, ByVal CalcItem As Object) As Double
        Return modSolver.LastRandom
    End Function
    Public Function SolverReturnLastNamedRandom(ByVal ItemList As String, ByVal CalcItem As Object) As Double
        RemoveQuotes(ItemList)
        RemoveBraces(ItemList)
        ' The name is normalised the same way it was stored, so lookups ignore case and
        ' surrounding spaces.
        ItemList = ItemList.Trim.ToLower

        'Get the result from the dictionary.
        If NamedRandomResults.ContainsKey(ItemList) = True Then
            Return NamedRandomResults(ItemList)
        End If

        'Nothing found.
        Notify("Name given for @LastNamedRandom() not found: " & ItemList, Priority.Red)
        ' An unknown name yields 0 after posting a warning.
        Return 0
    End Function
    Public Function SolverReturnLastNamedRoll(ByVal ItemList As String, ByVal CalcItem As Object) As Double
        RemoveQuotes(ItemList)
        RemoveBraces(ItemList)
        ' The name is normalised the same way it was stored, so lookups ignore case and
        ' surrounding spaces.
        ItemList = ItemList.Trim.ToLower

        'Get the result from the dictionary.
        If NamedRollResults.ContainsKey(ItemList) = True Then
            Return NamedRollResults(ItemList)
        End If

        'Nothing found.
        Notify("Name given for @LastNamedRoll() not found: " & ItemList, Priority.Red)
        Return 0
    End Function

#End Region

#Region "Math and Text Functions"
    ''' <summary>
    ''' A malformed call returns 1 rather than 0.
    ''' </summary>
    Public Function SolverReturnROUND(ByVal ItemList As String, ByVal CalcItem As Object) As Double
        '@round(<value>) or @round(<value>, <decimal places>)

        Dim i As Integer
        Dim Params() As String
        Dim NParams As Integer
        Dim MyParser As New Parser()
        Dim Value As Double
        Dim Places As Double
        Dim ListSeparator As String = ","

        MyParser.ParseWithMatching(ItemList, ListSeparator, ParserMatch.BracesParensQuotes)
        NParams = MyParser.NumFields()

        If NParams > 2 Then 'incorrectly formed call so post error warnings
            Notify("Wrongly formed @round() function: " & ItemList, Priority.Red)
            Notify("Template: @round(<value> [, <decimal places>])", Priority.None)
            Return 1
        End If

        ReDim Params(NParams)
        For i = 1 To NParams
            Params(i) = Trim(MyParser.Field(i))
        Next

        'get rid of quotes and braces on the params used in the calculations
        RemoveQuotes(Params(1))
        RemoveBraces(Params(1))
        Value = Solver(Params(1), CalcItem)

        If NParams = 2 Then 'means we have been passed a number of decimal places
            RemoveQuotes(Params(2))
            RemoveBraces(Params(2))
            Places = Solver(Params(2), CalcItem)
            ' Math.Round throws on a negative digit count, so negative places are clamped to 0. A
            ' fractional count is rounded by CInt first.
            If Places < 0 Then Places = 0
            Return Math.Round(Value, CInt(Places))
        End If

        ' Math.Round with no mode rounds ties to even, so 2.5 gives 2 and 3.5 gives 4.
        Return Math.Round(Value)
    End Function
    ''' <summary>
    ''' The caller supplies the separator, so lists whose items contain commas can still be
    ''' searched.
    ''' </summary>
    Public Function SolverReturnTextIsInListAlt(ByVal ItemList As String, ByVal CalcItem As Object) As Double
        '@TextIsInListAlt(<IsThis>, <UsingThisSeparatorCharacter>, {<Within This List of Items>})
        'Returns the position of the text in the list, or 0 if not found.

        Dim FindThis As String
        Dim i As Integer
        Dim Params() As String
        Dim NParams As Integer
        Dim MyParser As New Parser()
        Dim ListSeparator As String = ","

        MyParser.ParseWithMatching(ItemList, ListSeparator, ParserMatch.BracesParensQuotes)
        NParams = MyParser.NumFields()

        If NParams <> 3 Then
            Notify("Wrongly formed @TextIsInListAlt() function: " & ItemList, Priority.Red)
            Notify("Template: @TextIsInListAlt(<IsThis>, <UsingThisSeparatorCharacter>, {<Within This List of Items>})", Priority.None)
            Return 0
        End If

        ReDim Params(NParams)
        Dim ListText As String
        For i = 1 To NParams
            Params(i) = MyParser.Field(i).Trim
            RemoveQuotes(Params(i))
            RemoveBraces(Params(i))
        Next

        ' The sought text and the list are both lowercased, so the match ignores case. The
        ' returned position is 1-based.
        FindThis = Params(1).ToLower
        ListSeparator = Params(2)
        ListText = Params(3).ToLower

        ' The list is split again with the caller's separator. Quoted or braced items stay whole
        ' even if they contain it.
        Params = ParseArray(ListText, ListSeparator, ParserMatch.BracesParensQuotes)
        For i = 1 To UBound(Params)
            RemoveQuotes(Params(i))
            RemoveBraces(Params(i))
            If FindThis = Params(i) Then
                Return i
            End If
        Next

        Return 0
    End Function
    Public Function SolverReturnTextIsInList(ByVal ItemList As String, ByVal CalcItem As Object) As Double
        '@TextIsInList(<IsThis>, {<Within This Comma Separated List of Items>})
        'Returns the position of the text in the list, or 0 if not found.

        Dim FindThis As String
        Dim i As Integer
        Dim Params() As String
        Dim NParams As Integer
        Dim MyParser As New Parser()
        Dim ListSeparator As String = ","

        MyParser.ParseWithMatching(ItemList, ListSeparator, ParserMatch.BracesParensQuotes)
        NParams = MyParser.NumFields()

        If NParams <> 2 Then
            Notify("Wrongly formed @TextIsInList() function: " & ItemList, Priority.Red)
            Notify("Template: @TextIsInList(<IsThis>, {<Within This Comma Separated List of Items>})", Priority.None)
            Return 0
        End If

        ReDim Params(NParams)
        Dim ListText As String
        For i = 1 To NParams
            ' Lowercasing happens before quotes and braces are stripped, so both sides compare
            ' without regard to case.
            Params(i) = MyParser.Field(i).Trim.ToLower
            RemoveQuotes(Params(i))
            RemoveBraces(Params(i))
        Next

        FindThis = Params(1)
        ListText = Params(2)

        Params = ParseArray(ListText, ListSeparator, ParserMatch.BracesParensQuotes)
        For i = 1 To UBound(Params)
            RemoveQuotes(Params(i))
            RemoveBraces(Params(i))
            If FindThis = Params(i) Then
                Return i
            End If
        Next

        Return 0
    End Function
    Public Function SolverReturnTextIsInText(ByVal ItemList As String, ByVal CalcItem As Object) As Double
        '@TextIsInText(<IsThis>, <WithinThis>)
        'Returns 1 if the first text is found within the second, 0 if not.

        Dim i As Integer
        Dim Params() As String
        Dim NParams As Integer
        Dim MyParser As New Parser()
        Dim ListSeparator As String = ","

        MyParser.ParseWithMatching(ItemList, ListSeparator, ParserMatch.BracesParensQuotes)
        NParams = MyParser.NumFields()

        If NParams <> 2 Then
            Notify("Wrongly formed @TextIsInText() function: " & ItemList, Priority.Red)
            Notify("Template: @TextIsInText(<IsThis>, <WithinThis>)", Priority.None)
            Return 0
        End If

        ReDim Params(NParams)
        For i = 1 To NParams
            Params(i) = MyParser.Field(i).Trim.ToLower
            RemoveQuotes(Params(i))
            RemoveBraces(Params(i))
        Next

        ' String.Contains returns True for an empty search text, so an empty first parameter
        ' always yields 1.
        If Params(2).Contains(Params(1)) Then
            Return 1
        End If
        Return 0
    End Function
    Public Function SolverReturnSameText(ByVal ItemList As String, ByVal CalcItem As Object) As Double
        '@sametext(<compare1>, <compare2>)
        'Returns 1 if both texts are the same, ignoring case, 0 if not.

        Dim i As Integer
        Dim Params() As String
        Dim NParams As Integer
        Dim MyParser As New Parser()
        Dim ListSeparator As String = ","

        MyParser.ParseWithMatching(ItemList, ListSeparator, ParserMatch.BracesParensQuotes)
        NParams = MyParser.NumFields()

        If NParams <> 2 Then
            Notify("Wrongly formed @sametext() function: " & ItemList, Priority.Red)
            Notify("Template: @sametext(<compare1>, <compare2>)", Priority.None)
            Return 0
        End If

        ReDim Params(NParams)
        For i = 1 To NParams
            ' Both sides are trimmed and lowercased before comparing, so the result ignores case
            ' and outer spaces.
            Params(i) = LCase(Trim(MyParser.Field(i)))
            RemoveQuotes(Params(i))
            RemoveBraces(Params(i))
        Next

        If Params(1) = Params(2) Then
            Return 1
        End If
        Return 0
    End Function
    Public Function SolverReturnSQRT(ByVal Statement As String, ByVal CalcItem As Object) As Double
        Dim Value As Double = Solver(Statement, CalcItem)
        ' Math.Sqrt returns NaN for a negative value.
        Return Math.Sqrt(Value)
    End Function
    Public Function SolverReturnTextIndexedValue(ByVal Statement As String, ByVal CalcItem As Object) As Double
        'Format: @TextIndexedValue(<text>, (<case>, <value>), (<case>, <value>), ..., ELSE <value>)
        'Returns the value of the first case matching the text, or the ELSE value if given last.

        Dim i As Integer
        Dim IndexText As String
        Dim ValueText As String
        Dim CaseText As String
        Dim NCases As Integer
        Dim MyParser As New Parser()

        MyParser.ParseWithMatching(Statement, ",", ParserMatch.BracesParensQuotes)
        ' The first field is the text to match, so every field after it is a case.
        NCases = MyParser.NumFields() - 1

        Dim Result As Double = 0
        If NCases > 0 Then
            ' The index text is compared as literal lowercase text and is not evaluated.
            IndexText = LCase(Trim(MyParser.Field(1)))
            RemoveQuotes(IndexText)
            RemoveBraces(IndexText)

            Dim Cases(NCases) As String
            Dim CaseParts() As String
            For i = 1 To NCases
                Cases(i) = Trim(MyParser.Field(i + 1))
            Next

            ReDim CaseParts(0)
            For i = 1 To NCases
                ' ELSE is recognised only in the last position, and it is checked
                ' case-insensitively.
                If i = NCases AndAlso UCase(Left(Cases(i), 4)) = "ELSE" Then
                    ValueText = Trim(Mid(Cases(i), 5))
                    RemoveQuotes(ValueText)
                    RemoveBraces(ValueText)
                    ' Exiting here leaves the remaining cases unevaluated.
                    Result = Solver(ValueText, CalcItem)
                    Exit For
                End If

                CaseParts = ParseArray(Cases(i), "(),", ParserMatch.QuotesBraces)
                CaseText = LCase(CaseParts(2))
                RemoveQuotes(CaseText)
                RemoveBraces(CaseText)
                ValueText = CaseParts(3)
                RemoveQuotes(ValueText)
                RemoveBraces(ValueText)

                If IndexText = CaseText Then
                    ' Only the matching case's value is evaluated. If no case matches and there is
                    ' no ELSE, the result stays 0.
                    Result = Solver(ValueText, CalcItem)
                    Exit For
                End If
            Next
        End If

        Return Result
    End Function
    Public Function SolverReturnLOG(ByVal Statement As String, ByVal CalcItem As Object) As Double
        Dim Value As Double = Solver(Statement, CalcItem)
        ' Math.Log10 returns negative infinity for 0 and NaN for a negative value.
        Return Math.Log10(Value)
    End Function
    Public Function SolverReturnLen(ByVal Statement As String, ByVal CalcItem As Object) As Double
        ' Measures the raw argument text as passed in, not any evaluated result.
        Return Len(Statement)
    End Function
#End Region

#Region "Special Case substitutions"
    ' Case substitutions are tricky. They need to look at replacements in two contexts:
    ' 1. In the CalculationsMenu, where the "calculation" is a direct replacement for some unknown variable
    '    In this context, items such as %count are the count of the calculation.
    ' 2. In CalcTraitsMenu, where tags like a substitution are limited to the value of the item
    '    that has been clicked for the substitution, and %count is simply unknown (in that context).
    '
    ' So: There are four types of substitutions to consider here:
    ' 1. $TextValue(tag) - Not valid in calculations
    ' 2. $val(tag)  - Not valid in calculations
    ' 3. %count     - Based on context
    ' 4. %level     - appears to work in both
    '
    ' Apart from these cases, this substitution  has all unknown variables
    ' substituted, then each of the various "one-off" cases deriving from
    ' the callee, is substituted. If nothing found, that's fine
    ' and no error is generated as value unsubstituted is expected. 
    ' Incorrectly formed usages are reported, and if something in a
    ' special case is found and unable 
    ' to be resolved, that's an error that is reported.
    Public Sub SpecialCaseSubstitutions(ByRef LineToCheck As String, ByVal CalcItem As Object)
        ' March 11, 2012: Serious problem detected. Due to extremely slow performance, it's been determined
        ' that the resolution of certain substitutions evaluated in isolation in calculations menu
        ' is not particularly useful. Worse, it is causing slowdower to do it each time though it does
        ' not seem to be useful. When the calculation is part of a larger calculation, this is
        ' useful. Can just assume that nothing useful will come of evaluating these
        ' isolated substitutions, even were they erroroneously formed. If so, turn off
        ' evaluating isolated substitutions in calculations, and see what happens to overall
        ' performance.
        ' Going to turn this on for now and at least see the error message generated.

        If TypeOf CalcItem Is SystemTrait Then Return
        If TypeOf CalcItem Is GCACharacter Then Return

        Dim NewLine As String
        Dim LeftStr As String
        Dim ParPos As Integer
        Dim MidStr As String
        Dim nLevel As Double
        Dim VarToFind As String
        Dim VarToReplace As String

        NewLine = LineToCheck


        'First catch instances of user variables
        If CalcItem.Vars.Count > 0 Then
            For Each Var As Variable In CalcItem.Vars
                ReplaceAll(NewLine, Var.Name, Var.SolvedValue)
            Next
        End If

        'Then look for "%level" in the string
        Dim m As Integer = InStr(LCase(NewLine), "%level") 'match position for "%level"
        Do While m > 0
            NoCache = True  'Since we are changing for different ListIndex/counts, preclude use of tcache
            LeftStr = Left(NewLine, m - 1)
            ' The offset of 6 skips the six characters of "%level".
            MidStr = Mid(NewLine, m + 6)

            nLevel = CalcItem.Level
            NewLine = LeftStr & Str(nLevel) & MidStr
            m = InStr(LCase(NewLine), "%level")
        Loop

        'Then look for "%count" in the string
        m = InStr(LCase(NewLine), "%count") 'match position for "%count"
        Do While m > 0
            NoCache = True  'Since we are changing for different ListIndex/counts, preclude use of tcache
            LeftStr = Left(NewLine, m - 1)
            MidStr = Mid(NewLine, m + 6)
            ' Val returns 0 when the count tag is empty or not numeric.
            nLevel = Val(CalcItem.TagItem("count"))
            NewLine = LeftStr & Str(nLevel) & MidStr
            m = InStr(LCase(NewLine), "%count")
        Loop

        'Catch things such as $textvalue(mytag) in the string
        m = InStr(LCase(NewLine), "$textvalue(")
        Do While m > 0
            NoCache = True
            LeftStr = Left(NewLine, m - 1)
            ' The offset of 11 skips the eleven characters of "$textvalue(".
            MidStr = Mid(NewLine, m + 11)

            ' ParPos locates the closing parenthesis within the text after the opening one. If
            ' none is found, the line is left unchanged.
            ParPos = modTools.PMatch2(MidStr, MatchContainers.BracesParensQuotes)
            If ParPos > 0 Then
                VarToFind = Left(MidStr, ParPos - 1)
                MidStr = Mid(MidStr, ParPos + 1)
                VarToReplace = GetItemTextVal(VarToFind, CalcItem)
                NewLine = (LeftStr & VarToReplace & MidStr)
            End If

            ' Searching from m + 1 moves past an occurrence that could not be resolved, so the
            ' loop cannot repeat on it.
            m = InStr(m + 1, LCase(NewLine), "$textvalue(")
        Loop

        'Catch things such as $val(mytag) in the string
        m = InStr(LCase(NewLine), "$val(")
        Do While m > 0
            NoCache = True
            LeftStr = Left(NewLine, m - 1)
            ' The offset of 5 skips the five characters of "$val(".
            MidStr = Mid(NewLine, m + 5)

            ParPos = modTools.PMatch2(MidStr, MatchContainers.BracesParensQuotes)
            If ParPos > 0 Then
                VarToFind = Left(MidStr, ParPos - 1)
                MidStr = Mid(MidStr, ParPos + 1)
                VarToReplace = GetItemTextVal(VarToFind, CalcItem)
                NewLine = LeftStr & VarToReplace & MidStr
            End If

            ' Searching from m + 1 moves past an occurrence that could not be resolved, so the
            ' loop cannot repeat on it.
            m = InStr(m + 1, LCase(NewLine), "$val(")
        Loop
        LineToCheck = NewLine
    End Sub

#End Region 'End of Special case substitutions

#Region "New!"
    Public Function SolverReturnEndsWith(ByVal Statement As String, ByVal CalcItem As Object) As Double
        'This function is designed for text: @EndsWith(<Text>, <Value To Find>)
        'Returns 0 if not at the end of the string, 1 if it is.

        'First, required for SOLVER recursion
        Dim s As String = TextFunctions(Statement, CalcItem)

        'Then bust it apart
        Dim p() As String = ParseArray(s, ",", ParserMatch.BracesParensQuotes)
        ' Exactly two parameters are required: the text and the ending to look for.
        If UBound(p) <> 2 Then
            Notify("Wrongly formed @endswith() function: " & Statement, Priority.Red)
            Notify("Template: @EndsWith(<text>, <check value>)", Priority.None)
            Return 0
        End If

        'Get the orignal text and what we are looking for within it.
        Dim CheckThis As String = p(1).ToLower
        Dim EndsWith As String = p(2).ToLower

        RemoveQuotes(CheckThis)
        RemoveBraces(CheckThis)
        RemoveQuotes(EndsWith)
        RemoveBraces(EndsWith)
        ' Only the value being searched for has its escapes decoded. The checked text is compared
        ' as it stands.
        ReplaceAll(EndsWith, "%closeparen", ")") 'Global replace of special handling (i.e. in formulas)
        ReplaceAll(EndsWith, "%openparen", "(")  'Global replace of special handling (i.e. in formulas)
        ReplaceAll(EndsWith, "%closebrace", "}")  'Global replace of special handling (i.e. in formulas)
        ReplaceAll(EndsWith, "%openbrace", "{")  'Global replace of special handling (i.e. in formulas)
        ' "%quotes" must be replaced before "%quote". Otherwise "%quotes" would become a quote
        ' followed by "s".
        ReplaceAll(EndsWith, "%quotes", Chr(&H22))   'Global replace of special handling (i.e. in formulas)
        ReplaceAll(EndsWith, "%quote", Chr(&H22))   'Global replace of special handling (i.e. in formulas)


        'and finally test
        If CheckThis.EndsWith(EndsWith) = True Then
            Return 1
        Else
            Return 0
        End If

    End Function
    Public Function SolverReturnStartsWith(ByVal Statement As String, ByVal CalcItem As Object) As Double
        'This function is designed for text: @StartsWith(<Text>, <Value To Find>)
        'Returns 0 if not at the start of the string, 1 if it is.

        'First, required for SOLVER recursion
        Dim s As String = TextFunctions(Statement, CalcItem)

        'Then bust it apart
        Dim p() As String = ParseArray(s, ",", ParserMatch.BracesParensQuotes)
        If UBound(p) <> 2 Then
            Notify("Wrongly formed @startswith() function: " & Statement, Priority.Red)
            Notify("Template: @StartsWith(<text>, <check value>)", Priority.None)
            Return 0
        End If

        'Get the orignal text and what we are looking for within it.
        Dim CheckThis As String = p(1).ToLower
        Dim StartWith As String = p(2).ToLower

        RemoveQuotes(CheckThis)
        RemoveBraces(CheckThis)
        RemoveQuotes(StartWith)
        RemoveBraces(StartWith)
        ReplaceAll(StartWith, "%closeparen", ")") 'Global replace of special handling (i.e. in formulas)
        ReplaceAll(StartWith, "%openparen", "(")  'Global replace of special handling (i.e. in formulas)
        ReplaceAll(StartWith, "%closebrace", "}")  'Global replace of special handling (i.e. in formulas)
        ReplaceAll(StartWith, "%openbrace", "{")  'Global replace of special handling (i.e. in formulas)
        ' "%quotes" must be replaced before "%quote". Otherwise "%quotes" would become a quote
        ' followed by "s".
        ReplaceAll(StartWith, "%quotes", Chr(&H22))   'Global replace of special handling (i.e. in formulas)
        ReplaceAll(StartWith, "%quote", Chr(&H22))   'Global replace of special handling (i.e. in formulas)

        'and finally test
        If CheckThis.StartsWith(StartWith) = True Then
            Return 1
        Else
            Return 0
        End If

    End Function
    Public Function SolverReturnTotalOwnerChildrenTag(ByVal Statement As String, ByVal CalcItem As Object) As Double
        'This function will expect the following statement formatting:
        '__________________________________________________
        ' "@totalownerchildrentag(weight)" or _
        ' "@totalownerchildrentag($val(weight))" or _
        ' "@totalownerchildrentag($val(weight) #nomult)"
        '      totals children of owner: 
        '		that is, children of the root owner of CalcItem 
        '			that have the tag as determined by the 
        '			parameter, in this case "weight". So this call totals 
        '			weight of owners children.

        Dim ctObject As GCATrait = RootOwnerItem(CalcItem)
        If ctObject Is Nothing Then Return 0

        If TypeOf ctObject Is GCATrait = False Then Return 0

        NoCache = True
        Return SolverReturnTotalChildrenTag(Statement, ctObject)

    End Function
    ''' <summary>
    ''' Only direct children are visited here, and CalcItem's own tag is not added. Deeper levels
    ''' count only if a child's tag value itself evaluates them.
    ''' </summary>
    Public Function SolverReturnTotalChildrenTag(ByVal Statement As String, ByVal CalcItem As Object) As Double
        ' Cannot cache this unless something can tell it when
        ' its children's TagItem() value has been changed.
        ' In other words, nothing to do with "beencalculated" flags, 
        ' cannot cache at all.
        'Statement Format: "@totalchildrentag(weight)"

        'This returns the result of recursively finding all children,
        '  grandchildren, and their children, of CalcItem that contain 
        '	the tag (attribute) of the parameter. 
        '     i.e."(totalchildrentag(weight)" returns the weight of the CalcItem, 
        '     and all of its children, grandchildren, etc. who contain a "weight" attribute.

        Dim TempValue As Double
        Dim no_count_multiplier As Boolean = False
        Dim ct_object As GCATrait
        If TypeOf CalcItem Is GCATrait Then
            ct_object = CType(CalcItem, GCATrait)
        Else
            Return 0
        End If


        NoCache = True 'Really this shouldn't cache anyway, but just in case.
        RemoveQuotes(Statement)
        RemoveBraces(Statement)
        ' #nomult turns off the per-child count multiplier. It is stripped so that only the tag
        ' name remains.
        If InStr(Statement.ToLower, "#nomult") <> 0 Then
            ReplaceAll(Statement, "#nomult", "")
            no_count_multiplier = True
        End If


        Dim result As Double = 0

        'Check to see if it actually has children
        With ct_object

            ' An item with no children totals 0.
            If .Children.Count() = 0 Then
                Return result
            End If

            Dim ctChildTrait As GCATrait

            'go thru all the children and recursively call their 
            '       totalchildrentag if they have children,
            '		or just cumulate their tag values if no children.
            For Each ctChildTrait In .Children
                ' Set up for recursing below adding to the total.
                TempValue = 0.0
                ' Each child's tag text is evaluated in that child's own context, so expressions
                ' in the tag resolve against the child.
                TempValue = Solver(ctChildTrait.TagItem(Statement), ctChildTrait)
                If Not no_count_multiplier Then
                    ' Each child's value is multiplied by its count, so a weight of 2 with a count
                    ' of 5 adds 10.
                    TempValue *= CDbl(ctChildTrait.TagItem("count"))
                End If
                result += TempValue
            Next
        End With

        Return result
    End Function
#End Region

End Module
