' Computes the calculated ("char") forms of a trait's armor divisor, fortify, deflect, malfunction
' and mini-mode damage tags, and writes them back onto the trait or its modes. Each routine reads
' the raw tag and asks HasBonusAffectingTag whether any bonus targets it. If so, it gathers
' adders, multipliers and string bonuses and combines them through CalcArmorDivisor,
' CalcTagValueWithBonuses or the dice logic. Otherwise it copies the raw value across. An empty
' result deletes the char tag rather than storing a blank. Mini-mode bonus strings are split into
' damage, armor divisor, damage type and radius parts and appended to comma-separated minimode_
' tags on the mode.
#Region "Imports"
Imports System.Text.RegularExpressions
Imports System.Collections.Specialized
#End Region

Partial Public Class GCATrait
    Implements ITaggedObject
    Implements ICollectibleObject
    Implements IModifiableObject


#Region "Class Variables"
#End Region


#Region "Armor Calcs"
    ''' <summary>
    ''' Returns the tag unchanged unless there is a non-zero adder, a multiplier other than 1, any
    ''' string bonus, or ForceIt. Otherwise each string bonus is either appended as raw text or
    ''' solved to a number: a positive result is appended as "*N" and a negative one as "/N". The
    ''' combined expression is then solved, the adder is added, a zero is treated as 1, and the
    ''' multiplier is applied. Example: tag "2" with a string bonus solving to 3 gives "2*3", so the
    ''' result is "6".
    ''' </summary>
    Public Function CalcArmorDivisor(ByVal CurMode As Mode, ByVal ModeNum As Integer, ByVal TagString As String, ByVal TagMult As Double, ByVal TagBonus As Double, ByVal StringBonuses As StringCollection, Optional ByVal ForceIt As Boolean = False) As String
        'DoBase MEANS that the Tag is actually a calculation, so skip straight to the Solver
        Dim Me_Happens As Boolean
        'We only do calcs if there are bonuses or forced.  Otherwise, we can just take whatever we're given
        Dim CalcBone As Boolean = False
        ' Any one of adder, multiplier, string bonuses or ForceIt is enough to switch to
        ' calculation.
        If TagBonus <> 0 OrElse TagMult <> 1 Then
            'Calculation is required
            CalcBone = True
        End If
        'If Me has any string bonuses, then make double sure that we calc it
        If StringBonuses.Count > 0 Then CalcBone = True
        'Now, if we were forced, then we force a calc
        If ForceIt Then CalcBone = True
        Dim ExcludeCat As String
        If CalcBone Then
            Dim TB As String
            Dim StringTagBonus As String = ""
            Dim TagB As Double
            Dim IsInfinity As Boolean = False
            For Each TB In StringBonuses
                Me_Happens = DoNoBase(TB, TagString)
                ' Bonuses flagged by DoNoAddcheck are appended as written, with no substitution or
                ' solving.
                If DoNoAddcheck(TB) Then
                    StringTagBonus &= TB
                Else
                    ' Special-case substitutions for this mode run before text functions, so the
                    ' solver sees the substituted text.
                    privCalcCharDamageSpecialCaseSubs(TB, CurMode, ModeNum)
                    TB = TextFunctionSolver(TB, Me)
                    IsInfinity = DoInfinity(TB, TagString)
                    ' A single bonus that reads as infinity ends the whole calculation at once and
                    ' returns "∞", ignoring the remaining bonuses.
                    If IsInfinity = True Then
                        ExcludeCat = "∞"
                        Return ExcludeCat
                    End If
                    TagB = Solver(TB, Me)
                    ' A bonus that solves to zero is kept as its own text rather than being turned
                    ' into a "*0" factor.
                    If TagB = 0 Then
                        StringTagBonus &= TB
                    ElseIf TagB >= 0 Then
                        ' Turns a solved bonus into a factor. For example, 3 gives "*3", while -2
                        ' takes the else branch and gives "/2", dividing the tag by 2.
                        StringTagBonus &= "*" & CStr(TagB)
                    Else
                        StringTagBonus &= "/" & CStr(Math.Abs(TagB))
                    End If
                End If
            Next TB
            ' An empty tag becomes "1" so that appended factors such as "*3" still form a valid
            ' expression ("1*3").
            If TagString = "" Then TagString = "1"
            TagString &= StringTagBonus
            'Now, TagString holds the orig tag followed by any bonus string revisions 
            privCalcCharDamageSpecialCaseSubs(TagString, CurMode, ModeNum)
            TagString = TextFunctionSolver(TagString, Me)
            ' Infinity is checked again against the whole assembled expression, after text
            ' functions have run.
            IsInfinity = DoInfinity(StringTagBonus, TagString)
            If IsInfinity = True Then
                ExcludeCat = "∞"
            Else
                TagB = Solver(TagString, Me)
                TagB += TagBonus
                ' A zero base is treated as 1 so that a multiplier still yields something. For
                ' example, base 0 with no adder and TagMult 3 gives "3".
                If TagB = 0 Then TagB = 1
                TagB *= TagMult
                ExcludeCat = TagB.ToString().Trim
                If TagString = "" And TagB = 0 Then ExcludeCat = ""
                ' A divisor of exactly 1 has no effect, so it is returned as empty.
                If TagB = 1 Then ExcludeCat = ""
            End If
        Else
            ' With nothing to apply, the raw tag text is returned without being solved.
            ExcludeCat = TagString
        End If
        Return ExcludeCat
    End Function
    ''' <summary>
    ''' Same algorithm as the Mode overload. Here the mode is given only by its index, which is the
    ''' only thing passed to the special-case substitutions.
    ''' </summary>
    Public Function CalcArmorDivisor(ByVal CurMode As Integer, ByVal TagString As String, ByVal TagMult As Double, ByVal TagBonus As Double, ByVal StringBonuses As StringCollection, Optional ByVal ForceIt As Boolean = False) As String
        'DoBase MEANS that the Tag is actually a calculation, so skip straight to the Solver
        Dim Me_Happens As Boolean
        'We only do calcs if there are bonuses or forced.  Otherwise, we can just take whatever we're given
        Dim CalcBone As Boolean = False
        If TagBonus <> 0 OrElse TagMult <> 1 Then
            'Calculation is required
            CalcBone = True
        End If
        'If Me has any string bonuses, then make double sure that we calc it
        If StringBonuses.Count > 0 Then CalcBone = True
        'Now, if we were forced, then we force a calc
        If ForceIt Then CalcBone = True
        Dim ExcludeCat As String
        If CalcBone Then
            Dim TB As String
            Dim StringTagBonus As String = ""
            Dim TagB As Double
            Dim IsInfinity As Boolean = False
            For Each TB In StringBonuses
                Me_Happens = DoNoBase(TB, TagString)
                If DoNoAddcheck(TB) Then
                    StringTagBonus &= TB
                Else
                    privCalcCharDamageSpecialCaseSubs(TB, CurMode)
                    TB = TextFunctionSolver(TB, Me)
                    IsInfinity = DoInfinity(TB, TagString)
                    If IsInfinity = True Then
                        ExcludeCat = "∞"
                        Return ExcludeCat
                    End If
                    TagB = Solver(TB, Me)
                    If TagB = 0 Then
                        StringTagBonus &= TB
                    ElseIf TagB >= 0 Then
                        StringTagBonus &= "*" & CStr(TagB)
                    Else
                        StringTagBonus &= "/" & CStr(Math.Abs(TagB))
                    End If
                End If
            Next TB
            If TagString = "" Then TagString = "1"
            TagString &= StringTagBonus
            'Now, TagString holds the orig tag followed by any bonus string revisions 
            privCalcCharDamageSpecialCaseSubs(TagString, CurMode)
            TagString = TextFunctionSolver(TagString, Me)
            IsInfinity = DoInfinity(StringTagBonus, TagString)
            If IsInfinity = True Then
                ExcludeCat = "∞"
            Else
                TagB = Solver(TagString, Me)
                TagB += TagBonus
                If TagB = 0 Then TagB = 1
                TagB *= TagMult
                ExcludeCat = TagB.ToString().Trim
                If TagString = "" And TagB = 0 Then ExcludeCat = ""
                If TagB = 1 Then ExcludeCat = ""
            End If
        Else
            ExcludeCat = TagString
        End If
        Return ExcludeCat
    End Function
    ''' <summary>
    ''' Builds chararmordivisor from the pipe-separated armordivisor tag. When bonuses target
    ''' armordivisor, parsed entry i is paired with mode i and recalculated, and the results are
    ''' rejoined with "|". Otherwise the raw tag is copied, or chararmordivisor is deleted when
    ''' armordivisor is empty.
    ''' </summary>
    Private Sub privCalcCharArmorDivisor()
        'ARMORDIVISOR
        Dim TagBonus As Double
        Dim StringBonuses As New StringCollection
        Dim TagMult As Double
        Dim DoSomeBonuses As Boolean = False
        'If the Me has TARGETed bonuses, call the bonus routine
        If HasBonusAffectingTag("armordivisor") Then DoSomeBonuses = True
        Dim irow As Integer
        Dim TempArr As String()
        Dim TempStr As String
        Dim TempStr2 As String
        Dim TagTemp As String = Me.TagItem("armordivisor")
        If DoSomeBonuses Then
            TempStr = TagTemp
            ReDim TempArr(0)
            ' Quote matching keeps a "|" inside quotes from splitting an entry.
            TempArr = ParseArray(TempStr, "|", ParserMatch.Quotes)
            TempStr2 = ""
            ' Entries are read from index 1 through UBound; index 0 is not read.
            For irow = 1 To UBound(TempArr)
                If DoSomeBonuses Then
                    ' Collects the string bonuses aimed at armordivisor for mode irow. TagBonus
                    ' and TagMult are passed alongside and then handed to CalcArmorDivisor.
                    StringBonuses = GetApplicableModeTargetTagBonuses_ButAddersAsMults(irow, "armordivisor", TagBonus, TagMult)
                Else
                    TagMult = 1 : TagBonus = 0
                End If
                TempStr = Me.CalcArmorDivisor(irow, TempArr(irow), TagMult, TagBonus, StringBonuses)
                ' The first entry starts the list without a leading "|", so "a", "b" rejoin as
                ' "a|b".
                If irow = 1 Then
                    TempStr2 = TempStr
                Else
                    TempStr2 = TempStr2 & "|" & TempStr
                End If
            Next irow
            ' Stored whenever bonuses exist, even if every entry came back empty (for example,
            ' because it solved to a divisor of 1).
            Me.TagItem("chararmordivisor") = TempStr2
        Else
            If TagTemp <> ("") Then
                Me.TagItem("chararmordivisor") = TagTemp
            Else
                Me.DeleteTag("chararmordivisor")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Single-value version for fortify. The trait-level bonuses are combined via
    ''' CalcTagValueWithBonuses using mode 1, and the result goes to charfortify. With no bonuses,
    ''' the raw tag is copied, or charfortify is deleted when fortify is blank.
    ''' </summary>
    Private Sub privCalcCharFortify()
        'FORTIFY
        Dim TagBonus As Double
        Dim StringBonuses As String = ""
        Dim TagMult As Double
        Dim TagTemp As String
        Dim DoSomeBonuses As Boolean = False
        If HasBonusAffectingTag("fortify") Then DoSomeBonuses = True
        TagTemp = Me.TagItem("fortify")
        If DoSomeBonuses Then
            Me.GetApplicableTargetTagBonuses("fortify", TagBonus, TagMult, StringBonuses)
        Else
            TagMult = 1 : TagBonus = 0
        End If
        If DoSomeBonuses Then
            ' With bonuses present, charfortify is written even when the raw fortify tag is blank.
            TagTemp = Me.CalcTagValueWithBonuses(1, TagTemp, TagMult, TagBonus, StringBonuses, False)
            Me.TagItem("charfortify") = TagTemp
        Else
            If TagTemp <> ("") Then
                Me.TagItem("charfortify") = TagTemp
            Else
                Me.DeleteTag("charfortify")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same pattern as fortify, reading deflect and writing chardeflect.
    ''' </summary>
    Private Sub privCalcCharDeflect()
        'DEFLECT
        Dim TagBonus As Double
        Dim StringBonuses As String = ""
        Dim TagMult As Double
        Dim TagTemp As String
        Dim DoSomeBonuses As Boolean = False
        If HasBonusAffectingTag("deflect") Then DoSomeBonuses = True
        TagTemp = Me.TagItem("deflect")
        If DoSomeBonuses Then
            Me.GetApplicableTargetTagBonuses("deflect", TagBonus, TagMult, StringBonuses)
        Else
            TagMult = 1 : TagBonus = 0
        End If
        If DoSomeBonuses Then
            TagTemp = Me.CalcTagValueWithBonuses(1, TagTemp, TagMult, TagBonus, StringBonuses, False)
            Me.TagItem("chardeflect") = TagTemp
        Else
            If TagTemp <> ("") Then
                Me.TagItem("chardeflect") = TagTemp
            Else
                Me.DeleteTag("chardeflect")
            End If
        End If
    End Sub
