' Computes the displayed parry, range and reach strings for an attack mode and decides whether a
' given Bonus reaches this trait. The Calc functions combine a base formula string with a bonus
' string, a numeric bonus and a multiplier. They substitute mode-specific tokens through
' privCalcCharDamageSpecialCaseSubs, evaluate the result with TextFunctionSolver or Solver against
' this trait, and then reattach distance units, U/F markers or reach ranges. BonusAppliesByRef
' matches on the bonus's TargetType: positive values are compared with ItemType, -1 to -4 mean
' owner, me, parent and child, and anything else goes to the prefix/name matching in
' UnmarkedBonusAppliesByRef. BonusExceptionApplies separately tests the OnlyIf and Unless
' conditions, and all these checks read this instance's IDKey, CollectionKey, ParentKey, "keep"
' tag, ItemType and names.
Imports System.Windows.Forms
Imports System.Drawing

Imports System.Math

Partial Public Class GCATrait

    Implements ICollectibleObject

    Implements IModifiableObject 'so we can apply modifiers (range, spell stat, etc)

    Implements ITaggedObject

    'basic info needed for all templates
#Region "Basic Template Requirements"
#End Region '=*=*=*= BASIC TEMPLATE REQUIREMENTS =*=*=*=

#Region "Combat Info"
    ''' <summary>
    ''' Returns ParryString unchanged when no bonus applies; otherwise it solves the combined
    ''' formula, adds ParryBonus, applies ParryMult, and keeps any trailing U or F marker.
    ''' </summary>
    Private Function CalcParry(ByVal CurMode As Integer, ByVal ParryString As String, ByVal ParryMult As Double, ByVal ParryBonus As Double, ByVal ParryBonusString As String) As String
        'this function figures out parries.

        Dim DoReCalc As Boolean = False
        Dim ReturnValue As String = ""

        ' Recalculation is skipped only when all three adjustments are neutral at once: zero
        ' bonus, multiplier of exactly 1 and an empty bonus string.
        If (ParryBonus = 0.0# And ParryMult = 1.0# And ParryBonusString = "") = False Then  'changed this so all could be blank
            DoReCalc = True
        End If

        If DoReCalc Then
            Dim DoNCalc As Boolean = DoNoBase(ParryBonusString, ParryString)
            ' The bonus string is appended as text, so it must be a valid continuation of
            ' ParryString's expression, such as "+1".
            Dim reEval As String = ParryString & ParryBonusString

            ' Mode-specific tokens have to be substituted before TextFunctionSolver sees the text,
            ' because the solver is given only the string and this trait.
            privCalcCharDamageSpecialCaseSubs(reEval, CurMode)

            ReturnValue = TextFunctionSolver(reEval, Me)

            'if we got a result like "No" then return it
            If LCase(Left(ReturnValue, 2)) = "no" Then
                ' Any solved result whose first two letters are "no", in any case, collapses to
                ' the literal "No", and no bonus or multiplier is applied to it.
                Return "No"
            End If

            Dim nTemp As Double

            'handle the FORCE char
            Dim ChangeToU As Boolean = False, ChangeToF As Boolean = False

            ' U is checked before F, so a result ending "FU" loses both markers here, while one
            ' ending "UF" loses only the F. They are put back in the order U then F.
            If UCase(Right(ReturnValue, 1)) = "U" Then
                ChangeToU = True
                ReturnValue = Left(ReturnValue, Len(ReturnValue) - 1)
            End If
            If UCase(Right(ReturnValue, 1)) = "F" Then
                ChangeToF = True
                ReturnValue = Left(ReturnValue, Len(ReturnValue) - 1)
            End If

            'apply the bonus and the multiplier
            nTemp = Solver(ReturnValue, Me)
            ' Worked example: a solved value of 2 with ParryBonus 1 and ParryMult 1.5 gives
            ' (2+1)*1.5 = 4.5.
            nTemp = (nTemp + ParryBonus) * ParryMult
            ' Str puts a leading space in front of non-negative numbers, hence the Trim. A
            ' negative result keeps its own minus sign.
            ReturnValue = Str(nTemp)
            ReturnValue = Trim(ReturnValue)
            ' Only positive results get an explicit "+", so a zero result is shown as "0". The
            ' example above becomes "+4.5", or "+4.5F" if an F marker was removed.
            If nTemp > 0 Then
                ReturnValue = "+" & ReturnValue
            End If

            If ChangeToU Then
                ReturnValue = ReturnValue & "U"
            End If
            If ChangeToF Then
                ReturnValue = ReturnValue & "F"
            End If

        Else
            ReturnValue = ParryString
        End If

        Return ReturnValue

    End Function

    ''' <summary>
    ''' Returns the weapon range as text. It strips a mile or km unit, replaces bare ST fields with
    ''' the striking-ST reference (optionally scaled by "effectivest" bonuses), evaluates the
    ''' result, applies RangeBonus and RangeMult, rounds, and puts the unit back.
    ''' </summary>
    Private Function CalcRange(ByVal RangeString As String, ByVal RangeMult As Double, ByVal RangeBonus As Double, ByVal RangeBonusString As String, Optional ByVal DamBasedOn As String = "") As String
        'this function allows one to calculate the range of a weapon

        Dim ReturnValue As String = ""

        Dim p As New Parser
        Dim nTemp As Double, nIncludeDv As Double
        Dim bHasDV As Boolean = False
        Dim sDvComment As String = ""

        ' Bonuses aimed at the "effectivest" tag adjust only the ST term inside the range formula,
        ' not the final range.
        If HasBonusAffectingTag("effectivest") Then
            bHasDV = True
        End If

        ' The spaced forms come before the unspaced ones, so "10 miles" is matched by " miles" and
        ' the space is kept with the unit. After stripping, "10" no longer matches the later
        ' names.
        Dim UnitNames(5) As String
        UnitNames(0) = " miles"
        UnitNames(1) = "miles"
        UnitNames(2) = " mi."
        UnitNames(3) = " km"
        UnitNames(4) = "mi."
        UnitNames(5) = "km"

        If bHasDV Then
            ' The two numbers filled in here are used below, nIncludeDv as a multiplier on ST and
            ' nTemp as an amount added to it. The else branch sets neutral values.
            GetApplicableTargetTagBonuses("effectivest", nTemp, nIncludeDv, sDvComment)
        Else
            nIncludeDv = 1.0
            nTemp = 0.0
        End If

        Dim DistanceUnits As String = ""
        Dim idx As Integer

        Dim DoNCalc As Boolean = DoNoBase(RangeBonusString, RangeString)
        ' Only DoNoCalc's answer decides whether the bonus string is appended as raw text without
        ' evaluation.
        DoNCalc = DoNoCalc(RangeBonusString)

        If DoNCalc = True Then
            ReturnValue = RangeString & RangeBonusString
        Else

            For idx = 0 To UBound(UnitNames)
                ' The loop does not stop at the first match. Each matching suffix overwrites
                ' DistanceUnits and is cut from RangeString.
                If LCase(Right(RangeString, Len(UnitNames(idx)))) = UnitNames(idx) Then
                    'the distance unit, mi or km
                    DistanceUnits = Right(RangeString, Len(UnitNames(idx)))
                    RangeString = Left(RangeString, Len(RangeString) - Len(DistanceUnits))
                End If
            Next

            ' Splits on operator characters while keeping braced, parenthesised and quoted parts
            ' whole, so only top-level terms become separate fields.
            p.ParseWithMatching(RangeString, "()+-/*=><&|^\", ParserMatch.BracesParensQuotes)

            'Determine how many damage fields there are
            'num Fields = num seps + 1
            Dim DamFields(p.NumFields) As String, DamSeps(p.NumFields - 1) As String

            ' Fields are read 1-based. Each field except the last keeps the separator that follows
            ' it, so the formula can be rebuilt in the same order.
            For idx = 1 To UBound(DamFields)

                DamFields(idx) = Trim(p.Field(idx))
                If idx <> UBound(DamFields) Then
                    DamSeps(idx) = p.Sep(idx)
                End If

            Next

            'make sure ST is represented in the expanded formula
            For idx = 1 To UBound(DamFields)
                Dim bInParens As Boolean = False, bInFancyQuotes As Boolean = False, bInBraces As Boolean = False

                Dim s As String

                s = DamFields(idx)
                ' Quotes and braces are removed only for the comparison. The field is replaced
                ' only when its bare text is ST.
                If InQuotes(s) Then
                    RemoveQuotes(s)
                    bInFancyQuotes = True
                End If

                If InBraces(s) Then
                    RemoveBraces(s)
                    bInBraces = True
                End If

                s = Trim(s)

                If "ST" = UCase(s) Then
                    If DamBasedOn = "" Then
                        ' With no DamBasedOn, ST becomes a reference to the owner's striking-ST
                        ' attribute, so Owner must be set for this path. A DamBasedOn value is
                        ' wrapped in quotes unless it already is quoted.
                        DamFields(idx) = "ST:" & Me.Owner.ActualStrikingSTAttributeUsed
                    ElseIf InQuotes(DamBasedOn) Then
                        DamFields(idx) = DamBasedOn
                    Else
                        DamFields(idx) = """" & DamBasedOn & """"
                    End If

                    If bHasDV Then
                        If nIncludeDv <> 1 Then
                            ' Example: with nIncludeDv 2 and nTemp 3, the field becomes
                            ' "((ST:x)*2+3)". With a multiplier of 1, only the addend is wrapped
                            ' in.
                            DamFields(idx) = "((" & DamFields(idx) & ")*" & nIncludeDv & "+" & nTemp & ")"
                        Else
                            DamFields(idx) = "((" & DamFields(idx) & ")+" & nTemp & ")"
                        End If
                    End If

                End If

            Next

            RangeString = ""

            For idx = 1 To UBound(DamFields)
                If idx = UBound(DamFields) Then
                    RangeString = RangeString & DamFields(idx)
                Else
                    RangeString = RangeString & DamFields(idx) & DamSeps(idx)
                End If
            Next

            ' As in the raw path, the bonus string is joined after the rebuilt formula as plain
            ' expression text.
            RangeString = RangeString & RangeBonusString

            Dim rTemp As Double
            rTemp = Solver(RangeString, Me)

            rTemp = (rTemp + RangeBonus) * RangeMult

            ' Rounds up when the fractional part is 0.49 or more. For example, 12.49 becomes 13
            ' and 12.48 becomes 12. A negative value such as -2.3 has a fraction of 0.7 against
            ' Int's -3, so it becomes -2.
            nTemp = rTemp - Int(rTemp)
            If nTemp > 0.0# Then
                If nTemp >= 0.49 Then
                    rTemp = Int(rTemp) + 1
                Else
                    rTemp = Int(rTemp)
                End If

            End If

            ReturnValue = Trim(Str(rTemp))

            ' An empty formula that evaluates to zero gives an empty string rather than "0", so a
            ' missing range stays blank.
            If RangeString = "" And rTemp = 0.0# Then
                ReturnValue = ""
            ElseIf DistanceUnits <> "" Then
                ReturnValue = ReturnValue & DistanceUnits
            End If

        End If

        Return ReturnValue
    End Function

    ''' <summary>
    ''' Returns the reach text. It optionally re-solves it with bonus text, annotates numeric
    ''' bonuses in parentheses, and then widens the reach by the value of ReachBasedOn unless that
    ''' is "0" or the size step is suppressed.
    ''' </summary>
    Private Function CalcReach(ByVal CurMode As Integer, ByVal ReachString As String, ByVal ReachMult As Double, ByVal ReachBonus As Double, ByVal ReachBonusString As String, Optional ByVal ForceIt As Boolean = False, Optional ByVal ReachBasedOn As String = "") As String

        Dim SkipSize As Boolean

        Dim ReturnValue As String = ""
        Dim DoReCalc As Boolean = False
        ' Recalculation is needed when there is any bonus value, bonus text or multiplier other
        ' than 1. ForceIt then makes it happen in every case.
        If (ReachBonus = 0.0# AndAlso ReachBonusString = "") = False OrElse ReachMult <> 1.0# Then
            DoReCalc = True
        End If

        If ForceIt Then
            DoReCalc = True
        End If

        If DoReCalc Then

            ' A bonus string holding both "$" and "nobase" is solved to plain text first, so the
            ' DoNoBase and DoNoCalc checks that follow see its result.
            If ((InStr(ReachBonusString.ToLower, "$") > 0) AndAlso (InStr(ReachBonusString.ToLower, "nobase") > 0)) Then
                privCalcCharDamageSpecialCaseSubs(ReachBonusString, CurMode)
                ReachBonusString = TextFunctionSolver(ReachBonusString, Me)
            End If

            Dim DoNCalc As Boolean = DoNoBase(ReachBonusString, ReachString)
            DoNCalc = DoNoCalc(ReachBonusString)
            If DoNCalc Then
                ReachString = ReachString & ReachBonusString
                Return ReachString
            End If

            ' SkipSize is set only on the recalculation path. Otherwise it keeps Boolean's default
            ' False, so the size step still runs.
            SkipSize = DoNoSize(ReachBonusString, ReachString)
            Dim Temp As String

            Temp = ReachString & ReachBonusString
            privCalcCharDamageSpecialCaseSubs(Temp, CurMode)
            ReturnValue = TextFunctionSolver(Temp, Me)

            ' Numeric adjustments are not folded into the reach. They are added as a note; for
            ' example, a bonus of 1 with a multiplier of 2 appends " (+1, x2)".
            If ReachMult <> 1.0# OrElse ReachBonus <> 0.0# Then

                Temp = ""

                If ReachBonus <> 0 Then
                    Temp = ReachBonus.ToString
                End If
                If ReachBonus > 0 Then
                    Temp = "+" & Temp
                End If
                If ReachMult <> 1.0# Then
                    If Temp = "" Then
                        Temp = "x" & CStr(ReachMult)
                    Else
                        Temp = Temp & ", " & "x" & CStr(ReachMult)
                    End If
                End If

                ReturnValue = ReturnValue & " " & "(" & Temp & ")"
            End If

        Else
            ReturnValue = ReachString
        End If

        Dim lSlash As String = ""
        'Handle SM
        ReachString = ReturnValue

        ' A ReachBasedOn of "0" switches off the size widening entirely. So does an empty reach.
        If ReachString <> "" AndAlso ReachBasedOn <> "0" Then

            If SkipSize = False Then

                If ReachBasedOn = "" Then 'default to two arm reach
                    ReachBasedOn = "ST:Two Arm Reach"
                End If

                ' ReachBasedOn is evaluated as an expression, so the default "ST:Two Arm Reach"
                ' reads that value from this trait's context.
                Dim nTemp As Double = Solver(ReachBasedOn, Me)

                Select Case nTemp
                    Case 0  'no change...
                    ' The exact value 0.5 only turns a bare "C" into "C,1" and leaves every other
                    ' reach as it is.
                    Case 0.5
                        If ReachString = "C" Then
                            ReachString = "C,1"
                        End If
                    Case Else
                        ReachString = CompactBas(ReachString)
                        'keep a trailing asterisk aside
                        If Right(ReachString, 1) = "*" Then
                            ' A trailing asterisk is held in lSlash so the pattern cases below see
                            ' the bare reach. It is added back after widening.
                            lSlash = "*"
                            ReachString = Left(ReachString, Len(ReachString) - 1)
                        End If
                        Select Case UCase(ReachString)
                            ' Example: "C" with nTemp 1 gives "C,1", and with nTemp 2 it gives
                            ' "C,1-2".
                            Case "C"
                                If nTemp = 1.0# Then
                                    ReachString = ReachString & ",1"
                                Else
                                    ReachString = ReachString & ",1-" & CStr(nTemp)
                                End If
                            ' "C,1" with nTemp 2 keeps "C,1" and appends "-3". "C,1-1" also
                            ' becomes "C,1-" followed by nTemp+1.
                            Case "C,1", "C,1-1"
                                ReachString = Left(ReachString, 3) & "-" & CStr(nTemp + 1)
                            ' Left 4 keeps "C,1-" and replaces the upper bound. For example,
                            ' "C,1-2" with nTemp 1 becomes "C,1-3".
                            Case "C,1-2"
                                ReachString = Left(ReachString, 4) & CStr(nTemp + 2)
                            Case "C,1-3"
                                ReachString = Left(ReachString, 4) & CStr(nTemp + 3)
                            ' A two-value list becomes a range, so "1,2" with nTemp 1 becomes
                            ' "1-3".
                            Case "1,2"
                                ReachString = "1" & "-" & CStr(nTemp + 2)
                            Case "2,3"
                                ReachString = "2" & "-" & CStr(nTemp + 3)
                            Case "ERROR"
                                'do nothing
                            Case "FOL-UP"
                                'do nothing
                            Case Else
                                ' Despite its name, commaPos holds the position of the first
                                ' hyphen. For example, "2-3" with nTemp 1 becomes "2-4", because
                                ' the string "3" plus a Double is added numerically.
                                Dim commaPos As Integer = InStr(1, ReachString, "-")
                                If commaPos > 0 Then
                                    ReachString = Left(ReachString, commaPos) & Val(Mid(ReachString, commaPos + 1) + nTemp)
                                Else
                                    ' Without a hyphen, the last comma is used instead. For
                                    ' example, "1,3" with nTemp 1 becomes "1-4", and a leading "C"
                                    ' becomes "C,1-" plus the raised upper value.
                                    commaPos = InstrBack(-1, ReachString, ",")
                                    If commaPos > 0 Then
                                        Dim Temp As String = Left(ReachString, commaPos - 1)
                                        If UCase(Temp) <> "C" Then
                                            ReachString = Temp & "-" & Val(Mid(ReachString, commaPos + 1) + nTemp)
                                        Else
                                            ReachString = Temp & ",1" & "-" & Val(Mid(ReachString, commaPos + 1) + nTemp)
                                        End If
                                    Else
                                        ' + binds tighter than &, so a single value such as "3"
                                        ' with nTemp 1 becomes "3-4".
                                        ReachString = ReachString & "-" & Val(ReachString) + nTemp
                                    End If
                                End If
                        End Select
                        ReachString = ReachString & lSlash

                End Select
            End If
        End If
        ReturnValue = ReachString

        Return ReturnValue

    End Function

    'enters the skill type (0 for trait defaults) and exports skilltype pointer
    'enter Nothing for SkillTypeName to get basechar skill 
    Private Function ReturnSkillTypeIndexFromName(ByVal SkillTypeName As String) As Integer
        ' With no owner, index 0 is returned, which stands for the base-character skill type.
        If MyOwner Is Nothing Then
            Return 0 'basecharacter
        Else
            Return MyOwner.ReturnSkillTypeNumFromName(SkillTypeName)
        End If
    End Function

    'enters the skill type (0 for trait defaults) and exports skilltype pointer
    'enter Nothing for SkillTypeName to get basechar skill 
    Private Function ReturnSkillTypeFromName(ByVal SkillTypeName As String) As SkillCosts
        ' With no owner, Nothing is returned in place of a SkillCosts object.
        If MyOwner Is Nothing Then
            Return Nothing 'basecharacter
        Else
            Return MyOwner.ReturnSkillTypeFromName(SkillTypeName)
        End If

    End Function

#End Region '=*=*=*= COMBAT ATTACKS, DAMAGE, PARRIES, RANGE and DEFENSE =*=*=*=

#Region "Bonuses & Modifiers"
    ''' <summary>
    ''' Fills the %value%, %stringvalue%, %name%, %targetname%, %targettag%, %displayname% and
    ''' %fullname% placeholders from the bonus and from the root item that owns it, working on the
    ''' function's return variable.
    ''' </summary>
    Public Function BonusListAsSpecialCaseSubs(ByVal Incoming As String, ByVal curBonus As Bonus) As String
        'this function replaces special case items like %name%
        'with the values they are intended to represent such as item.name

        BonusListAsSpecialCaseSubs = Incoming

        Dim curItem As GCATrait
        ' Names come from the root owner item rather than the bonus's direct owner, so a bonus on
        ' a modifier reports the trait it belongs to.
        curItem = RootOwnerItem(curBonus.Owner)

        'value: the value of the bonus
        'stringvalue: the value of the bonus as a string
        'targetname: the target name of the bonus
        'name: the display name of the item that contains the bonus
        'displayname: the display name of the item that contains the bonus
        'targettag: the target tag of the bonus
        'fullname: the full name of the item that contains the bonus
        Dim sBonusValue As String

        sBonusValue = Trim(curBonus.Value.ToString)
        ' Positive values get a "+": 3 becomes "+3", -2 stays "-2" and 0 stays "0".
        If curBonus.Value > 0 Then
            If Not sBonusValue.StartsWith("+") Then
                sBonusValue = "+" & sBonusValue
            End If
        End If

        ReplaceAll(BonusListAsSpecialCaseSubs, "%value%", sBonusValue)
        ReplaceAll(BonusListAsSpecialCaseSubs, "%stringvalue%", Trim(curBonus.StringValue))
        ' %name% and %displayname% both resolve to DisplayName. Only %fullname% uses FullName.
        ReplaceAll(BonusListAsSpecialCaseSubs, "%name%", curItem.DisplayName)
        ReplaceAll(BonusListAsSpecialCaseSubs, "%targetname%", Trim(curBonus.TargetName))
        ReplaceAll(BonusListAsSpecialCaseSubs, "%targettag%", Trim(curBonus.TargetTag))
        ReplaceAll(BonusListAsSpecialCaseSubs, "%displayname%", curItem.DisplayName)
        ReplaceAll(BonusListAsSpecialCaseSubs, "%fullname%", curItem.FullName)

    End Function

    ''' <summary>
    ''' Recursively empties each nested Mods collection before clearing the outer collection, so the
    ''' whole tree of modifiers is cleared depth-first. Indexing is 1-based.
    ''' </summary>
    Public Sub TerminateMods(ByVal ModCollection As MultiSortedModCollection)
        Dim x As Integer

        For x = 1 To ModCollection.Count
            TerminateMods(ModCollection(x).Mods)
        Next x

        ModCollection.Clear()

    End Sub

    ''' <summary>
    ''' Returns True when the bonus must be excluded for this trait. That happens when OnlyIf
    ''' evaluates to 0 or Unless evaluates to anything other than 0, and with neither condition set
    ''' the result is False.
    ''' </summary>
    Public Function BonusExceptionApplies(ByVal curBonus As Bonus) As Boolean
        Dim sCond As String
        Dim sTemp As String
        BonusExceptionApplies = False

        'note that the exception is from the perspective of me, not the Target of the bonus!
        'that is, if I am a trait, which has the bonus (exception) of target = me, then that
        'applies to the possessor of said trait.

        If curBonus.OnlyIf <> "" Then
            sCond = curBonus.OnlyIf
            ' Each "target" in the condition text is rewritten to "me", so the expression is
            ' solved against this trait, the one receiving the bonus.
            ReplaceAll(sCond, "target", "me")
            Dim n As Double = Solver(sCond, Me)
            ' A failed OnlyIf is enough to exclude the bonus, and Unless is not checked.
            If n = 0 Then
                Return True
            End If
        End If
        If curBonus.Unless <> "" Then
            sTemp = curBonus.Unless
            ReplaceAll(sTemp, "target", "me")
            Dim n As Double = Solver(sTemp, Me)
            If n = 0 Then
                'the unless condition is not met
            Else
                Return True
            End If
        End If

    End Function

    ''' <summary>
    ''' Decides whether a bonus targets this trait. Positive target types match by item type, name
    ''' and extension; -1 to -4 match through ID or collection keys; and 0 or other negative values
    ''' go to the prefix/name matcher.
    ''' </summary>
    Public Function BonusAppliesByRef(ByVal curBonus As Bonus) As Boolean

        Dim bApplies As Boolean = False

        Dim tstr As String, vkey As String
        Dim av As Long 'temp
        With curBonus
            Select Case .TargetType
                Case Is > 0
                    bApplies = BonusApplies_ByTargetNormal(.TargetType, .TargetName, .TargetExt)
                Case -1 'target me owner 
                    ' This first value is immediately replaced. Only a modifier's owning trait can
                    ' supply the ID, and any other owner type leaves av at 0 so nothing matches.
                    av = .Owner.IDKey

                    If TypeOf .Owner Is GCAModifier Then
                        av = .Owner.Owner.IDKey
                    Else
                        av = 0
                    End If

                    If av > 0 Then
                        If av = IDKey Then
                            bApplies = True
                        End If
                    End If

                Case -2 'target me 

                    ' Matches when the bonus sits on this very trait. An IDKey of 0 or less never
                    ' matches.
                    av = .Owner.IDKey
                    If av > 0 Then
                        If av = IDKey Then
                            bApplies = True
                        End If
                    End If

                Case -3 'parent
                    If TypeOf .Owner Is GCATrait Then

                        ' A parent bonus applies when its owner's ParentKey equals this trait's
                        ' CollectionKey. With no ParentKey, the owner's "keep" tag prefixed with
                        ' "k" is compared instead.
                        vkey = DirectCast(.Owner, GCATrait).ParentKey

                        If vkey = "" Then
                            vkey = DirectCast(.Owner, GCATrait).TagItem("keep")
                            If vkey <> "" Then
                                vkey = "k" & vkey
                                If vkey = CollectionKey Then
                                    bApplies = True
                                End If
                            End If
                        Else
                            If vkey = CollectionKey Then
                                bApplies = True
                            End If
                        End If
                    End If

                Case -4 'child
                    If TypeOf .Owner Is GCATrait Then
                        ' The mirror of the parent case: this trait's ParentKey, or "k" plus its
                        ' "keep" tag, must equal the bonus owner's CollectionKey.
                        vkey = DirectCast(.Owner, GCATrait).CollectionKey
                        If ParentKey = "" Then
                            tstr = TagItem("keep")
                            If tstr <> "" Then
                                tstr = "k" & tstr
                                If vkey = tstr Then
                                    bApplies = True
                                End If
                            End If
                        Else
                            If vkey = ParentKey Then
                                bApplies = True
                            End If
                        End If
                    End If
                ' Target type 0, along with any negative value below -4, is resolved by name and
                ' prefix, including parenthesised lists of targets.
                Case Else
                    '<target type="trait">Pride</target><target type="item">Sargonite</target> (royal sargonite)
                    If UnmarkedBonusAppliesByRef(curBonus) Then
                        bApplies = True
                    End If
            End Select
        End With

        Return bApplies
    End Function

    ''' <summary>
    ''' Matches when the type equals this trait's ItemType and the name equals LCaseName or "#any".
    ''' The extension must equal LCaseNameExt, but an empty extension matches any extension.
    ''' </summary>
    Private Function BonusApplies_ByTargetNormal(ByVal TargetType As Integer, ByVal TargetName As String, ByVal TargetExt As String) As Boolean
        '5.0.176.0 and 5.0.179.0

        Dim bApplies As Boolean = False

        If TargetType = CInt(ItemType) Then
            If LCase(TargetName) = LCaseName OrElse LCase(TargetName) = "#any" Then
                If LCase(TargetExt) = LCaseNameExt OrElse TargetExt = "" Then
                    bApplies = True
                End If
            End If
        End If

        Return bApplies
    End Function

    ''' <summary>
    ''' Like BonusAppliesByRef for positive types, but every other type goes to
    ''' UnmarkedConditionalAppliesByRef, so conditionals have no owner, me, parent or child targets
    ''' and no target lists.
    ''' </summary>
    Public Function ConditionalAppliesByRef(ByVal curBonus As Bonus) As Boolean
        Dim bApplies As Boolean = False

        With curBonus
            Select Case .TargetType
                Case Is > 0
                    If CInt(ItemType) = .TargetType Then
                        If LCase(.TargetName) = LCaseName _
                            OrElse LCase(.TargetName) = "#any" Then
                            If LCase(.TargetExt) = LCaseNameExt OrElse .TargetExt = "" Then
                                bApplies = True
                            End If
                        End If
                    End If
                Case Else
                    '<target type="trait">Pride</target><target type="item">Sargonite</target> (royal sargonite)
                    If UnmarkedConditionalAppliesByRef(curBonus) Then
                        bApplies = True
                    End If
            End Select
        End With

        Return bApplies
    End Function

    ''' <summary>
    ''' A parenthesised TargetName is split at top-level commas, and each entry is resolved on its
    ''' own. The check stops at the first entry that matches.
    ''' </summary>
    Public Function UnmarkedBonusAppliesByRef(ByVal curBonus As Bonus) As Boolean
        'In the event that the target type is unmarked, we use the TargetPrefix to help identification.
        'A target in parens is a comma separated list of targets; the first one that applies is enough.

        Dim x As Integer
        Dim plist As Integer
        Dim base As Object
        Dim ttx As Integer

        Dim TargetString As String = ""

        Dim bTargetFound As Boolean = False
        Dim tTargetExt() As String, LcaseTarget() As String, PrefixNames() As String, Prefixes() As String

        With curBonus
            If InParens(.TargetName) Then
                TargetString = .TargetName
                RemoveParens(TargetString)

                'parse all target elements
                Dim arrTargets() As String
                ReDim arrTargets(0)
                ' The result is read from index 1 upward, so the companion arrays are sized to the
                ' same upper bound and slot 0 stays unused.
                arrTargets = ParseArray(TargetString, ",", ParserMatch.BracesParensQuotes)
                x = UBound(arrTargets)
                ReDim Prefixes(x)
                ReDim LcaseTarget(x)
                ReDim PrefixNames(x)
                ReDim tTargetExt(x)

                For x = 1 To UBound(arrTargets)
                    'parse the individual target items
                    RemoveQuotes(arrTargets(x))
                    RemoveBraces(arrTargets(x))

                    ' Each entry is split into a prefix and a name. The name is lowercased and
                    ' then split again into a bare name and an extension for matching.
                    SepNameAndPrefix(arrTargets(x), Prefixes(x), LcaseTarget(x))
                    LcaseTarget(x) = LCase(LcaseTarget(x))
                    SepNameAndExt(LcaseTarget(x), PrefixNames(x), tTargetExt(x))

                    ' A known prefix gives a positive list type. Otherwise the bare words owner,
                    ' me, parent and child map to -1 to -4, as in BonusAppliesByRef.
                    plist = ReturnListForPrefix(Prefixes(x))
                    base = RootOwnerChar(curBonus.Owner)

                    If plist = 0 Then
                        If LCase(PrefixNames(x)) = "owner" Then
                            plist = -1
                        ElseIf LCase(PrefixNames(x)) = "me" Then
                            plist = -2
                        ElseIf LCase(PrefixNames(x)) = "parent" Then
                            plist = -3
                        ElseIf LCase(PrefixNames(x)) = "child" Then
                            plist = -4
                        Else
                            ' An entry with neither a prefix nor a keyword is looked up on the
                            ' root owner character by name and extension. When found, it is
                            ' matched as type 1.
                            ttx = base.ItemPositionByNameAndExt(LcaseTarget(x), 1, 1)
                            If ttx Then plist = 1
                        End If
                    End If

                    If plist > 0 Then
                        bTargetFound = BonusApplies_ByTargetNormal(plist, PrefixNames(x), tTargetExt(x))

                    ElseIf plist < 0 Then
                        Select Case plist
                            Case -1 'owner
                                If TypeOf .Owner Is GCAModifier Then
                                    ' Unlike BonusAppliesByRef, the list form tests the keys
                                    ' inline. The parent and child cases here also require a
                                    ' non-empty key before comparing.
                                    bTargetFound = (.Owner.Owner.IDKey > 0 AndAlso .Owner.Owner.IDKey = IDKey)
                                End If
                            Case -2 'me
                                bTargetFound = (.Owner.IDKey > 0 AndAlso .Owner.IDKey = IDKey)
                            Case -3 'parent
                                If TypeOf .Owner Is GCATrait Then
                                    Dim pkey As String = DirectCast(.Owner, GCATrait).ParentKey
                                    If pkey = "" AndAlso DirectCast(.Owner, GCATrait).TagItem("keep") <> "" Then pkey = "k" & DirectCast(.Owner, GCATrait).TagItem("keep")
                                    bTargetFound = (pkey <> "" AndAlso pkey = CollectionKey)
                                End If
                            Case -4 'child
                                If TypeOf .Owner Is GCATrait Then
                                    Dim ckey As String = ParentKey
                                    If ckey = "" AndAlso TagItem("keep") <> "" Then ckey = "k" & TagItem("keep")
                                    bTargetFound = (ckey <> "" AndAlso DirectCast(.Owner, GCATrait).CollectionKey = ckey)
                                End If
                        End Select
                    ElseIf plist = 0 Then
                        ' Entries still unresolved are passed with their prefix and bare name to
                        ' the general case matcher.
                        bTargetFound = UnmarkedBonusApplies_Cases(Prefixes(x), PrefixNames(x))
                    End If
                    'If a single line is true, we are done.
                    If bTargetFound Then Exit For
                Next x
            Else
                ' A single unparenthesised target skips list parsing and uses the bonus's own
                ' TargetPrefix and TargetName.
                bTargetFound = UnmarkedBonusApplies_Cases(.TargetPrefix, .TargetName)
            End If
        End With

        Return bTargetFound

    End Function

    ''' <summary>
    ''' Handles only a single target through the general case matcher. Parenthesised lists and the
    ''' owner, me, parent and child keywords get no special treatment here.
    ''' </summary>
    Public Function UnmarkedConditionalAppliesByRef(ByVal curBonus As Bonus) As Boolean
        'In the event that the target type is unmarked, we use the TargetPrefix to help identification.

        Dim bTargetFound As Boolean = False

        With curBonus

            bTargetFound = UnmarkedBonusApplies_Cases(.TargetPrefix, .TargetName)

        End With

        Return bTargetFound

    End Function

#End Region '=*=*=*= BONUS APPLICABILITY CHECKS =*=*=*=
End Class
