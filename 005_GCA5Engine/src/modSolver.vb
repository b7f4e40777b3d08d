' Turns a definition expression into a number, evaluated for the item passed as CalcItem. Solver
' first returns plain numbers directly and checks the root character's token cache, keyed by the
' expression's original text. It then applies % substitutions and $ text functions and replaces
' each @function(...) call, one per pass, with the value from its SolverReturn handler. Finally it
' splits the text on operators, turns each operand into a number through GetItemVal, rejoins and
' evaluates it, and caches the result unless the expression holds a term whose value can change.
' SolverForDefaults resolves a leading "key??tag" default reference, applies the rule-of limit,
' and hands the rebuilt text to Solver.
#If Not PocketPC Then
Imports System.Drawing
Imports System.Windows.Forms
#End If

Partial Public Module modSolver
    ''' <summary>
    ''' These roll and random fields are kept at module level so their values last between separate
    ''' Solver calls; nothing in the functions below reads or writes them.
    ''' </summary>
    Private LastRoll As Int32 = 0
    Private LastRandom As Int32 = 0
    Private LastRollValues As String = "0"
    Private NamedRollResults As New Dictionary(Of String, Int32)
    Private NamedRandomResults As New Dictionary(Of String, Int32)
    Private NamedRollValuesResults As New Dictionary(Of String, String)
    ' One generator for every roll and random call: generators made one after another within the
    ' same clock tick would share a time-based seed and give the same numbers.
    Private SolverRandom As New Random()
    ''' <summary>
    ''' A .NET custom format of "0." plus 339 optional digits. It writes a Double in fixed notation
    ''' instead of exponent form, so 1E+20 becomes "100000000000000000000" and the operator split
    ''' never sees an "E".
    ''' </summary>
    Public MegaValueFixer As String = "0." & StrDup(339, "#")
    ''' <summary>
    ''' Cleared at the start of each Solver call and set when there is no owning character. When
    ''' set, Solver returns before it reaches the cache.
    ''' </summary>
    Private NoCache As Boolean



    ''' <summary>
    ''' Returns 0 for empty input and for bad parenthesis data. Plain numbers and numeric
    ''' percentages come back without any cache lookup or caching.
    ''' </summary>
    Public Function Solver(ByVal Expression As String, ByVal CalcItem As Object) As Double
        'This is what is called to evaluate a definition.

        Dim NewToken As New Token
        Dim OriginalString As String
        Dim ParseString As String
        Dim Parameters As String
        Dim Parameter1 As String
        Dim ToEvaluate As String
        Dim L As Int32
        Dim ReplaceString As String
        Dim ChangeSearch As String
        Dim C As GCACharacter
        Dim i As Integer
        Dim ToParse As Parser = New Parser
        Dim ReturnValue As Double
        If String.IsNullOrWhiteSpace(Expression) Then Return 0
        If IsNumeric(Expression) Then Return Val(Expression)
        ' A numeric percentage returns its number unchanged, not divided by 100: "12.5%" gives
        ' 12.5.
        If Expression.EndsWith("%") Then
            Dim T As String = RemoveFromEnd(Expression, "%", True)
            If IsNumeric(T) Then Return Val(T)
        End If
        OriginalString = Expression
        NoCache = False
        ' The cache lives on the root owner character. With no character, the lookup here and the
        ' caching at the end are both skipped.
        C = RootOwnerChar(CalcItem)
        If C IsNot Nothing Then
            'This returns a cached result, if there is one.
            If C.CachedTokens.Contains(Expression) Then
                ReturnValue = C.CachedTokens.Item(Expression).Value
                Return ReturnValue
            Else
                NewToken = New Token
                NewToken.p = OriginalString
            End If
        End If
        'Here we pick out most of the special variables and put our other maneuvers into place.
        If Strings.InStr(1, Expression, "%") > 0 Then SpecialCaseSubstitutions(Expression, CalcItem)
        ' Any $ text functions are resolved to text first, so the @ scan below works on
        ' already-substituted text.
        If Strings.InStr(1, Expression, "$") > 0 Then Expression = TextFunctionSolver(Expression, CalcItem)
        L = InStr(Expression, "@")
        Do Until L = 0
            'If we have a function, it is in @function(parameters) format.
            'To evaluate this, I find the full parentheses section for (parameters).  These are the param.
            'Once I find parameters, work back to find the function, which should be just before.
            'Once I have a function, I can run it with its actual parameters.
            'Stash all our lefts and evaluate our textual portion.
            ToEvaluate = Strings.Left(Expression, L - 1)
            ParseString = Strings.Mid(Expression, L)
            L = Strings.InStr(ParseString, "(")
            If L > 0 Then
                Parameter1 = Strings.Trim(Strings.Left(ParseString, L - 1))
                ParseString = Strings.Mid(ParseString, L)
                ' PMatch gives the position of the matching closing bracket within ParseString.
                ' Left(L-1) therefore drops that bracket, and Mid(L+1) keeps whatever follows the
                ' call.
                L = PMatch(ParseString, MatchContainers.BracesParensQuotes)
                ' With no matching bracket, the user is told and 0 is returned. Nothing is cached.
                If L = 0 Then
                    Notify("Solver was trying to process an expression in '" & CalcItem.FullName & "' and encountered bad data, often a rogue quote mark or missing parenthesis.", Priority.Red)
                    Notify("This was the expression being evaluated:", Priority.Blue)
                    Notify(Indent(1) & OriginalString, Priority.Green)
                    Notify("The evaluation of this expression was not finished, and was instead returned as 0.", Priority.Blue)
                    Return 0
                End If
                Parameters = Strings.Mid(ParseString, L + 1)
                ParseString = Strings.Left(ParseString, L - 1)
                ParseString = Strings.Trim(Strings.Mid(ParseString, 2))
                ' Function names are matched without regard to case, and several have alias
                ' spellings. Each handler gets only the inner parameter text, without its outer
                ' parentheses.
                Select Case LCase(Parameter1)
                    Case "@max"
                        ReturnValue = SolverReturnMax(ParseString, CalcItem)
                    Case "@min"
                        ReturnValue = SolverReturnMin(ParseString, CalcItem)
                    Case "@iseven"
                        ReturnValue = SolverReturnIsEven(ParseString, CalcItem)
                    Case "@if"
                        ReturnValue = SolverReturnIfExpanded(ParseString, CalcItem)
                    Case "@fac", "@factorial"
                        ReturnValue = SolverReturnFAC(ParseString, CalcItem)
                    Case "@sqr", "@sqrt"
                        ReturnValue = SolverReturnSQRT(ParseString, CalcItem)
                    Case "@power"
                        ReturnValue = SolverReturnPOWER(ParseString, CalcItem)
                    Case "@logn", "@nlog"
                        ReturnValue = SolverReturnNLOG(ParseString, CalcItem)
                    Case "@log"
                        ReturnValue = SolverReturnLOG(ParseString, CalcItem)
                    Case "@int"
                        ReturnValue = SolverReturnINT(ParseString, CalcItem)
                    Case "@fix"
                        ReturnValue = SolverReturnFIX(ParseString, CalcItem)
                    Case "@round"
                        ReturnValue = SolverReturnROUND(ParseString, CalcItem)
                    Case "@modulo"
                        ReturnValue = SolverReturnMODULO(ParseString, CalcItem)
                    Case "@ceil", "@ceiling"
                        ReturnValue = SolverReturnCEIL(ParseString, CalcItem)
                    Case "@floor"
                        ReturnValue = SolverReturnFLOOR(ParseString, CalcItem)
                    Case "@hasmod"
                        ReturnValue = SolverReturnHasMod(ParseString, CalcItem)
                    Case "@itemhasmod"
                        ReturnValue = SolverReturnItemHasMod(ParseString, CalcItem)
                    Case "@ownerhasmod"
                        ReturnValue = SolverReturnOwnerHasMod(ParseString, CalcItem)
                    Case "@hasmodincludestext"
                        ReturnValue = SolverReturnHasModIncludesText(ParseString, CalcItem)
                    Case "@hasmodincludestextmin"
                        ReturnValue = SolverReturnHasModIncludesTextMin(ParseString, CalcItem)
                    Case "@hasmodwithtag"
                        ReturnValue = SolverReturnHasModWithTag(ParseString, CalcItem)
                    Case "@hasmodwithtagmin"
                        ReturnValue = SolverReturnHasModWithTagMin(ParseString, CalcItem)
                    Case "@hasmodwithtagvalue"
                        ReturnValue = SolverReturnHasModWithTagValue(ParseString, CalcItem)
                    Case "@hasmodwithtagvaluemin"
                        ReturnValue = SolverReturnHasModWithTagValueMin(ParseString, CalcItem)
                    Case "@totalchildrentag"
                        ReturnValue = SolverReturnTotalChildrenTag(ParseString, CalcItem)
                    Case "@totalownerchildrentag"
                        ReturnValue = SolverReturnTotalOwnerChildrenTag(ParseString, CalcItem)
                    Case "@sametext"
                        ReturnValue = SolverReturnSameText(ParseString, CalcItem)
                    Case "@textisintext"
                        ReturnValue = SolverReturnTextIsInText(ParseString, CalcItem)
                    Case "@textisinlist"
                        ReturnValue = SolverReturnTextIsInList(ParseString, CalcItem)
                    Case "@textisinlistalt"
                        ReturnValue = SolverReturnTextIsInListAlt(ParseString, CalcItem)
                    Case "@len"
                        ReturnValue = SolverReturnLen(ParseString, CalcItem)
                    Case "@endswith"
                        ReturnValue = SolverReturnEndsWith(ParseString, CalcItem)
                    Case "@startswith"
                        ReturnValue = SolverReturnStartsWith(ParseString, CalcItem)
                    Case "@indexedvalue"
                        ReturnValue = SolverReturnIndexedValue(ParseString, CalcItem)
                    Case "@textindexedvalue"
                        ReturnValue = SolverReturnTextIndexedValue(ParseString, CalcItem)
                    Case "@baseswdice"
                        ReturnValue = SolverReturnBaseSWDice(ParseString, CalcItem)
                    Case "@basethdice"
                        ReturnValue = SolverReturnBaseTHDice(ParseString, CalcItem)
                    Case "@bonusadds"
                        ReturnValue = SolverReturnBonusAdds(ParseString, CalcItem)
                    Case "@bonusmults"
                        ReturnValue = SolverReturnBonusMults(ParseString, CalcItem)
                    Case "@random"
                        ReturnValue = SolverReturnRandom(ParseString, CalcItem)
                    Case "@roll"
                        ReturnValue = SolverReturnRoll(ParseString, CalcItem)
                    Case "@lastroll"
                        ReturnValue = SolverReturnLastRoll(ParseString, CalcItem)
                    Case "@lastrandom"
                        ReturnValue = SolverReturnLastRandom(ParseString, CalcItem)
                    Case "@namedrandom"
                        ReturnValue = SolverReturnNamedRandom(ParseString, CalcItem)
                    Case "@namedroll"
                        ReturnValue = SolverReturnNamedRoll(ParseString, CalcItem)
                    Case "@lastnamedrandom"
                        ReturnValue = SolverReturnLastNamedRandom(ParseString, CalcItem)
                    Case "@lastnamedroll"
                        ReturnValue = SolverReturnLastNamedRoll(ParseString, CalcItem)
                    Case "@itemsinlist"
                        ReturnValue = SolverReturnItemsInList(ParseString, CalcItem)
                    Case "@itemsinlibrarygroup"
                        ReturnValue = SolverReturnItemsInLibraryGroup(ParseString, CalcItem)
                    Case "@itemsinlibrarylist"
                        ReturnValue = SolverReturnItemsInLibraryList(ParseString, CalcItem)
                    ' An unknown function name is reported and counts as 0, so the rest of the
                    ' expression still evaluates.
                    Case Else
                        ReturnValue = 0
                        Notify("Solver was trying to process an expression in '" & CalcItem.FullName & "' and encountered an unknown function '" & Parameter1 & "', which was evaluated as 0.", Priority.Red)
                End Select
                ' Str always writes a "." decimal point and puts a leading space before
                ' non-negative values. In the example, 4 becomes " 4", which leaves "2+ 4*5".
                ReplaceString = Str(ReturnValue)
                If InStr(ReplaceString, "E") > 0 Then ReplaceString = ReturnValue.ToString(MegaValueFixer)
                Expression = ToEvaluate & ReplaceString & Parameters
            Else
                ' An "@" with no "(" after it ends the loop. That text goes on to the operand
                ' stage unchanged.
                Exit Do
            End If
            ' The scan restarts from the beginning of the rebuilt string, so each pass removes one
            ' call until no "@" is left.
            L = InStr(Expression, "@")
        Loop

        'At this point, I can solve the entire string, as all functions will have been replaced with their values.
        'I do still need some special case protection however, like large numbers being returned in exponential notation.

        ToParse.ParseWithMatching(Expression, "()+-/*=><&|^\", ParserMatch.QuotesBraces)

        ' Both arrays are used from index 1, and slot 0 is unused. Separators(i) is the operator
        ' after field i, and the last field has no separator. "2+ 4*5" gives the fields 2, 4, 5
        ' and the separators +, *.
        Dim Reversers(ToParse.NumFields) As Object
        Dim Separators(ToParse.NumFields - 1) As Object
        For i = 1 To UBound(Reversers)
            'Analyze our individual Reversers by sorting them.
            Reversers(i) = Strings.Trim(ToParse.Field(i))
            If i <> UBound(Reversers) Then
                Separators(i) = ToParse.Sep(i)
            End If
        Next

        ' Each non-empty operand, with its quotes and braces removed, is replaced by its numeric
        ' value from GetItemVal, so a name becomes a number. Empty fields, such as the gap between
        ' "(" and "(", stay empty.
        For i = 1 To UBound(Reversers)
            ChangeSearch = CStr(Reversers(i))
            RemoveQuotes(ChangeSearch)
            RemoveBraces(ChangeSearch)
            ChangeSearch = Strings.Trim(ChangeSearch)
            If ChangeSearch <> "" Then
                Reversers(i) = Str(GetItemVal(ChangeSearch, CalcItem))
            End If
        Next

        ' Rebuilds the expression from the values and the original operators, in their original
        ' order.
        ChangeSearch = ""
        For i = 1 To UBound(Reversers)
            If i = UBound(Reversers) Then
                ChangeSearch &= Reversers(i)
            Else
                ChangeSearch &= Reversers(i) & Separators(i)
            End If
        Next

        ' By this point the text holds only numbers and operators.
        ReturnValue = Evaluate(ChangeSearch)
        If C Is Nothing Then NoCache = True
        If NoCache Then Return ReturnValue

        'We get to cache our result unless certain terms are in the original string.
        Dim tString As String = LCase(OriginalString)
        'We don't get to cache our result if we have Bonus evaluations in progress, or certain terms in our equation.
        If InStr(1, tString, "me::") <> 0 Then Return ReturnValue
        If InStr(1, tString, "char::") <> 0 Then Return ReturnValue
        If InStr(1, tString, "owner::") <> 0 Then Return ReturnValue
        If InStr(1, tString, "@hasmod") <> 0 Then Return ReturnValue
        If InStr(1, tString, "@ownerhasmod") <> 0 Then Return ReturnValue
        If InStr(1, tString, "@itemhasmod") <> 0 Then Return ReturnValue
        If InStr(1, tString, "%level") <> 0 Then Return ReturnValue
        If InStr(1, tString, "%count") <> 0 Then Return ReturnValue
        If InStr(1, tString, "textvalue(") <> 0 Then Return ReturnValue
        If InStr(1, tString, "prereq") <> 0 Then Return ReturnValue
        If InStr(1, tString, "lowprereq") <> 0 Then Return ReturnValue
        If InStr(1, tString, "default") <> 0 Then Return ReturnValue
        If InStr(1, tString, "@bonusadds") <> 0 Then Return ReturnValue
        If InStr(1, tString, "@bonusmults") <> 0 Then Return ReturnValue
        If InStr(1, tString, "@random") <> 0 Then Return ReturnValue
        If InStr(1, tString, "@roll") <> 0 Then Return ReturnValue
        If InStr(1, tString, "@named") <> 0 Then Return ReturnValue
        If InStr(1, tString, "@last") <> 0 Then Return ReturnValue
        If InStr(1, tString, "@itemsinlist") <> 0 Then Return ReturnValue
        If InStr(1, tString, "@itemsinlibrarygroup") <> 0 Then Return ReturnValue
        If InStr(1, tString, "@itemsinlibrarylist") <> 0 Then Return ReturnValue
        ' Stores the result under the original expression, so the next call with the same text
        ' returns it at the cache check near the top.
        NewToken.ReferenceKey = "k0"
        NewToken.Value = ReturnValue
        C.CachedTokens.Add(NewToken, NewToken.p)
        Return ReturnValue
    End Function

    ''' <summary>
    ''' The first operand may be a "key??tag" default reference. Its item's name and key come back
    ''' through DefaultedFrom and DefaultedFromKey, and its tag value is used in the arithmetic.
    ''' When there is no "??", DefaultedFromKey stays 0 and DefaultedFrom holds the raw first
    ''' operand.
    ''' </summary>
    Public Function SolverForDefaults(ByVal Equation As String, ByRef DefaultedFrom As String, ByRef DefaultedFromKey As Int64, ByVal CalcItem As Object) As Double
        Dim Reversers() As String
        Dim Separators() As String
        Dim i As Int32
        Dim ToParse As Parser = New Parser
        Dim tstring As String
        Dim tChar As GCACharacter = RootOwnerChar(CalcItem)
        Dim Defaulter As String
        Dim tTrait As GCATrait
        Dim Limit As Int32
        Dim Cutoff As Int32
        If String.IsNullOrWhiteSpace(Equation) Then Return 0
        '------------------------------------------------------------
        'Adding an evaluation for Specialty%name%designation items.
        '------------------------------------------------------------
        Dim NewString As String = Equation
        ' Substitutions come first so that designation text is in place before the operator split.
        If Strings.InStr(1, NewString, "%") > 0 Then SpecialCaseSubstitutions(NewString, CalcItem)
        ToParse.ParseWithMatching(NewString, "()+-/*=><&|^\", ParserMatch.QuotesBraces)
        ReDim Reversers(ToParse.NumFields)
        ReDim Separators(ToParse.NumFields - 1)
        For i = 1 To UBound(Reversers)
            'Analyze our individual Reversers by sorting them.
            Reversers(i) = Strings.Trim(ToParse.Field(i))
            If i <> UBound(Reversers) Then
                Separators(i) = ToParse.Sep(i)
            End If
        Next
        DefaultedFromKey = 0
        For i = 1 To UBound(Reversers)
            NewString = Reversers(i)
            RemoveQuotes(NewString)
            RemoveBraces(NewString)
            If i = 1 Then
                DefaultedFrom = NewString
            End If
            NewString = Strings.Trim(NewString)
            ' Every operand except the first is solved on its own through Solver. The first is
            ' left as it stands, because it may be a default reference and not an expression.
            If NewString <> "" AndAlso i <> 1 Then
                Reversers(i) = Str(Solver(NewString, CalcItem))
            End If
        Next
        ' The text before "??" must be the item's key. The item is then fetched as "k" plus that
        ' key from the character's items.
        i = InStr(DefaultedFrom, "??")
        If i > 0 Then
            Defaulter = Strings.Trim(Strings.Mid(DefaultedFrom, i + 2))
            DefaultedFromKey = Left(DefaultedFrom, i - 1)
            tstring = "k" & CStr(DefaultedFromKey)
            DefaultedFrom = tChar.Items.Item(tstring).FullName
            tTrait = tChar.Items.Item(tstring)
            Limit = 0
            If Defaulter = "" Then
                'Determine the defaulter by looking at our referenced item.
                Select Case tTrait.ItemType
                    Case TraitTypes.Stats
                        Defaulter = "score"
                        Limit = tChar.Settings.RuleOf
                        ' A score above RuleOf, on an item whose Maneuver is not 1, may raise the
                        ' limit by its raiseruleof tag. For example, RuleOf 13 with raiseruleof 2
                        ' gives a limit of 15.
                        If Val(tTrait.TagItem(Defaulter)) > tChar.Settings.RuleOf AndAlso tTrait.Maneuver <> 1 Then
                            With tTrait
                                Cutoff = Val(.TagItem("raiseruleof"))
                                If Cutoff > 0 Then
                                    'The user is requesting we raise the natural limits of default.  Do that here.
                                    Limit = tChar.Settings.RuleOf + Cutoff
                                End If
                            End With
                        End If
                    Case Else
                        Defaulter = "baselevel"
                End Select
            Else
                'Strip any item reference prefix from the defaulter.
                i = InStr(Defaulter, "::")
                If i <> 0 Then
                    Defaulter = Strings.Mid(Defaulter, i + 2)
                End If

            End If
            '------------------------------------------------------
            'Check our rules of 13 to see if we are to limit value.
            If tChar.Settings.GlobalRuleOf And Limit = 0 Then
                Limit = tChar.Settings.RuleOf
                If Val(tChar.Items.Item(tstring).TagItem(Defaulter)) > tChar.Settings.RuleOf Then
                    With tChar.Items.Item(tstring)
                        Cutoff = Val(.TagItem("raiseruleof"))
                        If Cutoff > 0 Then
                            'The user is requesting we raise the natural limits of default.  Do that here.
                            Limit = tChar.Settings.RuleOf + Cutoff
                        End If
                    End With
                End If
            End If
            ' The reference text is replaced by the text of the referenced item's tag.
            Reversers(1) = tChar.Items.Item(tstring).TagItem(Defaulter)
            ' And binds tighter than Or here. So a "score" tag is clamped whenever a limit is set,
            ' while "baselevel" is clamped only under the global rule. A score of 16 against a
            ' limit of 15 becomes "15".
            If Limit > 0 And Defaulter = "score" Or Defaulter = "baselevel" And tChar.Settings.GlobalRuleOf And Limit > 0 Then
                If Val(Reversers(1)) > Limit Then

                    Reversers(1) = "" & Limit
                End If
            End If

        End If
        NewString = ""
        For i = 1 To UBound(Reversers)
            If i = UBound(Reversers) Then
                NewString &= Reversers(i)
            Else
                NewString &= Reversers(i) & Separators(i)
            End If
        Next
        ' The rebuilt text, with the default replaced by a number, goes through the full Solver,
        ' including its cache rules.
        Return Solver(NewString, CalcItem)
    End Function

    ''' <summary>
    ''' Returns text, not a number. Solver calls this when an expression contains "$", and it
    ''' applies substitutions when either "%" or "$" is present before running the text functions.
    ''' </summary>
    Public Function TextFunctionSolver(ByVal Expression As String, ByVal CalcItem As Object) As String
        'This is what is called to evaluate a definition.
        If String.IsNullOrWhiteSpace(Expression) Then Return ""
        If Strings.InStr(1, Expression, "%") > 0 OrElse Strings.InStr(1, Expression, "$") > 0 Then SpecialCaseSubstitutions(Expression, CalcItem)
        Expression = TextFunctions(Expression, CalcItem)
        Return Expression
    End Function

End Module
