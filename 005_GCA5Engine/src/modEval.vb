' Evaluates an arithmetic, comparison or logical expression held in a string and returns a Double,
' working entirely by rewriting the text. Evaluate strips whitespace and redundant signs, then
' solves each parenthesised part by calling itself. It then runs one pass per precedence tier: ^,
' then * / \ MOD, then + -, then >= <= <>, then > < =, then | &. Each pass finds the leftmost
' operator, uses Splits to cut the number operands out of the text on either side, and puts the
' result back as text. Malformed input makes Evaluate return 0 and sets a per-thread failure flag.
Option Strict Off
Option Explicit On

Public Module modEval

    ''' <summary>
    ''' Failure flag kept per thread, so evaluations on other threads cannot change it. It is set
    ''' only at GetOut and is cleared before each recursive call, so that a failure inside
    ''' parentheses makes the enclosing call fail too.
    ''' </summary>
    <System.ThreadStatic> Private EvalFailed As Boolean

    ' MathParser
    Public Function Evaluate(ByVal Equation As String) As Double
        Dim LP As Integer
        Dim outval As Double
        Dim rv As Double
        Dim first As Double
        Dim second As Double
        Dim PosOfOp As Integer
        Dim RightO As Integer
        Dim NewLeft, NewRight As String
        Dim TempCh As String
        ' These codes tell Splits whether a leading "-" may belong to the right operand. Minus and
        ' Logic behave the same there; Plus does not allow it.
        Const Plus As Integer = 1
        Const Minus As Integer = 2
        Const Logic As Integer = 3
        Dim pos() As Integer

        ' Evaluate mutates its own copy of the text throughout. Compacting first means operators
        ' and numbers are adjacent, e.g. "2 * 3" becomes "2*3".
        Equation = CompactBas(Equation)
        RemoveDoubleSigns(Equation)
        If Left(Equation, 1) = "+" Then Equation = Mid(Equation, 2)
        ' The text is already a single number when Str reproduces it at the same length. "12"
        ' gives "12" and returns 12. "3+4" gives "3", whose length of 1 differs from 3, so parsing
        ' continues.
        If Len(Equation) = Len(Trim(Str(Val(Equation)))) Then Return Val(Equation)
        LP = InCount(Equation, "(")
        ' Unbalanced parentheses skip all passes and fall through to GetOut, returning 0.
        If LP = InCount(Equation, ")") Then
            ' convert things in parens
            PosOfOp = InStr(Equation, "(")
            ' Each opening parenthesis, from the left, has its contents evaluated recursively and
            ' is replaced by the result. The loop ends when no "(" remains.
            While PosOfOp
                NewLeft = Left(Equation, PosOfOp - 1)
                TempCh = Mid(Equation, PosOfOp)
                RightO = PMatch(TempCh)
                If RightO = 0 Then GoTo GetOut
                NewRight = Mid(TempCh, RightO + 1)
                TempCh = Mid(TempCh, 2, RightO - 2)
                EvalFailed = False
                rv = Evaluate(TempCh)
                If EvalFailed Then GoTo GetOut
                ' Trim removes the leading space that Str puts on non-negative numbers, keeping
                ' the text compact for later passes.
                Equation = NewLeft & Trim(Str(rv)) & NewRight
                PosOfOp = InStr(Equation, "(")
            End While

            RemoveDoubleSigns(Equation)
            If Len(Equation) = Len(Trim(Str(Val(Equation)))) Then Return Val(Equation)

            ' convert ^
            Do
                ' Taking the leftmost "^" each time makes powers group left to right, so 2^3^2 is
                ' (2^3)^2 = 64. With Minus, Splits keeps a leading "-" at the very start with the
                ' base, so "-2^2" gives 4.
                PosOfOp = InStr(Equation, "^")
                ' An operator at the last position has no right operand, and one at position 1 has
                ' no left operand; both count as failure.
                If PosOfOp = Len(Equation) Then GoTo GetOut
                If PosOfOp = 1 Then GoTo GetOut
                If PosOfOp = 0 Then Exit Do
                NewLeft = Left(Equation, PosOfOp - 1)
                NewRight = Mid(Equation, PosOfOp + 1)
                Splits(Minus, NewLeft, NewRight, first, second)
                rv = first ^ second
                TempCh = NewLeft & Trim(Str(rv)) & NewRight
                ' If splicing left the text unchanged, no progress is possible, so the pass stops
                ' instead of looping forever.
                If Equation = TempCh Then Exit Do
                Equation = TempCh
                If Len(Equation) = Len(Trim(Str(Val(Equation)))) Then Return Val(Equation)
            Loop


            RemoveDoubleSigns(Equation)

            ' convert * / \ MOD
            Do
                ' An operator that is absent gets position Len+1, so MinInt picks the leftmost
                ' operator that is present. If none is present the result is Len+1, which ends the
                ' pass.
                ReDim pos(4)
                pos(1) = InStr(Equation, "*")
                If pos(1) = 0 Then pos(1) = Len(Equation) + 1
                pos(2) = InStr(Equation, "/")
                If pos(2) = 0 Then pos(2) = Len(Equation) + 1
                pos(3) = InStr(Equation, "\")
                If pos(3) = 0 Then pos(3) = Len(Equation) + 1
                pos(4) = InStr(Equation, "MOD")
                If pos(4) = 0 Then pos(4) = Len(Equation) + 1
                PosOfOp = MinInt(pos(1), MinInt(pos(2), MinInt(pos(3), pos(4))))
                If PosOfOp = Len(Equation) Then GoTo GetOut
                If PosOfOp = 1 Then GoTo GetOut
                If PosOfOp = Len(Equation) + 1 Then Exit Do
                NewLeft = Left(Equation, PosOfOp - 1)
                NewRight = Mid(Equation, PosOfOp + 1)
                ' "MOD" is three characters long, so the right side starts two characters later
                ' than for the single-character operators.
                If PosOfOp = pos(4) Then NewRight = Mid(Equation, PosOfOp + 3)
                Splits(Minus, NewLeft, NewRight, first, second)
                If PosOfOp = pos(1) Then
                    rv = first * second
                ElseIf PosOfOp = pos(2) Then
                    If second = 0 Then GoTo GetOut
                    rv = first / second
                ElseIf PosOfOp = pos(3) Then
                    ' "\" converts its Double operands to whole numbers, so a divisor such as 0.4
                    ' becomes 0 there. This test catches that case even though second itself is
                    ' not zero.
                    If CLng(second) = 0 Then GoTo GetOut
                    rv = first \ second
                Else
                    If second = 0 Then GoTo GetOut
                    rv = first Mod second
                End If
                TempCh = NewLeft & Trim(Str(rv)) & NewRight
                If Equation = TempCh Then Exit Do
                Equation = TempCh
                If Len(Equation) = Len(Trim(Str(Val(Equation)))) Then Return Val(Equation)
            Loop


            RemoveDoubleSigns(Equation)

            ' convert +-
            Do
                ReDim pos(2)
                pos(1) = InStr(Equation, "+")
                ' A "+" directly after an "E" that follows a digit is the exponent sign of a
                ' number written by Str, such as "1E+20". It is skipped for the next "+", but only
                ' once per scan.
                If pos(1) > 2 AndAlso Mid(Equation, pos(1) - 1, 1) = "E" AndAlso IsNumeric(Mid(Equation, pos(1) - 2, 1)) Then
                    pos(1) = InStr(pos(1) + 1, Equation, "+")
                End If

                If pos(1) = 0 Then pos(1) = Len(Equation) + 1
                ' The minus search begins at position 2, so a leading minus is treated as the sign
                ' of the first number and not as subtraction, e.g. "-7" is left alone.
                pos(2) = InStr(2, Equation, "-")
                If pos(2) > 2 AndAlso Mid(Equation, pos(2) - 1, 1) = "E" AndAlso IsNumeric(Mid(Equation, pos(2) - 2, 1)) Then
                    pos(2) = InStr(pos(2) + 1, Equation, "-")
                End If
                If pos(2) = 0 Then pos(2) = Len(Equation) + 1
                PosOfOp = MinInt(pos(1), pos(2))
                If PosOfOp = Len(Equation) Then GoTo GetOut
                If PosOfOp = Len(Equation) + 1 Then Exit Do
                NewLeft = Left(Equation, PosOfOp - 1)
                NewRight = Mid(Equation, PosOfOp + 1)
                Splits(Plus, NewLeft, NewRight, first, second)
                If PosOfOp = pos(1) Then
                    rv = first + second
                Else
                    rv = first - second
                End If
                TempCh = NewLeft & Trim(Str(rv)) & NewRight
                If Equation = TempCh Then Exit Do
                Equation = TempCh
                If Len(Equation) = Len(Trim(Str(Val(Equation)))) Then Return Val(Equation)
            Loop

            RemoveDoubleSigns(Equation)

            ' convert logic
            Do
                ReDim pos(3)
                ' Two-character comparisons are resolved in their own pass before ">", "<" and
                ' "=", so that ">=" is never split into ">" and "=".
                pos(1) = InStr(Equation, ">=")
                If pos(1) = 0 Then pos(1) = Len(Equation) + 1
                pos(2) = InStr(Equation, "<=")
                If pos(2) = 0 Then pos(2) = Len(Equation) + 1
                pos(3) = InStr(Equation, "<>")
                If pos(3) = 0 Then pos(3) = Len(Equation) + 1
                PosOfOp = MinInt(pos(1), MinInt(pos(2), pos(3)))
                If PosOfOp = Len(Equation) Then GoTo GetOut
                If PosOfOp = 1 Then GoTo GetOut
                If PosOfOp = Len(Equation) + 1 Then Exit Do
                NewLeft = Left(Equation, PosOfOp - 1)
                NewRight = Mid(Equation, PosOfOp + 2)
                Splits(Logic, NewLeft, NewRight, first, second)
                Select Case PosOfOp
                    Case pos(1)
                        ' CDbl of a Boolean gives -1 for True and 0 for False, so comparisons
                        ' leave -1 or 0 in the text, e.g. "3>=2" becomes "-1".
                        rv = CDbl(first >= second)
                    Case pos(2)
                        rv = CDbl(first <= second)
                    Case pos(3)
                        rv = CDbl(first <> second)
                End Select
                TempCh = NewLeft & Trim(Str(rv)) & NewRight
                If Equation = TempCh Then Exit Do
                Equation = TempCh
                If Len(Equation) = Len(Trim(Str(Val(Equation)))) Then Return Val(Equation)
            Loop

            RemoveDoubleSigns(Equation)

            ' convert logic
            Do
                ReDim pos(3)
                pos(1) = InStr(Equation, ">")
                If pos(1) = 0 Then pos(1) = Len(Equation) + 1
                pos(2) = InStr(Equation, "<")
                If pos(2) = 0 Then pos(2) = Len(Equation) + 1
                pos(3) = InStr(Equation, "=")
                If pos(3) = 0 Then pos(3) = Len(Equation) + 1
                PosOfOp = MinInt(pos(1), MinInt(pos(2), pos(3)))
                If PosOfOp = Len(Equation) Then GoTo GetOut
                If PosOfOp = 1 Then GoTo GetOut
                If PosOfOp = Len(Equation) + 1 Then Exit Do
                NewLeft = Left(Equation, PosOfOp - 1)
                NewRight = Mid(Equation, PosOfOp + 1)
                Splits(Logic, NewLeft, NewRight, first, second)
                Select Case PosOfOp
                    Case pos(1)
                        rv = CDbl(first > second)
                    Case pos(2)
                        rv = CDbl(first < second)
                    Case pos(3)
                        rv = CDbl(first = second)
                End Select
                TempCh = NewLeft & Trim(Str(rv)) & NewRight
                If Equation = TempCh Then Exit Do
                Equation = TempCh
                If Len(Equation) = Len(Trim(Str(Val(Equation)))) Then Return Val(Equation)
            Loop

            RemoveDoubleSigns(Equation)

            ' convert logic
            Do
                ReDim pos(2)
                pos(1) = InStr(Equation, "|")
                If pos(1) = 0 Then pos(1) = Len(Equation) + 1
                pos(2) = InStr(Equation, "&")
                If pos(2) = 0 Then pos(2) = Len(Equation) + 1
                PosOfOp = MinInt(pos(1), pos(2))
                If PosOfOp = Len(Equation) Then GoTo GetOut
                If PosOfOp = 1 Then GoTo GetOut
                If PosOfOp = Len(Equation) + 1 Then Exit Do
                NewLeft = Left(Equation, PosOfOp - 1)
                NewRight = Mid(Equation, PosOfOp + 1)
                Splits(Logic, NewLeft, NewRight, first, second)
                If PosOfOp = pos(1) Then
                    ' With Option Strict Off, Or and And on Doubles convert both operands to whole
                    ' numbers and combine them bitwise, so -1 and 0 behave as true and false.
                    rv = first Or second
                Else
                    rv = first And second
                End If
                TempCh = NewLeft & Trim(Str(rv)) & NewRight
                If Equation = TempCh Then Exit Do
                Equation = TempCh
                If Len(Equation) = Len(Trim(Str(Val(Equation)))) Then Return Val(Equation)
            Loop

            RemoveDoubleSigns(Equation)
            Return Val(Equation)
        End If

' Every failure path ends here. The caller gets 0, and EvalFailed stays set for the enclosing
' recursive call to test.
GetOut:
        EvalFailed = True
        outval = 0.0
        Equation = "%" & Equation
        Return outval
    End Function

    ''' <summary>
    ''' Splits extracts the number at the end of leftside into larg and the number at the start of
    ''' rightside into rarg. It trims both strings ByRef so that the caller can splice the result
    ''' between the remaining text.
    ''' </summary>
    Public Sub Splits(ByVal Op As Integer, ByRef leftside As String, ByRef rightside As String,
                      ByRef larg As Double, ByRef rarg As Double)
        Const Plus As Integer = 1
        Const Minus As Integer = 2
        Const Logic As Integer = 3
        Dim TempCh As String
        Dim NumSet As String
        Dim ValidSet As String
        Dim startpos As Integer
        Dim Countl As Integer
        Dim Countr As Integer

        ' Calculates leftarg and rightarg of the leftside and rightside strings
        NumSet = "0123456789DE."

        ' Scans leftside backward from its last character over digits, ".", "D" and "E" to find
        ' where the left operand begins.
        startpos = Len(leftside) + 1

        Do While True
            startpos = startpos - 1
            If startpos < 1 Then
                Countl = 1
                Exit Do
            End If
            TempCh = Mid(leftside, startpos, 1)
            ' A "-" only counts as part of the left number when it is the very first character,
            ' e.g. "-2" in "-2^2". Otherwise it is an operator that stays in leftside.
            If startpos = 1 And TempCh = "-" Then
                Countl = startpos
                Exit Do
            End If
            ' An exponent sign preceded by "E" is stepped over, together with the "E", so a number
            ' like "1E-5" is kept whole.
            If (TempCh = "+" Or TempCh = "-") AndAlso startpos - 1 > 1 AndAlso Mid(leftside, startpos - 1, 1) = "E" Then
                startpos = startpos - 2
                If startpos < 1 Then
                    Countl = 1
                    Exit Do
                End If
                TempCh = Mid(leftside, startpos, 1)
                If startpos = 1 And TempCh = "-" Then
                    Countl = startpos
                    Exit Do
                End If
            End If

            If InStr(NumSet, TempCh) = 0 Then
                Countl = startpos + 1
                Exit Do
            End If
        Loop

        ' Example: with leftside "3-5" in the * pass, the scan stops at "-", so Countl is 3, larg
        ' is 5 and leftside becomes "3-". Later "3-10" is handled by the + - pass.
        larg = Val(Mid(leftside, Countl, Len(leftside) - Countl + 1))
        leftside = Left(leftside, Countl - 1)

        startpos = 0

        Countr = 0

        ' Countr is set to the full length on each step, so if the scan runs off the end, the
        ' whole of rightside is the operand.
        Do While True
            startpos = startpos + 1
            If startpos > Len(rightside) Then Exit Do
            Countr = Len(rightside)
            TempCh = Mid(rightside, startpos, 1)

            ' Outside the + - pass a right operand may carry its own minus, as in "2*-3". The + -
            ' pass needs no such sign, because RemoveDoubleSigns has already folded "+-" into "-".
            If Op = Plus Then
                ValidSet = NumSet
            Else
                ValidSet = NumSet & "-"
            End If

            ' "E" followed by a sign and at least one more character is an exponent, so the scan
            ' jumps past the sign.
            If TempCh = "E" AndAlso startpos + 1 < Len(rightside) AndAlso (Mid(rightside, startpos + 1, 1) = "-" Or Mid(rightside, startpos + 1, 1) = "+") Then
                startpos = startpos + 2
                If startpos > Len(rightside) Then Exit Do
                Countr = Len(rightside)
                TempCh = Mid(rightside, startpos, 1)
            End If
            If (InStr(ValidSet, TempCh) = 0) Then
                Countr = startpos - 1
                Exit Do
            ElseIf Op <> Plus Then
                ' A "-" is accepted only as the first character of the right operand. A later one
                ' starts the next term.
                If (InStr("-", TempCh) <> 0) AndAlso startpos <> 1 Then
                    Countr = startpos - 1
                    Exit Do
                End If
            End If
        Loop
        ' An empty rightside leaves Countr at 0, so rarg is Val("") = 0 and rightside stays empty.
        rarg = Val(Left(rightside, Countr))
        rightside = Mid(rightside, Countr + 1)
    End Sub

    Public Function MaxInt(ByVal Value1 As Integer, ByVal Value2 As Integer) As Integer
        If Value1 >= Value2 Then Return Value1
        Return Value2
    End Function

    ''' <summary>
    ''' Returns Value1 on a tie. Evaluate relies on this only to pick the leftmost operator
    ''' position.
    ''' </summary>
    Public Function MinInt(ByVal Value1 As Integer, ByVal Value2 As Integer) As Integer
        If Value1 <= Value2 Then Return Value1
        Return Value2
    End Function

    ''' <summary>
    ''' Folds adjacent sign pairs to a single sign, repeating until none of each kind remains.
    ''' Example: "3---2" becomes "3+-2" in the "--" step and then "3-2" in the "+-" step, giving 1
    ''' as intended.
    ''' </summary>
    Public Sub RemoveDoubleSigns(ByRef temp As String)
        Dim pos As Integer
        pos = InStr(temp, "++")
        While pos <> 0
            temp = Left(temp, pos - 1) & "+" & Mid(temp, pos + 2)
            pos = InStr(temp, "++")
        End While
        pos = InStr(temp, "--")
        While pos <> 0
            temp = Left(temp, pos - 1) & "+" & Mid(temp, pos + 2)
            pos = InStr(temp, "--")
        End While
        pos = InStr(temp, "-+")
        While pos <> 0
            temp = Left(temp, pos - 1) & "-" & Mid(temp, pos + 2)
            pos = InStr(temp, "-+")
        End While
        pos = InStr(temp, "+-")
        While pos <> 0
            temp = Left(temp, pos - 1) & "-" & Mid(temp, pos + 2)
            pos = InStr(temp, "+-")
        End While
    End Sub

    ''' <summary>
    ''' Trims the text, then deletes every space, tab, carriage return and line feed, including
    ''' those inside the text, so "M O D" becomes "MOD".
    ''' </summary>
    Public Function CompactBas(ByVal old As String) As String
        Dim pos As Integer
        Dim newt As String
        newt = old.Trim
        pos = InStr(newt, " ")
        While pos > 0
            newt = Left(newt, pos - 1) & Mid(newt, pos + 1)
            pos = InStr(newt, " ")
        End While
        pos = InStr(newt, vbTab)
        While pos > 0
            newt = Left(newt, pos - 1) & Mid(newt, pos + 1)
            pos = InStr(newt, vbTab)
        End While
        pos = InStr(newt, vbCr)
        While pos > 0
            newt = Left(newt, pos - 1) & Mid(newt, pos + 1)
            pos = InStr(newt, vbCr)
        End While
        pos = InStr(newt, vbLf)
        While pos > 0
            newt = Left(newt, pos - 1) & Mid(newt, pos + 1)
            pos = InStr(newt, vbLf)
        End While
        Return newt
    End Function

End Module
