Partial Public Module modSolver

    ''' <summary>
    ''' Replaces each text function "$name(parameters)" in Expression by its text: $eval and
    ''' $solver give the solved number, $if(x then a else b) the text chosen by x, $bonusstrings
    ''' the string bonuses aimed at a tag, $textvalue and $val the text value of an item or tag.
    ''' Parameters are worked out first, so functions nest. Any other "$" text is left as it is.
    ''' </summary>
    Public Function TextFunctions(ByVal Expression As String, ByVal CalcItem As Object) As String
        Dim Pos As Integer = InStr(Expression, "$")
        Do While Pos > 0
            Dim Opener As Integer = InStr(Pos, Expression, "(")
            If Opener = 0 Then Exit Do
            Dim FunctionName As String = LCase(Mid(Expression, Pos + 1, Opener - Pos - 1))
            Dim Closer As Integer = 0
            Select Case FunctionName
                Case "eval", "solver", "if", "bonusstrings", "textvalue", "val"
                    Closer = PMatch2(Mid(Expression, Opener + 1), MatchContainers.BracesParensQuotes)
            End Select
            If Closer = 0 Then
                Pos = InStr(Pos + 1, Expression, "$")
                Continue Do
            End If

            Dim Params As String = TextFunctions(Mid(Expression, Opener + 1, Closer - 1), CalcItem)
            Dim Result As String
            Select Case FunctionName
                Case "eval", "solver"
                    Result = OutNumberShorter(Solver(Params, CalcItem))
                Case "if"
                    Result = TextReturnIf(Params, CalcItem)
                Case "bonusstrings"
                    Result = TextReturnBonusStrings(Params, CalcItem)
                Case Else
                    Result = GetItemTextVal(Params, CalcItem)
            End Select
            Expression = Left(Expression, Pos - 1) & Result & Mid(Expression, Opener + Closer + 1)
            Pos = InStr(Pos + Len(Result), Expression, "$")
        Loop
        Return Expression
    End Function

    ''' <summary>
    ''' $if(expression then text else alttext): the text when the expression solves to non-zero,
    ''' otherwise the alternative ("" when there is no else).
    ''' </summary>
    Private Function TextReturnIf(ByVal Statement As String, ByVal CalcItem As Object) As String
        Dim IfParser As New Parser
        IfParser.LongParseWithMatching(Statement, " then ", ParserMatch.Parens)
        If IfParser.LongNumFields <> 2 Then
            Notify("Wrongly formed $if() function: " & Statement, Priority.Red)
            Notify("Template: $if(<expression> then <text> else <alttext>)", Priority.None)
            Return ""
        End If
        Dim Test As String = IfParser.LongField(1)
        IfParser.LongParseWithMatching(IfParser.LongField(2), " else ", ParserMatch.Parens)
        Dim Result As String
        If Solver(Test, CalcItem) <> 0 Then
            Result = IfParser.LongField(1)
        ElseIf IfParser.LongNumFields > 1 Then
            Result = IfParser.LongField(2)
        Else
            Result = ""
        End If
        Result = Trim(Result)
        RemoveQuotes(Result)
        RemoveBraces(Result)
        Return Result
    End Function

End Module

Partial Public Class Token
    ''' <summary>
    ''' The expression text the token caches a value for; the same as Token.
    ''' </summary>
    Public Property p() As String
        Get
            Return Token
        End Get
        Set(ByVal value As String)
            Token = value
        End Set
    End Property
End Class
