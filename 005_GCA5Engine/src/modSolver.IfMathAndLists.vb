' Evaluates a family of formula functions: if/elseif/else selection, indexed picks, rounding,
' parity, modulo, logarithm, power, minimum and maximum, random integers, modifier levels on items
' or owners, and counts of list entries or of library lists and groups. Each function takes the
' argument text of its call and splits it with a Parser or ParseArray on commas or keywords,
' matching nested parentheses, braces and quotes. It then passes each piece back to Solver with
' the same CalcItem, so any argument may itself be a full formula. Malformed calls are reported
' through Notify and answered with a fixed fallback value instead of an exception. Functions that
' read character modifiers set NoCache, and SolverReturnRandom stores each result in LastRandom.
Partial Public Module modSolver

#Region "Partial Getters..."
    ''' <summary>
    ''' Splits the text at the first outer " then " into condition and result, cuts the result at
    ''' the first " elseif ", and moves any " else " tail into eHolder. Conditions are tried in
    ''' order and the first nonzero one wins. For example, "(num = 5) then 1 elseif (num = 10) then
    ''' 2 else 3" gives sExpr "(num = 5)", sThen "1", sHolder "(num = 10) then 2" and eHolder "3".
    ''' With num 10 the result is 2, and with num 7 it is 3.
    ''' </summary>
    Public Function SolverReturnIfExpanded(Statement As String, CalcItem As Object) As Double
        'if((num = 5) then 'true' elseif (num = 10) then 'maybe' else 'false')
        'if (<expr> then <true> elseif <true2> else <else>)
        'run this recursively to build up to last else

        'processes:
        'solving the expression
        'returning the appropriate value


        'test for elseif. If included:
        '   Next elseif is next 'else if'
        '       Len()
        '       InstrWithMatching with Parens, BracesParensQuotes
        '       mid to that length
        '       Trim()
        '       if includes 'else'
        'load the strings
        'then extract appropriately

        Dim lParser As New Parser
        'add to match for " then "..
        Const NEEDLE As String = " then "
        ' The search matches parentheses, so only a " then " at the outer level splits the
        ' statement, not one inside a bracketed sub-expression.
        Dim nPos As Integer = lParser.InStrWithMatching(Statement, NEEDLE, ParserMatch.Parens, 1)

        Dim sHolder As String = ""
        Dim eHolder As String = ""
        Dim sExpr As String = ""
        Dim sThen As String = ""
        Dim dHolder As Double

        If nPos > 0 Then
            ' The result part starts just past the needle, which is why the length of " then " is
            ' added to nPos.
            sThen = Trim(Mid(Statement, nPos + Len(NEEDLE)))
            sExpr = Trim(Left(Statement, nPos - 1))
        Else
            Notify("Wrongly formed @if() function: No 'then' part: " + Statement, Priority.Red)
            Notify("Template 1: @if(<expression> then <result> else <altresult>)", Priority.None)
            Notify("Template 2: @if(<expression> then <result>[ elseif <expression> then <result>][ elseif <expression> then <result>][ else <altresult>])", Priority.None)
            ' Without a " then " the condition and result cannot be told apart, so nothing is
            ' solved and 0 is returned.
            Return 0
        End If

        ' Only the first " elseif " is used here, and any further elseif clauses remain inside
        ' sHolder for ParseArrayLong below. Because " else " needs a space after it, it never
        ' matches the start of " elseif ".
        nPos = lParser.InStrWithMatching(sThen, " elseif ", ParserMatch.Parens, 1)
        If nPos > 0 Then
            sHolder = Trim(Mid(sThen, nPos + Len(" elseif ")))
            sThen = Trim(Left(sThen, nPos - 1))
            'We want else to be at end, so if it's in here, reset it and snip the rest off and hold it
            nPos = lParser.InStrWithMatching(sHolder, " else ", ParserMatch.Parens, 1)
            If nPos > 0 Then
                eHolder = Trim(Mid(sHolder, nPos + Len(" else ")))
                sHolder = Trim(Left(sHolder, nPos - 1))
            End If
        Else
            ' With no elseif, the else tail, if any, is cut from the then part, so that sThen
            ' holds only the first result.
            nPos = lParser.InStrWithMatching(sThen, " else ", ParserMatch.Parens, 1)
            If nPos > 0 Then
                eHolder = Trim(Mid(sThen, nPos + Len(" else ")))
                sThen = Trim(Left(sThen, nPos - 1))
            End If
        End If


        'Expression is calculated and tested for true:
        dHolder = Solver(sExpr, CalcItem)
        ' Any nonzero value, including a negative one, counts as true.
        If dHolder <> 0 Then
            'Solve and Return  sThen
            SolverReturnIfExpanded = Solver(sThen, CalcItem)
        ElseIf sHolder <> "" Then
            'Recurse the elseif or else
            Dim arrIfs(0) As String
            ' The remaining clauses are split on " elseif " with paren matching, and the loop
            ' reads from element 1, treating element 0 as holding no clause.
            arrIfs = ParseArrayLong(sHolder, " elseif ", ParserMatch.Parens)
            Dim blnDone As Boolean = False
            For nLoop As Integer = 1 To UBound(arrIfs)
                ' Within one clause the first " then " separates its condition from its result.
                nPos = InStr(1, arrIfs(nLoop), " then ")
                If nPos > 0 Then
                    sExpr = Trim(Left(arrIfs(nLoop), nPos - 1))
                    sThen = Trim(Mid(arrIfs(nLoop), nPos + Len(" then ")))
                    dHolder = Solver(sExpr, CalcItem)
                    If dHolder <> 0 Then
                        SolverReturnIfExpanded = Solver(sThen, CalcItem)
                        blnDone = True
                        Exit For
                    End If
                Else
                    ' A clause without " then " is reported, but the loop goes on, so later
                    ' clauses and the else part are still tried.
                    Notify("Wrongly formed @if() function: No 'then' part: " + Statement, Priority.Red)
                    Notify("Template 1: @if(<expression> then <result> else <altresult>)", Priority.None)
                    Notify("Template 2: @if(<expression> then <result>[ elseif <expression> then <result>][ elseif <expression> then <result>][ else <altresult>])", Priority.None)

                End If

            Next
            ' No elseif condition came out nonzero, so the else text decides the result.
            If Not blnDone Then
                SolverReturnIfExpanded = Solver(eHolder, CalcItem)
            End If
        Else
            ' Reached when the first condition is false and there are no elseif clauses.
            SolverReturnIfExpanded = Solver(eHolder, CalcItem)
        End If


    End Function
    ''' <summary>
    ''' Field 1 is the index and fields 2..N are copied to ArrItems(1..N-1), so index 1 picks the
    ''' first value after the index. The index is solved before lookup. With "2, 10, 20, 30" the
    ''' result is 20, an index of 5 is clamped to the last value (30), and 0 or a negative index
    ''' leaves the result at 0. Only the chosen value is solved.
    ''' </summary>
    Public Function SolverReturnIndexedValue(Statement As String, CalcItem As Object) As Double
        'indexedvalue(index, value0, value1[, value2...])
        'If the index points to an item in the list, it returns the value or reads the value as a formula with the 'IF(' logic
        'if the index exceeds the max, it returns the value for max
        'if the index is < 1, it returns the value of 0

        'processes:
        'return the appropriate index

        Dim lParser As New Parser
        Dim Index As Integer
        Dim Item As String

        lParser.ParseWithMatching(Statement, ",", ParserMatch.BracesParensQuotes)

        Dim numResults As Integer
        ' The index itself is a field, so the number of choosable values is one fewer than the
        ' field count.
        numResults = lParser.NumFields - 1  'minus one to remove the Index value

        Dim ArrItems(0 To numResults) As String
        Dim val As Double = 0

        ' With only an index and no values, nothing is solved and 0 is returned.
        If numResults > 0 Then
            Item = lParser.Field(1)
            For i As Integer = 1 To numResults
                ArrItems(i) = lParser.Field(i + 1)
            Next

            ' CInt rounds to the nearest integer with halves going to even, so 1.6 picks item 2
            ' and 2.5 also picks item 2.
            Index = CInt(Solver(Item, CalcItem))
            If Index > 0 Then
                If Index > numResults Then
                    val = Solver(ArrItems(numResults), CalcItem)        'return the last item
                Else
                    val = Solver(ArrItems(Index), CalcItem)  'return the Index item and solve it
                End If
            End If
        End If

        Return val
    End Function
    Public Function SolverReturnINT(Statement As String, CalcItem As Object) As Double
        'Equations evaluation mini handler
        Dim arThis As Double
        arThis = Solver(Statement, CalcItem)
        ' Int rounds toward negative infinity, so -2.5 becomes -3, unlike Fix, which would give
        ' -2.
        Return Int(arThis)
    End Function
    Public Function SolverReturnIsEven(Statement As String, CalcItem As Object) As Double
        'Equations evaluation mini handler
        Dim arThis As Double
        arThis = Solver(Statement, CalcItem)
        ' The operator \ converts both operands to integers first, so the two quotients agree only
        ' for whole even values: 4 gives 2 = 2 and returns -1, 3 gives 1.5 vs 1 and returns 0, and
        ' any non-integer returns 0. The value -1 is the truth value used elsewhere.
        If arThis / 2 = arThis \ 2 Then
            Return -1
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Collects the character's items that match the first argument, optionally narrows them by
    ''' "of" and "except" lists, reads the level of the named modifier on each active item, and
    ''' combines those levels as best, worst or first-found. The first argument may carry a list
    ''' prefix and an extension such as #any, #best, #worst or #none.
    ''' </summary>
    Public Function SolverReturnItemHasMod(Statement As String, CalcItem As Object) As Double
        '@itemhasmod(<item>, <modifier>)
        'return value of mod or 0 if not present
        'If it matches by prefix, return the best value unless we do the gonzo formatting for best|worst|any|none

        Dim aThis As GCACharacter

        Dim Modif As String = ""
        Dim Results As Collection
        Dim LItemName As String = ""
        Dim sHold As String = ""

        Dim LItemExt As String = ""
        Dim LListNum As Integer
        Dim BestWorstAnyNone As BestWorstAny
        Dim ArrSeps(0 To 1) As String
        Dim arrSources(0) As String
        Dim arrExcepts(0) As String

        ArrSeps(0) = "of"
        ArrSeps(1) = "except"

        Dim sTempString As String = ""

        'This collection is used to screen the results and return 'best'
        Dim resultSelected As GCATrait
        Dim ItemModifier As Double = 0
        Dim ItemModifierSet As Double = 0          'Used for Best
        Dim modSel As GCAModifier

        Dim arData(0) As String
        arData = ParseArray(Statement, ",", ParserMatch.BracesParensQuotes)
        NoCache = True
        ' ParseArray results are read from element 1, so an upper bound of exactly 2 means exactly
        ' two arguments.
        If UBound(arData) <> 2 Then
            Notify("Wrongly formed @itemhasmod() function: " + Statement, Priority.Red)
            Notify("Template: @itemhasmod(<itemname>, <modname>)", Priority.Red)
            Return 0
        End If
        aThis = RootOwnerChar(CalcItem)
        ' The item name stays as text and is not passed to Solver, so a prefix or extension
        ' survives until it is split off below.
        Modif = arData(1)           'Name should not calculate before passing it as there may be prefixes...
        RemoveQuotes(Modif)
        RemoveBraces(Modif)
        Modif = Trim(Modif)
        SepNameAndPrefix(Modif, sTempString, LItemName)
        ' The prefix removed from the name selects which list of the character is searched.
        LListNum = ReturnListForPrefix(sTempString)

        ItemModifier = 0

        BestWorstAnyNone = BestWorstAny.Best

        ' sHold receives the base name and LItemExt the extension, which is examined below.
        SepNameAndExt(LItemName, sHold, LItemExt)

        Dim lParser As Parser
        Dim arrHolding As Dictionary(Of String, Collection)
        Dim sValue As String
        Dim objItem As Object
        Dim item As String
        Dim found As Boolean
        Dim exceptName As String
        ' Only an extension starting with "#" is scanned for the "of" and "except" keywords. The
        ' text before the first keyword, stored under the empty key, replaces LItemExt, so the
        ' Select below sees just the mode word.
        If LItemExt.StartsWith("#") Then
            lParser = New Parser
            lParser.MultiLongParseWithMatching(LItemExt, ArrSeps, ParserMatch.BracesParensQuotes)
            arrHolding = lParser.MultiLongSepsAndFollowingFields()
            If arrHolding.ContainsKey("") Then
                LItemExt = CStr(arrHolding("")(1))
            End If
            If arrHolding.ContainsKey("of") Then
                sValue = CStr(arrHolding("of")(1))
                'get the sources
                arrSources = ParseArray(sValue, ",", ParserMatch.BracesParensQuotes)
            End If
            If arrHolding.ContainsKey("except") Then
                sValue = CStr(arrHolding("except")(1))
                'get the excepts
                arrExcepts = ParseArray(sValue, ",", ParserMatch.BracesParensQuotes)
            End If
        End If


        ' #any, #best and #worst take every item with the base name whatever its extension, and
        ' #none takes only those with an empty extension. Any other extension must match exactly.
        ' Apart from #any and #worst, results are combined as Best.
        Select Case LItemExt.ToLower
            Case "#any"
                Results = aThis.ItemsByName(sHold, LListNum)
                BestWorstAnyNone = BestWorstAny.Any
            Case "#best"
                Results = aThis.ItemsByName(sHold, LListNum)
                BestWorstAnyNone = BestWorstAny.Best
            Case "#worst"
                Results = aThis.ItemsByName(sHold, LListNum)
                BestWorstAnyNone = BestWorstAny.Worst
            Case "#none"
                Results = aThis.ItemsByNameAndExt(sHold, "", LListNum)
                BestWorstAnyNone = BestWorstAny.Best
            Case Else
                Results = aThis.ItemsByNameAndExt(LItemName, LListNum)
                BestWorstAnyNone = BestWorstAny.Best
        End Select

        If Results.Count > 0 Then
            'if number of sources is > 0, look to see if the item has at least one of the listed sources
            If UBound(arrSources) > 0 Then
                ' Items to drop are gathered first and removed in a second pass, so Results is not
                ' changed while it is being scanned.
                Dim resultsPruned As Collection = New Collection
                For Each objItem In Results
                    found = False
                    For Each item In arrSources
                        If item <> "" Then
                            RemoveQuotes(item)
                            RemoveBraces(item)
                            If item.ToLower = objItem.LCaseNameExt Then
                                found = True
                                Exit For
                            End If
                        End If
                    Next
                    If Not found Then
                        resultsPruned.Add(objItem, objItem.CollectionKey)
                    End If

                Next
                For Each objItem In resultsPruned
                    Results.Remove(objItem.CollectionKey)
                Next
            End If


            'if number of excepts is > 0, remove the items that match one of the listed excepts
            If UBound(arrExcepts) > 0 Then
                Dim resultsPruned As Collection = New Collection
                For Each objItem In Results
                    found = False
                    For Each exceptName In arrExcepts
                        If exceptName <> "" Then
                            RemoveQuotes(exceptName)
                            RemoveBraces(exceptName)
                            If exceptName.ToLower = objItem.LCaseNameExt Then
                                found = True
                                Exit For
                            End If
                        End If
                    Next
                    If found Then
                        resultsPruned.Add(objItem, objItem.CollectionKey)
                    End If

                Next
                For Each objItem In resultsPruned
                    Results.Remove(objItem.CollectionKey)
                Next
            End If
        End If


        ItemModifierSet = 0
        If Results.Count > 0 Then
            For Each resultSelected In Results
                ItemModifier = 0
                ' An item tagged inactive skips the lookup and contributes a level of 0.
                If resultSelected.TagItem("inactive") = "" Then
                    Modif = arData(2)
                    RemoveQuotes(Modif)
                    RemoveBraces(Modif)
                    Modif = LCase(Trim(Modif))
                    For Each modSel In resultSelected.Mods
                        ' The modifier name from the second argument is compared
                        ' case-insensitively with both the current and the old-style full name.
                        ' The first match supplies its "level" tag.
                        If Modif = LCase(modSel.FullName) Then
                            ItemModifier = CDbl(modSel.TagItem("level"))
                            Exit For
                        ElseIf Modif = LCase(modSel.FullNameOldStyle) Then
                            ItemModifier = CDbl(modSel.TagItem("level"))
                            Exit For
                        End If
                    Next
                End If
                ' Any stops at the first nonzero level. Best starts from 0, so only positive
                ' levels can raise it: levels 2, 5, 3 give 5, and levels -1, -3 give 0. Worst
                ' takes the first value while the running result is 0 and then keeps anything
                ' smaller, so levels 3, 1, 4 give 1.
                Select Case BestWorstAnyNone
                    Case BestWorstAny.Any
                        If ItemModifier <> 0 Then
                            ItemModifierSet = ItemModifier
                            Exit For
                        End If
                    Case BestWorstAny.Best
                        If ItemModifier > ItemModifierSet Then
                            ItemModifierSet = ItemModifier
                        End If
                    Case BestWorstAny.Worst
                        If ItemModifierSet = 0 Then
                            ItemModifierSet = ItemModifier
                        ElseIf ItemModifier < ItemModifierSet Then
                            ItemModifierSet = ItemModifier
                        End If
                End Select
            Next
        End If

        'Run through the items that match
        'If modifier variable is 1, we're just returning the first value
        Return ItemModifierSet
    End Function
    ''' <summary>
    ''' Solves every comma-separated argument and keeps the largest, so "1, 7, 3" gives 7. An empty
    ''' list gives 0.
    ''' </summary>
    Public Function SolverReturnMax(ItemList As String, CalcItem As Object) As Double
        Dim lParser As New Parser
        lParser.ParseWithMatching(ItemList, ",", ParserMatch.BracesParensQuotes)

        Dim arrValues() As String

        Dim numPiecesValues As Integer = lParser.NumFields
        ReDim arrValues(numPiecesValues)
        For i As Integer = 1 To numPiecesValues
            arrValues(i) = Trim(lParser.Field(i))
        Next

        If numPiecesValues < 1 Then Return 0

        Dim limVal As Double
        Dim limhold As Double
        limVal = Solver(arrValues(1), CalcItem)

        For i As Integer = 2 To numPiecesValues
            limhold = Solver(arrValues(i), CalcItem)
            If limhold > limVal Then limVal = limhold
        Next

        Return limVal
    End Function
    ''' <summary>
    ''' Mirrors SolverReturnMax with the comparison reversed, so "4, -2, 9" gives -2. An empty list
    ''' gives 0.
    ''' </summary>
    Public Function SolverReturnMin(ItemList As String, CalcItem As Object) As Double
        Dim lParser As New Parser
        lParser.ParseWithMatching(ItemList, ",", ParserMatch.BracesParensQuotes)

        Dim arrValues() As String

        Dim numPiecesValues As Integer = lParser.NumFields
        ReDim arrValues(numPiecesValues)
        For i As Integer = 1 To numPiecesValues
            arrValues(i) = Trim(lParser.Field(i))
        Next

        If numPiecesValues < 1 Then Return 0

        Dim limVal As Double
        Dim limhold As Double
        limVal = Solver(arrValues(1), CalcItem)

        For i As Integer = 2 To numPiecesValues
            limhold = Solver(arrValues(i), CalcItem)
            If limhold < limVal Then limVal = limhold
        Next

        Return limVal
    End Function
    ''' <summary>
    ''' Takes the remainder after truncated division, so the result has the sign of the value. For 7
    ''' and 3, Fix(2.33) is 2 and 7 - 6 gives 1. For -7 and 3, Fix(-2.33) is -2 and -7 + 6 gives -1.
    ''' For 7.5 and 2 the result is 1.5. A wrong argument count returns -1.
    ''' </summary>
    Public Function SolverReturnMODULO(Statement As String, CalcItem As Object) As Double
        Dim lParser As New Parser
        lParser.ParseWithMatching(Statement, ",", ParserMatch.BracesParensQuotes)

        Dim numPieces As Integer = lParser.NumFields
        If numPieces <> 2 Then
            Notify("Wrongly formed @modulo() function: " + Statement, Priority.Red)
            Notify("Template: @modulo(<value>, <divisor>)", Priority.None)
            Return -1
        End If
        Dim arrPieces(0 To numPieces) As String
        For i As Integer = 1 To numPieces
            arrPieces(i) = Trim(lParser.Field(i))
        Next
        RemoveQuotes(arrPieces(1))
        RemoveBraces(arrPieces(1))
        Dim checkVal As Double = Solver(arrPieces(1), CalcItem)
        RemoveQuotes(arrPieces(2))
        RemoveBraces(arrPieces(2))
        Dim divisorVal As Double = Solver(arrPieces(2), CalcItem)
        Dim val As Double
        ' A zero divisor gives 0, as a zero divisor does elsewhere in a formula.
        If divisorVal = 0 Then Return 0
        'whole part of the quotient, truncated toward zero
        val = Fix(checkVal / divisorVal)
        'and the floating point multiply and truncated
        val = divisorVal * val
        'finally the subtraction
        val = checkVal - val
        Return val
    End Function
    ''' <summary>
    ''' Returns the natural logarithm, so 10 gives about 2.3026. Zero or a negative value, where the
    ''' log is undefined, returns 1.
    ''' </summary>
    Public Function SolverReturnNLOG(Statement As String, CalcItem As Object) As Double
        'Equations evaluation mini handler
        Dim arThis As Double
        arThis = Solver(Statement, CalcItem)
        If arThis <= 0 Then
            Return 1
        Else
            Return Math.Log(arThis)
        End If
    End Function
    ''' <summary>
    ''' Compares the lower-cased argument against each modifier on CalcItem.Owner by full name or
    ''' old-style name and returns the "level" tag of the first match. With no match it returns 0.
    ''' NoCache is set because the answer depends on the owner's current modifiers.
    ''' </summary>
    Public Function SolverReturnOwnerHasMod(Statement As String, CalcItem As Object) As Double
        '@ownhasmod(<modifier>)
        'return value of mod or 0 if not present
        NoCache = True
        RemoveQuotes(Statement)
        RemoveBraces(Statement)
        Statement = LCase(Trim(Statement))
        Dim ItemModifierNumber As Double = 0
        For Each item As GCAModifier In CalcItem.Owner.Mods
            If Statement = LCase(item.FullName) Then
                ItemModifierNumber = CDbl(item.TagItem("level"))
                Exit For
            ElseIf Statement = LCase(item.FullNameOldStyle) Then
                ItemModifierNumber = CDbl(item.TagItem("level"))
                Exit For
            End If
        Next

        'Run through the items that match
        'If modifier variable is 1, we're just returning the first value
        Return ItemModifierNumber
    End Function
    ''' <summary>
    ''' Raises the first solved argument to the second. A wrong argument count returns 1, as does a
    ''' negative base with a fractional exponent, which has no real result: -8 with 1/3 returns 1,
    ''' while -2 with 3 gives -8.
    ''' </summary>
    Public Function SolverReturnPOWER(ItemList As String, CalcItem As Object) As Double
        'x = power(y, z)
        'x = y ^ z
        Dim lParser As New Parser
        lParser.ParseWithMatching(ItemList, ",", ParserMatch.BracesParensQuotes)

        Dim arrValues() As String

        Dim numPieces As Integer = lParser.NumFields
        If numPieces <> 2 Then
            Notify("Wrongly formed @power() function: " + ItemList, Priority.Red)
            Notify("Template: @power(<value>, <exponent>)", Priority.None)
            Return 1
        End If
        ReDim arrValues(numPieces)
        For i As Integer = 1 To numPieces
            arrValues(i) = Trim(lParser.Field(i))
        Next


        Dim val As Double
        Dim valExp As Double
        val = Solver(arrValues(1), CalcItem)
        valExp = Solver(arrValues(2), CalcItem)

        If val < 0 AndAlso Int(valExp) <> valExp Then
            Notify("Wrongly formed @power() function: " + ItemList, Priority.Red)
            Notify("Template: @power(<value>, <exponent>)", Priority.None)
            Return 1
        End If
        Return val ^ valExp

    End Function