#End Region

#Region "Damage Calcs"
    ''' <summary>
    ''' Sets charmalf on each mode. A calcmalf of "no" or "false" forces every mode to "0", which
    ''' then counts as none. Any other non-empty calcmalf lets blank modes take the tech-level
    ''' default. A malf of "99" also asks for the default. A blank malf gets the default when the
    ''' trait is in the firearm or grenades category, or when the mode's damtype contains "pi" or
    ''' "inc".
    ''' </summary>
    Private Sub privCalcCharMalf()
        'MALF
        Dim CurMode As Mode
        Dim CurModeNum As Integer
        Dim TagBonus As Double
        Dim StringBonuses As String = ""
        Dim TagMult As Double
        Dim TagTemp As String
        Dim TagTemp2 As String
        Dim TraitTagTemp As String
        Dim PreviousCharmalf As Boolean
        Dim DoSomeBonuses As Boolean = False
        'If the Me has TARGETed bonuses, call the bonus routine
        If HasBonusAffectingTag("malf") Then DoSomeBonuses = True
        Dim FoundCharmalf As Boolean = False
        Dim ClassAllowMalf As Boolean = False
        Dim UserMalfswitch As Boolean = False
        TraitTagTemp = Me.TagItem("calcmalf").ToLower

        If TraitTagTemp = "no" OrElse TraitTagTemp = "false" Then
            UserMalfswitch = True
        ElseIf TraitTagTemp <> "" Then
            ClassAllowMalf = True
        End If

        For Each CurMode In Modes
            ' CurModeNum is the 1-based position of the mode and is used for the per-mode bonus
            ' lookup.
            CurModeNum += 1
            TagTemp = CurMode.TagItem("malf")
            If UserMalfswitch Then TagTemp = "0"
            ' Reset on every mode, so a "99" on one mode does not carry over to the next.
            PreviousCharmalf = ClassAllowMalf
            If TagTemp = "99" Then
                TagTemp = ""
                PreviousCharmalf = True
            End If
            If TagTemp = "" Then
                FoundCharmalf = PreviousCharmalf
                If Not FoundCharmalf Then
                    TraitTagTemp = Me.TagItem("cat")
                    If modTools.InCat("firearm", TraitTagTemp) Then FoundCharmalf = True
                    If modTools.InCat("grenades", TraitTagTemp) Then FoundCharmalf = True
                    ' 9/21/2014 Change to match GURPS 4th edition
                    If InStr(CurMode.TagItem("damtype"), "pi") > 0 Then FoundCharmalf = True
                    If InStr(CurMode.TagItem("damtype"), "inc") > 0 Then FoundCharmalf = True
                End If
                If FoundCharmalf Then
                    TraitTagTemp = Me.TagItem("tl")
                    ' A non-numeric TL is solved as an expression. A result of 0 falls back to the
                    ' raw techlvl tag, which is not solved.
                    If Not IsNumeric(TraitTagTemp) Then
                        TraitTagTemp = Int(Solver(TraitTagTemp, Me)).ToString()
                        If TraitTagTemp = "0" Then TraitTagTemp = Me.TagItem("techlvl")
                    End If
                    If TraitTagTemp <> "" Then
                        ' Maps tech level to a malfunction number. For example, TL 7 falls in 6 To
                        ' 20 and gives "17", TL 4 gives "14", and TL 2 or an unreadable value
                        ' gives blank.
                        Select Case Val(TraitTagTemp)
                            Case 3
                                TagTemp = "12"
                            Case 4
                                TagTemp = "14"
                            Case 5
                                TagTemp = "16"
                            Case 6 To 20
                                TagTemp = "17"
                            Case Else
                                TagTemp = ""
                        End Select
                    End If
                End If
            End If
            ' An explicit or forced "0" means no malfunction, so charmalf is deleted below unless
            ' something else sets it.
            If TagTemp = "0" Then TagTemp = ""
            If DoSomeBonuses Then
                Me.GetApplicableModeTargetTagBonuses(CurModeNum, "malf", TagBonus, TagMult, StringBonuses)
            Else
                TagMult = 1 : TagBonus = 0
            End If
            ' Bonuses are applied only when there is a base value, so a bonus alone never creates
            ' charmalf.
            If DoSomeBonuses AndAlso TagTemp <> ("") Then
                TagTemp2 = Me.CalcTagValueWithBonuses(CurModeNum, TagTemp, TagMult, TagBonus, StringBonuses, False)
                CurMode.TagItem("charmalf") = TagTemp2
            Else
                If TagTemp <> ("") Then
                    CurMode.TagItem("charmalf") = TagTemp
                Else
                    CurMode.DeleteTag("charmalf")
                End If
            End If
        Next CurMode
    End Sub
    ''' <summary>
    ''' Computes chardamage and dmg for one mini mode. It strips a "slam" or "~" prefix and reads
    ''' the maxdam cap. It derives dmg from thr/sw or the dice count, and rescales the dice when
    ''' there is a multiplier. It then appends adders and string bonuses, resolves them via
    ''' CalcDamage, converts adds to dice, caps the result and restores the prefix.
    ''' </summary>
    Private Sub privCalcCharDamage_NEW_MiniMode_Process(ByVal ModeNum As Integer, ByVal MiniMode As Mode)
        Dim Dam As String

        Dim DamBonus As Double
        Dim DamBonusString As String = ""
        Dim TagMult As Double
        Dim MultString As String = ""

        Dim CurDice As Integer
        Dim CurAdds As Integer
        Dim DoSomeBonuses As Boolean = False
        Dim PreDam As String
        Dim PostDam As String
        Dim Maxdam As String
        Dim MaxDice As Integer
        Dim MaxAdds As Integer

        Dim idChr As Integer
        Dim DamTemp As Boolean
        Dim CalcDamTemp As Boolean
        Dim CalcDam As Boolean
        Dim i As Integer
        Dim NoD As Boolean
        Dim DamString As String
        Dim CharDam As String

        Dim DamType As String = ""
        If HasBonusAffectingTag("damage") Then DoSomeBonuses = True

        Maxdam = LCase(Me.TagItem("maxdam"))
        MaxDice = 0
        MaxAdds = 0
        If DoSomeBonuses Then
            ' The multiplier, multiplier text, adder and adder text are all taken from bonuses
            ' aimed at this mini mode's damage.
            TagMult = CalcApplicableModeTargetTagMult(MiniMode, "damage")
            MultString = CalcApplicableModeTargetTagMultString(MiniMode, "damage")
            DamBonus = CalcApplicableModeTargetTagBonus(MiniMode, "damage")
            DamBonusString = CalcApplicableModeTargetTagBonusString(MiniMode, "damage")
        Else
            TagMult = 1 : DamBonus = 0
        End If

        'Now, figure the damage and store it as chardamage
        NoD = False
        ' A damageistext value makes the damage text, which skips the maxdam, dmg and rescaling
        ' steps entirely.
        If MiniMode.TagItem("damageistext") <> "" Then NoD = True
        ' Multiplier strings (PreDam) scale the dice before adders. String adders (PostDam) are
        ' appended afterwards.
        PostDam = DamBonusString : PreDam = MultString
        Dam = MiniMode.TagItem("damage")
        Dim SlamBit As String = ""
        'Slam and any Damage Type Spec
        If LCase(Left$(Dam, 4)) = "slam" Then
            SlamBit = "slam"
            Dam = Mid$(Dam, 5)
        End If
        If Left$(Dam, 1) = "~" Then
            SlamBit = "~"
            Dam = Mid$(Dam, 2)
        End If
        If NoD Then GoTo NoDamMode


        ' Reads maxdam as "<dice>d<adds>". For example, "3d+2" gives MaxDice 3 and MaxAdds 2. A
        ' leading 0 or non-digit, or a missing "d", leaves MaxDice at 0, which means no cap.
        If Maxdam <> "" Then
            If Val(Left$(Maxdam, 1)) = 0 Then GoTo CalcNextnoD
            i = InStr(1, Maxdam, "d")
            If i = 0 Then GoTo CalcNextnoD
            MaxDice = CInt(Solver(Left$(Maxdam, i - 1), Me))
            MaxAdds = CInt(Solver(Mid$(Maxdam, i + 1), Me))
        End If
CalcNextnoD:
        DamType = ""
        ' "thr" is tested before "th" and "sw", so any text containing "th" counts as thrust.
        If InStr(1, Dam, "thr") <> 0 Then DamType = "thr"
        If DamType = "" AndAlso InStr(1, Dam, "th") <> 0 Then DamType = "thr"
        If DamType = "" AndAlso InStr(1, Dam, "sw") <> 0 Then DamType = "sw"
        If DamType = "" Then
            ' For plain dice, dmg is the dice count, multiplied by any "x" factor after the d. For
            ' example, "2dx3+1" stops at "+", solves "2*3" and gives "6". If "d" is missing or
            ' first, dmg is a single space.
            i = InStr(1, LCase(Dam), "d")
            If i > 1 Then
                DamType = modTools.OutNumberShorter(Solver(Left$(Dam, i - 1), Me))
                If Mid$(Dam, i + 1, 1) = "x" Then
                    For idChr = i + 2 To Len(Dam)
                        If Not IsNumeric(Mid$(Dam, idChr, 1)) Then
                            DamType = modTools.OutNumberShorter(Solver(DamType & "*" & Mid$(Dam, i + 2, idChr - i - 2), Me))
                            Exit For
                        End If
                    Next idChr
                    ' The loop ran to the end without meeting a non-digit, so the whole tail after
                    ' "x" is the factor.
                    If idChr > Len(Dam) Then
                        DamType = modTools.OutNumberShorter(Solver(DamType & "*" & Mid$(Dam, i + 2), Me))
                    End If
                End If
            Else
                DamType = " "
            End If
        End If
        ' Rescales by average damage in dice: (dice*3.5+adds)/3.5, times TagMult and any PreDam
        ' factor, rounded to 2 places. For example, "2d+1" with multiplier 2 gives (7+1)/3.5*2,
        ' which rounds to 4.57.
        If TagMult <> 1 OrElse PreDam <> "" Then
            DamString = modHelperFunctions.CalcDamage(Dam, Me, MiniMode)
            i = InStr(1, DamString, "d")
            If i > 0 Then
                CurDice = CInt(Solver(Left$(DamString, i - 1), Me))
                CurAdds = CInt(Solver(Mid$(DamString, i + 1), Me))
            Else
                CurDice = 0
                CurAdds = CInt(Solver(DamString, Me))
            End If
            Dim Average As Double
            Average = CurDice * 3.5 + CurAdds
            Average = Average / 3.5
            Average = Average * TagMult
            If PreDam <> "" Then
                privCalcCharDamageSpecialCaseSubs(PreDam, MiniMode, ModeNum)
                PreDam = TextFunctionSolver(PreDam, Me)
                Average *= Solver(PreDam, Me)
            End If
            Average = Math.Round(Average, 2, MidpointRounding.AwayFromZero)
            ' Converts the average back to dice. Under one die, a fixed table picks 1d-5 through
            ' 1d. From 1 to 12, it keeps the whole dice and maps the fraction to an adder. Above
            ' 12, it becomes "6d*N" with N = Average/6 rounded, so 20 gives "6d*3".
            Select Case Average
                Case Is = 0
                    Dam = "0d"
                Case 0.01 To 0.32
                    Dam = "1d-5"
                Case 0.33 To 0.42
                    Dam = "1d-4"
                Case 0.43 To 0.56
                    Dam = "1d-3"
                Case 0.57 To 0.75
                    Dam = "1d-2"
                Case 0.76 To 0.95
                    Dam = "1d-1"
                Case 0.96 To 0.99
                    Dam = "1d"
                Case 1 To 12
                    Dam = "" & CStr(Int(Average)) & "d"
                    ' The fraction picks the adder. For example, 4.57 has fraction 0.57, which
                    ' gives "+2" and so "4d+2". A fraction of 0.85 or more adds a whole extra die
                    ' instead.
                    Select Case Math.Round(Average - Int(Average), 2, MidpointRounding.AwayFromZero)
                        Case Is <= 0.14   'Smaller than 6 seems trivial and a meaningless distinction
                            Exit Select
                        Case 0.15 To 0.42
                            Dam &= "+1"
                        Case 0.43 To 0.64
                            Dam &= "+2"
                        Case 0.65 To 0.85
                            Dam &= "+1d-1"
                        Case Is > 0.85
                            Dam &= "+1d"
                    End Select
                Case Is > 12
                    Dam = "6d*" & CStr(Math.Round(Average / 6, 0, MidpointRounding.AwayFromZero))
            End Select
        End If
NoDamMode:
        'First, see if we have to calc the base tag
        DamTemp = DoNoBase(PostDam, Dam)
        CalcDamTemp = DoNoCalc(PostDam)
        ' For text damage, the adders are resolved on their own and tacked onto the text. A
        ' leading "0d" is dropped, and a "+" is inserted unless the result already starts with
        ' "-".
        If NoD Then
            DamString = ""
            If DamBonus <> 0 Then
                If DamBonus < 0 Then
                    DamString &= CStr(DamBonus)
                Else
                    DamString &= "+" & CStr(DamBonus)
                End If
            End If
            DamString &= PostDam
            CalcDam = False
            DamString = modHelperFunctions.CalcDamage(DamString, Me, MiniMode)
            DamString = Trim(DamString)
            If Left$(DamString, 2) = "0d" Then DamString = Mid$(DamString, 3)
            If DamString = "" Then
                DamString = Dam
            Else
                If Left$(DamString, 1) <> "-" Then
                    DamString = Dam & "+" & DamString
                Else
                    DamString = Dam & DamString
                End If
            End If
        Else
            ' A numeric adder is appended with its sign. For example, "2d" with 3 gives "2d+3",
            ' and with -1 gives "2d-1".
            If DamBonus <> 0 Then
                If DamBonus < 0 Then
                    Dam &= CStr(DamBonus)
                Else
                    Dam &= "+" & CStr(DamBonus)
                End If
            End If
            Dam &= PostDam
            privCalcCharDamageSpecialCaseSubs(Dam, MiniMode, ModeNum)
            Dam = TextFunctionSolver(Dam, Me)
            CalcDam = True
            ' When DoNoCalc reports true, the assembled text is stored as is, without CalcDamage
            ' or dice normalisation.
            If CalcDamTemp Then
                DamString = Dam
                CalcDam = False
            Else
                DamString = modHelperFunctions.CalcDamage(Dam, Me, MiniMode)
                If Left$(DamString, 2) = "0d" And DamTemp Then
                    DamString = Mid$(DamString, 3)
                    If DamString = "" Then DamString = "0"
                End If
                ' A zero-dice result for non-blank damage is shown as its adds only, and the dice
                ' rebuild below is skipped.
                If Left$(DamString, 2) = "0d" And Dam <> "" Then
                    DamString = Mid$(DamString, 3)
                    CalcDam = False
                End If
            End If
        End If
        i = InStr(1, DamString, "d")
        If i > 0 And CalcDam Then
            CurDice = CInt(Solver(Left$(DamString, i - 1), Me))
            CurAdds = CInt(Solver(Mid$(DamString, i + 1), Me))
            'Adders to Dice conversion
            If MyOwner.Settings.UseDiceAddsConversion Then
                If MyOwner.DamageBreaks.Count > 0 Then
                    Dim DB As Integer
                    Dim DI As Integer
                    For DB = 0 To MyOwner.DamageBreaks.Count - 1
                        If CurAdds >= MyOwner.DamageBreaks(DB).Break Then
                            DI = CurAdds \ MyOwner.DamageBreaks(DB).Break
                            CurDice += MyOwner.DamageBreaks(DB).AddDice * DI
                            CurAdds -= MyOwner.DamageBreaks(DB).Subtract * DI
                        End If
                    Next
                End If
            End If

            ' Applies the maxdam cap. More dice than the cap takes both the capped dice and adds,
            ' so 4d+1 under 3d+2 becomes 3d+2. With equal dice, only the adds are cut, so 3d+5
            ' also becomes 3d+2.
            If MaxDice > 0 Then
                If CurDice > MaxDice Then
                    CurDice = MaxDice : CurAdds = MaxAdds
                ElseIf CurDice = MaxDice Then
                    If CurAdds > MaxAdds Then CurAdds = MaxAdds
                End If
            End If
            ' Formats the result with an explicit sign only for positive adds, because negative
            ' adds already carry "-".
            If CurAdds > 0 Then
                CharDam = CStr(CurDice) & "d" & "+" & CStr(CurAdds)
            ElseIf CurAdds = 0 Then
                CharDam = CStr(CurDice) & "d"
            Else
                CharDam = CStr(CurDice) & "d" & CStr(CurAdds)
            End If
        Else
            CharDam = DamString
        End If
        ' Restores the prefix. "slam" in front of a bare value gets a joining "+" ("slam+2d"),
        ' whereas "~" or a signed value is prefixed directly ("slam-1").
        If SlamBit <> "" Then
            If Left$(CharDam, 1) <> SlamBit Then
                If Not Left$(CharDam, 1) = "+" And Not Left$(CharDam, 1) = "-" And LCase(SlamBit) = "slam" Then
                    CharDam = SlamBit & "+" & CharDam
                Else
                    CharDam = SlamBit & CharDam
                End If
            End If
        End If
        MiniMode.TagItem("chardamage") = CharDam

        ' For text damage, dmg is stored as empty, since the jump skips the dmg calculation.
        MiniMode.TagItem("dmg") = DamType
    End Sub


    ''' <summary>
    ''' Splits each minimode bonus on spaces, keeping braces, parentheses and quotes together.
    ''' Leading tokens containing "d", "+" or "-", or that are numeric, build the damage. The first
    ''' parenthesised token is the armor divisor, and the first other word starts the damage type;
    ''' either one ends the damage phase. After that, parenthesised tokens set the radius and words
    ''' extend the damage type. For example, "3d+1 (2) cr (5)" gives damage 3d+1, divisor 2, type cr
    ''' and radius 5.
    ''' </summary>
    Private Sub privCalcChar_NEW_MiniMode_ParseAndAssignMiniModeBonuses(ByVal CurMode As Mode)
        Dim StringBonus As String
        Dim V As Boolean = True
        Dim DamTypeBonus As String
        Dim ArmorDivBonus As String
        Dim RadiusBonus As String
        Dim DamTypeBonusTemp As String

        Dim MiniModeBonus As String
        Dim MiniModeBonusCollection As StringCollection
        MiniModeBonusCollection = CalcApplicableModeTargetTagBonusStringCollection(CurMode, "minimode")
        Dim M As String

        Dim ParseArrayResult() As String
        For Each M In MiniModeBonusCollection
            MiniModeBonus = M
            ' Parsing state is reset per bonus, so each bonus string is read independently.
            V = True
            DamTypeBonus = "" : ArmorDivBonus = "" : RadiusBonus = ""
            DamTypeBonusTemp = ""
            ParseArrayResult = ParseArray(MiniModeBonus, " ", ParserMatch.BracesParensQuotes)
            For Each StringBonus In ParseArrayResult
                If StringBonus <> "" Then
                    If V Then
                        If InParens(StringBonus) Then
                            V = False
                            RemoveParens(StringBonus)
                            ArmorDivBonus = StringBonus
                        Else
                            If InStr(StringBonus, "d") > 0 Then
                                DamTypeBonus &= StringBonus
                            ElseIf InStr(StringBonus, "+") > 0 OrElse InStr(StringBonus, "-") > 0 Then
                                DamTypeBonus &= StringBonus
                            ElseIf IsNumeric(StringBonus) Then
                                DamTypeBonus &= StringBonus
                            Else
                                V = False
                                DamTypeBonusTemp = StringBonus
                            End If
                        End If
                    Else
                        ' After the damage phase, a parenthesised token is the radius; if several
                        ' appear, the last one wins.
                        If InParens(StringBonus) Then
                            RemoveParens(StringBonus)
                            RadiusBonus = StringBonus
                        Else
                            If DamTypeBonusTemp = "" Then
                                DamTypeBonusTemp = StringBonus
                            Else
                                DamTypeBonusTemp &= " " & StringBonus
                            End If
                        End If
                    End If
                End If
            Next StringBonus
            ' A bonus without a damage part adds nothing, so the four lists only grow together.
            If DamTypeBonus <> "" Then
                ' Each entry is prefixed with ", " on all four tags at once, which keeps the
                ' damage, divisor, type and radius at the same position in each list.
                CurMode.TagItem("minimode_damage") = CurMode.TagItem("minimode_damage") & ", " & DamTypeBonus
                CurMode.TagItem("minimode_armordivisor") = CurMode.TagItem("minimode_armordivisor") & ", " & ArmorDivBonus
                CurMode.TagItem("minimode_damtype") = CurMode.TagItem("minimode_damtype") & ", " & DamTypeBonusTemp
                CurMode.TagItem("minimode_radius") = CurMode.TagItem("minimode_radius") & ", " & RadiusBonus
            End If
        Next M
    End Sub
#End Region


End Class