#End Region

#Region "object collection funcs"

    ''' <summary>
    ''' System traits always get 0. Otherwise the name left after SepNameAndPrefix, in lower case,
    ''' looks up a list in the character's library, and the count of that list is returned, or 0
    ''' when the lookup finds nothing.
    ''' </summary>
    Public Function SolverReturnItemsInLibraryList(Statement As String, CalcItem As Object) As Double
        '@itemsinlist(name)
        'Statement will include the '@itemsinlist(' and ')'
        If TypeOf CalcItem Is SystemTrait Then Return 0
        Dim aThis As GCACharacter
        aThis = RootOwnerChar(CalcItem)
        Dim listname As String
        Dim s As String = vbNullString
        SepNameAndPrefix(Statement.ToLower, s, listname)
        Dim li As GroupedList = aThis.Library.Lists(listname)
        If Not li Is Nothing Then
            Return li.Count
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Same as the list version, but reads the library's groups by name.
    ''' </summary>
    Public Function SolverReturnItemsInLibraryGroup(Statement As String, CalcItem As Object) As Double
        '@itemsingroup(name)
        'Statement will include the '@itemsingroup(' and ')'
        If TypeOf CalcItem Is SystemTrait Then Return 0
        Dim aThis As GCACharacter
        aThis = RootOwnerChar(CalcItem)
        Dim listname As String
        Dim s As String = vbNullString
        SepNameAndPrefix(Statement.ToLower, s, listname)
        Dim li As Group = aThis.Library.Groups(listname)
        If Not li Is Nothing Then
            Return li.Count
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Counts the entries in the argument text split on a separator, which is a comma by default.
    ''' An embedded #codes(...) block is cut out of the text before counting, and a "sep=" code
    ''' inside it sets the separator, so "a;k;o;w;q" with sep=";" counts 5.
    ''' </summary>
    Public Function SolverReturnItemsInList(Statement As String, CalcItem As Object) As Double
        'itemsinlist("Achieve","Know","Otherness","Worth","Quote") Achieve
        'itemsinlist("Achieve","Know","Otherness","Worth","Quote") Otherness
        'itemsinlist("#codes(a,k,o,w,q)","sep=,") Know
        'itemsinlist("a;k;o;w;q","sep="";""") Worth
        Dim sSep As String = ","
        Dim ItemsInList As Integer = 0
        Dim sCodes As String
        Dim lstSepPos As Integer
        Dim lstItemSepPos As Integer

        lstSepPos = InStr(Statement.ToLower, "#codes(")
        sCodes = ""

        If lstSepPos > 0 Then
            If lstSepPos > 0 Then
                'all this is duplicated in parsearray
                Dim sPrefix As String = Left(Statement, lstSepPos - 1)
                ' The offset 7 is the length of "#codes(". PMatch2 gives the position of the
                ' closing parenthesis in the rest, so the codes are the text in between. The
                ' statement is rebuilt without the block, and if no close is found it is left
                ' unchanged.
                Dim sRest As String = Mid(Statement, lstSepPos + 7)
                lstItemSepPos = PMatch2(sRest)
                If lstItemSepPos > 0 Then
                    sCodes = Left(sRest, lstItemSepPos - 1)
                    sRest = Mid(sRest, lstItemSepPos + 1)
                    Statement = sPrefix + sRest
                End If
            End If
        End If
        If sCodes <> "" Then
            Dim s1 As String
            For Each s1 In ParseArray(sCodes, ",", ParserMatch.BracesParensQuotes)
                If s1 Is Nothing Then Continue For
                If s1 = "" Then Continue For
                If s1.ToLower.StartsWith("sep=") Then
                    ' Everything after the four characters "sep=" becomes the separator, with
                    ' enclosing quotes or braces stripped.
                    sSep = Mid(s1, 5)
                    If InQuotes(sSep) Then RemoveQuotes(sSep)
                    If InBraces(sSep) Then RemoveBraces(sSep)
                End If
            Next
        End If
        Dim arrItems() As String = ParseArray(Statement, sSep, ParserMatch.BracesParensQuotes)
        ' The count is the upper bound because the split results are read from element 1.
        ItemsInList = UBound(arrItems)
        Return ItemsInList
    End Function
    ''' <summary>
    ''' With one argument it returns a whole number from 1 to that value, and with two, from low to
    ''' high, both ends included, because Random.Next excludes its upper bound. So random(3, 6)
    ''' calls Next(3, 7), and random(6) calls Next(1, 7).
    ''' </summary>
    Public Function SolverReturnRandom(ItemList As String, CalcItem As Object) As Double
        'x = random(low, high)
        'it logically uses a rounded up or down whole value, no subdivision values, and includes the limit values defined

        Dim rndNum As Random = SolverRandom
        Dim sSep As String = ","
        Dim dieLow As Integer
        Dim dieHigh As Integer
        Dim currRandomValue As Integer = 0
        Dim arrDieRolls() As String = ParseArray(ItemList, sSep, ParserMatch.BracesParensQuotes)
        Dim DieCount As Integer
        DieCount = UBound(arrDieRolls)

        ' More than two arguments are rejected, and LastRandom is reset to 0.
        If DieCount > 2 Then
            Notify("Wrongly formed @random() function: " + ItemList, Priority.Red)
            Notify("Template for integer 1 to max: @random(<max>)", Priority.None)
            Notify("Template for integer min to max : @random(<min>, <max>)", Priority.None)
            LastRandom = 0
            Return 0
        End If

        RemoveQuotes(arrDieRolls(1))
        RemoveBraces(arrDieRolls(1))
        dieLow = CInt(Solver(arrDieRolls(1), CalcItem))
        If DieCount = 2 Then
            RemoveQuotes(arrDieRolls(2))
            RemoveBraces(arrDieRolls(2))
            dieHigh = CInt(Solver(arrDieRolls(2), CalcItem))
            ' A high limit below 1 is raised to 1. A low limit above high + 1 makes Next throw,
            ' which the Catch turns into 0.
            If dieHigh < 1 Then dieHigh = 1
            Try
                currRandomValue = rndNum.Next(dieLow, dieHigh + 1)
            Catch ex As Exception
                currRandomValue = 0
            End Try
        Else
            Try
                ' random(0) calls Next(1, 1), which returns 1. A negative maximum makes Next
                ' throw, giving 0.
                currRandomValue = rndNum.Next(1, dieLow + 1)
            Catch ex As Exception
                currRandomValue = 0
            End Try
        End If
        ' Each successful or failed draw is stored in LastRandom as well as returned.
        LastRandom = currRandomValue
        Return currRandomValue

    End Function
#End Region

End Module
